' Turns a toolbar button code into a page action. Each single-letter code in the Select Case first
' writes an audit row unless blnFrmShowMsg is True. If the tag read with
' FnRtnColValue("evOprtnTag") is "V", most codes save page state and redirect to StrAddPageName
' with the screen's query values. Otherwise they pass the code to FnChangeColValues and call the
' matching Proc routine on this page. ViewState("PreTBAction") holds the tag that was current
' before the click, so print and execute can put it back. Unless a branch exits early,
' AsgnEntColintoStorage and AsgnDsfldsintoSession run again after the Select.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web
Imports System.Drawing.Color
Imports System.Web.UI.WebControls.ListItem

Imports WELNONO
Imports WELNONOFRW.FRW

Namespace WELNONO
Partial Public Class UL_SAMSequenceCreator_Add
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Action is one of the letters F, V, D, N, M, Z, C, A, R, L, P, H, G, U or E. Any other value
    ''' matches no Case and only reaches the two storage calls at the end. Passing blnFrmShowMsg as
    ''' True skips the audit insert in every branch but changes nothing else.
    ''' </summary>
    Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try
            ' Right(..., 1) keeps only the last character of the stored tag, so the comparison is
            ' against a single letter such as "V" or "M".
            If blnFrmShowMsg = False And Right(FnRtnColValue("evOprtnTag"), 1) = Action Then
            End If
            ' The tag is captured before any branch changes it. P and E read it back afterwards;
            ' for example, a tag of "M" becomes "P" during printing and then returns to "M".
            ViewState("PreTBAction") = Right(FnRtnColValue("evOprtnTag"), 1)
            ' Positions 1 to 4 of the hidden query-string value become MID, SCR, MPT and ACR in
            ' the redirect URLs. Of these, only MPT is URL-encoded when the URL is built, and SCR
            ' also prefixes the session key written before a redirect.
            Dim strMID = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim strScreenId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            Dim strMPT = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            Dim strACRMode = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            ' Most cases share one shape: an audit row labelled with the action's name, then a
            ' redirect path when the tag is "V" and an in-page path otherwise. V and P have no
            ' redirect path. Z and L differ in their in-page handling.
            Select Case Action
                Case "F"
                    If blnFrmShowMsg = False Then
                        ' The audit call receives the session values UNQID and evUsrId, MID from
                        ' position 1, today's date formatted with Global_asax.DateFormat, and the
                        ' label "Draft".
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Draft")
                    End If
                    ' A tag of "V" means the page is in the state that hands off to the add page,
                    ' so the action is carried there instead of being processed here.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        ' The key is the screen id followed by "CALLED", and the value is the
                        ' action letter. This lets the redirected page see which button started
                        ' the request. Session.Add replaces any value already under that key.
                        Session.Add(strScreenId & "CALLED", "F")
                        ' The tag is changed before the two storage calls, so the state saved
                        ' ahead of the redirect already holds the new action letter.
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        ' Child pages add CHILD=YES to the URL. Apart from that, the two redirect
                        ' strings are identical.
                        If IsChildPage Then
                            ' Passing False as the second argument to Response.Redirect does not
                            ' end the response. Execution therefore leaves the Select and runs the
                            ' storage calls at the end of the method a second time.
                            Response.Redirect(StrAddPageName & "?ACR=" & strACRMode & "&MID=" & strMID & "&SCR=" & strScreenId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACRMode & "&MID=" & strMID & "&SCR=" & strScreenId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' Draft passes True as the third argument to FnChangeColValues, as Confirm
                        ' does. Most other branches pass False.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcDraftAction()
                    End If

                ' View has no redirect branch. It sets the tag to "V" and opens the main page
                ' whatever the previous tag was.
                Case "V"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "View")
                    End If
                    FnChangeColValues("evOprtnTag", Action, False)
                    ' Once this returns, the tag read by the next toolbar click is "V", so that
                    ' click will take the redirect path.
                    ProcMainPgOpenAction()

                Case "D"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Delete")
                    End If
                    ' Delete follows the shared pattern. From a "V" tag it redirects with "D"
                    ' stored under the screen key; otherwise it sets the tag and runs
                    ' ProcDeleteAction.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScreenId & "CALLED", "D")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACRMode & "&MID=" & strMID & "&SCR=" & strScreenId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACRMode & "&MID=" & strMID & "&SCR=" & strScreenId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcDeleteAction()
                    End If

                ' Add from a "V" tag goes through the same redirect. From any other tag, it sets
                ' the tag to "N" and calls ProcAddAction on this page.
                Case "N"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Add")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScreenId & "CALLED", "N")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACRMode & "&MID=" & strMID & "&SCR=" & strScreenId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACRMode & "&MID=" & strMID & "&SCR=" & strScreenId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcAddAction()
                    End If

                ' Modify records the "Modify" audit label. It then either redirects with "M" or
                ' sets the tag and calls ProcEditAction.
                Case "M"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Modify")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScreenId & "CALLED", "M")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACRMode & "&MID=" & strMID & "&SCR=" & strScreenId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACRMode & "&MID=" & strMID & "&SCR=" & strScreenId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcEditAction()
                    End If

                ' Cancel is the only case whose redirect path ends the method early, and only for
                ' non-child pages.
                Case "Z"

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Cancel")
                    End If
                    ' On a child page with a "V" tag, the state is saved but no redirect happens.
                    ' Control then falls through to the child-page block below.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScreenId & "CALLED", "Z")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If Not IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACRMode & "&MID=" & strMID & "&SCR=" & strScreenId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType, False)
                            ' Exit Function here skips the final storage calls. They are not
                            ' needed because AsgnEntColintoStorage and AsgnDsfldsintoSession have
                            ' just run.
                            Exit Function
                        End If
                    End If
                    ' Child pages never run ProcCancelAction and never set the tag to "Z". They
                    ' run ProcBtnUp, record "BtnUp" in Session("BtnTriggered"), and exit before
                    ' the final storage calls.
                    If IsChildPage Then
                        ProcBtnUp()
                        Session("BtnTriggered") = "BtnUp"
                        Exit Function
                    Else
                        ' Only the non-child path reaches here, with the tag set to "Z" before
                        ' ProcCancelAction runs.
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcCancelAction()
                    End If

                ' Confirm passes True to FnChangeColValues on its in-page path, the same as Draft.
                Case "C"

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Confirm")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScreenId & "CALLED", "C")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACRMode & "&MID=" & strMID & "&SCR=" & strScreenId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACRMode & "&MID=" & strMID & "&SCR=" & strScreenId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcConfirmAction()
                    End If
                ' Approval follows the shared pattern. It redirects with "A" from a "V" tag,
                ' otherwise it runs ProcApprovalAction.
                Case "A"

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Approval")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScreenId & "CALLED", "A")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACRMode & "&MID=" & strMID & "&SCR=" & strScreenId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACRMode & "&MID=" & strMID & "&SCR=" & strScreenId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcApprovalAction()
                    End If

                ' Reject follows the shared pattern. It redirects with "R" from a "V" tag,
                ' otherwise it runs ProcRejectAction.
                Case "R"

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Reject")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScreenId & "CALLED", "R")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACRMode & "&MID=" & strMID & "&SCR=" & strScreenId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACRMode & "&MID=" & strMID & "&SCR=" & strScreenId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcRejectAction()
                    End If

                ' Clear writes the "Clear" audit label. Its redirect path matches the other cases.
                Case "L"

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Clear")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScreenId & "CALLED", "L")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACRMode & "&MID=" & strMID & "&SCR=" & strScreenId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACRMode & "&MID=" & strMID & "&SCR=" & strScreenId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' On this path the tag is not changed before ProcClearAction runs. It
                        ' keeps whatever letter was current when the button was clicked.
                        ProcClearAction()
                    End If

                ' Print has no "V" check and never redirects. The tag is "P" only while
                ' ProcPrintAction runs.
                Case "P"

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Print")
                    End If
                    FnChangeColValues("evOprtnTag", Action, False)
                    ProcPrintAction()
                    ' ViewState("PreTBAction") is the single letter captured at the start of the
                    ' method, so printing leaves the tag as it was before the click.
                    FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False) 'Setting previous Tag


                ' History redirects with "H" from a "V" tag, otherwise it runs
                ' ProcGetHistoryAction.
                Case "H"

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScreenId & "CALLED", "H")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACRMode & "&MID=" & strMID & "&SCR=" & strScreenId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACRMode & "&MID=" & strMID & "&SCR=" & strScreenId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetHistoryAction()
                    End If

                ' GetDraft redirects with "G" from a "V" tag, otherwise it runs
                ' ProcGetDraftAction.
                Case "G"

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScreenId & "CALLED", "G")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACRMode & "&MID=" & strMID & "&SCR=" & strScreenId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACRMode & "&MID=" & strMID & "&SCR=" & strScreenId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetDraftAction()
                    End If

                ' GetUnauthorised redirects with "U" from a "V" tag, otherwise it runs
                ' ProcGetUnauthorised.
                Case "U"

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScreenId & "CALLED", "U")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACRMode & "&MID=" & strMID & "&SCR=" & strScreenId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACRMode & "&MID=" & strMID & "&SCR=" & strScreenId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetUnauthorised()
                    End If

                ' Execute restores the previous tag only on its in-page path. After a redirect,
                ' the tag stays "E".
                Case "E"

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Execute")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScreenId & "CALLED", "E")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACRMode & "&MID=" & strMID & "&SCR=" & strScreenId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACRMode & "&MID=" & strMID & "&SCR=" & strScreenId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcExecuteAction()
                        ' For example, a tag of "N" becomes "E" while ProcExecuteAction runs and
                        ' then returns to "N".
                        FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False) 'Setting previous Tag
                    End If
            End Select
            ' This runs after every branch that does not exit early, including the redirect paths
            ' and unmatched codes. It saves the tag and field values as they stand after the
            ' action.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
        Catch
            ' The bare Throw rethrows the caught exception to the caller. The method has no
            ' handling of its own.
            Throw
        End Try
    End Function

End Class
End Namespace
