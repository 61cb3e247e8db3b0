' Runs one toolbar action, named by a single letter, for a data-entry page. It remembers the
' current mode, writes an audit row unless the call comes back from a message, then takes one of
' two paths. If the page is in view mode ("V"), the requested letter is parked in session and the
' browser is sent to the add page, which carries the action out there. Otherwise the mode is
' switched and the matching Proc handler runs on this page. Most paths end by saving the entity
' columns and dataset fields, so the state survives the next request or the redirect.
#Region "Imports"
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.HttpUtility
Imports System.Data.SqlClient
Imports System.Xml.XPath
Imports System.Security.Cryptography

Imports System.Web.Security.AntiXss

'******************************************************************************
'Imported Namespace
'----------------------------------------------------------------------------
Imports TTSelector
Imports TTDateWeb
Imports Componend
Imports WELNONOFRW
Imports OM_SysAdmin

#End Region

Namespace WELNONO
Partial Public Class UL_UserTimeRestriction_Add
    Inherits System.Web.UI.Page

#Region "Methods declaration"

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    'START: PROCEDURE THAT PERFORMS BUTTON SPECIFIC ACTION
    '       BTNS HANDLED:(ADD/MODIFY/GET_HISTORY/GET_UNAUTHORISED/
    '                     CONFIRM/AUTHORISE/REJECT/CANCEL)
    'RETU: VOID
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)

        Try


            If blnFrmShowMsg = False And CStr(Right(FnRtnColValue("evOprtnTag"), 1)) = Action Then
            End If
            ' Keeps the last character of the current mode in ViewState so Print and Execute can
            ' restore it once they finish. For example, a mode of "M" is stored as "M", and after
            ' a print the mode goes back to "M" rather than staying "P". It is read before any
            ' case changes the mode, so it always holds the mode from before this call.
            ViewState("PreTBAction") = Right(FnRtnColValue("evOprtnTag"), 1)


            ' The hidden field holds the page's query values by position: 1 is the menu id, 2 the
            ' screen id, 3 the menu path and 4 the active record number. They are read once here
            ' and reused to rebuild the query string of each redirect below.
            Dim strMenuId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim strScrnId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            ' Only the menu path is URL-encoded when the query string is rebuilt. The other three
            ' values go into the URL as they are.
            Dim strMpath As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            Dim strActRecNo As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            ' Each case follows the same pattern: an optional audit row, then either redirect from
            ' view mode or switch the mode and run the handler. A letter that matches no case does
            ' nothing here but the final save.
            Select Case Action

                ' Draft action. The audit label is "Draft".
                Case "F"

                    ' With blnFrmShowMsg True no audit row is written. With the default False,
                    ' every call logs one row with the session key, the user id, the menu id,
                    ' today's date in the application date format and the action label.
                    If Not blnFrmShowMsg Then
                        '************************************************
                        'Make Audit Entry
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Draft")

                    End If

                    '************************************************

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        ' From view mode the action is not performed here. The letter is stored
                        ' under the screen id plus "CALLED", so screen "S1" gets key "S1CALLED" =
                        ' "F", for the add page to read after the redirect.
                        Session.Add(strScrnId & "CALLED", "F")
                        FnChangeColValues("evOprtnTag", Action, False)
                        ' Storage and session are filled before the redirect so the add page sees
                        ' the same entity and field values.
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        ' A child page adds CHILD=YES to the query string so the add page also
                        ' opens as a child. Apart from that, both URLs are the same.
                        If IsChildPage = True Then
                            ' Redirect with False does not end the response. Execution continues
                            ' past the Select and runs the final save again.
                            Response.Redirect(StrAddPageName & "?ACR=" & strActRecNo & "&MID=" & strMenuId & "&SCR=" & strScrnId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMpath) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strActRecNo & "&MID=" & strMenuId & "&SCR=" & strScrnId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMpath), False)
                        End If
                    Else
                        ' When not in view mode, the mode becomes "F" with True as the third
                        ' argument, and the draft handler runs. Only this branch and the Confirm
                        ' branch pass True.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcDraftAction()
                    End If

                ' View has no redirect path. It always sets the mode to "V" and reopens the main
                ' page through ProcMainPgOpenAction.
                Case "V"

                    If Not blnFrmShowMsg Then
                        '************************************************
                        'Make Audit Entry
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "View")

                    End If
                    FnChangeColValues("evOprtnTag", Action, False)
                    ProcMainPgOpenAction()

                ' Delete: redirect from view mode, otherwise run the delete handler in mode "D".
                Case "D"

                    If Not blnFrmShowMsg Then
                        '************************************************
                        'Make Audit Entry
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Delete")

                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrnId & "CALLED", "D")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strActRecNo & "&MID=" & strMenuId & "&SCR=" & strScrnId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMpath) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strActRecNo & "&MID=" & strMenuId & "&SCR=" & strScrnId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMpath), False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcDeleteAction()
                    End If

                ' Add: redirect from view mode with "N" parked in session, otherwise switch to "N"
                ' and run the add handler.
                Case "N"

                    If Not blnFrmShowMsg Then
                        '************************************************
                        'Make Audit Entry
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Add")

                    End If

                    '************************************************

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrnId & "CALLED", "N")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strActRecNo & "&MID=" & strMenuId & "&SCR=" & strScrnId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMpath) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strActRecNo & "&MID=" & strMenuId & "&SCR=" & strScrnId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMpath), False)
                        End If

                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcAddAction()
                    End If

                ' Modify: same pattern, with the edit handler running in mode "M".
                Case "M"

                    If Not blnFrmShowMsg Then
                        '************************************************
                        'Make Audit Entry
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Modify")


                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrnId & "CALLED", "M")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strActRecNo & "&MID=" & strMenuId & "&SCR=" & strScrnId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMpath) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strActRecNo & "&MID=" & strMenuId & "&SCR=" & strScrnId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMpath), False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcEditAction()
                    End If
                ' Cancel departs from the pattern. Child and non-child pages take different
                ' routes, and some of those routes leave the function before the final save.
                Case "Z"

                    If Not blnFrmShowMsg Then

                        '************************************************
                        'Make Audit Entry
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Cancel")


                    End If
                    ' In view mode the mode is switched and saved first. Only a non-child page
                    ' then redirects and returns at once, skipping the final save that was just
                    ' done. A child page in view mode goes on to the child branch below with the
                    ' mode already set to "Z".
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrnId & "CALLED", "Z")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If IsChildPage = False Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strActRecNo & "&MID=" & strMenuId & "&SCR=" & strScrnId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMpath), False)
                            Exit Function

                        End If

                    End If

                    ' A child page does not cancel. It calls ProcBtnUp, sets BtnTriggered to
                    ' "BtnUp" in session and returns without the final save. If it was not in view
                    ' mode, its mode is left unchanged.
                    If IsChildPage = True Then

                        ProcBtnUp()
                        Session("BtnTriggered") = "BtnUp"
                        Exit Function

                    Else

                        ' A non-child page that is not in view mode switches to "Z" and runs the
                        ' cancel handler. It then falls through to the final save.
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcCancelAction()


                    End If

                ' Confirm: redirect from view mode, otherwise switch to "C" (with True, as Draft
                ' does) and run the confirm handler.
                Case "C"

                    If Not blnFrmShowMsg Then

                        '************************************************
                        'Make Audit Entry
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Confirm")

                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrnId & "CALLED", "C")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strActRecNo & "&MID=" & strMenuId & "&SCR=" & strScrnId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMpath) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strActRecNo & "&MID=" & strMenuId & "&SCR=" & strScrnId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMpath), False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcConfirmAction()
                    End If

                ' Approve: the audit label is "Approval". The approval handler runs in mode "A".
                Case "A"

                    If Not blnFrmShowMsg Then
                        '************************************************
                        'Make Audit Entry
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Approval")


                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrnId & "CALLED", "A")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strActRecNo & "&MID=" & strMenuId & "&SCR=" & strScrnId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMpath) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strActRecNo & "&MID=" & strMenuId & "&SCR=" & strScrnId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMpath), False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcApprovalAction()
                    End If

                ' Reject: redirect from view mode, otherwise run the reject handler in mode "R".
                Case "R"

                    If Not blnFrmShowMsg Then
                        '************************************************
                        'Make Audit Entry
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Reject")

                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrnId & "CALLED", "R")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strActRecNo & "&MID=" & strMenuId & "&SCR=" & strScrnId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMpath) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strActRecNo & "&MID=" & strMenuId & "&SCR=" & strScrnId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMpath), False)
                        End If

                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcRejectAction()
                    End If

                ' Clear: the audit label is "Clear".
                Case "L"

                    If Not blnFrmShowMsg Then
                        '************************************************
                        'Make Audit Entry
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Clear")


                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrnId & "CALLED", "L")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strActRecNo & "&MID=" & strMenuId & "&SCR=" & strScrnId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMpath) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strActRecNo & "&MID=" & strMenuId & "&SCR=" & strScrnId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMpath), False)
                        End If

                    Else
                        ' Unlike the other handlers, the mode is not changed before clearing, so
                        ' the page keeps its current mode.
                        ProcClearAction()
                    End If

                ' Print never redirects, even from view mode. The mode is "P" only while
                ' ProcPrintAction runs.
                Case "P"
                    If Not blnFrmShowMsg Then
                        '************************************************
                        'Make Audit Entry
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Print")

                    End If
                    FnChangeColValues("evOprtnTag", Action, False)

                    ProcPrintAction()
                    ' Puts back the mode saved in ViewState. For example, "V" becomes "P" during
                    ' the print and is "V" again afterwards, so the final save stores "V".
                    FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)

                ' History: redirect from view mode, otherwise run the history handler in mode "H".
                Case "H"

                    If Not blnFrmShowMsg Then
                        '************************************************
                        'Make Audit Entry
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")

                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrnId & "CALLED", "H")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strActRecNo & "&MID=" & strMenuId & "&SCR=" & strScrnId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMpath) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strActRecNo & "&MID=" & strMenuId & "&SCR=" & strScrnId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMpath), False)
                        End If


                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetHistoryAction()
                    End If

                ' Get draft: the audit label is "GetDraft". The handler runs in mode "G".
                Case "G"

                    If Not blnFrmShowMsg Then
                        '************************************************
                        'Make Audit Entry
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")

                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrnId & "CALLED", "G")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strActRecNo & "&MID=" & strMenuId & "&SCR=" & strScrnId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMpath) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strActRecNo & "&MID=" & strMenuId & "&SCR=" & strScrnId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMpath), False)
                        End If


                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetDraftAction()
                    End If

                ' Get unauthorised: redirect from view mode, otherwise run the handler in mode
                ' "U".
                Case "U"

                    If Not blnFrmShowMsg Then
                        '************************************************
                        'Make Audit Entry
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")

                    End If


                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrnId & "CALLED", "U")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strActRecNo & "&MID=" & strMenuId & "&SCR=" & strScrnId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMpath) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strActRecNo & "&MID=" & strMenuId & "&SCR=" & strScrnId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMpath), False)
                        End If

                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetUnauthorised()
                    End If

                ' Execute: only the branch that is not in view mode restores the earlier mode
                ' after the handler. From view mode the redirect goes out with the mode left at
                ' "E".
                Case "E"

                    If Not blnFrmShowMsg Then
                        '************************************************
                        'Make Audit Entry
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Execute")

                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrnId & "CALLED", "E")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strActRecNo & "&MID=" & strMenuId & "&SCR=" & strScrnId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMpath) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strActRecNo & "&MID=" & strMenuId & "&SCR=" & strScrnId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMpath), False)
                        End If

                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcExecuteAction()
                        ' Same restore as for Print: a mode of "M" before Execute is "M" again
                        ' after it.
                        FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                    End If


            End Select

            ' Runs after every case except the Cancel paths that return early. It also runs after
            ' the redirects above, because they do not end the response, and it saves the mode as
            ' it stands at this point.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()

        Catch
            ' The exception is rethrown unchanged, so callers see the original error.
            Throw
        End Try

    End Function
    'END:FnToolbarActions---------------------------------------------------------------

#End Region

End Class
End Namespace
