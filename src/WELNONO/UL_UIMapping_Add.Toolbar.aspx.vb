' Handles the page's toolbar commands: a one-letter action code chooses which audit label is
' written, how the operation tag changes, and which handler runs. The tag is read through
' FnRtnColValue("evOprtnTag") and set through FnChangeColValues. When the tag is currently "V",
' most actions are not performed here. Instead they record the action under a session key built
' from the screen code, persist entry and dataset values, and redirect to StrAddPageName with the
' menu and screen values rebuilt from the hidden field HdnPageQryStrVal. ViewState("PreTBAction")
' keeps the tag's last character from before the change so Execute can restore it, and storage and
' session are written again after every action that does not exit early.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TTSelector
Imports WELNONOFRW.FRW
Imports DAL_SysAdmin
Imports OM_SysAdmin
Imports TTDataAccess.DataAccess
Imports TTDateWeb.DateWeb

Namespace WELNONO
Partial Public Class UL_UIMapping_Add
    Inherits System.Web.UI.Page

#Region " Common Portion Of ToolBar Actions  "
    ''''''''' <summary>
    ''''''''' This function calls the methods depending on the Command passed
    ''''''''' </summary>
    ''''''''' <param name="Action"></param>
    ''''''''' <param name="blnFrmShowMsg"></param>
    ''''''''' <remarks></remarks>
    Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try
            ' These values come from positions 1 to 4 of HdnPageQryStrVal. They rebuild the
            ' redirect query string (MID, SCR, MPT, ACR), and the screen code also prefixes the
            ' session key that records the requested action.
            Dim GblMPgCde, GblScrCde, GblScrNam, GblMPgNam As String
            If Not blnFrmShowMsg = True And Right(FnRtnColValue("evOprtnTag"), 1) = Action Then
            End If
            ' Captured before any case changes the tag. For example, a tag of "M" stores "M". Only
            ' the "E" branch reads it back. It is written even when Action matches none of the
            ' cases.
            ViewState("PreTBAction") = Right(FnRtnColValue("evOprtnTag"), 1)
            GblMPgCde = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            GblScrCde = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            GblMPgNam = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            GblScrNam = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            ' Every listed code first writes an audit row unless blnFrmShowMsg is True, so passing
            ' True performs the action without auditing it. A code not listed changes nothing
            ' except PreTBAction and then falls through to the final persistence calls.
            Select Case Action
                ' Draft. On the non-"V" path it shares with Confirm the True third argument to
                ' FnChangeColValues.
                Case "F"
                    If blnFrmShowMsg = False Then
                        ' The date argument is today's date with the time dropped by Now.Date,
                        ' formatted with Global_asax.DateFormat. The fourth argument reads hidden
                        ' position 1, the same value held in GblMPgCde.
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Draft")
                    End If
                    ' From the "V" state the action is deferred. The requested code is stored
                    ' under screen code & "CALLED" and the page is reloaded at StrAddPageName.
                    ' Otherwise the handler runs directly on this page.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        ' Example: with screen code "S1" the key is "S1CALLED" holding "F".
                        ' Session.Add overwrites an existing item of the same name, so only the
                        ' latest requested action is kept.
                        Session.Add(GblScrCde & "CALLED", "F")
                        FnChangeColValues("evOprtnTag", Action)
                        ' Tag, entry values and dataset fields are persisted before navigating, so
                        ' the values set just above are stored when the new request starts.
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            ' Redirect is called with False, so the response is not ended.
                            ' Execution carries on past the Select, and the persistence calls
                            ' there run a second time. Child pages add CHILD=YES. Only MPT is
                            ' URL-encoded, while ACR, MID and SCR are concatenated as they are.
                            Response.Redirect(StrAddPageName & "?ACR=" & GblScrNam & "&MID=" & GblMPgCde & "&SCR=" & GblScrCde & "&MPT=" & System.Web.HttpUtility.UrlEncode(GblMPgNam) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & GblScrNam & "&MID=" & GblMPgCde & "&SCR=" & GblScrCde & "&MPT=" & System.Web.HttpUtility.UrlEncode(GblMPgNam), False)
                        End If
                    Else
                        ' The third argument True is passed only here and in the Confirm branch.
                        ' All other branches call FnChangeColValues with two arguments.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcDraftAction()
                    End If
                ' View has no "V" check and no redirect. It always sets the tag to "V" and opens
                ' the main page, so the next toolbar action on this page takes the redirect path.
                Case "V"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "View")
                    End If
                    FnChangeColValues("evOprtnTag", Action)
                    ProcMainPgOpenAction()
                ' Delete follows the Draft pattern: redirect when the tag is "V", otherwise set
                ' the tag and run ProcDeleteAction.
                Case "D"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Delete")
                    End If
                    ' Same check as the other deferring branches. The comparison is against the
                    ' whole tag value, while PreTBAction holds only its last character.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(GblScrCde & "CALLED", "D")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & GblScrNam & "&MID=" & GblMPgCde & "&SCR=" & GblScrCde & "&MPT=" & System.Web.HttpUtility.UrlEncode(GblMPgNam) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & GblScrNam & "&MID=" & GblMPgCde & "&SCR=" & GblScrCde & "&MPT=" & System.Web.HttpUtility.UrlEncode(GblMPgNam), False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcDeleteAction()
                    End If
                ' Add follows the same defer-or-run pattern and ends in ProcAddAction when the tag
                ' is not "V".
                Case "N"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Add")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(GblScrCde & "CALLED", "N")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & GblScrNam & "&MID=" & GblMPgCde & "&SCR=" & GblScrCde & "&MPT=" & System.Web.HttpUtility.UrlEncode(GblMPgNam) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & GblScrNam & "&MID=" & GblMPgCde & "&SCR=" & GblScrCde & "&MPT=" & System.Web.HttpUtility.UrlEncode(GblMPgNam), False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcAddAction()
                    End If
                ' Modify follows the same pattern and runs ProcEditAction on the direct path.
                Case "M"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Modify")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(GblScrCde & "CALLED", "M")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & GblScrNam & "&MID=" & GblMPgCde & "&SCR=" & GblScrCde & "&MPT=" & System.Web.HttpUtility.UrlEncode(GblMPgNam) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & GblScrNam & "&MID=" & GblMPgCde & "&SCR=" & GblScrCde & "&MPT=" & System.Web.HttpUtility.UrlEncode(GblMPgNam), False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcEditAction()
                    End If
                ' Cancel is the only branch with early exits, and its flow depends on both the tag
                ' and IsChildPage.
                Case "Z"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Cancel")
                    End If
                    ' When the tag is "V" on a main page, Cancel redirects and exits at once,
                    ' skipping the final persistence. When the tag is "V" on a child page, it
                    ' records the call and persists, then continues into the child-page block
                    ' below.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(GblScrCde & "CALLED", "Z")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = False Then
                            Response.Redirect(StrAddPageName & "?ACR=" & GblScrNam & "&MID=" & GblMPgCde & "&SCR=" & GblScrCde & "&MPT=" & System.Web.HttpUtility.UrlEncode(GblMPgNam), False)
                            Exit Function
                        End If
                    End If
                    ' Any child page, whatever its tag, closes through ProcBtnUp and sets
                    ' BtnTriggered, then exits without ProcCancelAction or the final persistence.
                    ' A child page whose tag was not "V" keeps its previous tag here.
                    If IsChildPage = True Then
                        ProcBtnUp() ' To Close the ChildPage in The Pop-Up Window.
                        Session("BtnTriggered") = "BtnUp"
                        Exit Function
                    End If
                    ' Reached only on a main page whose tag was not "V".
                    FnChangeColValues("evOprtnTag", Action)
                    ProcCancelAction()
                ' Confirm defers from "V" like the others. On the direct path it passes True to
                ' FnChangeColValues before ProcConfirmAction, as Draft does.
                Case "C"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Confirm")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(GblScrCde & "CALLED", "C")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & GblScrNam & "&MID=" & GblMPgCde & "&SCR=" & GblScrCde & "&MPT=" & System.Web.HttpUtility.UrlEncode(GblMPgNam) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & GblScrNam & "&MID=" & GblMPgCde & "&SCR=" & GblScrCde & "&MPT=" & System.Web.HttpUtility.UrlEncode(GblMPgNam), False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcConfirmAction()
                    End If
                ' Approval follows the same defer-or-run pattern and runs ProcApprovalAction on
                ' the direct path.
                Case "A"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Approval")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(GblScrCde & "CALLED", "A")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & GblScrNam & "&MID=" & GblMPgCde & "&SCR=" & GblScrCde & "&MPT=" & System.Web.HttpUtility.UrlEncode(GblMPgNam) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & GblScrNam & "&MID=" & GblMPgCde & "&SCR=" & GblScrCde & "&MPT=" & System.Web.HttpUtility.UrlEncode(GblMPgNam), False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcApprovalAction()
                    End If
                ' Reject follows the same pattern and runs ProcRejectAction on the direct path.
                Case "R"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Reject")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(GblScrCde & "CALLED", "R")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & GblScrNam & "&MID=" & GblMPgCde & "&SCR=" & GblScrCde & "&MPT=" & System.Web.HttpUtility.UrlEncode(GblMPgNam) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & GblScrNam & "&MID=" & GblMPgCde & "&SCR=" & GblScrCde & "&MPT=" & System.Web.HttpUtility.UrlEncode(GblMPgNam), False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcRejectAction()
                    End If
                ' Clear defers from "V" like the others, but its direct path differs, as noted
                ' below.
                Case "L"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Clear")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(GblScrCde & "CALLED", "L")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & GblScrNam & "&MID=" & GblMPgCde & "&SCR=" & GblScrCde & "&MPT=" & System.Web.HttpUtility.UrlEncode(GblMPgNam) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & GblScrNam & "&MID=" & GblMPgCde & "&SCR=" & GblScrCde & "&MPT=" & System.Web.HttpUtility.UrlEncode(GblMPgNam), False)
                        End If
                    Else
                        ' No FnChangeColValues call precedes this handler, so on this path the tag
                        ' keeps whatever value it had before Clear was pressed.
                        ProcClearAction()
                    End If
                ' Print only writes the audit row and sets the tag to "P". No handler and no
                ' redirect run in this branch, even when the tag was "V".
                Case "P"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Print")
                    End If
                    FnChangeColValues("evOprtnTag", Action)
                ' History follows the defer-or-run pattern and runs ProcGetHistoryAction on the
                ' direct path.
                Case "H"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(GblScrCde & "CALLED", "H")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & GblScrNam & "&MID=" & GblMPgCde & "&SCR=" & GblScrCde & "&MPT=" & System.Web.HttpUtility.UrlEncode(GblMPgNam) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & GblScrNam & "&MID=" & GblMPgCde & "&SCR=" & GblScrCde & "&MPT=" & System.Web.HttpUtility.UrlEncode(GblMPgNam), False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetHistoryAction()
                    End If
                ' GetDraft follows the same pattern and runs ProcGetDraftAction on the direct
                ' path.
                Case "G"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(GblScrCde & "CALLED", "G")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & GblScrNam & "&MID=" & GblMPgCde & "&SCR=" & GblScrCde & "&MPT=" & System.Web.HttpUtility.UrlEncode(GblMPgNam) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & GblScrNam & "&MID=" & GblMPgCde & "&SCR=" & GblScrCde & "&MPT=" & System.Web.HttpUtility.UrlEncode(GblMPgNam), False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetDraftAction()
                    End If
                ' GetUnauthorised follows the same pattern and runs ProcGetUnauthorised on the
                ' direct path.
                Case "U"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(GblScrCde & "CALLED", "U")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & GblScrNam & "&MID=" & GblMPgCde & "&SCR=" & GblScrCde & "&MPT=" & System.Web.HttpUtility.UrlEncode(GblMPgNam) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & GblScrNam & "&MID=" & GblMPgCde & "&SCR=" & GblScrCde & "&MPT=" & System.Web.HttpUtility.UrlEncode(GblMPgNam), False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetUnauthorised()
                    End If
                ' Execute defers from "V" like the others. On the direct path, however, the tag
                ' change lasts only while the handler runs.
                Case "E"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Execute")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(GblScrCde & "CALLED", "E")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & GblScrNam & "&MID=" & GblMPgCde & "&SCR=" & GblScrCde & "&MPT=" & System.Web.HttpUtility.UrlEncode(GblMPgNam) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & GblScrNam & "&MID=" & GblMPgCde & "&SCR=" & GblScrCde & "&MPT=" & System.Web.HttpUtility.UrlEncode(GblMPgNam), False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcExecuteAction()
                        ' Restores the tag captured at entry. Example: entering with tag "M" gives
                        ' "E" during ProcExecuteAction and "M" again afterwards. Because only the
                        ' last character was saved, a longer tag comes back as its final
                        ' character.
                        FnChangeColValues("evOprtnTag", ViewState("PreTBAction"))
                    End If
            End Select

            ' Runs after every case that does not exit early, including the redirecting ones. It
            ' also runs when Action matched no case. This way the latest tag and field values are
            ' stored at the end of each toolbar action.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()

        Catch ex As Exception
            ' Throw without an argument rethrows the same exception with its original stack trace,
            ' so callers see every failure from the handlers, the audit call and the redirects
            ' unchanged.
            Throw
        End Try
    End Function

#End Region

End Class
End Namespace
