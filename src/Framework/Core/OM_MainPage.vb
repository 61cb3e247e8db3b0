Namespace WELNONO
    '----------------------------------------------------------------------------------------------------------------------
    'CLASS         : OM_MainPage
    'PURPOSE       : The menu tree of the screens (table FRW_tMenu): the up, top and child menus
    '----------------------------------------------------------------------------------------------------------------------
    Public Class OM_MainPage
        Public Sub New()
        End Sub

        '----------------------------------------------------------------------------------------------------------------------
        'FUNCTION      : FnGetUpMenuDetl
        'PURPOSE       : The parent menu entry of MenuId in Tables(0).Rows(0) (MId ScrId MenuPath AccessRights link
        '                MnuType); a DataSet with no tables when MenuId has none
        '----------------------------------------------------------------------------------------------------------------------
        Public Function FnGetUpMenuDetl(ByVal Key As String, ByVal MenuId As String, ByVal UserId As String, _
                                        ByVal JobRole As String) As DataSet
            Dim dtMenu As DataTable
            Dim drMenu As DataRow
            Try
                dtMenu = FnGetMenuTable()
                drMenu = dtMenu.Rows.Find(MenuId)
                If Not drMenu Is Nothing Then
                    drMenu = dtMenu.Rows.Find(drMenu("parent"))
                End If
                Return FnMenuEntryDS(drMenu)
            Catch
                Throw
            End Try
        End Function

        '----------------------------------------------------------------------------------------------------------------------
        'FUNCTION      : FnGetTopMenuDetl
        'PURPOSE       : The top entry of MenuId's branch (the ancestor that has no parent), in the shape of
        '                FnGetUpMenuDetl; a DataSet with no tables when MenuId is unknown
        '----------------------------------------------------------------------------------------------------------------------
        Public Function FnGetTopMenuDetl(ByVal Key As String, ByVal MenuId As String, ByVal UserId As String, _
                                         ByVal JobRole As String) As DataSet
            Dim dtMenu As DataTable
            Dim drMenu As DataRow
            Dim drParent As DataRow
            Dim IntDepth As Integer
            Try
                dtMenu = FnGetMenuTable()
                drMenu = dtMenu.Rows.Find(MenuId)
                If Not drMenu Is Nothing Then
                    drParent = dtMenu.Rows.Find(drMenu("parent"))
                    'The depth bound stops a parent loop in the rows
                    While Not drParent Is Nothing AndAlso IntDepth < dtMenu.Rows.Count
                        drMenu = drParent
                        drParent = dtMenu.Rows.Find(drMenu("parent"))
                        IntDepth += 1
                    End While
                End If
                Return FnMenuEntryDS(drMenu)
            Catch
                Throw
            End Try
        End Function

        '----------------------------------------------------------------------------------------------------------------------
        'FUNCTION      : FnGetChildMnuDetl
        'PURPOSE       : The child menu of MenuId: Tables(0) "menus" (MId MenuName) and Tables(1) "items" (parent MId
        '                MenuName link); a first table with the column "Exit" when MenuId has no children
        '----------------------------------------------------------------------------------------------------------------------
        Public Function FnGetChildMnuDetl(ByVal Key As String, ByVal ToolTxt As String, ByVal UserId As String, _
                                          ByVal MenuId As String, ByVal JobRole As String) As DataSet
            Dim dsChild As New DataSet("menubars")
            Dim dtMenu As DataTable
            Dim drMenu As DataRow
            Dim dtMenus As DataTable
            Dim dtItems As DataTable
            Try
                dtMenu = FnGetMenuTable()
                drMenu = dtMenu.Rows.Find(MenuId)
                If drMenu Is Nothing OrElse dtMenu.Select("[parent] = '" & CStr(drMenu("MId")).Replace("'", "''") & "'").Length = 0 Then
                    dsChild.Tables.Add("menus").Columns.Add("Exit", GetType(String))
                    Return dsChild
                End If
                dtMenus = dsChild.Tables.Add("menus")
                dtMenus.Columns.Add("MId", GetType(String))
                dtMenus.Columns.Add("MenuName", GetType(String))
                dtMenus.Rows.Add(drMenu("MId"), drMenu("MenuName"))
                dtItems = dsChild.Tables.Add("items")
                dtItems.Columns.Add("parent", GetType(String))
                dtItems.Columns.Add("MId", GetType(String))
                dtItems.Columns.Add("MenuName", GetType(String))
                dtItems.Columns.Add("link", GetType(String))
                For Each drItem As DataRow In dtMenu.Select("[parent] = '" & CStr(drMenu("MId")).Replace("'", "''") & "'", "MenuOrder")
                    dtItems.Rows.Add(drItem("parent"), drItem("MId"), drItem("MenuName"), FnMenuUrl(drItem))
                Next
                Return dsChild
            Catch
                Throw
            End Try
        End Function

        '----------------------------------------------------------------------------------------------------------------------
        'FUNCTION      : FnGetMenuTable
        'PURPOSE       : Every menu row, keyed by MId, with no DBNull in the text columns
        '----------------------------------------------------------------------------------------------------------------------
        Friend Shared Function FnGetMenuTable() As DataTable
            Dim cnnMenu As System.Data.SqlClient.SqlConnection = Nothing
            Dim daMenu As System.Data.SqlClient.SqlDataAdapter
            Dim dtMenu As New DataTable("Menu")
            Try
                cnnMenu = Global_asax.FnGetConnection()
                daMenu = New System.Data.SqlClient.SqlDataAdapter( _
                    "SELECT MId, ScrId, MenuName, MenuPath, AccessRights, link, MnuType, ISNULL(parent, '') AS parent, " & _
                    "ScrAcronym, ScrType, MenuOrder FROM FRW_tMenu", cnnMenu)
                daMenu.Fill(dtMenu)
                daMenu.Dispose()
                dtMenu.PrimaryKey = New DataColumn() {dtMenu.Columns("MId")}
                Return dtMenu
            Catch
                Throw
            Finally
                If Not cnnMenu Is Nothing Then cnnMenu.Close()
            End Try
        End Function

        '----------------------------------------------------------------------------------------------------------------------
        'FUNCTION      : FnMenuUrl
        'PURPOSE       : The address of a menu entry: the link of a menu page (MnuType M), else the screen's link with
        '                ?ACR=&MID=&SCR=&MPT=
        '----------------------------------------------------------------------------------------------------------------------
        Friend Shared Function FnMenuUrl(ByVal drMenu As DataRow) As String
            Try
                If Trim(CStr(drMenu("MnuType"))) = "M" Then
                    Return Trim(CStr(drMenu("link")))
                End If
                Return Trim(CStr(drMenu("link"))) & "?ACR=" & Uri.EscapeDataString(Trim(CStr(drMenu("AccessRights")))) & _
                       "&MID=" & Uri.EscapeDataString(Trim(CStr(drMenu("MId")))) & _
                       "&SCR=" & Uri.EscapeDataString(Trim(CStr(drMenu("ScrId")))) & _
                       "&MPT=" & Uri.EscapeDataString(Trim(CStr(drMenu("MenuPath"))))
            Catch
                Throw
            End Try
        End Function

        '----------------------------------------------------------------------------------------------------------------------
        'FUNCTION      : FnMenuEntryDS
        'PURPOSE       : One menu entry as the screens read it; no entry gives a DataSet with no tables
        '----------------------------------------------------------------------------------------------------------------------
        Private Function FnMenuEntryDS(ByVal drMenu As DataRow) As DataSet
            Dim dsEntry As New DataSet
            Dim dtEntry As DataTable
            Try
                If drMenu Is Nothing Then Return dsEntry
                dtEntry = dsEntry.Tables.Add("Menu")
                For Each StrCol As String In New String() {"MId", "ScrId", "MenuPath", "AccessRights", "link", "MnuType"}
                    dtEntry.Columns.Add(StrCol, GetType(String))
                Next
                dtEntry.Rows.Add(drMenu("MId"), drMenu("ScrId"), drMenu("MenuPath"), drMenu("AccessRights"), _
                                 drMenu("link"), drMenu("MnuType"))
                Return dsEntry
            Catch
                Throw
            End Try
        End Function
    End Class
End Namespace
