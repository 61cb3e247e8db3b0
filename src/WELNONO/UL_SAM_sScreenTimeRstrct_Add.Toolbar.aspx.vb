' Runs this page's toolbar commands, each given as a one-letter code. Most codes first write an
' audit-trail row with a matching label. Then either a Proc handler on this page runs, or, when
' the operation tag read through FnRtnColValue("evOprtnTag") is "V", the code is stored in
' session, page state is saved and the browser is sent to StrAddPageName with the values held in
' HdnPageQryStrVal. State carries across requests through that tag, ViewState("PreTBAction"),
' session keys and the storage routines called at the end.
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Microsoft.VisualBasic
Imports TTSelector
Imports System.Web.UI.Page
Imports OM_SysAdmin
Imports DAL_SysAdmin
Imports WELNONOFRW
Imports Global_asax
Imports WELNONO

Namespace WELNONO
Partial Public Class UL_SAM_sScreenTimeRstrct_Add
    Inherits System.Web.UI.Page

#Region "Toolbar Action "

    ''' <summary>
    ''' Action is one toolbar letter, and blnFrmShowMsg = True skips the audit insert for every
    ''' code. Before the Select, the last character of the current operation tag is kept in
    ''' ViewState("PreTBAction"), so the P and E handlers can put it back afterwards. A code that
    ''' matches no Case does nothing except the final save of entity and dataset state. The function
    ''' sets no return value.
    ''' </summary>
    Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False) As Object

        ' Any exception from an audit call, handler or redirect is rethrown to the caller. In that
        ' case the final storage calls at the end of the Try are skipped.
        Try

            If blnFrmShowMsg = False And Strings.Right(FnRtnColValue("evOprtnTag"), 1) = Action Then
            End If


            '-----------------------
            Me.ViewState("PreTBAction") = Strings.Right(FnRtnColValue("evOprtnTag"), 1)

            ' The four query values are read by position 1 to 4 from the same hidden field.
            ' Position 1 is also what every audit call passes as its fourth argument. All four are
            ' reused unchanged to rebuild the query string of each redirect below.
            Dim strMID As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim strScr As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            Dim strMPT As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            Dim strACR As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            '-----------------------
            Select Case Action

                ' Most codes below follow the pattern shown here: an optional audit row, then
                ' either the "V" redirect branch or a direct handler call. F is one of two codes
                ' (the other is C) that pass True as the third argument to FnChangeColValues in
                ' the handler branch. The rest pass False.
                Case "F"

                    If blnFrmShowMsg = False Then
                        ' The audit date is Now.Date, so the time of day is dropped, formatted
                        ' with Global_asax.DateFormat. The last argument is the label that tells
                        ' this action apart from the others.
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Draft")
                    End If

                    ' The redirect branch is taken only when the page is in the "V" state. The
                    ' action letter is stored under the screen value plus "CALLED". For example,
                    ' if strScr were "S1", Session("S1CALLED") would hold "F", which the target
                    ' page can read after the redirect.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScr & "CALLED", "F")
                        FnChangeColValues("evOprtnTag", Action, False)
                        ' Entity and dataset state are saved before the redirect so they survive
                        ' the move to the target page.
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If IsChildPage = True Then
                            ' Redirect is called with False, so the response is not ended.
                            ' Execution continues past End Select and the storage calls at the end
                            ' run again. Only MPT is URL-encoded; ACR, MID and SCR are
                            ' concatenated as they are. Child pages add "&CHILD=YES".
                            Response.Redirect(StrAddPageName & "?ACR=" + strACR + "&MID=" + strMID & "&SCR=" + strScr & "&MPT=" + System.Web.HttpUtility.UrlEncode(strMPT) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" + strACR + "&MID=" + strMID & "&SCR=" + strScr & "&MPT=" + System.Web.HttpUtility.UrlEncode(strMPT), False)
                        End If

                    Else
                        ' When the page is not in "V", the tag is switched to F and
                        ' ProcDraftAction runs on this same page.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcDraftAction()

                    End If

                    '-----------------------
                Case "V"

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "View")
                    End If
                    ' V never redirects and does not look at the current tag. Setting the tag to
                    ' "V" here is what makes later toolbar codes take their redirect branches.
                    FnChangeColValues("evOprtnTag", Action, False)
                    ProcMainPgOpenAction()



                    '-----------------------
                Case "D"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Delete")
                    End If

                    ' Same branching as F, but the handler branch passes False and calls
                    ' ProcDeleteAction.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScr & "CALLED", "D")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" + strACR + "&MID=" + strMID & "&SCR=" + strScr & "&MPT=" + System.Web.HttpUtility.UrlEncode(strMPT) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" + strACR + "&MID=" + strMID & "&SCR=" + strScr & "&MPT=" + System.Web.HttpUtility.UrlEncode(strMPT), False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcDeleteAction()
                    End If

                    '-----------------------
                Case "N"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Add")
                    End If

                    ' From "V", N records "N" and redirects. In any other state it sets the tag to
                    ' N and runs ProcAddAction directly.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScr & "CALLED", "N")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" + strACR + "&MID=" + strMID & "&SCR=" + strScr & "&MPT=" + System.Web.HttpUtility.UrlEncode(strMPT) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" + strACR + "&MID=" + strMID & "&SCR=" + strScr & "&MPT=" + System.Web.HttpUtility.UrlEncode(strMPT), False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcAddAction()
                    End If

                    '-----------------------
                Case "M"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Modify")
                    End If
                    ' From "V", M records "M" and redirects. Otherwise the tag becomes M and
                    ' ProcEditAction runs.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScr & "CALLED", "M")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" + strACR + "&MID=" + strMID & "&SCR=" + strScr & "&MPT=" + System.Web.HttpUtility.UrlEncode(strMPT) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" + strACR + "&MID=" + strMID & "&SCR=" + strScr & "&MPT=" + System.Web.HttpUtility.UrlEncode(strMPT), False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcEditAction()
                    End If

                    '-----------------------
                Case "Z"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Cancel")
                    End If

                    ' Z breaks the usual pattern. From "V" on a non-child page, it records Z,
                    ' saves, redirects and leaves the function, skipping the final save. From "V"
                    ' on a child page, it records Z and saves but does not redirect, and control
                    ' falls through to ProcBtnUp below.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScr & "CALLED", "Z")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = False Then
                            Response.Redirect(StrAddPageName & "?ACR=" + strACR + "&MID=" + strMID & "&SCR=" + strScr & "&MPT=" + System.Web.HttpUtility.UrlEncode(strMPT), False)
                            Exit Function
                        End If

                    End If

                    ' On a child page, ProcBtnUp runs whatever the tag is, and the tag is not
                    ' changed to Z. Only a non-child page sets the tag to Z and runs
                    ' ProcCancelAction.
                    If IsChildPage = True Then
                        ProcBtnUp()
                        ' "BtnUp" is written to Session("BtnTriggered") after ProcBtnUp returns.
                        ' The Exit Function that follows skips the final storage calls.
                        Session("BtnTriggered") = "BtnUp"
                        Exit Function
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcCancelAction()
                    End If


                    '-----------------------
                Case "C"

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Confirm")
                    End If

                    ' C mirrors F. The handler branch passes True as the third argument and then
                    ' runs ProcConfirmAction.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScr & "CALLED", "C")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" + strACR + "&MID=" + strMID & "&SCR=" + strScr & "&MPT=" + System.Web.HttpUtility.UrlEncode(strMPT) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" + strACR + "&MID=" + strMID & "&SCR=" + strScr & "&MPT=" + System.Web.HttpUtility.UrlEncode(strMPT), False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcConfirmAction()
                    End If

                    '-----------------------

                Case "A"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Approval")
                    End If

                    ' From "V", A redirects. Otherwise the tag becomes A and ProcApprovalAction
                    ' runs.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScr & "CALLED", "A")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" + strACR + "&MID=" + strMID & "&SCR=" + strScr & "&MPT=" + System.Web.HttpUtility.UrlEncode(strMPT) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" + strACR + "&MID=" + strMID & "&SCR=" + strScr & "&MPT=" + System.Web.HttpUtility.UrlEncode(strMPT), False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcApprovalAction()

                    End If

                    '-----------------------
                Case "R"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Reject")
                    End If
                    ' From "V", R redirects. Otherwise the tag becomes R and ProcRejectAction
                    ' runs.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScr & "CALLED", "R")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If IsChildPage = True Then


                            Response.Redirect(StrAddPageName & "?ACR=" + strACR + "&MID=" + strMID & "&SCR=" + strScr & "&MPT=" + System.Web.HttpUtility.UrlEncode(strMPT) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" + strACR + "&MID=" + strMID & "&SCR=" + strScr & "&MPT=" + System.Web.HttpUtility.UrlEncode(strMPT), False)
                        End If

                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcRejectAction()

                    End If

                    '-----------------------
                Case "L"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Clear")
                    End If
                    ' The redirect branch matches the other codes. Only the "V" branch changes the
                    ' tag.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScr & "CALLED", "L")
                        FnChangeColValues("evOprtnTag", Action, False)

                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()


                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" + strACR + "&MID=" + strMID & "&SCR=" + strScr & "&MPT=" + System.Web.HttpUtility.UrlEncode(strMPT) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" + strACR + "&MID=" + strMID & "&SCR=" + strScr & "&MPT=" + System.Web.HttpUtility.UrlEncode(strMPT), False)
                        End If

                    Else
                        ' Unlike every other handler branch, L calls ProcClearAction without
                        ' calling FnChangeColValues, so the operation tag keeps its current value.
                        ProcClearAction()

                    End If


                    '-----------------------

                Case "P"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Print")
                    End If

                    ' P has no "V" check and never redirects. The tag is P only while
                    ' ProcPrintAction runs, then the saved value is put back. For example, a tag
                    ' of "M" becomes "P" during printing and "M" again afterwards.
                    FnChangeColValues("evOprtnTag", Action, False)
                    ProcPrintAction()
                    ' The restored value is the single last character kept in ViewState. If the
                    ' tag held more than one character before the call, only its last character
                    ' comes back.
                    FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"), False)
                    '-----------------------
                Case "H"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                    End If
                    ' From "V", H redirects. Otherwise the tag becomes H and ProcGetHistoryAction
                    ' runs.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScr & "CALLED", "H")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" + strACR + "&MID=" + strMID & "&SCR=" + strScr & "&MPT=" + System.Web.HttpUtility.UrlEncode(strMPT) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" + strACR + "&MID=" + strMID & "&SCR=" + strScr & "&MPT=" + System.Web.HttpUtility.UrlEncode(strMPT), False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetHistoryAction()
                    End If

                    '-----------------------

                Case "G"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                    End If
                    ' From "V", G redirects. Otherwise the tag becomes G and ProcGetDraftAction
                    ' runs.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScr & "CALLED", "G")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" + strACR + "&MID=" + strMID & "&SCR=" + strScr & "&MPT=" + System.Web.HttpUtility.UrlEncode(strMPT) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" + strACR + "&MID=" + strMID & "&SCR=" + strScr & "&MPT=" + System.Web.HttpUtility.UrlEncode(strMPT), False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetDraftAction()
                    End If


                    '-----------------------

                Case "U"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                    End If
                    ' From "V", U redirects. Otherwise the tag becomes U and ProcGetUnauthorised
                    ' runs.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScr & "CALLED", "U")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" + strACR + "&MID=" + strMID & "&SCR=" + strScr & "&MPT=" + System.Web.HttpUtility.UrlEncode(strMPT) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" + strACR + "&MID=" + strMID & "&SCR=" + strScr & "&MPT=" + System.Web.HttpUtility.UrlEncode(strMPT), False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetUnauthorised()
                    End If

                    '-----------------------
                Case "E"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Execute")
                    End If
                    ' From "V", E redirects and the tag stays "E". Only the handler branch below
                    ' restores the previous tag afterwards.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScr & "CALLED", "E")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" + strACR + "&MID=" + strMID & "&SCR=" + strScr & "&MPT=" + System.Web.HttpUtility.UrlEncode(strMPT) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" + strACR + "&MID=" + strMID & "&SCR=" + strScr & "&MPT=" + System.Web.HttpUtility.UrlEncode(strMPT), False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcExecuteAction()
                        ' As with P, the previous tag from ViewState("PreTBAction") is put back
                        ' once ProcExecuteAction returns. The tag is "E" only while the action
                        ' runs.
                        FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"), False)
                    End If

                    '-----------------------
            End Select

            ' These calls run for every path that does not leave early through Exit Function,
            ' including unknown codes. On redirect branches they run a second time, after the
            ' redirect has been issued, because Redirect(..., False) lets execution continue.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()

        Catch ex As Exception
            ' Throw without an argument rethrows the same exception and keeps its original stack
            ' trace.
            Throw
        End Try

    End Function

#End Region


End Class
End Namespace
