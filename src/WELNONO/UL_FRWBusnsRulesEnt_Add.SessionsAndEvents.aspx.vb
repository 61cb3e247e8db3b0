Imports System.Web.UI


Imports WELNONOFRW
Imports WELNONOFRW.FRW
Imports WELNONOFRW.FRW.TTErrorHandler
Imports WELNONO.SAM.OM
Imports System.Data
Imports System.Web.UI.WebControls
Imports WELNONO.SAM
Imports WELNONO.DAL_WELNONO

Namespace WELNONO
Partial Public Class UL_FRWBusnsRulesEnt_Add
    Inherits System.Web.UI.Page

    'Declaring Other variable(s)

#Region " Web Form Designer Generated Code "
    ''' <summary>
    ''' Every handler here returns at once when blnStopEvents is set. On an exception it publishes
    ''' it, stores a translated message in session under "TTErrMsg" and redirects to the shared
    ''' error page.
    ''' </summary>
    Private Sub BtnClose_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.ServerClick
        Try
            If blnStopEvents Then Exit Sub

            ' ProcBtnClose only registers a client script; the browser performs the navigation.
            ProcBtnClose()

        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)

            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnGetIt_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetIt.ServerClick
        Try
            If blnStopEvents Then Exit Sub

            FnGetIt()

        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)

            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Runs after the message dialog posts back, with the user's answer in HdnErrMsgvalue. There
    ''' are three paths. "Y" to a business-rule exception reruns the toolbar action with override
    ''' allowed. A pending "IsFromPostBack" navigates up a menu level and drops this screen's saved
    ''' state. Otherwise the page returns to the action held before the message.
    ''' </summary>
    Private Sub btnHdnErrMsg_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHdnErrMsg.ServerClick
        Try
            If blnStopEvents Then Exit Sub


            Dim blnIsSqlError As Boolean = False
            Dim strErr As String = HdnErrMsgvalue.Value

            If strErr = "Y" And _
               FnIsMsgTypeExist(UCase(Me.ViewState("StrRtnErrMsg")), UCase("BRExceptions")) Then

                ' blnAllowOverride is set before FnToolbarActions runs, so the rerun can let the
                ' rule exception pass. The answer is then cleared so it does not repeat on the
                ' next postback.
                blnAllowOverride = True
                FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"), False)
                FnToolbarActions(ToolTxt.Value.Trim, True)
                HdnErrMsgvalue.Value = ""

            Else
                If Me.ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                    If IsChildPage Then Session("BtnTriggered") = "BtnUp"
                    Me.ViewState("IsFromPostBack") = "False"
                    Dim StrScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

                    ' Clearing both keys means the next visit builds a fresh collection through
                    ' procInitEntVar instead of restoring this one.
                    Session(StrScrId & "EntColl") = Nothing
                    Session(StrScrId & "Dsflds") = Nothing
                    Exit Try

                ElseIf Not IsNothing(Me.ViewState("IsFromEvent")) Then
                    ' IsFromEvent may hold "flag#controlId". For example, "True#txtCode" leaves
                    ' "True" and puts focus on txtCode. A value with three or more parts is left
                    ' whole, which never equals "True".
                    Dim arrViewStateVal() As String = Me.ViewState("IsFromEvent").Split("#")
                    Select Case arrViewStateVal.Length
                        Case 0
                            Me.ViewState("IsFromEvent") = "False"
                        Case 1
                            Me.ViewState("IsFromEvent") = arrViewStateVal(0)
                        Case 2
                            Me.ViewState("IsFromEvent") = arrViewStateVal(0)
                            SetFocus(arrViewStateVal(1))
                    End Select
                End If

                If Me.ViewState("IsFromEvent") <> "True" Then

                    ' After a create that returned a Process message, "N" is treated as a database
                    ' error and cancels. Otherwise, on a page with a child page, the current tag
                    ' is remembered and the restored action becomes "M".
                    If ToolTxt.Value = "C" Then
                        If FnIsMsgTypeExist(UCase(Me.ViewState("StrRtnErrMsg")), UCase("Process")) Then
                            If strErr = "N" Then
                                blnIsSqlError = True
                            Else
                                If blnHasChildPage Then
                                    Me.ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag")
                                    Me.ViewState("PreTBAction") = "M"
                                End If
                            End If
                        End If
                    End If


                    ' Screen values are reloaded from the dataset before the tag and toolbar are
                    ' reset, so the restored toolbar matches the data shown.
                    FnRetriveFromDs()

                    If blnIsSqlError Then
                        Me.ViewState("PreTBAction") = "Z"
                        ProcCancelAction()
                    ElseIf (StrScrType = "V") And Me.ViewState("PreTBAction") = "V" Then
                        'If its only a view screen the status flag should be Z only
                        Me.ViewState("PreTBAction") = "Z"
                        FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"), False)
                        FnToolbarActions(Me.ViewState("PreTBAction"), True)
                    End If

                    ' evOprtnTag and ToolTxt are both set to the restored action, so the server
                    ' state and the client toolbar agree.
                    FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"), False)

                    ToolTxt.Value = Me.ViewState("PreTBAction")
                    FnRecModifyStatus(True)
                    FnChangeToPreTBAction()
                Else

                    ' An event-driven message only resets the flag, with no reload.
                    Me.ViewState("IsFromEvent") = "False"
                End If
            End If

        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)

            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Page fields are cleared at the end of every request. The entity collection and field dataset
    ''' survive between requests only through the per-screen session copies.
    ''' </summary>
    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Unload

        Try
            'NOTE: clean up is done in FRW (which includes the OM variables) unless otherwise 
            'variables must be set to Nothing to avoid memory leak
            ActionTag = Nothing

            objErr = Nothing
            objTdll = Nothing
            objUIFunctions = Nothing
            StrSeperator = Nothing
            strlang = Nothing
            dsXML = Nothing
            StrErrMsg = Nothing
            blnAllowOverride = False
            StrRtnErrMsg = Nothing
            StrXmlCaption = Nothing
            StrDetXmlSchema = Nothing
            dsFlds = Nothing
            objAudTrl = Nothing
            objSecurity = Nothing
            ObjWELNONO = Nothing
            objXmlMsg = Nothing
            ObjOmMgr = Nothing
            ColnEntVar = Nothing
            objOMan = Nothing

            IsChildPage = False

            blnHasChildPage = False
            StrOpenPageName = Nothing
            StrAddPageName = Nothing
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the 24-entry entity collection (indexes 0 to 23) that FnRtnColValue and
    ''' FnChangeColValues search by NAME. Each entry is a Collection with two keys: NAME and
    ''' INNERTEXT. Values come from session items, from HdnPageQryStrVal (menu id, screen id and
    ''' access rights at positions 1, 2 and 4) or from fixed defaults.
    ''' </summary>
    Private Sub procInitEntVar()
        Try
            Const BLANK As String = ""
            ReDim ColnEntVar(23)

            ColnEntVar(0) = New Collection
            ColnEntVar(0).Add(Session("evUsrId"), "INNERTEXT")
            ColnEntVar(0).Add("evUsrId", "NAME")

            ColnEntVar(1) = New Collection
            ColnEntVar(1).Add(Session("evJobRole"), "INNERTEXT")
            ColnEntVar(1).Add("evJobRole", "NAME")

            ColnEntVar(2) = New Collection
            ColnEntVar(2).Add(Session("evLogDt"), "INNERTEXT")
            ColnEntVar(2).Add("evLogDt", "NAME")

            ColnEntVar(3) = New Collection
            ColnEntVar(3).Add(Session("evLogTime"), "INNERTEXT")
            ColnEntVar(3).Add("evLogTime", "NAME")

            ColnEntVar(4) = New Collection
            ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), "INNERTEXT")
            ColnEntVar(4).Add("evMnuId", "NAME")

            ColnEntVar(5) = New Collection
            ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), "INNERTEXT")

            ColnEntVar(5).Add("evScrId", "NAME")

            ColnEntVar(6) = New Collection
            ' Each new collection starts with operation tag "Z". The message handler also uses
            ' this tag for view-only screens and database errors.
            ColnEntVar(6).Add("Z", "INNERTEXT")
            ColnEntVar(6).Add("evOprtnTag", "NAME")

            ColnEntVar(7) = New Collection
            ColnEntVar(7).Add(BLANK, "INNERTEXT")
            ColnEntVar(7).Add("evRecStatus", "NAME")

            ColnEntVar(8) = New Collection
            ColnEntVar(8).Add(BLANK, "INNERTEXT")
            ColnEntVar(8).Add("evTaskName", "NAME")

            ColnEntVar(9) = New Collection
            ColnEntVar(9).Add(Session("evBrId"), "INNERTEXT")
            ColnEntVar(9).Add("evBrId", "NAME")

            ColnEntVar(10) = New Collection
            ColnEntVar(10).Add(Session("evBrName"), "INNERTEXT")
            ColnEntVar(10).Add("evBrName", "NAME")

            ColnEntVar(11) = New Collection

            ColnEntVar(11).Add(Session("evBusnsDt"), "INNERTEXT")
            ColnEntVar(11).Add("evBusnsDt", "NAME")

            ColnEntVar(12) = New Collection
            ColnEntVar(12).Add(Session("evBrCyId"), "INNERTEXT")
            ColnEntVar(12).Add("evBrCyId", "NAME")

            ColnEntVar(13) = New Collection
            ColnEntVar(13).Add(Session("evBrDefLangId"), "INNERTEXT")
            ColnEntVar(13).Add("evBrDefLangId", "NAME")

            ColnEntVar(14) = New Collection
            ColnEntVar(14).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 4), "INNERTEXT")
            ColnEntVar(14).Add("evAccessRights", "NAME")

            ColnEntVar(15) = New Collection
            ColnEntVar(15).Add(Session("evDateTime"), "INNERTEXT")
            ColnEntVar(15).Add("evDateTime", "NAME")

            ColnEntVar(16) = New Collection
            ColnEntVar(16).Add(Session("evUsrBrwLang"), "INNERTEXT")
            ColnEntVar(16).Add("evUsrBrwLang", "NAME")

            ColnEntVar(17) = New Collection
            ' The ASP.NET session id is stored as evGenUniqueID.
            ColnEntVar(17).Add(Session.SessionID, "INNERTEXT")
            ColnEntVar(17).Add("evGenUniqueID", "NAME")

            ColnEntVar(18) = New Collection
            ColnEntVar(18).Add(BLANK, "INNERTEXT")
            ColnEntVar(18).Add("evOMSplValue", "NAME")


            ColnEntVar(19) = New Collection
            ColnEntVar(19).Add(BLANK, "INNERTEXT")
            ColnEntVar(19).Add("evOMSessionValue", "NAME")

            ColnEntVar(20) = New Collection
            ColnEntVar(20).Add(Session.Item("evCmpName"), "INNERTEXT")
            ColnEntVar(20).Add("evCmpName", "NAME")

            ColnEntVar(21) = New Collection
            ColnEntVar(21).Add("", "INNERTEXT")
            ColnEntVar(21).Add("evRecModifiedStatus", "NAME")

            ColnEntVar(22) = New Collection
            ColnEntVar(22).Add("", "INNERTEXT")
            ColnEntVar(22).Add("evModifiedBy", "NAME")

            ColnEntVar(23) = New Collection
            ColnEntVar(23).Add("", "INNERTEXT")
            ColnEntVar(23).Add("evModifiedDate", "NAME")

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Finds the parent menu entry and sends the browser there through FnLinkUp. The first argument
    ''' joins the screen id, user id and time of day. The hidden value is swapped for the row's four
    ''' parts only so FnRetPageHdnVal can build the URL, then restored. A menu link of type "M" is
    ''' used as is; any other type gets ACR, MID, SCR and MPT appended.
    ''' </summary>
    Private Sub ProcBtnUp()
        Try
            Dim ObjDsUpMenu As New DataSet
            Dim StrLink, StrMnuType, StrScript, PageQryStrVal As String
            ObjDsUpMenu = ObjOmMgr.FnGetUpMenuDetl(CType(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + (Now.TimeOfDay.ToString), String), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            If ObjDsUpMenu.Tables.Count > 0 Then
                ' The result must hold at least one row; only the first row is used.
                Dim dr As DataRow = ObjDsUpMenu.Tables(0).Rows(0)
                PageQryStrVal = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = Trim(FnChkDBNull(dr("MId"), "String")) + "|"
                HdnPageQryStrVal.Value += Trim(FnChkDBNull(dr("ScrId"), "String")) + "|"
                HdnPageQryStrVal.Value += Trim(FnChkDBNull(dr("MenuPath"), "String")) + "|"
                HdnPageQryStrVal.Value += Trim(FnChkDBNull(dr("AccessRights"), "String"))
                StrLink = Trim(FnChkDBNull(dr("link"), "String"))
                StrMnuType = Trim(FnChkDBNull(dr("MnuType"), "String"))
                If StrMnuType = "M" Then
                    StrScript = StrLink
                Else
                    StrScript = StrLink + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "&MPT=" + System.Web.HttpUtility.UrlEncode(FnRetPageHdnVal(HdnPageQryStrVal.Value, 3))
                End If
                HdnPageQryStrVal.Value = PageQryStrVal
                dr = Nothing
                Dim ScriptString As String = "<SCRIPT language='javascript'>FnLinkUp('" + System.Web.HttpUtility.JavaScriptStringEncode(StrScript) + "')</SCRIPT>"
                RegisterStartupScript("UpMenu", ScriptString)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as ProcBtnUp, but uses the top-menu lookup and registers the script under
    ''' "CloseMenu".
    ''' </summary>
    Private Sub ProcBtnClose()
        Try
            Dim ObjDsTopMenu As New DataSet
            Dim StrLink, StrMnuType, StrScript, PageQryStrVal As String
            ObjDsTopMenu = ObjOmMgr.FnGetTopMenuDetl(CType(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + (Now.TimeOfDay.ToString), String), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            If ObjDsTopMenu.Tables.Count > 0 Then
                Dim dr As DataRow = ObjDsTopMenu.Tables(0).Rows(0)
                PageQryStrVal = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = Trim(FnChkDBNull(dr("MId"), "String")) + "|"
                HdnPageQryStrVal.Value += Trim(FnChkDBNull(dr("ScrId"), "String")) + "|"
                HdnPageQryStrVal.Value += Trim(FnChkDBNull(dr("MenuPath"), "String")) + "|"
                HdnPageQryStrVal.Value += Trim(FnChkDBNull(dr("AccessRights"), "String"))
                StrLink = Trim(FnChkDBNull(dr("link"), "String"))
                StrMnuType = Trim(FnChkDBNull(dr("MnuType"), "String"))
                If StrMnuType = "M" Then
                    StrScript = StrLink
                Else
                    StrScript = StrLink + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "&MPT=" + System.Web.HttpUtility.UrlEncode(FnRetPageHdnVal(HdnPageQryStrVal.Value, 3))
                End If
                HdnPageQryStrVal.Value = PageQryStrVal
                dr = Nothing
                Dim ScriptString As String = "<SCRIPT language='javascript'>FnLinkUp('" + System.Web.HttpUtility.JavaScriptStringEncode(StrScript) + "')</SCRIPT>"
                RegisterStartupScript("CloseMenu", ScriptString)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Saves ColnEntVar under the screen id plus "EntColl", so each screen in a session keeps its
    ''' own copy. Both branches leave the same value in session.
    ''' </summary>
    Private Sub AsgnEntColintoStorage()
        Try
            Dim StrScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

            If Session(StrScrId & "EntColl") Is Nothing Then
                Session.Add(StrScrId & "EntColl", ColnEntVar)

            Else
                Session(StrScrId & "EntColl") = ColnEntVar
            End If

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Restores the collection saved for this screen. When none exists it builds a new one, so
    ''' ColnEntVar is always set afterwards.
    ''' </summary>
    Private Sub GetEntColFrmStorage()
        Try
            Dim StrScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

            If Not Session(StrScrId & "EntColl") Is Nothing Then
                ColnEntVar = Session(StrScrId & "EntColl")
            Else

                procInitEntVar()
            End If

        Catch

            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Saves dsFlds under the screen id plus "Dsflds", paired with the entity collection saved by
    ''' AsgnEntColintoStorage.
    ''' </summary>
    Private Sub AsgnDsfldsintoSession()
        Try
            Dim StrScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

            If Session(StrScrId & "Dsflds") Is Nothing Then
                Session.Add(StrScrId & "Dsflds", dsFlds)
            Else
                Session(StrScrId & "Dsflds") = dsFlds
            End If

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' When nothing is saved for this screen, dsFlds keeps whatever value it already has.
    ''' </summary>
    Private Sub GetDsfldsFrmSession()
        Try
            Dim StrScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

            If Not Session(StrScrId & "Dsflds") Is Nothing Then
                dsFlds = Session(StrScrId & "Dsflds")
            End If
        Catch
            Throw
        End Try
    End Sub

    'Refreshing Session items and Properties
    Private Sub ProcRefreshSessions()
        Try
            ' The user's browser language takes priority, and the branch default language is used
            ' when it is missing.
            If Not IsNothing(Session("evUsrBrwLang")) Then
                strlang = Session("evUsrBrwLang")
            Else
                strlang = Session("evBrDefLangId")
            End If

            tdBusDt.InnerText = Session("evBusnsDt")
            sbDatePnl.InnerText = Now.Date
            ' SCRTYP is the query parameter that FnGHUToolBarAction passes along when it reloads
            ' the page.
            FnRecModifyStatus(False)
            StrScrType = Request.QueryString("SCRTYP")
        Catch
            Throw
        End Try
    End Sub

#End Region
End Class
End Namespace
