' Runs one toolbar action for the business-rule link view page, chosen by a one-letter code. Every
' branch writes a screen audit entry unless the call says not to. Most branches then check the
' operation tag: when it is "V", the requested code is saved in session, page state is stored, and
' the browser is sent to the add page; otherwise the tag is updated and the matching Proc handler
' runs in place. The tag held before the call is kept in ViewState so that print and execute can
' put it back afterwards.
Option Strict Off

Imports System.Web.UI.WebControls.WebControl
Imports System.Data.SqlClient
Imports OM_SysAdmin
Imports DAL_SysAdmin

Namespace WELNONO
Partial Public Class UL_FRWBusnsRuleLink_View
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Action is a one-letter toolbar code, and any code without a Case only refreshes PreTBAction
    ''' and the stored state at the end. When blnFrmShowMsg is True, every branch skips its audit
    ''' insert but otherwise behaves the same. The hidden field HdnPageQryStrVal must already hold
    ''' at least four positions, because they are read before the branch is chosen.
    ''' </summary>
    Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try

            Dim strModCd, strACR, strScrCd, strPrvldgCd As String
            Dim dtaudt As Date
            Dim arrQryStr() As String

            If blnFrmShowMsg = False And Right(FnRtnColValue("evOprtnTag"), 1) = Action Then

            End If

            ' Captures the last character of the tag before any branch changes it. Print and
            ' execute restore this value after their handlers, so for example a tag of "M" becomes
            ' "P" during ProcPrintAction and is "M" again afterwards.
            ViewState("PreTBAction") = Right(FnRtnColValue("evOprtnTag"), 1)

            ' Positions 1 to 4 of the hidden query-string value are module, screen, privilege and
            ' ACR codes. They become the MID, SCR, MPT and ACR parameters of every redirect below,
            ' and the screen code also builds the session key that records the requested action.
            strModCd = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            strScrCd = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            strPrvldgCd = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            strACR = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            ' Each Case follows the same audit-then-tag-check pattern, so a change to the redirect
            ' URL or the storage calls has to be repeated in every branch that has that block.
            Select Case Action

                Case "F"
                    If Not blnFrmShowMsg Then
                        ' The audit arguments are the session's UNQID, the literal "Screen", the
                        ' user id, the module code (hidden position 1 read again), today's date
                        ' formatted with Global_asax.DateFormat, and a label naming the action,
                        ' here "Draft".
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Draft")
                    End If

                    ' A tag of "V" is the value the view branch sets. From that state the action
                    ' is not handled here; it is handed to the add page through session and a
                    ' redirect.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        ' Records which action was asked for under the key screen code + "CALLED".
                        ' For screen code "S01" and this branch, Session("S01CALLED") becomes "F".
                        ' Session.Add replaces any value already stored under that key.
                        Session.Add(strScrCd + "CALLED", "F")
                        FnChangeColValues("evOprtnTag", Action, False)
                        ' Entity columns and dataset fields are written to storage and session
                        ' before the redirect, so the values shown on this page are saved before
                        ' the browser leaves it.
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If IsChildPage = True Then
                            ' Passing False as the second argument means the response is not
                            ' ended. Execution carries on past the Select and calls the two
                            ' storage methods again. Only the privilege code is URL-encoded, and
                            ' child pages add CHILD=YES so the add page is opened in child mode.
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strModCd & "&SCR=" & strScrCd & "&MPT=" & System.Web.HttpUtility.UrlEncode(strPrvldgCd) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strModCd & "&SCR=" & strScrCd & "&MPT=" & System.Web.HttpUtility.UrlEncode(strPrvldgCd) & "&SCRTYP=" & StrScrType, False)
                        End If

                    Else
                        ' Draft and confirm are the only branches that pass True as the third
                        ' argument when setting the tag. Every other branch passes False.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcDraftAction()
                    End If

                ' View does not check the current tag. It always sets the tag to "V" and reopens
                ' the main page data, which puts the page back into the state that later branches
                ' treat as view mode.
                Case "V"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "View")
                    End If

                    FnChangeColValues("evOprtnTag", Action, False)
                    ProcMainPgOpenAction()

                ' Delete follows the same pattern: from view mode it redirects to the add page,
                ' otherwise ProcDeleteAction runs here with the tag set to "D".
                Case "D"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Delete")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrCd + "CALLED", "D")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strModCd & "&SCR=" & strScrCd & "&MPT=" & System.Web.HttpUtility.UrlEncode(strPrvldgCd) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strModCd & "&SCR=" & strScrCd & "&MPT=" & System.Web.HttpUtility.UrlEncode(strPrvldgCd) & "&SCRTYP=" & StrScrType, False)
                        End If

                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcDeleteAction()
                    End If

                ' Add and modify work like delete, ending in ProcAddAction or ProcEditAction when
                ' the page is not in view mode.
                Case "N"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Add")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrCd + "CALLED", "N")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strModCd & "&SCR=" & strScrCd & "&MPT=" & System.Web.HttpUtility.UrlEncode(strPrvldgCd) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strModCd & "&SCR=" & strScrCd & "&MPT=" & System.Web.HttpUtility.UrlEncode(strPrvldgCd) & "&SCRTYP=" & StrScrType, False)
                        End If

                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcAddAction()
                    End If

                Case "M"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Modify")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrCd + "CALLED", "M")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strModCd & "&SCR=" & strScrCd & "&MPT=" & System.Web.HttpUtility.UrlEncode(strPrvldgCd) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strModCd & "&SCR=" & strScrCd & "&MPT=" & System.Web.HttpUtility.UrlEncode(strPrvldgCd) & "&SCRTYP=" & StrScrType, False)
                        End If

                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcEditAction()
                    End If

                ' Cancel differs from the other branches because its outcome depends on whether
                ' this is a child page as well as on the tag.
                Case "Z"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Cancel")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrCd + "CALLED", "Z")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        ' Only a non-child page redirects from view mode. Exit Function then skips
                        ' the storage calls at the end, which already ran just above. A child page
                        ' in view mode stores its state and falls through to the child handling
                        ' below, with the tag now "Z".
                        If Not IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strModCd & "&SCR=" & strScrCd & "&MPT=" & System.Web.HttpUtility.UrlEncode(strPrvldgCd) & "&SCRTYP=" & StrScrType, False)
                            Exit Function
                        End If
                    End If

                    ' On a child page, cancel always ends in ProcBtnUp and sets the session flag
                    ' BtnTriggered to "BtnUp". It leaves through Exit Function, so the final
                    ' storage calls do not run for child pages. Outside view mode the tag is not
                    ' changed on this path.
                    If IsChildPage Then
                        ProcBtnUp()
                        Session("BtnTriggered") = "BtnUp"
                        Exit Function
                    Else
                        ' A non-child page outside view mode sets the tag to "Z" before
                        ' ProcCancelAction, so the handler sees the cancel tag.
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcCancelAction()
                    End If

                ' Confirm sets the tag with True as the third argument, as draft does, before
                ' ProcConfirmAction.
                Case "C"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Confirm")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrCd + "CALLED", "C")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strModCd & "&SCR=" & strScrCd & "&MPT=" & System.Web.HttpUtility.UrlEncode(strPrvldgCd) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strModCd & "&SCR=" & strScrCd & "&MPT=" & System.Web.HttpUtility.UrlEncode(strPrvldgCd) & "&SCRTYP=" & StrScrType, False)
                        End If

                    Else
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcConfirmAction()
                    End If

                ' Approval and reject follow the common pattern, ending in ProcApprovalAction or
                ' ProcRejectAction outside view mode.
                Case "A"

                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Approval")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrCd + "CALLED", "A")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strModCd & "&SCR=" & strScrCd & "&MPT=" & System.Web.HttpUtility.UrlEncode(strPrvldgCd) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strModCd & "&SCR=" & strScrCd & "&MPT=" & System.Web.HttpUtility.UrlEncode(strPrvldgCd) & "&SCRTYP=" & StrScrType, False)
                        End If

                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcApprovalAction()
                    End If

                Case "R"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Reject")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrCd + "CALLED", "R")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strModCd & "&SCR=" & strScrCd & "&MPT=" & System.Web.HttpUtility.UrlEncode(strPrvldgCd) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strModCd & "&SCR=" & strScrCd & "&MPT=" & System.Web.HttpUtility.UrlEncode(strPrvldgCd) & "&SCRTYP=" & StrScrType, False)
                        End If

                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcRejectAction()
                    End If

                Case "L"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Clear")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrCd + "CALLED", "L")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strModCd & "&SCR=" & strScrCd & "&MPT=" & System.Web.HttpUtility.UrlEncode(strPrvldgCd) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strModCd & "&SCR=" & strScrCd & "&MPT=" & System.Web.HttpUtility.UrlEncode(strPrvldgCd) & "&SCRTYP=" & StrScrType, False)
                        End If

                    Else
                        ' Unlike the other branches, clear does not set the tag before its
                        ' handler. After ProcClearAction the tag keeps whatever value it had when
                        ' the call began.
                        ProcClearAction()
                    End If

                ' Print skips the view-mode check and never redirects. The tag is "P" only while
                ' ProcPrintAction runs and is then set back to the value captured in PreTBAction.
                Case "P"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Print")
                    End If

                    FnChangeColValues("evOprtnTag", Action, False)
                    ProcPrintAction()
                    FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)

                ' History, get-draft and get-unauthorised each redirect from view mode. Otherwise
                ' they set the tag and run their own Proc handler on this page.
                Case "H"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrCd + "CALLED", "H")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strModCd & "&SCR=" & strScrCd & "&MPT=" & System.Web.HttpUtility.UrlEncode(strPrvldgCd) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strModCd & "&SCR=" & strScrCd & "&MPT=" & System.Web.HttpUtility.UrlEncode(strPrvldgCd) & "&SCRTYP=" & StrScrType, False)
                        End If

                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetHistoryAction()
                    End If

                Case "G"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrCd + "CALLED", "G")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strModCd & "&SCR=" & strScrCd & "&MPT=" & System.Web.HttpUtility.UrlEncode(strPrvldgCd) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strModCd & "&SCR=" & strScrCd & "&MPT=" & System.Web.HttpUtility.UrlEncode(strPrvldgCd) & "&SCRTYP=" & StrScrType, False)
                        End If

                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetDraftAction()
                    End If


                Case "U"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrCd + "CALLED", "U")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strModCd & "&SCR=" & strScrCd & "&MPT=" & System.Web.HttpUtility.UrlEncode(strPrvldgCd) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strModCd & "&SCR=" & strScrCd & "&MPT=" & System.Web.HttpUtility.UrlEncode(strPrvldgCd) & "&SCRTYP=" & StrScrType, False)
                        End If

                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetUnauthorised()
                    End If

                ' Execute redirects from view mode like the other branches. On the in-place path
                ' it restores the earlier tag after ProcExecuteAction, as print does, so the tag
                ' is "E" only while the handler runs.
                Case "E"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Execute")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrCd + "CALLED", "E")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strModCd & "&SCR=" & strScrCd & "&MPT=" & System.Web.HttpUtility.UrlEncode(strPrvldgCd) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strModCd & "&SCR=" & strScrCd & "&MPT=" & System.Web.HttpUtility.UrlEncode(strPrvldgCd) & "&SCRTYP=" & StrScrType, False)
                        End If

                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcExecuteAction()
                        FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                    End If

            End Select

            ' Runs after every branch that does not exit early, so whatever the Proc handlers
            ' changed is stored again. For branches that redirected, this is a second store,
            ' because the redirect above did not end the response.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()

        Catch
            ' The bare Throw passes the exception on to the caller with its original stack trace,
            ' so errors from any handler or redirect reach the calling code.
            Throw
        End Try
    End Function


End Class
End Namespace
