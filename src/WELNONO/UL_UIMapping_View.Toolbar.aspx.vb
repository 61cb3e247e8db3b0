' Dispatches a one-letter toolbar action for this page: it writes an audit entry, updates the
' page's evOprtnTag value, and then either runs the matching Proc handler in place or saves page
' state to session and redirects to the page named by StrAddPageName. The redirect path is taken
' when the tag is "V" before the action. The four navigation values unpacked from HdnPageQryStrVal
' are rebuilt into that redirect's query string. The tag is read before any branch changes it, and
' ViewState("PreTBAction") keeps its prior last character so the Execute branch can restore it.
Namespace WELNONO
Partial Public Class UL_UIMapping_View
    Inherits System.Web.UI.Page

#Region "Toolbar Actions"

    ''' <summary>
    ''' Action is one of the letters handled below; a letter with no Case only records the
    ''' pre-action tag and re-saves state. Passing True for blnFrmShowMsg skips every audit call,
    ''' but the tag change and the action still run. Nothing is assigned to the function's return
    ''' value.
    ''' </summary>
    Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try
            If blnFrmShowMsg = False And Microsoft.VisualBasic.Right(FnRtnColValue("evOprtnTag"), 1) = Action Then
            End If
            ' Captures the tag's last character before any branch overwrites it. For example, a
            ' tag of "M" stores "M", and the Execute branch later writes it back.
            ViewState("PreTBAction") = Microsoft.VisualBasic.Right(FnRtnColValue("evOprtnTag"), 1)
            ' Positions 1 to 4 of the hidden field map to the MID, SCR, MPT and ACR query-string
            ' parameters used in every redirect below. evPgeScrId also prefixes the per-screen
            ' session key.
            Dim evPgeMId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim evPgeScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            Dim evPgeMPrctId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            Dim evAcId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            ' Every branch except "V" and "P" follows one pattern. When the current tag is "V", it
            ' marks the session, switches the tag, saves state and redirects. Otherwise it
            ' switches the tag and calls the branch's handler on this page.
            Select Case Action
                Case "F"
                    ' The audit entry passes the page hidden value at position 1 (the same value
                    ' as evPgeMId), today's date formatted with Global_asax.DateFormat, and a
                    ' label naming the action.
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Draft")
                    End If
                    ' This compares the whole tag value with "V", not only its last character as
                    ' in the ViewState capture above.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        ' Session.Add replaces any existing value for this key. The key is per
                        ' screen, for example SCR "12" gives "12CALLED", so the target page can
                        ' tell which action sent the user there.
                        Session.Add(evPgeScrId & "CALLED", "F")
                        FnChangeColValues("evOprtnTag", Action, False)
                        ' State has to be in session before the redirect, because the target page
                        ' can only pick it up from there.
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        ' Child pages add CHILD=YES. MPT is URL-encoded because it may contain
                        ' characters that are not safe in a query string; the other three values
                        ' are appended unencoded.
                        If IsChildPage Then
                            ' Passing False to Redirect does not end the response, so execution
                            ' continues after the Select and saves state once more at the bottom.
                            Response.Redirect(StrAddPageName & "?ACR=" & evAcId & "&MID=" & evPgeMId & "&SCR=" & evPgeScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(evPgeMPrctId) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & evAcId & "&MID=" & evPgeMId & "&SCR=" & evPgeScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(evPgeMPrctId), False)
                        End If
                    Else
                        ' Draft and Confirm are the only branches that pass True as the third
                        ' argument of FnChangeColValues; every other branch passes False.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcDraftAction()
                    End If

                ' View never redirects. It always switches the tag to "V" and reopens the main
                ' page in place, which makes the next toolbar action take the redirect path.
                Case "V"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "View")
                    End If
                    FnChangeColValues("evOprtnTag", Action, False)
                    ProcMainPgOpenAction()

                Case "D"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Delete")
                    End If
                    ' The Delete, Add, Modify, Approval, Reject, History, Get Draft, Get
                    ' Unauthorised and Execute branches follow the same order: switch the tag to
                    ' the action letter, then call the handler.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(evPgeScrId & "CALLED", "D")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & evAcId & "&MID=" & evPgeMId & "&SCR=" & evPgeScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(evPgeMPrctId) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & evAcId & "&MID=" & evPgeMId & "&SCR=" & evPgeScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(evPgeMPrctId), False)
                        End If
                    Else
                        ' The tag changes before ProcDeleteAction runs, so the handler already
                        ' sees "D" when it reads the tag.
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcDeleteAction()
                    End If

                Case "N"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Add")
                    End If
                    ' Same redirect sequence as Draft, with "N" stored under the screen's CALLED
                    ' key.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(evPgeScrId & "CALLED", "N")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & evAcId & "&MID=" & evPgeMId & "&SCR=" & evPgeScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(evPgeMPrctId) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & evAcId & "&MID=" & evPgeMId & "&SCR=" & evPgeScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(evPgeMPrctId), False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcAddAction()
                    End If

                Case "M"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Modify")
                    End If
                    ' Same redirect sequence, with "M" stored under the screen's CALLED key.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(evPgeScrId & "CALLED", "M")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & evAcId & "&MID=" & evPgeMId & "&SCR=" & evPgeScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(evPgeMPrctId) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & evAcId & "&MID=" & evPgeMId & "&SCR=" & evPgeScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(evPgeMPrctId), False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcEditAction()
                    End If

                ' Cancel differs from the other branches in two ways. A redirect happens only on
                ' non-child pages, and child pages always end by calling ProcBtnUp instead of
                ' ProcCancelAction.
                Case "Z"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Cancel")
                    End If
                    ' On a child page with tag "V", this block still sets the CALLED marker,
                    ' switches the tag and saves state, but then falls through to the child-page
                    ' handling below without redirecting.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(evPgeScrId & "CALLED", "Z")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = False Then
                            Response.Redirect(StrAddPageName & "?ACR=" & evAcId & "&MID=" & evPgeMId & "&SCR=" & evPgeScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(evPgeMPrctId), False)
                            ' Exit Function skips the final save at the bottom. State was already
                            ' saved just above, before the redirect.
                            Exit Function
                        End If
                    End If
                    ' For child pages, the Cancel handler is never called; control is handed to
                    ' ProcBtnUp.
                    If IsChildPage Then
                        ProcBtnUp()
                        ' The session flag records that the button-up path was taken. Exiting here
                        ' also skips the final save at the bottom.
                        Session("BtnTriggered") = "BtnUp"
                        Exit Function
                    Else
                        ' Only non-child pages reach this point, and only when the tag was not
                        ' "V".
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcCancelAction()
                    End If

                Case "C"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Confirm")
                    End If
                    ' Same redirect sequence, with "C" stored under the screen's CALLED key.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(evPgeScrId & "CALLED", "C")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & evAcId & "&MID=" & evPgeMId & "&SCR=" & evPgeScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(evPgeMPrctId) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & evAcId & "&MID=" & evPgeMId & "&SCR=" & evPgeScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(evPgeMPrctId), False)
                        End If
                    Else
                        ' The third argument is True here, as in the Draft branch.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcConfirmAction()
                    End If

                Case "A"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Approval")
                    End If
                    ' Same redirect sequence, with "A" stored under the screen's CALLED key.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(evPgeScrId & "CALLED", "A")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & evAcId & "&MID=" & evPgeMId & "&SCR=" & evPgeScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(evPgeMPrctId) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & evAcId & "&MID=" & evPgeMId & "&SCR=" & evPgeScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(evPgeMPrctId), False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcApprovalAction()
                    End If

                Case "R"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Reject")
                    End If
                    ' Same redirect sequence, with "R" stored under the screen's CALLED key.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(evPgeScrId & "CALLED", "R")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & evAcId & "&MID=" & evPgeMId & "&SCR=" & evPgeScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(evPgeMPrctId) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & evAcId & "&MID=" & evPgeMId & "&SCR=" & evPgeScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(evPgeMPrctId), False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcRejectAction()
                    End If

                Case "L"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Clear")
                    End If
                    ' Same redirect sequence, with "L" stored under the screen's CALLED key.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(evPgeScrId & "CALLED", "L")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & evAcId & "&MID=" & evPgeMId & "&SCR=" & evPgeScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(evPgeMPrctId) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & evAcId & "&MID=" & evPgeMId & "&SCR=" & evPgeScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(evPgeMPrctId), False)
                        End If
                    Else
                        ' Unlike the other non-redirect paths, Clear leaves the tag unchanged, so
                        ' ProcClearAction runs under whatever tag was current before.
                        ProcClearAction()
                    End If

                ' Print only audits and sets the tag to "P". No handler is called and no redirect
                ' happens from any tag.
                Case "P"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Print")
                    End If
                    FnChangeColValues("evOprtnTag", Action, False)

                Case "H"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                    End If
                    ' Same redirect sequence, with "H" stored under the screen's CALLED key.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(evPgeScrId & "CALLED", "H")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & evAcId & "&MID=" & evPgeMId & "&SCR=" & evPgeScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(evPgeMPrctId) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & evAcId & "&MID=" & evPgeMId & "&SCR=" & evPgeScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(evPgeMPrctId), False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetHistoryAction()
                    End If

                Case "G"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                    End If
                    ' Same redirect sequence, with "G" stored under the screen's CALLED key.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(evPgeScrId & "CALLED", "G")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & evAcId & "&MID=" & evPgeMId & "&SCR=" & evPgeScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(evPgeMPrctId) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & evAcId & "&MID=" & evPgeMId & "&SCR=" & evPgeScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(evPgeMPrctId), False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetDraftAction()
                    End If

                Case "U"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                    End If
                    ' Same redirect sequence, with "U" stored under the screen's CALLED key.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(evPgeScrId & "CALLED", "U")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & evAcId & "&MID=" & evPgeMId & "&SCR=" & evPgeScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(evPgeMPrctId) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & evAcId & "&MID=" & evPgeMId & "&SCR=" & evPgeScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(evPgeMPrctId), False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetUnauthorised()
                    End If

                Case "E"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Execute")
                    End If
                    ' Same redirect sequence, with "E" stored under the screen's CALLED key.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(evPgeScrId & "CALLED", "E")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & evAcId & "&MID=" & evPgeMId & "&SCR=" & evPgeScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(evPgeMPrctId) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & evAcId & "&MID=" & evPgeMId & "&SCR=" & evPgeScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(evPgeMPrctId), False)
                        End If
                    Else
                        ' Execute is the only action whose tag is temporary. It is "E" only while
                        ' ProcExecuteAction runs.
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcExecuteAction()
                        ' This restores the character captured before the Select. For example, a
                        ' tag of "M" becomes "E" during execution and then "M" again. A longer
                        ' original tag comes back only as its last character.
                        FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                    End If

            End Select
            ' Every path that does not exit early saves state again, including the redirect paths,
            ' because Redirect was called with False. The session therefore holds the state as it
            ' stands after the handler or tag change.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
        Catch ex As Exception
            ' Throw with no argument rethrows the same exception with its stack trace, so the
            ' caller sees the original failure point.
            Throw
        End Try
    End Function
#End Region
End Class
End Namespace
