' Dispatches a one-letter toolbar action for this page, writing a screen audit row and then either
' moving to another screen or running the matching local procedure. The choice depends on the
' current "evOprtnTag" column value. When the tag is "V", the action letter is kept in session
' under the screen id, entity and dataset state is saved, and the browser is redirected to
' StrAddPageName using routing values read from HdnPageQryStrVal. Otherwise the tag is switched
' and a Proc...Action method runs in place. The previous tag is held in ViewState("PreTBAction"),
' and state is saved again after every branch that does not exit early.
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TTControlHelper
Imports TTDataAccess
Imports WELNONOFRW.FRW
Imports TTTextEffects


Namespace WELNONO
Partial Public Class UL_UserLeaveBlock_Add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Action is matched against F, V, D, N, M, Z, C, A, R, L, P, H, G, U and E. Any other letter
    ''' matches no Case, so only the ViewState update and the closing storage calls take effect.
    ''' Passing blnFrmShowMsg as True skips the audit insert in every branch, so a repeated call for
    ''' the same action with True writes no further audit row. The function has no Return statement.
    ''' </summary>
    Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try
            Dim StrPageHdnVal, StrScrId, StrComparePageName, StrPageModuleId, StrAction As String
            If blnFrmShowMsg = False And Right(Me.FnRtnColValue("evOprtnTag"), 1) = Action Then
            End If
            ' Only the last character of the tag is kept, so a tag of "M" stores "M". This must
            ' run before any FnChangeColValues call below; otherwise it would capture the new
            ' action instead of the previous one. The E branch reads this value back to restore
            ' the tag after executing.
            ViewState("PreTBAction") = Right(Me.FnRtnColValue("evOprtnTag"), 1)
            ' The hidden field is read by position: part 1 is the module id (sent as MID), part 2
            ' is the screen id (sent as SCR and used as the session key prefix), part 3 is the
            ' compare page name (sent URL-encoded as MPT), and part 4 is the ACR value. The audit
            ' calls read part 1 again directly, which yields the same module id.
            StrPageModuleId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            StrScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            StrComparePageName = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            StrPageHdnVal = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            StrAction = Action
            ' Most cases share one shape: an optional audit row, then a view-mode check that
            ' either hands off by redirect or runs this page's own handler. V, P, Z and E depart
            ' from that shape and are noted at their cases.
            Select Case StrAction
                Case "F"
                    ' Each audit row records the session UNQID, the literal "Screen", the session
                    ' user id, the module id, today's date formatted with Global_asax.DateFormat,
                    ' and a label for the action, here "Draft".
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Draft")
                    End If
                    ' The tag equals "V" after the V case below has run, so this branch is taken
                    ' when the last applied action was View.
                    If Me.FnRtnColValue("evOprtnTag") = "V" Then
                        ' The key is the screen id followed by "CALLED". For example, a screen id
                        ' of "S01" stores "S01CALLED" = "F", so the chosen action remains in
                        ' session across the redirect.
                        Session.Add(StrScrId & "CALLED", "F")
                        ' The tag is switched before saving, so the stored entity carries the new
                        ' action rather than "V".
                        Me.FnChangeColValues("evOprtnTag", Action, False)
                        ' Entity columns go to storage and dataset fields go to session before the
                        ' page is left, since the redirect starts a new request.
                        Me.AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            ' The query string carries ACR, MID, SCR and the encoded MPT, with
                            ' CHILD=YES added only on child pages. Because endResponse is False,
                            ' execution does not stop here: the Select ends and the storage calls
                            ' at the bottom run a second time.
                            Response.Redirect(StrAddPageName & "?ACR=" & StrPageHdnVal & "&MID=" & StrPageModuleId & "&SCR=" & StrScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrComparePageName) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrPageHdnVal & "&MID=" & StrPageModuleId & "&SCR=" & StrScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrComparePageName), False)
                        End If
                    Else
                        ' Draft passes True as the third argument of FnChangeColValues, as Confirm
                        ' does. Every other branch that sets the tag passes False.
                        Me.FnChangeColValues("evOprtnTag", Action, True)
                        Me.ProcDraftAction()
                    End If
                ' View never redirects. It always sets the tag to "V" in place and calls
                ' ProcMainPgOpenAction, and that tag is what sends later actions down the redirect
                ' path.
                Case "V"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "View")
                    End If
                    Me.FnChangeColValues("evOprtnTag", Action, False)
                    Me.ProcMainPgOpenAction()
                ' Delete uses the same view-mode redirect. Outside view mode the deletion is
                ' handled on this page.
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
                        Me.FnChangeColValues("evOprtnTag", Action, False)
                        Me.ProcDeleteAction()
                    End If
                ' Add: in view mode the tag becomes "N" and the browser is redirected; otherwise
                ' ProcAddAction runs here.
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
                        Me.ProcAddAction()
                    End If
                ' Modify follows the same pattern, with ProcEditAction as the local handler.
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
                        Me.ProcEditAction()
                    End If
                ' Cancel differs from the other actions in how it treats child pages and in where
                ' it exits.
                Case "Z"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Cancel")
                    End If
                    ' In view mode, the session key, tag and stored state are set for both child
                    ' and non-child pages, but only a non-child page redirects.
                    If Me.FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrId & "CALLED", "Z")
                        Me.FnChangeColValues("evOprtnTag", Action, False)
                        Me.AsgnEntColintoStorage()
                        Me.AsgnDsfldsintoSession()
                        If Not IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrPageHdnVal & "&MID=" & StrPageModuleId & "&SCR=" & StrScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrComparePageName), False)
                            ' Exiting right after the redirect skips the closing storage calls,
                            ' unlike the other redirect branches, which fall through to them.
                            Exit Function
                        End If
                    End If
                    ' On a child page cancel never reaches ProcCancelAction, whether or not the
                    ' tag was "V". Instead ProcBtnUp runs and Session("BtnTriggered") is set to
                    ' "BtnUp".
                    If IsChildPage Then
                        ProcBtnUp()
                        Session("BtnTriggered") = "BtnUp"
                        ' This exit skips the closing storage calls. When the tag was not "V", a
                        ' child page cancel therefore leaves the tag unchanged and saves nothing
                        ' here.
                        Exit Function
                    Else
                        ' Only a non-child page outside view mode reaches the local cancel.
                        Me.FnChangeColValues("evOprtnTag", Action, False)
                        Me.ProcCancelAction()
                    End If

                ' Confirm, like Draft, passes True to FnChangeColValues when it is handled in
                ' place.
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
                        Me.ProcConfirmAction()
                    End If
                ' Approval and Reject below share the standard pattern, using ProcApprovalAction
                ' and ProcRejectAction as their local handlers.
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
                        Me.ProcApprovalAction()
                    End If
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
                ' Clear sets the tag only on the view-mode path.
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
                        ' The tag is not switched before ProcClearAction, so "evOprtnTag" keeps
                        ' whatever action was applied before Clear.
                        Me.ProcClearAction()
                    End If
                ' Print only writes its audit row and sets the tag. No redirect and no handler run
                ' here, so the closing storage calls are the only further work.
                Case "P"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Print")
                    End If
                    Me.FnChangeColValues("evOprtnTag", Action, False)
                ' History, GetDraft and GetUnauthorised follow the standard pattern, each with its
                ' own local handler.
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
                        Me.ProcGetHistoryAction()
                    End If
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
                ' Execute is the only action whose tag change is temporary when it runs in place.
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
                        ' The tag is "E" only while ProcExecuteAction runs.
                        Me.ProcExecuteAction()
                        ' The tag saved at the top is restored. For example, with a prior tag of
                        ' "M" it goes M, then E, then back to M, so the closing storage calls save
                        ' "M" rather than "E". In view mode the redirect path above leaves the tag
                        ' as "E".
                        Me.FnChangeColValues("evOprtnTag", CStr(Me.ViewState("PreTBAction")), False)
                    End If

            End Select
            ' This runs after every branch that did not exit early, including redirect branches,
            ' because their redirects do not end the response. The stored entity and session
            ' fields therefore reflect the tag as it was last set.
            Me.AsgnEntColintoStorage()
            Me.AsgnDsfldsintoSession()
        Catch
            Throw
        End Try
    End Function
End Class
End Namespace
