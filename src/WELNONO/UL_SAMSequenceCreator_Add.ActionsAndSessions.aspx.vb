Imports DAL_SysAdmin
Imports System.Web.UI
Imports System
Imports System.Web.UI.WebControls
Imports System.Convert
Imports OM_SysAdmin
Imports TTSelector
Imports System.text.RegularExpressions

Namespace WELNONO
    Partial Public Class UL_SAMSequenceCreator_Add
        Inherits System.Web.UI.Page


#Region "Local Variable(s) and Control(s)"

#End Region

#Region "Procedure : procInitEntVar"
        Private Sub procInitEntVar()
            Try


                ' ReDim with upper bound 23 gives 24 slots, indices 0 through 23, and discards
                ' anything the array held before. A new entry needs both a higher bound here and a
                ' new index below.
                ReDim ColnEntVar(23)
                ColnEntVar(0) = New Collection
                ' Collection.Add takes the item first and the key second, so each entry holds its
                ' value under the key "INNERTEXT" and its name under the key "NAME". A second Add
                ' with the same key in one collection would raise an error.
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
                ' Indices 4, 5 and 14 take fields 1, 2 and 4 of the pipe-separated hidden value.
                ' ProcBtnUp fills those same positions with the menu id, screen id and access
                ' rights.
                ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), "INNERTEXT")
                ColnEntVar(4).Add("evMnuId", "NAME")

                ColnEntVar(5) = New Collection
                ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), "INNERTEXT")
                ColnEntVar(5).Add("evScrId", "NAME")

                ColnEntVar(6) = New Collection
                ' Entry 6 starts as the fixed text "Z". Entries 7, 8, 18, 19 and 21 to 23 start as
                ' empty strings, so only their names are set at this point.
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
                ' Session.SessionID is the ASP.NET identifier of the current browser session, so
                ' this value stays the same across postbacks in one session.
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
                ' A bare Throw rethrows the caught exception with its original stack trace. Every
                ' procedure below uses the same pattern, so errors reach the caller unchanged.
                Throw
            End Try
        End Sub
#End Region
#Region "Procedure : ProcBtnUp"

        ''' <summary>
        ''' Looks up a menu row through FnGetUpMenuDetl and builds a target address from it.
        ''' Navigation happens in the browser, through a startup script that calls the client
        ''' function FnLinkUp.
        ''' </summary>
        Private Sub ProcBtnUp()

            Dim ds As DataSet
            Dim strtempLink As String
            Dim strLnk As String
            Dim strMnuType As String
            Dim strLocation As String
            Dim strTemp As String
            Dim tmpsplit() As String
            Dim StrTmp As String

            Try

                ds = New DataSet
                ' The first argument joins the screen id, the user id and the current time of day.
                ' For example, "S01", "U1" and "10:15:30.1234567" give "S01U110:15:30.1234567",
                ' which differs on every call. The menu id, user id and job role follow.
                ds = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))

                ' Only the table count is tested here; the first row of the first table is then
                ' read directly.
                If ds.Tables.Count > 0 Then

                    With ds.Tables(0).Rows(0)
                        ' FnRetPageHdnVal reads from the hidden control itself. The current value
                        ' is therefore saved, replaced with the fetched row's four fields in the
                        ' same pipe layout, read back, and restored afterwards.
                        StrTmp = HdnPageQryStrVal.Value
                        HdnPageQryStrVal.Value = FnChkDBNull(.Item("MId"), "String").Trim() + "|"
                        HdnPageQryStrVal.Value += FnChkDBNull(.Item("ScrId"), "String").Trim() + "|"
                        HdnPageQryStrVal.Value += FnChkDBNull(.Item("MenuPath"), "String").Trim() + "|"
                        HdnPageQryStrVal.Value += FnChkDBNull(.Item("AccessRights"), "String").Trim()

                        strtempLink = FnChkDBNull(.Item("link"), "String").Trim()
                        strMnuType = FnChkDBNull(.Item("MnuType"), "String").Trim()

                        ' A menu type of "M" uses the link unchanged. Any other type gets a query
                        ' string built from fields 4, 1, 2 and 3. For example, link "P.aspx",
                        ' rights "RW", menu "10", screen "S01" and path "A B" give
                        ' "P.aspx?ACR=RW&MID=10&SCR=S01&MPT=A+B". Only the path is URL-encoded.
                        If strMnuType = "M" Then
                            strLocation = strtempLink
                        Else
                            strLocation = strtempLink + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "&MPT=" + System.Web.HttpUtility.UrlEncode(FnRetPageHdnVal(HdnPageQryStrVal.Value, 3))
                        End If

                        ' Restoring the saved value keeps the rest of the request working with
                        ' this page's own menu and screen fields instead of the fetched ones.
                        HdnPageQryStrVal.Value = StrTmp
                    End With

                    ' The address is placed inside a single-quoted JavaScript string in the
                    ' emitted script block.
                    strTemp = "<SCRIPT language='javascript'>FnLinkUp('" & strLocation & "')</SCRIPT>"
                    ' Startup scripts are registered by key, and a second registration with the
                    ' same key in one request is ignored.
                    RegisterStartupScript("UpMenu", strTemp)

                End If

            Catch ex As Exception
                Throw
            End Try
        End Sub

#End Region

#Region "Procedure : ProcBtnClose"
        ''' <summary>
        ''' Follows the same steps as ProcBtnUp. The differences are that the row comes from
        ''' FnGetTopMenuDetl and the script key is "CloseMenu"; the emitted script still calls
        ''' FnLinkUp.
        ''' </summary>
        Private Sub ProcBtnClose()
            Dim ds As DataSet
            Dim strtempLink As String
            Dim strLnk As String
            Dim strMnuType As String
            Dim strLocation As String
            Dim strTemp As String
            Dim tmpsplit() As String
            Dim StrTmp As String

            Try

                ds = New DataSet
                ' The first argument is built the same way as in ProcBtnUp: screen id, user id and
                ' time of day joined into one string.
                ds = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))

                If ds.Tables.Count > 0 Then

                    With ds.Tables(0).Rows(0)
                        StrTmp = HdnPageQryStrVal.Value
                        HdnPageQryStrVal.Value = FnChkDBNull(.Item("MId"), "String").Trim() + "|"
                        HdnPageQryStrVal.Value += FnChkDBNull(.Item("ScrId"), "String").Trim() + "|"
                        HdnPageQryStrVal.Value += FnChkDBNull(.Item("MenuPath"), "String").Trim() + "|"
                        HdnPageQryStrVal.Value += FnChkDBNull(.Item("AccessRights"), "String").Trim()

                        strtempLink = FnChkDBNull(.Item("link"), "String").Trim()
                        strMnuType = FnChkDBNull(.Item("MnuType"), "String").Trim()

                        If strMnuType = "M" Then
                            strLocation = strtempLink
                        Else
                            strLocation = strtempLink + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "&MPT=" + System.Web.HttpUtility.UrlEncode(FnRetPageHdnVal(HdnPageQryStrVal.Value, 3))
                        End If

                        ' Puts back the page's own hidden value after the fetched row's fields
                        ' have been read.
                        HdnPageQryStrVal.Value = StrTmp
                    End With

                    strTemp = "<SCRIPT language='javascript'>FnLinkUp('" & strLocation & "')</SCRIPT>"
                    RegisterStartupScript("CloseMenu", strTemp)

                End If

            Catch ex As Exception
                Throw
            End Try
        End Sub
#End Region
#Region "Procedure : AsgnEntColintoStorage"
        ''' <summary>
        ''' Saves ColnEntVar in Session under the screen id followed by "EntColl", so screen "S01"
        ''' uses the key "S01EntColl". Each screen therefore keeps its own copy, which
        ''' GetEntColFrmStorage reads back.
        ''' </summary>
        Private Sub AsgnEntColintoStorage()
            Try
                Dim strPrimKey As String
                strPrimKey = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                ' Both branches end with the same stored value; the first one creates the key and
                ' the second one overwrites it.
                If Session(strPrimKey + "EntColl") Is Nothing Then
                    Session.Add(strPrimKey + "EntColl", ColnEntVar)
                Else
                    Session(strPrimKey + "EntColl") = ColnEntVar
                End If
            Catch
                Throw
            End Try
        End Sub
#End Region

#Region "Procedure : GetEntColFrmStorage"
        ''' <summary>
        ''' Restores ColnEntVar from Session using the screen-based key. When nothing is stored yet,
        ''' it rebuilds the array through procInitEntVar. The hidden value must hold the screen id
        ''' before this runs, or the wrong key is used.
        ''' </summary>
        Private Sub GetEntColFrmStorage()
            Try
                Dim strPrimKey As String
                strPrimKey = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                If Not Session(strPrimKey + "EntColl") Is Nothing Then
                    ColnEntVar = Session(strPrimKey + "EntColl")
                Else
                    Call procInitEntVar()
                End If
            Catch
                Throw
            End Try
        End Sub
#End Region

#Region "Procedure AsgnDsfldsintoSession"
        ''' <summary>
        ''' Stores dsFlds in Session under the screen id followed by "Dsflds", following the same
        ''' keying as AsgnEntColintoStorage.
        ''' </summary>
        Private Sub AsgnDsfldsintoSession()
            Try
                Dim strPrimKey As String
                strPrimKey = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                If Session(strPrimKey + "Dsflds") Is Nothing Then
                    Session.Add(strPrimKey + "Dsflds", dsFlds)
                Else
                    Session(strPrimKey + "Dsflds") = dsFlds
                End If
            Catch
                Throw
            End Try
        End Sub
#End Region

#Region "Procedure : GetDsfldsFrmSession"
        ''' <summary>
        ''' Reloads dsFlds from Session when an entry exists. When none exists, dsFlds is left as it
        ''' was, with no default built.
        ''' </summary>
        Private Sub GetDsfldsFrmSession()
            Try
                Dim strPrimKey As String
                strPrimKey = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                If Not Session(strPrimKey + "Dsflds") Is Nothing Then
                    dsFlds = Session(strPrimKey + "Dsflds")
                End If
            Catch
                Throw
            End Try
        End Sub

#End Region

#Region "Procedure : ProcRefreshSessions"
        ''' <summary>
        ''' Chooses the language from the browser language stored in Session, falling back to the
        ''' branch default language when that entry is Nothing.
        ''' </summary>
        Private Sub ProcRefreshSessions()
            Try
                If Not IsNothing(Session("evUsrBrwLang")) Then
                    strlang = Session("evUsrBrwLang")
                Else
                    strlang = Session("evBrDefLangId")
                End If

                tdBusDt.InnerText = Session("evBusnsDt")
                ' The current date is converted to text with the server's current culture when it
                ' is assigned to InnerText.
                sbDatePnl.InnerText = Now.Date


                Call FnRecModifyStatus(False)

                ' QueryString returns Nothing when SCRTYP is absent from the address.
                StrScrType = Request.QueryString("SCRTYP")

            Catch
                Throw
            End Try
        End Sub

#End Region

#Region "Procedure : ProcAsgnEntValues"
        ''' <summary>
        ''' Copies fields 1 and 2 of the hidden value into their own hidden fields and shows field 3
        ''' as the menu path. It also fills the header labels from Session values.
        ''' </summary>
        Private Sub ProcAsgnEntValues()
            Try
                HdnMenuID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
                HdnScreenID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                tdMenuPath.InnerText = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                ' The & operator treats a missing Session value as an empty string. For example,
                ' bank "B" with no branch name gives "B-".
                tdBankName.InnerText = Session("evBnkName") & "-" & Session("evBrName")
                LBLCmpName.Text = Session("evCmpName")
                tdPrdDesc.InnerText = Session("evPrdDesc")
                sbUsrPnl.InnerText = Session("evUsrId") & "[" & Session("evJobRole") & "]"
            Catch
                Throw
            End Try
        End Sub

#End Region
#Region "Procedure : ProcDraftAction"
        ''' <summary>
        ''' A return code of "-1" is the success path; any other value shows the ToolTxt text as a
        ''' message with False. On success, the screen is refilled from the data set, both clear
        ''' flags are set in ViewState, and message code "F" is shown.
        ''' </summary>
        Private Sub ProcDraftAction()

            Dim intcnt As Integer
            Dim retcode As Object

            Try

                retcode = FnSaveValues()

                If retcode <> "-1" Then
                    Call FnShowMsgPage(ToolTxt.Value.Trim, False)
                Else
                    Call FnRetriveFromDs()
                    ' The toolbar text is put in front of the earlier history with a "#"
                    ' separator. For example, ToolTxt "X" with an existing value "Y#Z" gives
                    ' "X#Y#Z", and an empty existing value gives "X#".
                    HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                    ViewState("ClrKeyFlds") = True
                    ViewState("ClrNonKeyFlds") = True
                    HdnErrMsgTxt.Value = "-1"
                    Call FnShowMsgPage("F", True)
                End If


            Catch
                Throw

            End Try
        End Sub
#End Region

#Region "Procedure : ProcGetHistoryAction"
        ''' <summary>
        ''' Fetches history values and stops at the message display unless the code is "-1". On
        ''' success, both clear flags are set to False so the loaded fields remain, non-key fields
        ''' are shown with (False, True), buttons are enabled, and focus moves to txtGetIt.
        ''' </summary>
        Private Sub ProcGetHistoryAction()

            Dim intcnt As Integer
            Dim retcode As Object

            Try
                retcode = FnGetHistoryValues()
                If retcode <> "-1" Then
                    Call FnShowMsgPage(ToolTxt.Value.Trim, False)
                    Exit Sub
                End If

                Call FnRetriveFromDs()

                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value

                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                Call FnShowNonKeyFlds(False, True)
                Call FnEnableBtnCtls(True)
                SetFocus("txtGetIt")

            Catch
                Throw

            End Try
        End Sub
#End Region
#Region "Procedure : ProcGetDraftAction"
        ''' <summary>
        ''' Follows the same flow as ProcGetHistoryAction, but calls FnShowNonKeyFlds with (True,
        ''' True) and does not move the focus.
        ''' </summary>
        Private Sub ProcGetDraftAction()
            Dim intcnt As Integer
            Dim retcode As Object

            Try
                retcode = FnGetDraftValues()

                If retcode <> "-1" Then
                    Call FnShowMsgPage(ToolTxt.Value.Trim, False)
                    Exit Sub
                End If

                Call FnRetriveFromDs()

                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value

                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False

                Call FnShowNonKeyFlds(True, True)
                Call FnEnableBtnCtls(True)

            Catch
                Throw
            End Try
        End Sub
#End Region
#Region "Procedure : ProcGetUnauthorised"
        ''' <summary>
        ''' Follows the same flow as ProcGetHistoryAction, but shows non-key fields with (False,
        ''' False) and disables both the key and sub-key controls before enabling the buttons.
        ''' </summary>
        Private Sub ProcGetUnauthorised()

            Dim intcnt As Integer
            Dim retcode As Object

            Try
                retcode = FnGetUnauthorised()

                If retcode <> "-1" Then
                    Call FnShowMsgPage(ToolTxt.Value.Trim, False)
                    Exit Sub
                End If

                Call FnRetriveFromDs()

                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value

                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                Call FnShowNonKeyFlds(False, False)
                Call FnEnableKeyCtls(False)
                Call FnEnableSubKeyCtls(False)
                Call FnEnableBtnCtls(True)
                SetFocus("txtGetIt")

            Catch
                Throw

            End Try
        End Sub


#End Region
#Region "Procedure : ProcApprovalAction"
        ''' <summary>
        ''' Saves through the same FnSaveValues call as ProcDraftAction. In this procedure it
        ''' differs only in the message code "AP" shown on success.
        ''' </summary>
        Private Sub ProcApprovalAction()
            Dim intcnt As Integer
            Dim retcode As Object

            Try

                retcode = FnSaveValues()

                If retcode <> "-1" Then
                    Call FnShowMsgPage(ToolTxt.Value.Trim, False)
                Else
                    Call FnRetriveFromDs()
                    HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                    ViewState("ClrKeyFlds") = True
                    ViewState("ClrNonKeyFlds") = True
                    HdnErrMsgTxt.Value = "-1"
                    Call FnShowMsgPage("AP", True)
                End If


            Catch
                Throw

            End Try
        End Sub
#End Region

#Region "Procedure : ProcRejectAction"
        ''' <summary>
        ''' Uses the same save-and-reset path as ProcDraftAction, showing message code "R" on
        ''' success.
        ''' </summary>
        Private Sub ProcRejectAction()
            Dim intcnt As Integer
            Dim retcode As Object

            Try

                retcode = FnSaveValues()

                If retcode <> "-1" Then
                    Call FnShowMsgPage(ToolTxt.Value.Trim, False)
                Else
                    Call FnRetriveFromDs()
                    HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                    ViewState("ClrKeyFlds") = True
                    ViewState("ClrNonKeyFlds") = True
                    HdnErrMsgTxt.Value = "-1"
                    Call FnShowMsgPage("R", True)
                End If


            Catch
                Throw

            End Try
        End Sub
#End Region

#Region "Procedure : ProcConfirmAction"
        ''' <summary>
        ''' Uses the same save-and-reset path as ProcDraftAction, showing message code "CN" on
        ''' success.
        ''' </summary>
        Private Sub ProcConfirmAction()
            Dim intcnt As Integer
            Dim retcode As Object

            Try

                retcode = FnSaveValues()

                If retcode <> "-1" Then
                    Call FnShowMsgPage(ToolTxt.Value.Trim, False)
                Else
                    Call FnRetriveFromDs()
                    HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                    ViewState("ClrKeyFlds") = True
                    ViewState("ClrNonKeyFlds") = True
                    HdnErrMsgTxt.Value = "-1"
                    Call FnShowMsgPage("CN", True)
                End If

            Catch
                Throw

            End Try
        End Sub

#End Region

#Region "Procedure : ProcExecuteAction"
        ''' <summary>
        ''' On success, this only sets the message marker and shows code "E". Unlike the save paths,
        ''' it neither refills from the data set nor changes the ViewState clear flags.
        ''' </summary>
        Private Sub ProcExecuteAction()
            Dim intcnt As Integer
            Dim retcode As Object

            Try
                retcode = FnExecuteValues()

                If retcode <> "-1" Then
                    Call FnShowMsgPage(ToolTxt.Value.Trim, False)
                Else
                    HdnErrMsgTxt.Value = "-1"
                    Call FnShowMsgPage("E", True)
                End If

            Catch
                Throw

            End Try
        End Sub

#End Region

#Region "Procedure : ProcPrintAction"
        ''' <summary>
        ''' On success, reads the URL column from the first row of the TBLCONTROLDEF table in dsFlds
        ''' and passes it to ProcGenerateRpt, then moves focus to the first control. dsFlds must
        ''' already hold that table, for example after GetDsfldsFrmSession.
        ''' </summary>
        Private Sub ProcPrintAction()
            Dim intcnt As Integer
            Dim retcode As Object

            Try
                retcode = FnPrintValues()

                If retcode <> "-1" Then
                    Call FnShowMsgPage(ToolTxt.Value.Trim, False)
                Else
                    With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                        Call ProcGenerateRpt(.Item("URL"))
                    End With
                    FnFocusToFirstCtl()
                End If

            Catch
                Throw

            End Try
        End Sub
#End Region

#Region "Procedure : ProcDeleteAction"
        ''' <summary>
        ''' On success, refills the screen and updates the toolbar history like the save paths, but
        ''' leaves the ViewState clear flags untouched before showing code "D".
        ''' </summary>
        Private Sub ProcDeleteAction()
            Dim intcnt As Integer
            Dim retcode As Object

            Try
                retcode = FnDeleteValues()

                If retcode <> "-1" Then
                    Call FnShowMsgPage(ToolTxt.Value.Trim, False)
                Else
                    Call FnRetriveFromDs()
                    HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                    HdnErrMsgTxt.Value = "-1"
                    Call FnShowMsgPage("D", True)
                End If

            Catch
                Throw

            End Try
        End Sub
#End Region
    End Class
End Namespace
