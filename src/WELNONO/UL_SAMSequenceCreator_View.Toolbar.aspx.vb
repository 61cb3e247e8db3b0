' Handles the page's toolbar commands, each passed in as a one-letter code. The current operation
' code comes from the page's column value "evOprtnTag". When that code is "V", most commands do
' not run on this page: they store the new code in session, save page data, and redirect to the
' page named by StrAddPageName, rebuilding its query string from the hidden field
' HdnPageQryStrVal. In any other mode, the code is switched in place and the matching Proc handler
' runs here. Unless the caller sets blnFrmShowMsg, every command first writes an audit entry, and
' most paths save the entity collection and dataset fields again once the Select ends.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TTSelector.TTSelectorWeb.TTSelector
Imports TTDateWeb.TTDate
Imports WELNONOFRW.FRW.TTAuditTrail
Imports DAL_SysAdmin.DAL_SysAdmin
Imports TTtext.TTtext
Imports OM_SysAdmin.OM_SysAdmin
Imports TTDataAccess.TTDataAccess

Imports System.Xml.XPath

Namespace WELNONO
Partial Class UL_SAMSequenceCreator_View
    Inherits System.Web.UI.Page

#Region " Toolbar Button Actions "
    ''' <summary>
    ''' Action is one of the letters matched below: F, V, D, N, M, Z, C, A, R, L, P, H, G, U or E. A
    ''' letter that matches no Case skips the Select, so only the trailing storage and session saves
    ''' run. blnFrmShowMsg defaults to False; passing True suppresses the audit call in every branch
    ''' and changes nothing else.
    ''' </summary>
    Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)

        Try

            Dim StrActvMnuId As String
            Dim StrSrceScrId As String
            Dim StrModPosting As String
            Dim StrACRMode As String

            If blnFrmShowMsg = False And Strings.Right(FnRtnColValue("evOprtnTag"), 1) = Action Then
                'If the same option is selected do nothing 
            End If

            'Replace the selected option with View mode so that updated information will be obtained
            ViewState("PreTBAction") = Strings.Right(FnRtnColValue("evOprtnTag"), 1)

            ' The four values are read by fixed position from the hidden field. Position 1 feeds
            ' StrActvMnuId and is sent as MID. Position 2 feeds StrSrceScrId, which is sent as SCR
            ' and prefixes the session key "CALLED". Position 3 feeds StrModPosting, sent
            ' URL-encoded as MPT. Position 4 feeds StrACRMode, sent as ACR.
            StrActvMnuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            StrSrceScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            StrModPosting = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            StrACRMode = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            'function key

            Select Case Action
                ' Draft follows the pattern shared by most commands: write the audit entry, then
                ' either redirect (view mode) or process on this page (any other mode).
                Case "F" 'Draft 
                    If blnFrmShowMsg = False Then
                        ' The audit arguments are the session's UNQID, the literal "Screen", the
                        ' session user id, position 1 of the hidden field, today's date formatted
                        ' with Global_asax.DateFormat, and a label for the command. Only the label
                        ' differs between branches.
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Draft")
                    End If


                    ' The comparison is with the whole column value, not just its last character.
                    ' This differs from the ViewState copy made above. A stored code longer than
                    ' one character therefore never takes the redirect path.
                    If FnRtnColValue("evOprtnTag") = "V" Then

                        ' The session entry records which command caused the redirect, keyed by
                        ' screen. For example, source screen "S1" stores "F" under "S1CALLED".
                        Session.Add(StrSrceScrId & "CALLED", "F")
                        FnChangeColValues("evOprtnTag", Action)
                        ' The operation code is changed before the two save calls, so anything
                        ' they copy from the column values already carries the new code when the
                        ' next page loads.
                        AsgnEntColintoStorage()
                        'Common assignment
                        AsgnDsfldsintoSession()

                        If IsChildPage = True Then
                            ' Passing False to Response.Redirect does not end the response.
                            ' Execution leaves the Select and runs the trailing save calls a
                            ' second time. UrlEncode applies only to the MPT value; for example, a
                            ' posting value of "A B" is sent as "A+B". The other values are
                            ' appended as they stand. Child pages add "&CHILD=YES".
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACRMode & "&MID=" & StrActvMnuId & "&SCR=" & StrSrceScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrModPosting) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACRMode & "&MID=" & StrActvMnuId & "&SCR=" & StrSrceScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrModPosting) & "&SCRTYP=" & StrScrType, False)

                        End If
                    Else
                        ' Draft and Confirm (at the Confirm branch) are the only commands that
                        ' pass True as the third argument of FnChangeColValues.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcDraftAction()
                    End If


                ' The main-page command has no view-mode check and never redirects. It always sets
                ' the code to "V" and opens the main page through ProcMainPgOpenAction.
                Case "V" ' Main page

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "View")
                    End If

                    FnChangeColValues("evOprtnTag", Action)

                    ProcMainPgOpenAction()
                ' Delete uses the same redirect-or-process pattern, storing "D" in session before
                ' redirecting.
                Case "D" ' Delete

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Delete")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then

                        Session.Add(StrSrceScrId & "CALLED", "D")
                        FnChangeColValues("evOprtnTag", Action)

                        AsgnEntColintoStorage()
                        'Common assignment
                        AsgnDsfldsintoSession()

                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACRMode & "&MID=" & StrActvMnuId & "&SCR=" & StrSrceScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrModPosting) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACRMode & "&MID=" & StrActvMnuId & "&SCR=" & StrSrceScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrModPosting) & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ' Outside view mode, the delete runs on this page after the code is set to
                        ' "D".
                        ProcDeleteAction()
                    End If


                ' Add uses the same pattern with "N".
                Case "N" 'Add
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Add")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then

                        Session.Add(StrSrceScrId & "CALLED", "N")
                        FnChangeColValues("evOprtnTag", Action)

                        AsgnEntColintoStorage()
                        'Common assignment
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACRMode & "&MID=" & StrActvMnuId & "&SCR=" & StrSrceScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrModPosting) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACRMode & "&MID=" & StrActvMnuId & "&SCR=" & StrSrceScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrModPosting) & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcAddAction()
                    End If

                ' Modify uses the same pattern with "M". Outside view mode, it is handled by
                ' ProcEditAction.
                Case "M" 'Modify

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Modify")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then

                        Session.Add(StrSrceScrId & "CALLED", "M")
                        FnChangeColValues("evOprtnTag", Action)

                        AsgnEntColintoStorage()
                        'Common assignment
                        AsgnDsfldsintoSession()

                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACRMode & "&MID=" & StrActvMnuId & "&SCR=" & StrSrceScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrModPosting) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACRMode & "&MID=" & StrActvMnuId & "&SCR=" & StrSrceScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrModPosting) & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcEditAction()
                    End If

                ' Cancel is the one command whose flow depends on IsChildPage beyond the query
                ' string. It can also leave the function early, skipping the trailing saves.
                Case "Z" 'Cancel

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Cancel")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then

                        Session.Add(StrSrceScrId & "CALLED", "Z")
                        FnChangeColValues("evOprtnTag", Action)

                        AsgnEntColintoStorage()
                        'Common assignment
                        AsgnDsfldsintoSession()

                        ' Only a non-child page in view mode redirects here. Exit Function then
                        ' stops before the trailing saves. A child page in view mode has already
                        ' set the code to "Z" and saved the data, and it continues to the child
                        ' check below without redirecting.
                        If IsChildPage = False Then

                            Response.Redirect(StrAddPageName & "?ACR=" & StrACRMode & "&MID=" & StrActvMnuId & "&SCR=" & StrSrceScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrModPosting) & "&SCRTYP=" & StrScrType, False)

                            Exit Function

                        End If
                    End If

                    ' On a child page, ProcBtnUp runs whether or not the page was in view mode,
                    ' and "BtnUp" is stored under Session("BtnTriggered"). On the non-view child
                    ' path the operation code is left unchanged. Both child paths exit before the
                    ' trailing saves.
                    If IsChildPage = True Then
                        ProcBtnUp()
                        Session("BtnTriggered") = "BtnUp"
                        Exit Function
                    Else
                        ' Only a non-child page outside view mode switches the code to "Z" and
                        ' runs ProcCancelAction.
                        FnChangeColValues("evOprtnTag", Action)
                        ProcCancelAction()
                    End If
                ' Confirm uses the same pattern with "C".
                Case "C" 'Confirm

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Confirm")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then

                        Session.Add(StrSrceScrId & "CALLED", "C")
                        FnChangeColValues("evOprtnTag", Action)

                        AsgnEntColintoStorage()
                        'Common assignment
                        AsgnDsfldsintoSession()

                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACRMode & "&MID=" & StrActvMnuId & "&SCR=" & StrSrceScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrModPosting) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACRMode & "&MID=" & StrActvMnuId & "&SCR=" & StrSrceScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrModPosting) & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' As with Draft, True is passed as the third argument before
                        ' ProcConfirmAction runs.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcConfirmAction()
                    End If

                ' Approve uses the same pattern with "A". Its audit label is "Approval", not the
                ' command name.
                Case "A" 'Approve

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Approval")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then

                        Session.Add(StrSrceScrId & "CALLED", "A")
                        FnChangeColValues("evOprtnTag", Action)

                        AsgnEntColintoStorage()
                        'Common assignment
                        AsgnDsfldsintoSession()

                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACRMode & "&MID=" & StrActvMnuId & "&SCR=" & StrSrceScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrModPosting) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACRMode & "&MID=" & StrActvMnuId & "&SCR=" & StrSrceScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrModPosting) & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcApprovalAction()
                    End If

                ' Reject uses the same pattern with "R".
                Case "R" 'Reject

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Reject")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then

                        Session.Add(StrSrceScrId & "CALLED", "R")
                        FnChangeColValues("evOprtnTag", Action)

                        AsgnEntColintoStorage()
                        'Common assignment
                        AsgnDsfldsintoSession()

                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACRMode & "&MID=" & StrActvMnuId & "&SCR=" & StrSrceScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrModPosting) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACRMode & "&MID=" & StrActvMnuId & "&SCR=" & StrSrceScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrModPosting) & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcRejectAction()
                    End If

                ' Clear uses the same pattern with "L".
                Case "L" 'Clear

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Clear")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then

                        Session.Add(StrSrceScrId & "CALLED", "L")
                        FnChangeColValues("evOprtnTag", Action)

                        AsgnEntColintoStorage()
                        'Common assignment
                        AsgnDsfldsintoSession()

                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACRMode & "&MID=" & StrActvMnuId & "&SCR=" & StrSrceScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrModPosting) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACRMode & "&MID=" & StrActvMnuId & "&SCR=" & StrSrceScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrModPosting) & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' Unlike the other process paths, Clear does not change the operation code
                        ' before its handler. ProcClearAction therefore runs under whatever code
                        ' was already set.
                        ProcClearAction()
                    End If

                ' Print never redirects and has no view-mode check.
                Case "P" 'Print

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Print")
                    End If

                    ' The code is "P" only while ProcPrintAction runs, then it is restored from
                    ' ViewState("PreTBAction"). That value is the last character of the code as it
                    ' stood when this call began. For example, a page showing "M" prints under "P"
                    ' and returns to "M". If ProcPrintAction throws, the restore is skipped.
                    FnChangeColValues("evOprtnTag", Action)
                    ProcPrintAction()
                    FnChangeColValues("evOprtnTag", ViewState("PreTBAction"))

                ' History uses the same pattern with "H".
                Case "H" 'History

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then

                        Session.Add(StrSrceScrId & "CALLED", "H")
                        FnChangeColValues("evOprtnTag", Action)

                        AsgnEntColintoStorage()
                        'Common assignment
                        AsgnDsfldsintoSession()

                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACRMode & "&MID=" & StrActvMnuId & "&SCR=" & StrSrceScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrModPosting) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACRMode & "&MID=" & StrActvMnuId & "&SCR=" & StrSrceScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrModPosting) & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetHistoryAction()
                    End If

                ' GetDraft uses the same pattern with "G".
                Case "G" ' GetDraft

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then

                        Session.Add(StrSrceScrId & "CALLED", "G")
                        FnChangeColValues("evOprtnTag", Action)

                        AsgnEntColintoStorage()
                        'Common assignment
                        AsgnDsfldsintoSession()

                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACRMode & "&MID=" & StrActvMnuId & "&SCR=" & StrSrceScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrModPosting) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACRMode & "&MID=" & StrActvMnuId & "&SCR=" & StrSrceScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrModPosting) & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetDraftAction()
                    End If

                ' GetUnauthorised uses the same pattern with "U". Outside view mode, it is handled
                ' by ProcGetUnauthorised.
                Case "U" 'GetUnauthorised

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then

                        Session.Add(StrSrceScrId & "CALLED", "U")
                        FnChangeColValues("evOprtnTag", Action)

                        AsgnEntColintoStorage()
                        'Common assignment
                        AsgnDsfldsintoSession()

                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACRMode & "&MID=" & StrActvMnuId & "&SCR=" & StrSrceScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrModPosting) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACRMode & "&MID=" & StrActvMnuId & "&SCR=" & StrSrceScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrModPosting) & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetUnauthorised()
                    End If
                ' Execute uses the same pattern with "E". In view mode it redirects like the
                ' others.
                Case "E" 'Execute
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Execute")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then

                        Session.Add(StrSrceScrId & "CALLED", "E")
                        FnChangeColValues("evOprtnTag", Action)

                        AsgnEntColintoStorage()
                        'Common assignment
                        AsgnDsfldsintoSession()

                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACRMode & "&MID=" & StrActvMnuId & "&SCR=" & StrSrceScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrModPosting) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACRMode & "&MID=" & StrActvMnuId & "&SCR=" & StrSrceScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrModPosting) & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' Outside view mode, Execute behaves like Print: the code is "E" only
                        ' while ProcExecuteAction runs, then it is restored from
                        ' ViewState("PreTBAction"), the last character of the code before this
                        ' call.
                        FnChangeColValues("evOprtnTag", Action)
                        ProcExecuteAction()
                        FnChangeColValues("evOprtnTag", ViewState("PreTBAction"))
                    End If

            End Select

            ' Store page enrichment values to nested collection for each stroing
            AsgnEntColintoStorage()
            ' Store data to session
            AsgnDsfldsintoSession()

        Catch ex As Exception
            ' Throw without an argument rethrows the same exception with its stack trace intact.
            ' Failures from an audit call, a redirect, a handler or the save calls all reach the
            ' caller. No cleanup or state reset happens here, so an operation code changed before
            ' the failure stays changed.
            Throw
        End Try
    End Function

#End Region

End Class
End Namespace
