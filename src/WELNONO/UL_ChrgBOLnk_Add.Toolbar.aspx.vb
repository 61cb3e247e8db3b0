' Handles the page's toolbar by turning a one-letter action code into an audit entry and then
' either a redirect or a call to the matching Proc routine. The current operation tag in the
' entity column "evOprtnTag" decides the path. When it is "V", the action letter is stored in
' Session, page state is saved, and the browser is sent to StrAddPageName with the query values
' carried forward. Otherwise the tag is set to the action and the handler runs on this page. The
' tag held before the call is kept in ViewState so Print and Execute can put it back.
Imports System.Data.OleDb
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports OM_SysAdmin
Imports TTDateWeb
Imports System.Xml.XPath
Imports WELNONOFRW

Namespace WELNONO
Partial Public Class UL_ChrgBOLnk_Add
    Inherits System.Web.UI.Page

#Region "Toolbar Methods"

#Region "Toolbar Methods"

    ''' <summary>
    ''' Runs one toolbar action. Action is a one-letter code (F, V, D, N, M, Z, C, A, R, L, P, H, G,
    ''' U, E). When blnFrmShowMsg is True, every audit insert is skipped and the action logic itself
    ''' still runs. Codes not listed fall through the Select, so only the storage calls at the end
    ''' run.
    ''' </summary>
    Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try
            If blnFrmShowMsg = False _
                    And Right(FnRtnColValue("evOprtnTag"), 1) = Action Then
            End If
            ' Stores the last character of the current tag before any case changes it, so Print
            ' and Execute can restore it afterwards. For example, a tag of "M" stores "M", and
            ' after printing the tag goes back to "M".
            Me.ViewState("PreTBAction") = Right(FnRtnColValue("evOprtnTag"), 1)
            'Getting Query String Values
            Dim strMID As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim strCurScr As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            Dim strMPT As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            Dim strACR As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            ' Each case has the same shape: an optional audit row, then either the view-mode
            ' redirect or an in-page handler. Only the audit label, the handler and a few steps
            ' differ between cases.
            Select Case Action
                Case "F"
                    If blnFrmShowMsg = False Then
                        ' The audit row takes the session's UNQID, the literal "Screen", the user
                        ' id, the MID value from position 1, today's date formatted with
                        ' Global_asax.DateFormat, and a label naming the action.
                        objAudTrl.FnCallFrmUIInsertAudit(
                                    Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Draft")
                    End If

                    ' In view mode the action does not run here; it is handed to the add page
                    ' instead. The Session key is the screen code followed by "CALLED". For screen
                    ' code "X1" and action F, Session("X1CALLED") becomes "F", which the target
                    ' page can read.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add((strCurScr) & "CALLED", "F")
                        FnChangeColValues("evOprtnTag", Action)
                        ' Entity columns and dataset fields are saved before the redirect so the
                        ' new tag and the screen data are in storage when the target page loads.
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        ' Child pages get an extra "&CHILD=YES". Only MPT is URL-encoded; ACR,
                        ' MID, SCR and SCRTYP go into the query string as they are.
                        If IsChildPage Then
                            ' Redirect with False does not end the response, so execution
                            ' continues after End Select and the storage calls at the end run a
                            ' second time.
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strCurScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)

                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strCurScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' Draft passes True as a third argument to FnChangeColValues, as Confirm
                        ' does; the other cases use the two-argument form.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcDraftAction()
                    End If

                Case "V"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(
                                    Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "View")
                    End If
                    ' View has no redirect branch: it always sets the tag to V and reopens the
                    ' main page through ProcMainPgOpenAction.
                    FnChangeColValues("evOprtnTag", Action)
                    ProcMainPgOpenAction()


                Case "D"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(
                                    Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Delete")
                    End If

                    ' Delete follows the shared pattern: in view mode it records "D" and
                    ' redirects, otherwise it runs ProcDeleteAction on this page.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add((strCurScr) & "CALLED", "D")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strCurScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)

                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strCurScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType, False)
                        End If

                    Else
                        FnChangeColValues("evOprtnTag", Action)

                        ProcDeleteAction()
                    End If


                Case "N"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(
                                    Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Add")
                    End If
                    ' Add records "N" and redirects from view mode; in any other mode it sets the
                    ' tag to N and calls ProcAddAction.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add((strCurScr) & "CALLED", "N")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strCurScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)

                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strCurScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType, False)
                        End If

                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcAddAction()
                    End If
                Case "M"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(
                                    Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Modify")
                    End If
                    ' Modify records "M" and redirects from view mode; otherwise ProcEditAction
                    ' runs after the tag is set to M.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add((strCurScr) & "CALLED", "M")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strCurScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)

                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strCurScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType, False)
                        End If

                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcEditAction()
                    End If


                Case "Z"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(
                                Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Cancel")
                    End If
                    ' Cancel breaks the shared pattern. From view mode a non-child page redirects
                    ' and leaves at once. A child page in view mode saves state but does not
                    ' redirect, and goes on to the child branch below.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add((strCurScr) & "CALLED", "Z")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If Not IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strCurScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType, False)
                            ' Leaving here skips the final storage calls, which already ran just
                            ' above.
                            Exit Function
                        End If
                    End If
                    ' A child page never runs ProcCancelAction. It calls ProcBtnUp and marks
                    ' Session("BtnTriggered") as "BtnUp" instead. When the tag was not V, the tag
                    ' is left unchanged on this path.
                    If IsChildPage Then
                        ProcBtnUp()
                        Session("BtnTriggered") = "BtnUp"
                        ' Exiting here skips the storage calls after End Select, so ProcBtnUp is
                        ' the last step for a child-page cancel.
                        Exit Function
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcCancelAction()
                    End If


                Case "C"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(
                                Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Confirm")


                    End If
                    ' Confirm records "C" for the add page from view mode; otherwise it sets the
                    ' tag with the True flag and runs ProcConfirmAction.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add((strCurScr) & "CALLED", "C")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strCurScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)

                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strCurScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType, False)

                        End If

                    Else
                        FnChangeColValues("evOprtnTag", Action, True)

                        ProcConfirmAction()

                    End If

                Case "A"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(
                                Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Approval")


                    End If
                    ' Approval records "A" and redirects from view mode; otherwise the tag becomes
                    ' A and ProcApprovalAction runs.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add((strCurScr) & "CALLED", "A")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strCurScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)

                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strCurScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType, False)

                        End If

                    Else
                        FnChangeColValues("evOprtnTag", Action)

                        ProcApprovalAction()
                    End If


                Case "R"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(
                                Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Reject")


                    End If
                    ' Reject records "R" and redirects from view mode; otherwise the tag becomes R
                    ' and ProcRejectAction runs.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add((strCurScr) & "CALLED", "R")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strCurScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)

                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strCurScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType, False)

                        End If

                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcRejectAction()
                    End If


                Case "L"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(
                                Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Clear")


                    End If
                    ' Clear records "L" and redirects from view mode. Outside view mode, the
                    ' non-view branch below leaves the tag untouched.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add((strCurScr) & "CALLED", "L")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strCurScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)

                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strCurScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType, False)

                        End If

                    Else
                        ' No FnChangeColValues call precedes ProcClearAction, so after Clear the
                        ' tag keeps the value it had before the click.
                        ProcClearAction()

                    End If

                Case "P"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(
                                      Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Print")
                    End If
                    ' Print has no view-mode redirect. The tag is set to P only while
                    ' ProcPrintAction runs, then set back to the character saved in ViewState at
                    ' the start. It is restored as a single character, because only the last
                    ' character was stored.
                    FnChangeColValues("evOprtnTag", Action)
                    ProcPrintAction()
                    FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"))

                Case "H"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(
                                 Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                    End If
                    ' History records "H" and redirects from view mode; otherwise
                    ' ProcGetHistoryAction runs with the tag set to H.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add((strCurScr) & "CALLED", "H")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strCurScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)

                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strCurScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType, False)

                        End If

                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetHistoryAction()

                    End If

                Case "G"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(
                                Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")

                    End If
                    ' Get Draft records "G" and redirects from view mode; otherwise the tag
                    ' becomes G and ProcGetDraftAction runs.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add((strCurScr) & "CALLED", "G")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strCurScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)

                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strCurScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType, False)

                        End If

                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetDraftAction()

                    End If

                Case "U"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(
                                 Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                    End If
                    ' Get Unauthorised records "U" and redirects from view mode; otherwise the tag
                    ' becomes U and ProcGetUnauthorised runs.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add((strCurScr) & "CALLED", "U")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strCurScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)

                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strCurScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType, False)

                        End If

                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetUnauthorised()

                    End If
                Case "E"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(
                              Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Execute")
                    End If
                    ' Execute records "E" and redirects from view mode, like the others. Unlike
                    ' Print, the previous tag is restored only in the non-view branch, so a
                    ' view-mode Execute leaves the tag at E.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add((strCurScr) & "CALLED", "E")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strCurScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)

                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strCurScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType, False)

                        End If

                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcExecuteAction()
                        ' Puts back the tag saved before the switch, as Print does, so Execute
                        ' does not leave the screen in an E state.
                        FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"))
                    End If
            End Select
            ' This final save runs after every case except the Cancel exits. It also runs after
            ' the redirects, since those were issued with False, so any tag change made inside a
            ' handler is saved too.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
        Catch ex As Exception
            ' A bare Throw passes the original exception and its stack trace up to the caller
            ' unchanged; the function itself does no error handling.
            Throw
        End Try
    End Function

#End Region

#End Region

End Class
End Namespace
