#Region "Imports"

Imports System
Imports System.Data
Imports System.Data.SqlClient

Imports WELNONOFRW.FRW
Imports WELNONO.SAM
Imports WELNONO.DAL_WELNONO
Imports WELNONO.OM

#End Region

Namespace WELNONO
Partial Public Class UL_UserLeaveBlock_Add
    Inherits System.Web.UI.Page

#Region "<<<<< Class Variable Declarations >>>>>"


#End Region

#Region "<<<<< Controls >>>>>"

#End Region

#Region "<<<<< Page Level Procedures >>>>>"

#Region "Destroy Global Variables "

    ''' <summary>
    ''' Clears the page's class-level fields to Nothing when the page unloads, so each request
    ''' starts from fresh values. If clearing throws, the exception is published, a message is built
    ''' for the error page and stored in Session("TTErrMsg"), and the browser is sent to the shared
    ''' error page.
    ''' </summary>
    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload

        Try

            '-- Class member variables destroyed on page closing.
            ActionTag = Nothing
            objErr = Nothing
            objTdll = Nothing
            objUIFunctions = Nothing '/* WELNONOFRW.FRW.UIFunctions 
            StrSeperator = Nothing
            strlang = Nothing '/* Language code 0 English 1 Arabic
            dsXML = Nothing '/* Dataset to access xml file
            StrErrMsg = Nothing '/*String varible to hold the error message 
            blnAllowOverride = Nothing '/*Boolean varible to update Allow override value 
            StrRtnErrMsg = Nothing
            StrXmlCaption = Nothing '/*String variable to hold the Captions from XML
            StrDetXmlSchema = Nothing
            dsFlds = Nothing '/*Declaration of Dataset used to Maintain entity values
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
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            ' strlang is one of the fields cleared above. If the failure happens after that
            ' assignment, the message is built with strlang already Nothing.
            Session("TTErrMsg") = TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            ' The one-argument Redirect ends the response after sending the redirect. No later
            ' code in this handler runs.
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

#End Region

#Region "Procedure to initialise the collection variable "

    ''' <summary>
    ''' Builds the default entitlement array used when the session holds no stored copy for this
    ''' screen. Each slot is a Collection with two keyed items: "INNERTEXT" holds the value and
    ''' "NAME" holds the entity name. Values come from session keys, hidden-field positions 1, 2 and
    ''' 4, or fixed defaults.
    ''' </summary>
    Private Sub procInitEntVar()

        Try
            ' ReDim without Preserve discards any earlier contents. Upper bound 23 gives 24 slots,
            ' indexed 0 to 23.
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
            ' Hidden-field positions 1, 2 and 4 become the menu id, the screen id and the access
            ' rights. Position 3, the menu path, is not stored in this array.
            ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), "INNERTEXT")
            ColnEntVar(4).Add("evMnuId", "NAME")

            ColnEntVar(5) = New Collection
            ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), "INNERTEXT")
            ColnEntVar(5).Add("evScrId", "NAME")

            ColnEntVar(6) = New Collection
            ' A newly built array always starts with operation tag "Z". The record status and the
            ' modified-by fields start empty.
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
            ' The ASP.NET session id is used as the unique id. It stays the same for every screen
            ' in one browser session.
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

        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region "Procedure for Button_Click of Up Arrow (20041122) "

    ''' <summary>
    ''' Finds the menu entry one level up and sends the browser there through the client function
    ''' FnLinkUp. The hidden field is overwritten only briefly: FnRetPageHdnVal reads the parent's
    ''' values from it while the link is built, and then the page's own value is put back.
    ''' </summary>
    Private Sub ProcBtnUp()

        Dim dsTmp As New DataSet
        Dim rdrData As DataRow
        Dim strLink, strTmpLink, strMnuType, strSaveStr, strTmp As String

        Try

            ' The first argument joins the screen id, the user id and the current time of day.
            ' With "+" on strings this is plain concatenation, so the value differs on each call.
            dsTmp = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, _
                                             FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            ' Only the table count is checked. If the first table has no rows, Rows(0) throws, and
            ' the exception goes to the caller.
            If dsTmp.Tables.Count > 0 Then
                rdrData = dsTmp.Tables(0).Rows(0)

                ' Saves the page's own hidden value so it can be restored once the link has been
                ' built.
                strTmp = HdnPageQryStrVal.Value
                ' Rebuilds the value in the same pipe-separated order that FnRetPageHdnVal reads
                ' by position. For example, "M1|S2|Home>Leave|RW" gives "S2" at position 2 and
                ' "RW" at position 4.
                HdnPageQryStrVal.Value = FnChkDBNull(rdrData.Item("MId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(rdrData.Item("ScrId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(rdrData.Item("MenuPath"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(rdrData.Item("AccessRights"), "String").Trim

                strLink = FnChkDBNull(rdrData.Item("link"), "String").Trim
                strMnuType = FnChkDBNull(rdrData.Item("MnuType"), "String").Trim

                ' For menu type "M" the link is used as it stands. Every other type gets the ACR,
                ' MID, SCR and MPT query string built from the parent's positions 4, 1, 2 and 3,
                ' with only the menu path URL-encoded.
                If strMnuType = "M" Then
                    strTmpLink = strLink
                Else
                    strTmpLink = strLink + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&MID=" + _
                                FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + _
                                "&MPT=" + System.Web.HttpUtility.UrlEncode(FnRetPageHdnVal(HdnPageQryStrVal.Value, 3))
                End If
                ' Restores the value before anything else reads it. AsgnEntColintoStorage and the
                ' other session methods key on position 2, so without this step they would write
                ' under the parent's screen id.
                HdnPageQryStrVal.Value = strTmp
                rdrData = Nothing

                ' The link is placed inside a single-quoted JavaScript string. The script runs
                ' when the returned page loads in the browser.
                strSaveStr = "<SCRIPT language='javascript'>FnLinkUp('" + strTmpLink + "')</SCRIPT>"
                ' Page.RegisterStartupScript ignores a second registration with the same key, so
                ' only the first "UpMenu" script in a request is emitted.
                RegisterStartupScript("UpMenu", strSaveStr)
            End If

        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

#Region "Procedure for Button_Click of Close (20041122) "

    ''' <summary>
    ''' Works the same way as ProcBtnUp, but asks FnGetTopMenuDetl for the entry to go to. The
    ''' script is registered under "CloseMenu". It still calls the client function FnLinkUp.
    ''' </summary>
    Private Sub ProcBtnClose()

        Dim dsTmp As New DataSet
        Dim rdrData As DataRow
        Dim strLink, strTmpLink, strMnuType, strSaveStr, strTmp As String

        Try

            dsTmp = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, _
                                              FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            If dsTmp.Tables.Count > 0 Then
                rdrData = dsTmp.Tables(0).Rows(0)

                strTmp = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = FnChkDBNull(rdrData.Item("MId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(rdrData.Item("ScrId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(rdrData.Item("MenuPath"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(rdrData.Item("AccessRights"), "String").Trim

                strLink = FnChkDBNull(rdrData.Item("link"), "String").Trim
                strMnuType = FnChkDBNull(rdrData.Item("MnuType"), "String").Trim

                If strMnuType = "M" Then
                    strTmpLink = strLink
                Else
                    strTmpLink = strLink + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&MID=" + _
                                FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + _
                                "&MPT=" + System.Web.HttpUtility.UrlEncode(FnRetPageHdnVal(HdnPageQryStrVal.Value, 3))
                End If
                HdnPageQryStrVal.Value = strTmp
                rdrData = Nothing

                strSaveStr = "<SCRIPT language='javascript'>FnLinkUp('" + strTmpLink + "')</SCRIPT>"
                RegisterStartupScript("CloseMenu", strSaveStr)
            End If

        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

#Region "Procedure to Assign Entitlement Values in to Storage (20041109) "

    ''' <summary>
    ''' Stores the entitlement array in the session under the screen id plus "EntColl". Either
    ''' branch leaves the key holding the current ColnEntVar, so screens with different ids keep
    ''' separate arrays.
    ''' </summary>
    Private Sub AsgnEntColintoStorage()
        Dim strScrId As String
        Try

            strScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

            If Session(strScrId + "EntColl") Is Nothing Then
                Session.Add(strScrId + "EntColl", ColnEntVar)
            Else
                Session(strScrId + "EntColl") = ColnEntVar
            End If

        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region "Procedure to Get Entitlement Values from Storage (20041109) "

    ''' <summary>
    ''' Reads the array stored by AsgnEntColintoStorage for this screen id. If none is stored, it
    ''' rebuilds the defaults through procInitEntVar, which resets the operation tag to "Z".
    ''' Anything under that key that is not a Collection array makes CType throw
    ''' InvalidCastException.
    ''' </summary>
    Private Sub GetEntColFrmStorage()
        Dim strScrId As String
        Try

            strScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

            If Not (Session(strScrId + "EntColl") Is Nothing) Then
                ColnEntVar = CType(Session(strScrId + "EntColl"), Collection())
            Else
                procInitEntVar()
            End If

        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region "Procedure to Assign Dataset in to Session (20050420) "

    ''' <summary>
    ''' Stores dsFlds under the screen id plus "Dsflds". GetDsfldsFrmSession reads it back on a
    ''' later request.
    ''' </summary>
    Private Sub AsgnDsfldsintoSession()
        Dim strScrId As String
        Try
            'Parameter based Dataset To be stored in Session and refreshed when Page is saved.

            strScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

            If Session(strScrId + "Dsflds") Is Nothing Then
                Session.Add(strScrId + "Dsflds", dsFlds)
            Else
                Session(strScrId + "Dsflds") = dsFlds
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

#Region "Procedure to Get Dataset Values from Session (20050420) "

    ''' <summary>
    ''' Unlike GetEntColFrmStorage, this method has no fallback. When the key is missing, dsFlds
    ''' keeps whatever it already held.
    ''' </summary>
    Private Sub GetDsfldsFrmSession()
        Dim strScrId As String
        Try
            'Parameter based Dataset To be stored in Session and refreshed when Page is saved.
            strScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

            If Not (Session(strScrId + "Dsflds") Is Nothing) Then
                dsFlds = CType(Session(strScrId + "Dsflds"), DataSet)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

#Region "Procedure to Refresh Session Variables (20061120) "

    ''' <summary>
    ''' Picks the language code, refreshes the business-date and date panels, and then calls
    ''' FnRecModifyStatus(False). The language chosen here is the one the error handlers pass to
    ''' GetErrMsg.
    ''' </summary>
    Private Sub ProcRefreshSessions()

        Try
            ' IsNothing tests only for Nothing. An empty browser language still counts as set and
            ' is used instead of the branch default.
            If Not IsNothing(Session("evUsrBrwLang")) Then
                strlang = Session("evUsrBrwLang")
            Else
                strlang = Session("evBrDefLangId")
            End If
            tdBusDt.InnerText = Session("evBusnsDt")
            ' Now.Date is the server's date. Assigning it to InnerText converts it to text with
            ' the current culture's format.
            sbDatePnl.InnerText = Now.Date
            FnRecModifyStatus(False)

        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region "Procedure to Assign Entitlement Values like Bankname, Branch Name, User details etc (20061120) "

    ''' <summary>
    ''' Copies hidden-field positions 1 and 2 into their own hidden fields and shows position 3 as
    ''' the menu path. The bank, branch, company, product and user panels are filled from session
    ''' values.
    ''' </summary>
    Private Sub ProcAsgnEntValues()

        Try

            HdnMenuID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            HdnScreenID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

            tdMenuPath.InnerText = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            tdBankName.InnerText = Session("evBnkName") & "-" & Session("evBrName")

            LBLCmpName.Text = Session("evCmpName")
            tdPrdDesc.InnerText = Session("evPrdDesc")

            ' ASP.NET session keys are case-insensitive, so "evBrID" reads the same entry as
            ' "evBrId" used elsewhere.
            HDNOprBrID.Value = Session("evBrID")

            sbUsrPnl.InnerText = Session("evUsrId") & "[" & Session("evJobRole") & "]"
        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

#End Region

#Region "<<<<< Screen Level Procedures >>>>>"

#Region "procedure to Save Draft "

    ''' <summary>
    ''' Saves the entered values as a draft. FnSaveValues signals success with "-1". On success the
    ''' values are reloaded from the dataset, both clear flags are set, and success message "N" is
    ''' shown. Any other result shows the text in ToolTxt instead.
    ''' </summary>
    Private Sub ProcDraftAction()
        '-- [30-SEP-2009] - [To Save Draft and refresh the inputs]
        Dim objResult As Object

        Try
            objResult = FnSaveValues()
            ' The result is an Object, so the comparison is late-bound. Any value other than "-1"
            ' takes the error branch.
            If objResult = "-1" Then

                FnRetriveFromDs()
                '-- Sets the policy to blank on drafting since its still work going on data entry

                ViewState("ClrKeyFlds") = True
                ' Both flags are kept in ViewState, so they are still available on the next
                ' postback of this page.
                ViewState("ClrNonKeyFlds") = True

                HdnErrMsgTxt.Value = "-1"     '-- "Draft saved successfully" message
                FnShowMsgPage("N", True)

            Else
                '-- error while drafting
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region
#Region "procedure to Cancel data based on Draft button click"

    ''' <summary>
    ''' Loads history values and keeps all fields filled, since both clear flags are False. It then
    ''' calls FnShowNonKeyFlds and enables the button controls. On failure it shows the ToolTxt
    ''' message.
    ''' </summary>
    Private Sub ProcGetHistoryAction()
        '-- Cancel the data related to draft button clicks to get history
        Dim objResult As Object

        Try
            objResult = FnGetHistoryValues()
            If objResult = "-1" Then

                FnRetriveFromDs()

                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False

                ' The first argument is False here but True in ProcGetDraftAction. Otherwise the
                ' two loads follow the same steps.
                FnShowNonKeyFlds(False, True)
                FnEnableBtnCtls(True)

            Else
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

#Region "Procedure to get the Draft records"

    ''' <summary>
    ''' Loads the saved draft through FnGetDraftValues. On "-1" it reloads the fields, keeps them
    ''' filled and enables the buttons.
    ''' </summary>
    Private Sub ProcGetDraftAction()
        Dim objResult As Object

        Try
            objResult = FnGetDraftValues()
            If objResult = "-1" Then

                FnRetriveFromDs()

                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False

                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)

            Else
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

#Region "Procedure to retrieve the unauthorised record"

    ''' <summary>
    ''' Loads an unauthorised record with both FnShowNonKeyFlds arguments False. It also disables
    ''' the key and sub-key controls, which the history and draft loads leave as they were.
    ''' </summary>
    Private Sub ProcGetUnauthorised()
        Dim objResult As Object

        Try
            objResult = FnGetUnauthorised()
            If objResult = "-1" Then

                FnRetriveFromDs()

                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False

                FnShowNonKeyFlds(False, False)

                FnEnableKeyCtls(False)
                FnEnableSubKeyCtls(False)
                FnEnableBtnCtls(True)

            Else
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

#Region "procedure to Approve an Unauthorised Record "

    ''' <summary>
    ''' Approval, rejection and confirmation all call FnSaveValues. They handle the result in the
    ''' same way: reload, set both clear flags, show message "N" on "-1", or show ToolTxt on any
    ''' other result.
    ''' </summary>
    Private Sub ProcApprovalAction()
        Dim objResult As Object

        Try
            objResult = FnSaveValues()
            If objResult = "-1" Then
                FnRetriveFromDs()
                '-- Sets the policy to blank on approval

                ViewState("ClrKeyFlds") = True

                ViewState("ClrNonKeyFlds") = True

                '-- Records Saved Successfully
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("N", True)

            Else
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

#Region "Procedure to Reject an UnAuthorised record "

    Private Sub ProcRejectAction()
        Dim objResult As Object

        Try
            objResult = FnSaveValues()
            If objResult = "-1" Then

                FnRetriveFromDs()
                '-- Sets the policy to blank on rejection

                ViewState("ClrKeyFlds") = True

                ViewState("ClrNonKeyFlds") = True

                '-- Records Saved Successfully
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("N", True)

            Else
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

#Region "Procedure to Confirm a Record "

    Private Sub ProcConfirmAction()
        Dim objResult As Object

        Try
            objResult = FnSaveValues()
            If objResult = "-1" Then

                FnRetriveFromDs()

                ViewState("ClrKeyFlds") = True

                ViewState("ClrNonKeyFlds") = True

                '-- Records Saved Successfully
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("N", True)

            Else
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

#Region "procedure to Save on Execute action records "

    ''' <summary>
    ''' Execute reloads nothing and sets neither clear flag. On success it shows message "E" rather
    ''' than "N".
    ''' </summary>
    Private Sub ProcExecuteAction()
        Dim objResult As Object

        Try
            objResult = FnExecuteValues()
            If objResult = "-1" Then
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("E", True)
            Else
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

#Region "Procedure to delete record "

    ''' <summary>
    ''' Delete reloads from the dataset on success but leaves both clear flags untouched. They keep
    ''' whatever value an earlier action stored in ViewState.
    ''' </summary>
    Private Sub ProcDeleteAction()
        Dim objResult As Object

        Try
            objResult = FnDeleteValues()
            If objResult = "-1" Then

                FnRetriveFromDs()

                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("N", True)

            Else
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

#End Region

End Class
End Namespace
