' Routes a toolbar action, given as a single letter, to this page's handling for that action and
' keeps the operation tag evOprtnTag in step with it. For each recognised letter the method writes
' an audit entry unless it was called from a message flow, then checks whether the current tag is
' "V". From "V" it records the chosen letter in session, changes the tag, stores entity and
' dataset values through AsgnEntColintoStorage and AsgnDsfldsintoSession, and redirects to
' StrAddPageName with four values read from HdnPageQryStrVal. From any other tag it changes the
' tag in place and calls the matching Proc handler on this page. After the Select, the two storing
' calls run again on every path that does not exit early.
Imports TableRelDAL.DAL_Relation
Imports OM.GenPurp

Namespace WELNONO
Partial Public Class UL_BusinessOperationsEntity_Add
    Inherits System.Web.UI.Page

#Region " Authorisation Handling"

    ''' <summary>
    ''' Action is one letter: F draft, V view, D delete, N add, M modify, Z cancel, C confirm, A
    ''' approval, R reject, L clear, P print, H history, G get draft, U get unauthorised, E execute.
    ''' blnFrmShowMsg set to True skips only the audit insert in each case. The tag read, redirect
    ''' and handler call still run. The function is declared without a return type and never assigns
    ''' a result, so callers should use it only for its side effects.
    ''' </summary>
    Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)

        ' The Catch block only rethrows. Any failure in auditing, tag changes, storage or a Proc
        ' handler reaches the caller unchanged, and the trailing storage calls at the end are then
        ' skipped.
        Try

            If Not blnFrmShowMsg And Right(FnRtnColValue("evOprtnTag"), 1) = Action Then
            End If

            ' Saves the last character of the tag as it was before this call changes it. The
            ' Execute case uses this copy to put the tag back after ProcExecuteAction. For
            ' example, if the tag is "M" when Execute is pressed, PreTBAction holds "M" and the
            ' tag ends as "M" again. Because ViewState survives postbacks on this page, the saved
            ' value also persists until the next toolbar call overwrites it.
            ViewState("PreTBAction") = Right(FnRtnColValue("evOprtnTag"), 1)

            ' Positions 1 to 4 of the hidden query-string value become the MID, SCR, MPT and ACR
            ' parameters of every redirect below. StrScrnCode is also the prefix of the session
            ' key that records which action sent the user to the add page.
            Dim StrSysCode As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim StrScrnCode As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            ' Only this record identifier is URL-encoded when it is put into the redirect URL. The
            ' other three values are concatenated as they are, so they must not contain characters
            ' such as "&" or "=" that would split the query string.
            Dim StrRcrdUnqueID As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            Dim strTbActns As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)


            ' There is no Case Else. An unrecognised letter writes no audit entry and changes no
            ' tag, but the storing calls after End Select still run.
            Select Case Action

                '======================================================================================================
                'The Draft Operations
                '======================================================================================================
                Case "F"
                    ' The audit call passes the session ids UNQID and evUsrId, the same position-1
                    ' value held in StrSysCode, today's date formatted with
                    ' Global_asax.DateFormat, and a label naming the action. Every case below uses
                    ' the same pattern with its own label.
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), _
                                         FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), _
                                         Format(Now.Date, Global_asax.DateFormat), "Draft")
                    End If

                    ' A tag of "V" sends the user to the add page instead of drafting here. The
                    ' session key is the screen code plus "CALLED"; for a screen code "S01" the
                    ' key is "S01CALLED" and its value becomes "F". HttpSessionState.Add
                    ' overwrites an existing item of the same name, so only the latest action is
                    ' kept.
                    If FnRtnColValue("evOprtnTag") = "V" Then

                        Session.Add(StrScrnCode & "CALLED", "F")
                        ' The tag is changed and the values are stored before the redirect, so the
                        ' state is already saved when the add page loads.
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        ' Child pages add CHILD=YES to the query string. Apart from that flag the
                        ' two URLs are identical.
                        If IsChildPage Then
                            ' Passing False to Redirect does not end the response. Execution
                            ' continues past End Select, so AsgnEntColintoStorage and
                            ' AsgnDsfldsintoSession run a second time after this redirect is
                            ' issued.
                            Response.Redirect(StrAddPageName & "?ACR=" & strTbActns & "&MID=" & StrSysCode & "&SCR=" & StrScrnCode & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrRcrdUnqueID) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strTbActns & "&MID=" & StrSysCode & "&SCR=" & StrScrnCode & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrRcrdUnqueID), False)
                        End If
                    Else
                        ' Draft passes True as the third argument of FnChangeColValues. Only Draft
                        ' and Confirm do this; every other case passes False.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcDraftAction()
                    End If

                    '======================================================================================================
                    'The View Operations
                    '======================================================================================================
                Case "V"
                    ' View has no "V" redirect branch. Whatever the current tag is, it becomes "V"
                    ' and the main-page open handler runs.
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), _
                                         FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), _
                                         Format(Now.Date, Global_asax.DateFormat), "View")
                    End If
                    FnChangeColValues("evOprtnTag", Action, False)
                    ProcMainPgOpenAction()

                    '======================================================================================================
                    'The Delete Operations
                    '======================================================================================================
                Case "D"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), _
                                                        FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), _
                                                        Format(Now.Date, Global_asax.DateFormat), "Delete")
                    End If

                    ' Delete, Add, Modify, Approval, Reject, History, GetDraft, GetUnauthorised
                    ' and Execute follow the same shape as Draft. From tag "V" they record the
                    ' letter, store values and redirect. From any other tag they set the tag to
                    ' their own letter with False and call their handler.
                    If FnRtnColValue("evOprtnTag") = "V" Then

                        Session.Add(StrScrnCode & "CALLED", "D")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strTbActns & "&MID=" & StrSysCode & "&SCR=" & StrScrnCode & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrRcrdUnqueID) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strTbActns & "&MID=" & StrSysCode & "&SCR=" & StrScrnCode & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrRcrdUnqueID), False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ' The tag is already "D" when ProcDeleteAction runs, so anything that
                        ' reads evOprtnTag inside the handler sees the delete state.
                        ProcDeleteAction()
                    End If

                    '======================================================================================================
                    'The Add Operations
                    '======================================================================================================
                Case "N"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), _
                                                        FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), _
                                                        Format(Now.Date, Global_asax.DateFormat), "Add")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then

                        Session.Add(StrScrnCode & "CALLED", "N")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strTbActns & "&MID=" & StrSysCode & "&SCR=" & StrScrnCode & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrRcrdUnqueID) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strTbActns & "&MID=" & StrSysCode & "&SCR=" & StrScrnCode & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrRcrdUnqueID), False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ' ProcAddAction runs with the tag already set to "N".
                        ProcAddAction()
                    End If


                    '======================================================================================================
                    'The Modify Operations
                    '======================================================================================================
                Case "M"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), _
                                                        FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), _
                                                        Format(Now.Date, Global_asax.DateFormat), "Modify")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then

                        Session.Add(StrScrnCode & "CALLED", "M")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strTbActns & "&MID=" & StrSysCode & "&SCR=" & StrScrnCode & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrRcrdUnqueID) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strTbActns & "&MID=" & StrSysCode & "&SCR=" & StrScrnCode & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrRcrdUnqueID), False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ' ProcEditAction handles the Modify button. The tag is set to "M" first.
                        ProcEditAction()
                    End If

                    '======================================================================================================
                    'The Cancel Operations
                    '======================================================================================================
                Case "Z"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), _
                                                        FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), _
                                                        Format(Now.Date, Global_asax.DateFormat), "Cancel")
                    End If

                    '~~~~~~~~~~~~~~CASES WHERE MID IS NOT OPEN~~~~~~~~~~~~~~~~~~~~~~~~~~

                    If FnRtnColValue("evOprtnTag") = "V" Then

                        ' Cancel takes its own route. From tag "V" on a standalone page it records
                        ' "Z", stores values, redirects and exits at once. Because of that exit,
                        ' the storing calls at the end of the method are not repeated on this
                        ' path.
                        Session.Add(StrScrnCode & "CALLED", "Z")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        ' A child page with tag "V" does not redirect here. Its tag is already "Z"
                        ' and its values are stored, and it falls through to the ProcBtnUp branch
                        ' below.
                        If Not IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strTbActns & "&MID=" & StrSysCode & "&SCR=" & StrScrnCode & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrRcrdUnqueID), False)
                            Exit Function
                        End If

                    End If

                    '~~~~~~~~~~~~~~CASES WHERE MID IS OPEN & INDEPENDENT~~~~~~~~~~~~~~~~~~~~~~~~~~

                    If IsChildPage Then
                        ' On a child page, Cancel calls ProcBtnUp instead of ProcCancelAction and
                        ' then exits. This happens both when the tag was "V" and when it was not.
                        ' The tag is left as it was, except in the "V" case where it was changed
                        ' to "Z" above.
                        ProcBtnUp()
                        ' BtnTriggered records in session that the ProcBtnUp path ran, so later
                        ' requests in the same session can detect it.
                        Session("BtnTriggered") = "BtnUp"
                        Exit Function

                    Else
                        ' Only a standalone page whose tag was not "V" reaches the cancel handler.
                        ' This is also the only Cancel path that continues to the storing calls at
                        ' the end.
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcCancelAction()
                    End If


                    '======================================================================================================
                    'The Confirm Operations
                    '======================================================================================================
                Case "C"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), _
                                                        FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), _
                                                        Format(Now.Date, Global_asax.DateFormat), "Confirm")
                    End If

                    ' Confirm redirects from tag "V" like the other cases. Otherwise it sets the
                    ' tag with True, as Draft does, before calling ProcConfirmAction.
                    If FnRtnColValue("evOprtnTag") = "V" Then

                        Session.Add(StrScrnCode & "CALLED", "C")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strTbActns & "&MID=" & StrSysCode & "&SCR=" & StrScrnCode & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrRcrdUnqueID) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strTbActns & "&MID=" & StrSysCode & "&SCR=" & StrScrnCode & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrRcrdUnqueID), False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, True)
                        ' ProcConfirmAction runs with the tag already set to "C".
                        ProcConfirmAction()
                    End If

                    '======================================================================================================
                    'The Approval Operations
                    '======================================================================================================
                Case "A"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), _
                                                        FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), _
                                                        Format(Now.Date, Global_asax.DateFormat), "Approval")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then

                        Session.Add(StrScrnCode & "CALLED", "A")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strTbActns & "&MID=" & StrSysCode & "&SCR=" & StrScrnCode & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrRcrdUnqueID) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strTbActns & "&MID=" & StrSysCode & "&SCR=" & StrScrnCode & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrRcrdUnqueID), False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ' ProcApprovalAction runs with the tag already set to "A".
                        ProcApprovalAction()
                    End If

                    '======================================================================================================
                    'The Reject Operations
                    '======================================================================================================
                Case "R"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), _
                                                        FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), _
                                                        Format(Now.Date, Global_asax.DateFormat), "Reject")
                    End If

                    ' Reject follows the shared redirect-or-handle pattern, and its redirect URLs
                    ' match those of the other cases.
                    If FnRtnColValue("evOprtnTag") = "V" Then

                        Session.Add(StrScrnCode & "CALLED", "R")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strTbActns & "&MID=" & StrSysCode & "&SCR=" & StrScrnCode & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrRcrdUnqueID) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strTbActns & "&MID=" & StrSysCode & "&SCR=" & StrScrnCode & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrRcrdUnqueID), False)
                        End If

                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ' ProcRejectAction runs with the tag already set to "R".
                        ProcRejectAction()
                    End If

                    '======================================================================================================
                    'The Clear Operations
                    '======================================================================================================
                Case "L"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), _
                                                        FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), _
                                                        Format(Now.Date, Global_asax.DateFormat), "Clear")
                    End If

                    ' From "V", Clear sets the tag to "L" and redirects like the other actions.
                    If FnRtnColValue("evOprtnTag") = "V" Then

                        Session.Add(StrScrnCode & "CALLED", "L")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strTbActns & "&MID=" & StrSysCode & "&SCR=" & StrScrnCode & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrRcrdUnqueID) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strTbActns & "&MID=" & StrSysCode & "&SCR=" & StrScrnCode & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrRcrdUnqueID), False)
                        End If
                    Else
                        ' Unlike every other handler path, Clear does not change the tag before
                        ' calling ProcClearAction. The tag keeps whatever value it had when Clear
                        ' was pressed.
                        ProcClearAction()
                    End If

                    '======================================================================================================
                    'The Print Operations
                    '======================================================================================================
                Case "P"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), _
                                                        FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), _
                                                        Format(Now.Date, Global_asax.DateFormat), "Print")
                    End If

                    ' Print only writes the audit entry and sets the tag to "P". No handler is
                    ' called and there is no redirect in this method, so the storing calls after
                    ' End Select are the only other work done for it.
                    FnChangeColValues("evOprtnTag", Action, False)

                    '======================================================================================================
                    'The History Operations
                    '======================================================================================================

                Case "H"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), _
                                                        FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), _
                                                        Format(Now.Date, Global_asax.DateFormat), "History")
                    End If

                    ' History from "V" records "H" and redirects. Otherwise the history handler
                    ' runs on this page.
                    If FnRtnColValue("evOprtnTag") = "V" Then

                        Session.Add(StrScrnCode & "CALLED", "H")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strTbActns & "&MID=" & StrSysCode & "&SCR=" & StrScrnCode & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrRcrdUnqueID) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strTbActns & "&MID=" & StrSysCode & "&SCR=" & StrScrnCode & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrRcrdUnqueID), False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ' ProcGetHistoryAction runs with the tag already set to "H".
                        ProcGetHistoryAction()
                    End If

                    '======================================================================================================
                    'The GetDraft Operations
                    '======================================================================================================
                Case "G"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), _
                                                        FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), _
                                                        Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                    End If

                    ' GetDraft follows the same redirect-or-handle pattern as Draft, but on this
                    ' page it calls ProcGetDraftAction rather than ProcDraftAction and sets the
                    ' tag with False.
                    If FnRtnColValue("evOprtnTag") = "V" Then

                        Session.Add(StrScrnCode & "CALLED", "G")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strTbActns & "&MID=" & StrSysCode & "&SCR=" & StrScrnCode & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrRcrdUnqueID) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strTbActns & "&MID=" & StrSysCode & "&SCR=" & StrScrnCode & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrRcrdUnqueID), False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ' ProcGetDraftAction runs with the tag already set to "G".
                        ProcGetDraftAction()
                    End If

                    '======================================================================================================
                    'The GetUnauthorised Operations
                    '======================================================================================================
                Case "U"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), _
                                                        FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), _
                                                        Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                    End If

                    ' GetUnauthorised redirects from "V" and otherwise calls ProcGetUnauthorised
                    ' with the tag set to "U".
                    If FnRtnColValue("evOprtnTag") = "V" Then

                        Session.Add(StrScrnCode & "CALLED", "U")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strTbActns & "&MID=" & StrSysCode & "&SCR=" & StrScrnCode & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrRcrdUnqueID) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strTbActns & "&MID=" & StrSysCode & "&SCR=" & StrScrnCode & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrRcrdUnqueID), False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetUnauthorised()
                    End If


                    '======================================================================================================
                    'The Execute Operations
                    '======================================================================================================
                Case "E"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), _
                                                        FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), _
                                                        Format(Now.Date, Global_asax.DateFormat), "Execute")
                    End If

                    ' Execute from "V" redirects like the others. In that case the tag stays "E",
                    ' because the restore step below is only in the non-redirect branch.
                    If FnRtnColValue("evOprtnTag") = "V" Then

                        Session.Add(StrScrnCode & "CALLED", "E")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strTbActns & "&MID=" & StrSysCode & "&SCR=" & StrScrnCode & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrRcrdUnqueID) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strTbActns & "&MID=" & StrSysCode & "&SCR=" & StrScrnCode & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrRcrdUnqueID), False)
                        End If
                    Else
                        ' The tag is "E" only while ProcExecuteAction runs.
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcExecuteAction()
                        ' Puts back the one-character tag saved at the start of the method.
                        ' Execute therefore leaves the page in the mode it was in before, and the
                        ' storing calls below then save that restored tag.
                        FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                    End If

            End Select
            ' Runs after every case except the Cancel paths that exit early. On redirect paths
            ' this is the second call in the same request, and both runs store whatever the tag
            ' and values are at that moment.
            AsgnEntColintoStorage()
            ' Paired with the call above in the same order used throughout the method: entity
            ' columns first, then dataset fields into session.
            AsgnDsfldsintoSession()
        Catch
            ' Rethrowing with a bare Throw keeps the original stack trace, so callers see where
            ' the failure actually happened rather than this line.
            Throw
        End Try

    End Function

#End Region

End Class


End Namespace
