Namespace WELNONO
    Partial Public Class UL_UserLeaveUnBlock_Add
        Inherits System.Web.UI.Page

        ''' <summary>
        ''' Runs one toolbar action, given as a single letter (F, V, D, N, M, Z, C, A, R, L, P, H, G, U
        ''' or E). In view mode every action but V and P is handed to the entry page through
        ''' Session(SCR & "CALLED"); otherwise the matching Proc*Action runs here. With blnFrmShowMsg
        ''' True (a replay after a message box) no audit row is written.
        ''' </summary>
        Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
            Try
                ' Each of these locals is a String, since the As clause covers every name in the
                ' list. They are filled once from the hidden page value and reused by all the
                ' redirect branches below.
                Dim StrPageHdnVal, StrScrId, StrComparePageName, StrPageModuleId, StrAction As String
                ' Keeps the last character of the operation tag from before this action changes
                ' it. FnShowMsgPage puts this value back into ToolTxt after a Validations message,
                ' and the "E" branch restores it once Execute has run. Example: a tag of "M"
                ' stores "M".
                ViewState("PreTBAction") = Right(Me.FnRtnColValue("evOprtnTag"), 1)
                ' Part 1 of the "menu|screen|path|rights" hidden value is the module id. It goes
                ' into every redirect's MID parameter.
                StrPageModuleId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
                ' Part 2 is the screen id. It prefixes the Session key "CALLED" and fills the SCR
                ' parameter. FnGetItAction reads Session(screen id & "CALLED") back together with
                ' PrntTlBarAXN.
                StrScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                ' Part 3 fills MPT. It is the only redirect parameter that is URL-encoded, so a
                ' path holding "&" or "?" cannot break the query string.
                StrComparePageName = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                ' Part 4, the rights value, is passed on as ACR. FnInitScrSessions copies it into
                ' HdnStrTag.
                StrPageHdnVal = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
                StrAction = Action
                ' The match is case-sensitive and has no Case Else. An unknown or lowercase letter
                ' writes no audit row and reaches only the storage calls after the Select.
                Select Case StrAction
                    Case "F"
                        ' Every audited branch follows the same pattern. The audit row takes the
                        ' session's unique id, the user id, the module id and today's date in
                        ' Global_asax.DateFormat, with an action label; here the label is "Draft".
                        If blnFrmShowMsg = False Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Draft")
                        End If
                        ' An operation tag of "V" means the record is only being viewed. The
                        ' action is then handed to the entry page named by StrAddPageName instead
                        ' of running here.
                        If Me.FnRtnColValue("evOprtnTag") = "V" Then
                            ' HttpSessionState.Add overwrites an existing key. A second action on
                            ' the same screen therefore replaces the earlier one.
                            Session.Add(StrScrId & "CALLED", "F")
                            ' The tag is changed before the entity values are stored, so the entry
                            ' page loads them with the new action already set.
                            Me.FnChangeColValues("evOprtnTag", Action, False)
                            ' Both the entity values and the field data set are saved before
                            ' leaving the page. The redirected page reads them from there rather
                            ' than from this page's ViewState.
                            Me.AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()
                            ' A child page keeps CHILD=YES on the redirect. FnVerifyChildPage
                            ' treats a missing CHILD parameter as not a child.
                            If IsChildPage Then
                                ' With False as the second argument the response is not ended.
                                ' Execution continues to the storage calls after the Select, which
                                ' save the same values a second time.
                                Response.Redirect(StrAddPageName & "?ACR=" & StrPageHdnVal & "&MID=" & StrPageModuleId & "&SCR=" & StrScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrComparePageName) & "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & StrPageHdnVal & "&MID=" & StrPageModuleId & "&SCR=" & StrScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrComparePageName), False)
                            End If
                        Else
                            ' Draft and Confirm are the only branches that pass True as the third
                            ' argument of FnChangeColValues.
                            Me.FnChangeColValues("evOprtnTag", Action, True)
                            Me.ProcDraftAction()
                        End If
                    ' View has no view-mode hand-off. The tag is always set to "V" and the main
                    ' page is opened, even when the screen is already in view mode.
                    Case "V"
                        If blnFrmShowMsg = False Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "View")
                        End If
                        Me.FnChangeColValues("evOprtnTag", Action, False)
                        Me.ProcMainPgOpenAction()
                    ' Delete follows the Draft pattern, with the audit label "Delete" and the
                    ' Session value "D".
                    Case "D"
                        If blnFrmShowMsg = False Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Delete")
                        End If
                        If Me.FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(StrScrId & "CALLED", "D")
                            Me.FnChangeColValues("evOprtnTag", Action, False)
                            Me.AsgnEntColintoStorage()
                            Me.AsgnDsfldsintoSession()
                            If IsChildPage Then
                                Response.Redirect(StrAddPageName & "?ACR=" & StrPageHdnVal & "&MID=" & StrPageModuleId & "&SCR=" & StrScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrComparePageName) & "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & StrPageHdnVal & "&MID=" & StrPageModuleId & "&SCR=" & StrScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrComparePageName), False)
                            End If
                        Else
                            ' Outside view mode the tag becomes "D" before ProcDeleteAction runs.
                            Me.FnChangeColValues("evOprtnTag", Action, False)
                            Me.ProcDeleteAction()
                        End If
                    ' Add is audited as "Add". From view mode it hands "N" to the entry page.
                    Case "N"
                        If blnFrmShowMsg = False Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Add")
                        End If
                        If Me.FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(StrScrId & "CALLED", "N")
                            Me.FnChangeColValues("evOprtnTag", Action, False)
                            Me.AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()
                            If IsChildPage Then
                                Response.Redirect(StrAddPageName & "?ACR=" & StrPageHdnVal & "&MID=" & StrPageModuleId & "&SCR=" & StrScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrComparePageName) & "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & StrPageHdnVal & "&MID=" & StrPageModuleId & "&SCR=" & StrScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrComparePageName), False)
                            End If
                        Else
                            Me.FnChangeColValues("evOprtnTag", Action, False)
                            ' Outside view mode, ProcAddAction runs with the tag already set to
                            ' "N".
                            Me.ProcAddAction()
                        End If
                    ' Modify is audited as "Modify" and passes "M" through Session when the record
                    ' is only being viewed.
                    Case "M"
                        If blnFrmShowMsg = False Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Modify")
                        End If
                        If Me.FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(StrScrId & "CALLED", "M")
                            Me.FnChangeColValues("evOprtnTag", Action, False)
                            Me.AsgnEntColintoStorage()
                            Me.AsgnDsfldsintoSession()
                            If IsChildPage Then
                                Response.Redirect(StrAddPageName & "?ACR=" & StrPageHdnVal & "&MID=" & StrPageModuleId & "&SCR=" & StrScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrComparePageName) & "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & StrPageHdnVal & "&MID=" & StrPageModuleId & "&SCR=" & StrScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrComparePageName), False)
                            End If
                        Else
                            Me.FnChangeColValues("evOprtnTag", Action, False)
                            ' Outside view mode ProcEditAction runs, but the operation letter
                            ' stored is still "M".
                            Me.ProcEditAction()
                        End If
                    ' Cancel is the only branch whose view-mode redirect depends on the page not
                    ' being a child page.
                    Case "Z"
                        If blnFrmShowMsg = False Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Cancel")
                        End If
                        If Me.FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(StrScrId & "CALLED", "Z")
                            Me.FnChangeColValues("evOprtnTag", Action, False)
                            Me.AsgnEntColintoStorage()
                            Me.AsgnDsfldsintoSession()
                            ' Only a top-level page redirects here. A child page in view mode
                            ' falls through to the ProcBtnUp path below, with the tag already "Z"
                            ' and already stored.
                            If Not IsChildPage Then
                                Response.Redirect(StrAddPageName & "?ACR=" & StrPageHdnVal & "&MID=" & StrPageModuleId & "&SCR=" & StrScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrComparePageName), False)
                                ' Leaving here skips the storage calls at the end. They have
                                ' already run just above.
                                Exit Function
                            End If
                        End If
                        ' A child page always returns upward instead of running ProcCancelAction.
                        ' BtnTriggered records that ProcBtnUp was the path taken.
                        If IsChildPage Then
                            ProcBtnUp()
                            Session("BtnTriggered") = "BtnUp"
                            ' This exit also skips the final storage calls. Outside view mode the
                            ' tag is not changed to "Z" on this path.
                            Exit Function
                        Else
                            Me.FnChangeColValues("evOprtnTag", Action, False)
                            ' Only a top-level page that is not in view mode reaches the cancel
                            ' routine, with the tag set to "Z".
                            Me.ProcCancelAction()
                        End If

                    ' Confirm is audited as "Confirm". FnShowMsgPage gives a "C" action Yes/No
                    ' buttons when the returned message holds BRExceptions.
                    Case "C"
                        If blnFrmShowMsg = False Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Confirm")
                        End If
                        If Me.FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(StrScrId & "CALLED", "C")
                            Me.FnChangeColValues("evOprtnTag", Action, False)
                            Me.AsgnEntColintoStorage()
                            Me.AsgnDsfldsintoSession()
                            If IsChildPage Then
                                Response.Redirect(StrAddPageName & "?ACR=" & StrPageHdnVal & "&MID=" & StrPageModuleId & "&SCR=" & StrScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrComparePageName) & "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & StrPageHdnVal & "&MID=" & StrPageModuleId & "&SCR=" & StrScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrComparePageName), False)
                            End If
                        Else
                            Me.FnChangeColValues("evOprtnTag", Action, True)
                            ' The tag is set with True, as for Draft, before ProcConfirmAction
                            ' runs.
                            Me.ProcConfirmAction()
                        End If
                    ' Approval shares Confirm's message handling in FnShowMsgPage, since "A" is
                    ' listed there with "C".
                    Case "A"
                        If blnFrmShowMsg = False Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Approval")
                        End If
                        If Me.FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(StrScrId & "CALLED", "A")
                            Me.FnChangeColValues("evOprtnTag", Action, False)
                            Me.AsgnEntColintoStorage()
                            Me.AsgnDsfldsintoSession()
                            If IsChildPage Then
                                Response.Redirect(StrAddPageName & "?ACR=" & StrPageHdnVal & "&MID=" & StrPageModuleId & "&SCR=" & StrScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrComparePageName) & "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & StrPageHdnVal & "&MID=" & StrPageModuleId & "&SCR=" & StrScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrComparePageName), False)
                            End If
                        Else
                            Me.FnChangeColValues("evOprtnTag", Action, False)
                            ' Outside view mode the tag becomes "A" before ProcApprovalAction
                            ' runs.
                            Me.ProcApprovalAction()
                        End If
                    ' Reject is audited as "Reject" and passes "R" through Session from view mode.
                    Case "R"
                        If blnFrmShowMsg = False Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Reject")
                        End If
                        If Me.FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(StrScrId & "CALLED", "R")
                            Me.FnChangeColValues("evOprtnTag", Action, False)
                            Me.AsgnEntColintoStorage()
                            Me.AsgnDsfldsintoSession()
                            If IsChildPage Then
                                Response.Redirect(StrAddPageName & "?ACR=" & StrPageHdnVal & "&MID=" & StrPageModuleId & "&SCR=" & StrScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrComparePageName) & "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & StrPageHdnVal & "&MID=" & StrPageModuleId & "&SCR=" & StrScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrComparePageName), False)
                            End If
                        Else
                            Me.FnChangeColValues("evOprtnTag", Action, False)
                            Me.ProcRejectAction()
                        End If
                    ' Clear is audited as "Clear" and redirects from view mode like the other
                    ' actions.
                    Case "L"
                        If blnFrmShowMsg = False Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Clear")
                        End If
                        If Me.FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(StrScrId & "CALLED", "L")
                            Me.FnChangeColValues("evOprtnTag", Action, False)
                            Me.AsgnEntColintoStorage()
                            Me.AsgnDsfldsintoSession()
                            If IsChildPage Then
                                Response.Redirect(StrAddPageName & "?ACR=" & StrPageHdnVal & "&MID=" & StrPageModuleId & "&SCR=" & StrScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrComparePageName) & "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & StrPageHdnVal & "&MID=" & StrPageModuleId & "&SCR=" & StrScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrComparePageName), False)
                            End If
                        Else
                            ' The tag is not set to "L" before ProcClearAction. The stored tag
                            ' stays at whatever action came before.
                            Me.ProcClearAction()
                        End If
                    ' Print writes its audit row and sets the tag to "P". It neither redirects
                    ' from view mode nor calls any Proc routine from this method.
                    Case "P"
                        If blnFrmShowMsg = False Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Print")
                        End If
                        Me.FnChangeColValues("evOprtnTag", Action, False)
                    ' History is audited as "History". From view mode it is handed to the entry
                    ' page as "H".
                    Case "H"
                        If blnFrmShowMsg = False Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                        End If
                        If Me.FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(StrScrId & "CALLED", "H")
                            Me.FnChangeColValues("evOprtnTag", Action, False)
                            Me.AsgnEntColintoStorage()
                            Me.AsgnDsfldsintoSession()
                            If IsChildPage Then
                                Response.Redirect(StrAddPageName & "?ACR=" & StrPageHdnVal & "&MID=" & StrPageModuleId & "&SCR=" & StrScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrComparePageName) & "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & StrPageHdnVal & "&MID=" & StrPageModuleId & "&SCR=" & StrScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrComparePageName), False)
                            End If
                        Else
                            Me.FnChangeColValues("evOprtnTag", Action, False)
                            ' ProcGetHistoryAction runs with the tag set to "H".
                            Me.ProcGetHistoryAction()
                        End If
                    ' GetDraft is audited as "GetDraft" and follows the same view-mode hand-off,
                    ' using "G".
                    Case "G"
                        If blnFrmShowMsg = False Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                        End If
                        If Me.FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(StrScrId & "CALLED", "G")
                            Me.FnChangeColValues("evOprtnTag", Action, False)
                            Me.AsgnEntColintoStorage()
                            Me.AsgnDsfldsintoSession()
                            If IsChildPage Then
                                Response.Redirect(StrAddPageName & "?ACR=" & StrPageHdnVal & "&MID=" & StrPageModuleId & "&SCR=" & StrScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrComparePageName) & "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & StrPageHdnVal & "&MID=" & StrPageModuleId & "&SCR=" & StrScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrComparePageName), False)
                            End If
                        Else
                            Me.FnChangeColValues("evOprtnTag", Action, False)
                            Me.ProcGetDraftAction()
                        End If
                    ' GetUnauthorised is audited as "GetUnauthorised" and hands over "U" from view
                    ' mode.
                    Case "U"
                        If blnFrmShowMsg = False Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                        End If
                        If Me.FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(StrScrId & "CALLED", "U")
                            Me.FnChangeColValues("evOprtnTag", Action, False)
                            Me.AsgnEntColintoStorage()
                            Me.AsgnDsfldsintoSession()
                            If IsChildPage Then
                                Response.Redirect(StrAddPageName & "?ACR=" & StrPageHdnVal & "&MID=" & StrPageModuleId & "&SCR=" & StrScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrComparePageName) & "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & StrPageHdnVal & "&MID=" & StrPageModuleId & "&SCR=" & StrScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrComparePageName), False)
                            End If
                        Else
                            Me.FnChangeColValues("evOprtnTag", Action, False)
                            Me.ProcGetUnauthorised()
                        End If
                    ' Execute is audited as "Execute". Outside view mode the "E" tag lasts only
                    ' while ProcExecuteAction runs.
                    Case "E"
                        If blnFrmShowMsg = False Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Execute")
                        End If
                        If Me.FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(StrScrId & "CALLED", "E")
                            Me.FnChangeColValues("evOprtnTag", Action, False)
                            Me.AsgnEntColintoStorage()
                            Me.AsgnDsfldsintoSession()
                            If IsChildPage Then
                                Response.Redirect(StrAddPageName & "?ACR=" & StrPageHdnVal & "&MID=" & StrPageModuleId & "&SCR=" & StrScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrComparePageName) & "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & StrPageHdnVal & "&MID=" & StrPageModuleId & "&SCR=" & StrScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrComparePageName), False)
                            End If
                        Else
                            Me.FnChangeColValues("evOprtnTag", Action, False)
                            ' FnShowMsgPage shows no dialog for an "E" action whose MSGVALUE is
                            ' empty and reloads the screen data instead.
                            Me.ProcExecuteAction()
                            ' The tag goes back to the single letter saved at the start. Example:
                            ' Execute pressed while in "M" leaves the tag as "M" afterwards.
                            Me.FnChangeColValues("evOprtnTag", CStr(Me.ViewState("PreTBAction")), False)
                        End If

                End Select
                ' Every path that did not exit early saves the entity values and field data set
                ' here. This includes Print, View and any unmatched letter, so the next request
                ' sees the final tag.
                Me.AsgnEntColintoStorage()
                Me.AsgnDsfldsintoSession()
            Catch
                ' The exception is rethrown unchanged. Any audit row or Session key written before
                ' the failure stays in place.
                Throw
            End Try
        End Function
    End Class
End Namespace
