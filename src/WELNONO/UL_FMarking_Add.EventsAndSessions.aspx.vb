Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports Microsoft.VisualBasic
Imports WELNONOFRW.FRW
Imports WELNONOFRW.FRW.TTDeveloper
Imports WELNONOFRW.FRW.TTErrorHandler
Imports WELNONOFRW.FRW.TTXMLMessage
Imports WELNONOFRW.FRW.TTAuditTrail
Imports SysAdmin
Imports WELNONO.SAM
Imports System.Math
Imports WELNONOFRW.FRW.TTMessage
Imports WELNONO.DAL_WELNONO
Imports WELNONOFRW.FRW.TTDB
Imports WELNONOFRW.FRW.TTSMS
Imports WELNONOFRW.FRW.TTParamRetrival
Imports WELNONOFRW.FRW.TTDBParameters
Imports WELNONOFRW.FRW.TTSortArray
Imports WELNONOFRW.FRW.TTDataCmpr
Imports WELNONOFRW.FRW.TTStrCnvr
Imports WELNONOFRW.FRW.TTHigherLower


Namespace WELNONO
Partial Public Class UL_FMarking_Add
    Inherits System.Web.UI.Page

    '****User Defined Data Type declarations
    '****End Of Variable declaration


    Private Sub btnGHUHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGHUHidden.ServerClick
        ' With no user id or a failed menu check, Page_Load has already set blnStopEvents, so
        ' every handler in this class returns at once and only the scripts Page_Load registered
        ' reach the browser.
        Try
            If blnStopEvents Then Exit Sub
            ' When the hidden error value is "1", both the current and previous tool values are
            ' forced to "Z" before FnChangeToPreTBAction runs, so it returns to "Z". Any other
            ' value sends the trimmed tool value to FnGHUToolBarAction as a normal action.
            If HdnErrMsgvalue.Value = "1" Then
                Me.ToolTxt.Value = "Z"
                Me.PrevToolTxt.Value = "Z"
                FnChangeToPreTBAction()
            Else
                FnGHUToolBarAction(Me.ToolTxt.Value.Trim(), False)
            End If
        Catch ex As Exception
            ' Each handler ends the same way: the exception is published, a message built for the
            ' current language is kept in Session under "TTErrMsg", and the browser is sent to the
            ' shared error page.
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' ProcBtnUp registers the script that goes to the up menu. The "BtnParent" marker then tells
    ''' the next first load of a page to drop "PrntIDs" and replay the stored parent toolbar action,
    ''' as Page_Load does.
    ''' </summary>
    Private Sub BtnParent_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnParent.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            ProcBtnUp()
            Session("BtnTriggered") = "BtnParent"
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Works like BtnParent, but ProcBtnClose goes to the top menu, and no BtnTriggered marker is
    ''' set.
    ''' </summary>
    Private Sub BtnClose_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.ServerClick
        Try
            If blnStopEvents Then Exit Sub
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

    Private Sub btnHdnErrMsg_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHdnErrMsg.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            ' BlnParentFocus is set only in the "C" branch below, when the user answered "N" to a
            ' Process-type message. It routes the page to the cancel action.
            Dim BlnParentFocus As Boolean = False
            Dim ErrMsg As String
            Dim TmpStr As String
            Dim StrArr() As String

            ErrMsg = Me.HdnErrMsgvalue.Value
            '--- Check if the Error Message is Overridable or not
            If ErrMsg = "Y" And FnIsMsgTypeExist(UCase(ViewState("StrRtnErrMsg")), UCase("BRExceptions")) Then
                ' An override is allowed only when the answer is "Y" and the stored message
                ' contains a BRExceptions type, compared case-insensitively. The toolbar action is
                ' then run again under the operation tag saved in PreTBAction. The hidden answer
                ' is cleared so a later postback does not override again.
                blnAllowOverride = True
                'Append Process action to the Col
                FnChangeColValues("evOprtnTag", CStr(ViewState("PreTBAction")), False)
                FnToolbarActions(Me.ToolTxt.Value.Trim(), True)
                Me.HdnErrMsgvalue.Value = ""
                Exit Sub
            ElseIf ViewState("IsFromPostBack") = "True" Then
                ' IsFromPostBack is "True" when Page_Load showed the message page because the menu
                ' check or FnPageInitFuncs failed. Once the message is acknowledged, the page
                ' leaves through the up menu and resets the flag.
                ProcBtnUp()
                If IsChildPage = True Then
                    Session("BtnTriggered") = "BtnUp"
                End If
                ViewState("IsFromPostBack") = "False"
                TmpStr = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2)
                ' Clearing both keys for this screen makes the next load start fresh:
                ' GetEntColFrmStorage falls back to procInitEntVar when nothing is stored.
                Session(TmpStr & "EntColl") = Nothing 'Need to clear the Value of The Session Variable
                Session(TmpStr & "Dsflds") = Nothing
                Exit Sub
            ElseIf Not IsNothing(ViewState("IsFromEvent")) Then
                ' btnHidden stores "True#btnHidden". Splitting on "#" gives two parts, so
                ' IsFromEvent becomes "True" and focus returns to btnHidden. A one-part value is
                ' kept as it is, and three or more parts match no case and leave it unchanged.
                StrArr = ViewState("IsFromEvent").Split("#")
                Select Case StrArr.Length
                    Case 0
                        ViewState("IsFromEvent") = "False"
                    Case 1
                        ViewState("IsFromEvent") = StrArr(0)
                    Case 2
                        ViewState("IsFromEvent") = StrArr(0)
                        SetFocus(StrArr(1))
                End Select
            End If

            '-- Since we are Retriving other Col Values, incase the Button(RTBO -Reterived thru Barcode) is Clicked it requires no processing
            'Insert Method use this procedure to repopulate the Fields on Error
            '***********************
            If ViewState("IsFromEvent") <> "True" Then

                ' Only the "C" tool action with a Process-type message is handled here. An "N"
                ' answer marks a return to the parent through cancel. Otherwise, a screen with a
                ' child page saves its current operation tag and sets PreTBAction to "M".
                If ToolTxt.Value = "C" Then
                    If FnIsMsgTypeExist(UCase(ViewState("StrRtnErrMsg")), UCase("Process")) Then
                        If ErrMsg = "N" Then
                            BlnParentFocus = True
                        Else
                            '-- If Current Screen has a Child Screen that Potentially affects the Current Screen when inserted then
                            '-- Move to that Child Screen
                            If blnHasChildPage = True Then
                                ViewState("OprtnTagTemp") = (FnRtnColValue("evOprtnTag"))
                                ViewState("PreTBAction") = "M"
                            End If
                        End If
                    End If

                End If

                '-- Retriving and Populating the Field values of the Old values
                FnRetriveFromDs()
                ' The cancel path sets PreTBAction to "Z" first, so the lines after this block
                ' apply "Z" as the operation tag and tool value.
                If BlnParentFocus = True Then
                    ViewState("PreTBAction") = "Z"
                    ProcCancelAction()
                Else
                    ' A "V" screen whose previous action was also "V" is switched to "Z", and that
                    ' toolbar action runs now, before the common restore below.
                    If StrScrType = "V" And ViewState("PreTBAction") = "V" Then
                        ViewState("PreTBAction") = "Z"
                        FnChangeColValues("evOprtnTag", CStr(ViewState("PreTBAction")), False)
                        FnToolbarActions(CStr(ViewState("PreTBAction")), True)
                    End If
                End If


                ' Every path through this block ends by putting PreTBAction into both the
                ' operation tag and the tool field. The record is then marked modified and the
                ' previous toolbar state is restored. CStr of a missing ViewState entry gives "".
                FnChangeColValues("evOprtnTag", CStr(ViewState("PreTBAction")), False)
                Me.ToolTxt.Value = CStr(ViewState("PreTBAction"))
                FnRecModifyStatus(True)
                FnChangeToPreTBAction()
            Else
                ' Resetting IsFromEvent lets the next error-message postback take the normal
                ' restore path again.
                ViewState("IsFromEvent") = "False"
            End If
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Page fields last for one request only and are cleared here. Anything a later postback needs
    ''' must be in ViewState or Session, which is why Page_Load writes the entity values and dataset
    ''' back on each load that gets that far.
    ''' </summary>
    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        Try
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
    ''' Builds 24 entity values, indexes 0 to 23. Each is a Collection holding the value under the
    ''' key "INNERTEXT" and its field name under "NAME". A new field needs a new index and a higher
    ''' ReDim bound.
    ''' </summary>
    Private Sub procInitEntVar()
        Try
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
            ' The hidden query value has four "|"-separated parts in this order: menu id, screen
            ' id, menu path and access rights. ProcBtnUp builds it the same way. Part 1 gives
            ' evMnuId, part 2 evScrId and part 4 evAccessRights.
            ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), "INNERTEXT")
            ColnEntVar(4).Add("evMnuId", "NAME")

            ColnEntVar(5) = New Collection
            ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), "INNERTEXT")
            ColnEntVar(5).Add("evScrId", "NAME")

            ColnEntVar(6) = New Collection
            ' The operation tag starts as "Z". Page_Load branches on its first letter, and only
            ' "V" reuses the stored dataset.
            ColnEntVar(6).Add("Z", "INNERTEXT")
            ColnEntVar(6).Add("evOprtnTag", "NAME")

            ColnEntVar(7) = New Collection
            ColnEntVar(7).Add("", "INNERTEXT")
            ColnEntVar(7).Add("evRecStatus", "NAME")

            ColnEntVar(8) = New Collection
            ColnEntVar(8).Add("", "INNERTEXT")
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
            ' evGenUniqueID takes the session id, which is also what Page_Load keeps in
            ' Session("UNQID").
            ColnEntVar(17).Add(Session.SessionID, "INNERTEXT")
            ColnEntVar(17).Add("evGenUniqueID", "NAME")

            ColnEntVar(18) = New Collection
            ColnEntVar(18).Add("", "INNERTEXT")
            ColnEntVar(18).Add("evOMSplValue", "NAME")

            ColnEntVar(19) = New Collection
            ColnEntVar(19).Add("", "INNERTEXT")
            ColnEntVar(19).Add("evOMSessionValue", "NAME")

            ColnEntVar(20) = New Collection
            ColnEntVar(20).Add(Session("evCmpName"), "INNERTEXT")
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

    Private Sub ProcBtnUp()
        Try
            Dim Dsdata As New DataSet
            Dim Drrow As DataRow
            Dim StrLnkURl As String
            Dim StrLnkHref As String
            Dim StrLnkType As String
            Dim StrOpnStr As String
            Dim StrFocus As String

            ' The lookup key joins the screen id, the user id and the time of day. Only the first
            ' row of the first table is read.
            Dsdata = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            If Dsdata.Tables.Count > 0 Then
                Drrow = Dsdata.Tables(0).Rows(0)
                StrFocus = HdnPageQryStrVal.Value
                ' HdnPageQryStrVal is rewritten for a moment in the four-part form, so
                ' FnRetPageHdnVal can read the target menu's parts for the link. It is restored
                ' from StrFocus right after, so the current page keeps its own values.
                HdnPageQryStrVal.Value = Trim(FnChkDBNull(Drrow("MId"), "String")) + "|"
                HdnPageQryStrVal.Value += Trim(FnChkDBNull(Drrow("ScrId"), "String")) + "|"
                HdnPageQryStrVal.Value += Trim(FnChkDBNull(Drrow("MenuPath"), "String")) + "|"
                HdnPageQryStrVal.Value += Trim(FnChkDBNull(Drrow("AccessRights"), "String"))
                StrLnkURl = Trim(FnChkDBNull(Drrow("link"), "String"))
                StrLnkType = Trim(FnChkDBNull(Drrow("MnuType"), "String"))
                If StrLnkType = "M" Then
                    StrLnkHref = StrLnkURl
                Else
                    ' For a row with MId "7", ScrId "S2", MenuPath "A/B", AccessRights "RW", link
                    ' "/X.aspx" and a type other than "M", the result is
                    ' "/X.aspx?ACR=RW&MID=7&SCR=S2&MPT=A%2fB". Only the menu path is URL-encoded.
                    ' Type "M" uses the link unchanged.
                    StrLnkHref = StrLnkURl & "?ACR=" & FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 4) & "&MID=" & FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1) & "&SCR=" & FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2) & "&MPT=" & System.Web.HttpUtility.UrlEncode(FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 3))
                End If
                HdnPageQryStrVal.Value = StrFocus
                Drrow = Nothing
                StrOpnStr = "<SCRIPT language='javascript'>" + "FnLinkUp('" + StrLnkHref + "')" + "</SCRIPT>"
                ' Navigation happens in the browser through FnLinkUp when the page renders. The
                ' server request itself ends normally.
                RegisterStartupScript("UpMenu", StrOpnStr)
            End If

        Catch ex As Exception
            Throw
        End Try

    End Sub

    Private Sub ProcBtnClose()
        Try
            Dim Dsdata As New DataSet
            Dim Drrow As DataRow
            Dim StrLnkURl As String
            Dim StrLnkHref As String
            Dim StrLnkType As String
            Dim StrOpnStr As String
            Dim StrFocus As String

            ' Same steps as ProcBtnUp, but the menu row comes from FnGetTopMenuDetl and the script
            ' is registered under "CloseMenu".
            Dsdata = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            If Dsdata.Tables.Count > 0 Then
                Drrow = Dsdata.Tables(0).Rows(0)
                StrFocus = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = Trim(FnChkDBNull(Drrow("MId"), "String")) + "|"
                HdnPageQryStrVal.Value += Trim(FnChkDBNull(Drrow("ScrId"), "String")) + "|"
                HdnPageQryStrVal.Value += Trim(FnChkDBNull(Drrow("MenuPath"), "String")) + "|"
                HdnPageQryStrVal.Value += Trim(FnChkDBNull(Drrow("AccessRights"), "String"))
                StrLnkURl = Trim(FnChkDBNull(Drrow("link"), "String"))
                StrLnkType = Trim(FnChkDBNull(Drrow("MnuType"), "String"))
                If StrLnkType = "M" Then
                    StrLnkHref = StrLnkURl
                Else
                    StrLnkHref = StrLnkURl & "?ACR=" & FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 4) & "&MID=" & FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1) & "&SCR=" & FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2) & "&MPT=" & System.Web.HttpUtility.UrlEncode(FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 3))
                End If
                HdnPageQryStrVal.Value = StrFocus
                Drrow = Nothing
                StrOpnStr = "<SCRIPT language='javascript'>" + "FnLinkUp('" + StrLnkHref + "')" + "</SCRIPT>"
                RegisterStartupScript("CloseMenu", StrOpnStr)
            End If

        Catch ex As Exception
            Throw
        End Try

    End Sub

    Private Sub AsgnEntColintoStorage()
        Try
            Dim StrVar As String

            ' The Session key is the screen id plus "EntColl", so each screen keeps its own entity
            ' values under its own key.
            StrVar = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            '--- Since we the User in Session , passing the Whole collection on the Session will not be a good Idea.
            'Instead we will opt to Maintianing the User Collection in The memory itself.
            If Session(StrVar & "EntColl") Is Nothing Then
                Session.Add(StrVar & "EntColl", ColnEntVar)
            Else
                Session(StrVar & "EntColl") = ColnEntVar
            End If
        Catch
            Throw
        End Try
    End Sub

    Private Sub GetEntColFrmStorage()
        Try
            Dim StrVar As String
            StrVar = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            ' When no entity values are stored for this screen, a first load or a postback after
            ' btnHdnErrMsg cleared them, a fresh set is built instead.
            If Session(StrVar & "EntColl") Is Nothing Then
                procInitEntVar()
            Else
                ColnEntVar = Session(StrVar & "EntColl")
            End If
        Catch
            Throw
        End Try
    End Sub

End Class
End Namespace
