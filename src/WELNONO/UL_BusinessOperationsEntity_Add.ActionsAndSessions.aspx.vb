#Region "Imports"
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web
Imports TTSelector
Imports System.Data.SqlTypes
Imports TTDateWeb
Imports WELNONOFRW.FRW.TTErrorHandler


#End Region
Namespace WELNONO
Partial Public Class UL_BusinessOperationsEntity_Add
    Inherits System.Web.UI.Page

#Region "Page Events"

    ''' <summary>
    ''' Drops every page-level reference when the request ends. If that fails, the exception is
    ''' published, a message built with the current language is stored in Session("TTErrMsg"), and
    ''' the user is sent to the shared error page. The event handlers in this file handle errors the
    ''' same way.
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
            blnAllowOverride = Nothing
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
            IsChildPage = Nothing
            blnHasChildPage = Nothing
            StrOpenPageName = Nothing
            StrAddPageName = Nothing

        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number _
                        , Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Runs a configured UI routine for this text box. The routine's result decides between two
    ''' paths: show the returned message, or reload the page from the data set and pick up session
    ''' values from the entity collection.
    ''' </summary>
    Private Sub TXTSetlmntId_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TXTSetlmntId.TextChanged
        Try
            Dim retVal As Object
            Dim oMValue As String
            ' Adds the client-side fnOnProcessStart call as an attribute on every postback that
            ' reaches this handler, so the box keeps the attribute on each round trip.
            TXTSetlmntId.Attributes.Add("OnTextChanged", "fnOnProcessStart();")

            retVal = FnUIEventRtnFuncs("TXTSetlmntId", "TextChanged")
            ' The comparison is against the string "-1", as in the action procedures below. Any
            ' other value goes down the message path, using the text held in ToolTxt.
            If retVal <> "-1" Then

                ' Stores "True#" followed by the control name, so later code can tell that this
                ' message came from the TextChanged event of TXTSetlmntId and not from a toolbar
                ' action.
                Me.ViewState("IsFromEvent") = "True#" & "TXTSetlmntId"
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                FnGetOMTaskGroup(dsFlds)
            Else
                FnRetriveFromDs()
                FnAssgnSessValFrmOM()
                ' evOMSplValue is entity slot 18. It starts empty in procInitEntVar, so a script
                ' is registered only when something has filled that slot. The control name is used
                ' as the script key, so it is registered at most once per response.
                If FnRtnColValue("evOMSplValue") <> "" Then
                    oMValue = FnRtnColValue("evOMSplValue")
                    RegisterStartupScript("TXTSetlmntId", oMValue)
                End If
            End If
        Catch Ex As Exception
            ExceptionManager.Publish(Ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number _
                        , Err.Description, strlang, Ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region "User Defined Function"

#Region " Menu Area "

    ''' <summary>
    ''' Builds the entity variable array passed between this page and its helpers. Each slot is a
    ''' Collection with two keyed entries: "INNERTEXT" holds the value and "NAME" holds the variable
    ''' name.
    ''' </summary>
    Private Sub procInitEntVar()
        Try
            ' The bound 23 gives exactly 24 slots, 0 to 23. Adding a variable means raising this
            ' bound and filling the new slot, or the assignment throws IndexOutOfRangeException.
            ReDim ColnEntVar(23)
            ColnEntVar(0) = New Collection()
            ColnEntVar(0).Add(Session("evUsrId"), "INNERTEXT")
            ColnEntVar(0).Add("evUsrId", "NAME")

            ColnEntVar(1) = New Collection()
            ColnEntVar(1).Add(Session("evJobRole"), "INNERTEXT")
            ColnEntVar(1).Add("evJobRole", "NAME")


            ColnEntVar(2) = New Collection()
            ColnEntVar(2).Add(Session("evLogDt"), "INNERTEXT")
            ColnEntVar(2).Add("evLogDt", "NAME")

            ColnEntVar(3) = New Collection()
            ColnEntVar(3).Add(Session("evLogTime"), "INNERTEXT")
            ColnEntVar(3).Add("evLogTime", "NAME")

            ColnEntVar(4) = New Collection()
            ' Slots 4, 5 and 14 come from fields 1, 2 and 4 of the pipe-separated HdnPageQryStrVal
            ' value (menu id, screen id, access rights). This is the same order ProcBtnUp writes
            ' them in, so that field must already hold the current page's value.
            ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), "INNERTEXT")
            ColnEntVar(4).Add("evMnuId", "NAME")

            ColnEntVar(5) = New Collection()
            ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), "INNERTEXT")
            ColnEntVar(5).Add("evScrId", "NAME")

            ColnEntVar(6) = New Collection()
            ' evOprtnTag starts as the fixed value "Z". evRecStatus, evTaskName and the other
            ' empty slots are filled later by other code.
            ColnEntVar(6).Add("Z", "INNERTEXT")
            ColnEntVar(6).Add("evOprtnTag", "NAME")

            ColnEntVar(7) = New Collection()
            ColnEntVar(7).Add("", "INNERTEXT")
            ColnEntVar(7).Add("evRecStatus", "NAME")

            ColnEntVar(8) = New Collection()
            ColnEntVar(8).Add("", "INNERTEXT")
            ColnEntVar(8).Add("evTaskName", "NAME")

            ColnEntVar(9) = New Collection()
            ColnEntVar(9).Add(Session("evBrId"), "INNERTEXT")
            ColnEntVar(9).Add("evBrId", "NAME")

            ColnEntVar(10) = New Collection()
            ColnEntVar(10).Add(Session("evBrName"), "INNERTEXT")
            ColnEntVar(10).Add("evBrName", "NAME")

            ColnEntVar(11) = New Collection()
            ColnEntVar(11).Add(Session("evBusnsDt"), "INNERTEXT")
            ColnEntVar(11).Add("evBusnsDt", "NAME")

            ColnEntVar(12) = New Collection()
            ColnEntVar(12).Add(Session("evBrCyId"), "INNERTEXT")
            ColnEntVar(12).Add("evBrCyId", "NAME")

            ColnEntVar(13) = New Collection()
            ColnEntVar(13).Add(Session("evBrDefLangId"), "INNERTEXT")
            ColnEntVar(13).Add("evBrDefLangId", "NAME")

            ColnEntVar(14) = New Collection()
            ColnEntVar(14).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 4), "INNERTEXT")
            ColnEntVar(14).Add("evAccessRights", "NAME")

            ColnEntVar(15) = New Collection()
            ColnEntVar(15).Add(Session("evDateTime"), "INNERTEXT")
            ColnEntVar(15).Add("evDateTime", "NAME")

            ColnEntVar(16) = New Collection()
            ColnEntVar(16).Add(Session("evUsrBrwLang"), "INNERTEXT")
            ColnEntVar(16).Add("evUsrBrwLang", "NAME")

            ColnEntVar(17) = New Collection()
            ' The session ID serves as evGenUniqueID, so the value stays the same for every
            ' request in one browser session.
            ColnEntVar(17).Add(Session.SessionID, "INNERTEXT")
            ColnEntVar(17).Add("evGenUniqueID", "NAME")

            ColnEntVar(18) = New Collection()
            ColnEntVar(18).Add("", "INNERTEXT")
            ColnEntVar(18).Add("evOMSplValue", "NAME")

            ColnEntVar(19) = New Collection()
            ColnEntVar(19).Add("", "INNERTEXT")
            ColnEntVar(19).Add("evOMSessionValue", "NAME")

            ColnEntVar(20) = New Collection()
            ColnEntVar(20).Add(Session("evCmpName"), "INNERTEXT")
            ColnEntVar(20).Add("evCmpName", "NAME")

            'To Store RecStatus,Modified by and Modified Date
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
            ' Rethrows with the original stack, so the calling event handler's catch publishes the
            ' error and redirects.
            Throw
        End Try
    End Sub


    ''For Getting UP and Top Menu Link Detls
    Private Sub ProcBtnUp()
        Try
            Dim ds As New DataSet
            ' The first argument joins screen id, user id and the current time of day, so it
            ' differs on each call. The menu id, user and job role select the menu entry above
            ' this screen.
            ds = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            If ds.Tables.Count > 0 Then
                Dim drMnu As DataRow
                Dim RegStrScript As String

                Dim ContUrl As String
                Dim accRights As String
                Dim urlType As String
                ' Only the table count is checked. The first row of the first table is read as the
                ' target menu entry.
                drMnu = ds.Tables(0).Rows(0)

                'Assigning Up Menu Detls to HdnPageQryStrVal
                Dim StrOldPageId As String = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = FnChkDBNull(drMnu("MId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drMnu("ScrId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drMnu("MenuPath"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drMnu("AccessRights"), "String").Trim

                accRights = FnChkDBNull(drMnu("link"), "String").Trim
                urlType = FnChkDBNull(drMnu("MnuType"), "String").Trim

                ' A menu type of "M" uses the link as it is. Any other type gets the query string.
                ' For example, MId "M1", ScrId "S2", MenuPath "A > B" and AccessRights "RW" give
                ' link?ACR=RW&MID=M1&SCR=S2&MPT=A+%3e+B. Only MPT is URL-encoded.
                If urlType = "M" Then
                    ContUrl = accRights
                Else
                    ContUrl = accRights + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "&MPT=" + System.Web.HttpUtility.UrlEncode(FnRetPageHdnVal(HdnPageQryStrVal.Value, 3))
                End If
                HdnPageQryStrVal.Value = StrOldPageId
                drMnu = Nothing
                ' The URL is placed inside single quotes in a client call to FnLinkUp, which runs
                ' when the page loads.
                RegStrScript = "<SCRIPT language='javascript'>FnLinkUp('" + ContUrl + "')</SCRIPT>"
                RegisterStartupScript("UpMenu", RegStrScript)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    'FnBtnTop
    Private Sub ProcBtnClose()
        ' Works the same way as ProcBtnUp, but fetches the top menu entry through
        ' FnGetTopMenuDetl. It registers under the key "CloseMenu", so its script is kept apart
        ' from the "UpMenu" one.
        Try
            Dim ds As New DataSet
            ds = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            If ds.Tables.Count > 0 Then
                Dim drMnu As DataRow
                Dim RegStrScript As String
                Dim accRights As String
                Dim urlType As String

                Dim ContUrl As String
                drMnu = ds.Tables(0).Rows(0)

                'Assigning Top Menu Detls to HdnPageQryStrVal
                Dim StrOldPageId As String = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = FnChkDBNull(drMnu("MId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drMnu("ScrId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drMnu("MenuPath"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drMnu("AccessRights"), "String").Trim
                accRights = FnChkDBNull(drMnu("link"), "String").Trim
                urlType = FnChkDBNull(drMnu("MnuType"), "String").Trim
                If urlType = "M" Then
                    ContUrl = accRights
                Else
                    ContUrl = accRights + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "&MPT=" + System.Web.HttpUtility.UrlEncode(FnRetPageHdnVal(HdnPageQryStrVal.Value, 3))
                End If

                ' Restores the page's own hidden value after it was borrowed to build the target
                ' URL.
                HdnPageQryStrVal.Value = StrOldPageId
                drMnu = Nothing
                RegStrScript = "<SCRIPT language='javascript'>FnLinkUp('" + ContUrl + "')</SCRIPT>"
                RegisterStartupScript("CloseMenu", RegStrScript)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Saves the entity collection in session under the screen id plus "EntColl". For example,
    ''' screen "S2" uses key "S2EntColl", so each screen keeps its own copy across postbacks.
    ''' </summary>
    Private Sub AsgnEntColintoStorage()

        Dim StrPageName As String

        Try
            StrPageName = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(StrPageName + "EntColl") Is Nothing Then
                Session.Add(StrPageName + "EntColl", ColnEntVar)
            Else
                Session(StrPageName + "EntColl") = ColnEntVar
            End If

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the entity collection saved by AsgnEntColintoStorage. When nothing is stored for
    ''' this screen, it builds a fresh one, so ColnEntVar is set on both paths.
    ''' </summary>
    Private Sub GetEntColFrmStorage()
        Dim StrPageName As String
        Try
            StrPageName = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not Session(StrPageName + "EntColl") Is Nothing Then
                ' The cast throws InvalidCastException if the stored object under this key is not
                ' a Collection array.
                ColnEntVar = CType(Session(StrPageName + "EntColl"), Collection())
            Else
                procInitEntVar()
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Saves the field data set dsFlds in session under the screen id plus "Dsflds", using the same
    ''' per-screen keying as the entity collection.
    ''' </summary>
    Private Sub AsgnDsfldsintoSession()
        Dim StrPageName As String
        Try
            StrPageName = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(StrPageName + "Dsflds") Is Nothing Then
                Session.Add(StrPageName + "Dsflds", dsFlds)
            Else
                Session(StrPageName + "Dsflds") = dsFlds
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Unlike GetEntColFrmStorage, this has no fallback: dsFlds keeps whatever it held before when
    ''' nothing is stored for this screen.
    ''' </summary>
    Private Sub GetDsfldsFrmSession()
        Dim StrPageName As String
        Try
            StrPageName = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not Session(StrPageName + "Dsflds") Is Nothing Then
                dsFlds = CType(Session(StrPageName + "Dsflds"), DataSet)
            End If
        Catch
            Throw
        End Try
    End Sub

    Private Sub ProcRefreshSessions()
        Try
            ' The browser language takes precedence, and the branch default language is used only
            ' when the session has none. strlang is also passed to the error message builder in
            ' the handlers.
            If Not IsNothing(Session("evUsrBrwLang")) Then
                strlang = Session("evUsrBrwLang")
            Else
                strlang = Session("evBrDefLangId")
            End If

            ' Shows the business date kept in session next to the server's current date. The two
            ' can differ.
            tdBusDt.InnerText = Session("evBusnsDt")
            sbDatePnl.InnerText = Now.Date

            FnRecModifyStatus(False)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Fills the header from hidden field positions 1 to 3 and from session values. The bank label
    ''' joins the bank name and branch name with "-".
    ''' </summary>
    Private Sub ProcAsgnEntValues()
        Try
            HdnMenuID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            HdnScreenID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            tdMenuPath.InnerText = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            tdBankName.InnerText = Session("evBnkName") & "-" & Session("evBrName")
            LBLCmpName.Text = Session("evCmpName")
            tdPrdDesc.InnerText = Session("evPrdDesc")
            sbUsrPnl.InnerText = Session("evUsrId") & "[" & Session("evJobRole") & "]"
        Catch
            Throw
        End Try
    End Sub

#End Region
#Region "Screen Action Area"

    ''' <summary>
    ''' Saves the record. The result "-1" takes the completion path: reload from the data set, flag
    ''' key and non-key fields to be cleared, and set HdnErrMsgTxt to "-1". Any other result is
    ''' shown as a message.
    ''' </summary>
    Private Sub ProcDraftAction()
        Try
            Dim RtnVal As Object

            RtnVal = FnSaveValues()
            If RtnVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True

                HdnErrMsgTxt.Value = "-1"
                'To clear the session variables
                FnShowMsgPage("N", True)
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Loads history values. On "-1" the fields are kept, not cleared. Non-key fields are shown
    ''' with first argument False and second argument True, and the buttons are enabled.
    ''' </summary>
    Private Sub ProcGetHistoryAction()
        Try
            Dim RtnVal As Object

            RtnVal = FnGetHistoryValues()

            If RtnVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False

                FnShowNonKeyFlds(False, True)
                FnEnableBtnCtls(True)
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Same flow as ProcGetHistoryAction, but loads draft values. It is the only loader that passes
    ''' True as the first argument to FnShowNonKeyFlds.
    ''' </summary>
    Private Sub ProcGetDraftAction()
        Try
            Dim RtnVal As Object

            RtnVal = FnGetDraftValues()

            If RtnVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False

                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Loads an unauthorised record. Compared with the history and draft loaders, it also disables
    ''' the key and sub-key controls and passes False for both FnShowNonKeyFlds arguments.
    ''' </summary>
    Private Sub ProcGetUnauthorised()
        Try
            Dim RtnVal As Object

            RtnVal = FnGetUnauthorised()

            If RtnVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False

                FnShowNonKeyFlds(False, False)
                FnEnableKeyCtls(False)
                FnEnableSubKeyCtls(False)

                FnEnableBtnCtls(True)

            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as ProcDraftAction. Only the toolbar action that leads here differs, because each
    ''' one calls FnSaveValues.
    ''' </summary>
    Private Sub ProcApprovalAction()
        Try
            Dim RtnVal As Object

            RtnVal = FnSaveValues()
            If RtnVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                'To clear the session variables
                FnShowMsgPage("N", True)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as ProcDraftAction, driven through FnSaveValues and closing with message code
    ''' "N".
    ''' </summary>
    Private Sub ProcRejectAction()
        Try
            Dim RtnVal As Object

            RtnVal = FnSaveValues()
            If RtnVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                'To clear the session variables
                FnShowMsgPage("N", True)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as ProcDraftAction, driven through FnSaveValues and closing with message code
    ''' "N".
    ''' </summary>
    Private Sub ProcConfirmAction()
        Try
            Dim RtnVal As Object

            RtnVal = FnSaveValues()

            If RtnVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                'To clear the session variables
                FnShowMsgPage("N", True)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Runs FnExecuteValues instead of FnSaveValues. On "-1" it skips the reload and the
    ''' field-clear flags, and ends with message code "E" instead of "N".
    ''' </summary>
    Private Sub ProcExecuteAction()
        Try
            Dim RtnVal As Object

            RtnVal = FnExecuteValues()


            If RtnVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)

            Else
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("E", True)
                'To clear the session variables
            End If
        Catch
            Throw
        End Try
    End Sub


#End Region
#End Region


End Class
End Namespace
