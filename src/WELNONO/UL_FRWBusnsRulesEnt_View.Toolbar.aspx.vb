' Dispatches toolbar actions for a business-rules entry view page by a one-letter action code. For
' each code it writes an audit record, then either redirects to the add page or runs the matching
' Proc handler on this page. The current operation tag, read through FnRtnColValue and set through
' FnChangeColValues, picks the path. When that tag is "V", most actions store the entity columns
' and dataset fields, remember the requested code in session and redirect; otherwise the handler
' runs in place. The previous tag is kept in ViewState so that Print and Execute can restore it,
' and storage is repeated after the Select for every path that does not exit early.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports FenviDex.Tier0.FRW
Imports FenviDex.Tier0.FRW.UI
Imports FenviDex.Tier0
Imports WELNONO
Imports FenviDex.Tier0.FRW.Busns_Rules
Imports FenviDex.Tier0.FRW.AuditTrail
Imports DAL_SysAdmin
Namespace WELNONO
Partial Public Class UL_FRWBusnsRulesEnt_View
    Inherits System.Web.UI.Page
#Region "TOOLBAR BUTTON CODE"

    ''' <summary>
    ''' Takes a one-letter action code. When blnFrmShowMsg is True, each case skips its audit insert
    ''' but otherwise follows the same path as a normal toolbar click.
    ''' </summary>
    Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try
            If Not blnFrmShowMsg And Microsoft.VisualBasic.Right(FnRtnColValue("evOprtnTag"), 1) = Action Then
            End If

            ' Captures the last character of the current operation tag before any case changes it;
            ' a tag of "V", or one such as "XV", stores "V". Print, and Execute outside view mode,
            ' write this value back after their handlers, so the page returns to the mode it was
            ' in before the action.
            Me.ViewState("PreTBAction") = Microsoft.VisualBasic.Right(FnRtnColValue("evOprtnTag"), 1)

            ' The four values are taken from the hidden field by position 1 to 4 and reused
            ' unchanged in every redirect URL below. Position 1 is read again inside each audit
            ' call rather than reusing strMID.
            Dim strMID As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim strSCID As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            Dim strMPT As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            Dim strACR As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            ' A code with no matching Case runs no handler. Only PreTBAction is updated before
            ' control reaches the storage calls after End Select.
            Select Case Action
                ' Draft follows the shared pattern: in view mode it hands off to the add page.
                ' Otherwise the tag is set with an extra True argument, which only this case and
                ' Confirm pass, before ProcDraftAction runs.
                Case "F"
                    If Not blnFrmShowMsg Then
                        ' The audit record carries the session's UNQID and evUsrId, the literal
                        ' "Screen", the first hidden value, today's date formatted with
                        ' Global_asax.DateFormat, and a label naming the action.
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Draft")
                    End If

                    ' This "V" test is the pivot shared by most cases: a page in view mode passes
                    ' the action to the add page instead of processing it here.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        ' With a screen id of "S1", this stores "F" under the key "S1CALLED".
                        ' Session.Add replaces any earlier value under that key, so only the
                        ' latest action code is kept for the add page to read.
                        Session.Add(strSCID + "CALLED", "F")
                        FnChangeColValues("evOprtnTag", Action)
                        ' The tag is changed first so the stored columns already carry the new
                        ' action, then the entity columns and dataset fields are written out for
                        ' the page being redirected to.
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        ' The child and non-child URLs differ only by the trailing "&CHILD=YES".
                        ' Only MPT is URL-encoded, so a value such as "a b&c" travels as
                        ' "a+b%26c"; ACR, MID, SCR and SCRTYP are appended as they are.
                        If IsChildPage Then
                            ' Passing False to Response.Redirect leaves the response running, so
                            ' control returns here and continues to the storage calls after End
                            ' Select.
                            Response.Redirect(StrAddPageName + "?ACR=" + strACR + "&MID=" + strMID + "&SCR=" + strSCID + "&MPT=" + System.Web.HttpUtility.UrlEncode(strMPT) + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" + strACR + "&MID=" + strMID + "&SCR=" + strSCID + "&MPT=" + System.Web.HttpUtility.UrlEncode(strMPT) + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcDraftAction()
                    End If
                ' View does not test the current tag: it always sets the tag to "V" and reopens
                ' the main page through ProcMainPgOpenAction, whatever mode the page was in.
                Case "V"
                    If Not blnFrmShowMsg Then
                        Call objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "View")
                    End If
                    FnChangeColValues("evOprtnTag", Action)
                    ProcMainPgOpenAction()

                ' Delete follows the shared pattern: in view mode it redirects with "D" remembered
                ' in session; otherwise ProcDeleteAction runs with the tag already set to "D".
                Case "D"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Delete")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strSCID + "CALLED", "D")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName + "?ACR=" + strACR + "&MID=" + strMID + "&SCR=" + strSCID + "&MPT=" + System.Web.HttpUtility.UrlEncode(strMPT) + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" + strACR + "&MID=" + strMID + "&SCR=" + strSCID + "&MPT=" + System.Web.HttpUtility.UrlEncode(strMPT) + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcDeleteAction()
                    End If
                ' Add follows the shared pattern, with "N" as the remembered code and
                ' ProcAddAction as the in-place handler.
                Case "N"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Add")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strSCID + "CALLED", "N")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName + "?ACR=" + strACR + "&MID=" + strMID + "&SCR=" + strSCID + "&MPT=" + System.Web.HttpUtility.UrlEncode(strMPT) + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" + strACR + "&MID=" + strMID + "&SCR=" + strSCID + "&MPT=" + System.Web.HttpUtility.UrlEncode(strMPT) + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcAddAction()
                    End If

                ' Modify follows the shared pattern, with "M" as the remembered code and
                ' ProcEditAction as the in-place handler.
                Case "M"
                    If Not blnFrmShowMsg Then
                        Call objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Modify")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then

                        Session.Add(strSCID + "CALLED", "M")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName + "?ACR=" + strACR + "&MID=" + strMID + "&SCR=" + strSCID + "&MPT=" + System.Web.HttpUtility.UrlEncode(strMPT) + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" + strACR + "&MID=" + strMID + "&SCR=" + strSCID + "&MPT=" + System.Web.HttpUtility.UrlEncode(strMPT) + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcEditAction()
                    End If
                ' Cancel departs from the pattern. A non-child page in view mode redirects and
                ' exits, and any child page returns through ProcBtnUp. Only a non-child page
                ' outside view mode reaches ProcCancelAction.
                Case "Z"
                    If Not blnFrmShowMsg Then
                        Call objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Cancel")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strSCID + "CALLED", "Z")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        ' On a child page in view mode, the session key and storage above are
                        ' still written, but no redirect happens here; control drops to the
                        ' child-page branch below.
                        If Not IsChildPage Then
                            Response.Redirect(StrAddPageName + "?ACR=" + strACR + "&MID=" + strMID + "&SCR=" + strSCID + "&MPT=" + System.Web.HttpUtility.UrlEncode(strMPT) + "&SCRTYP=" + StrScrType, False)

                            ' Exiting here skips the storage calls after End Select; they are not
                            ' needed because the same two calls ran just above.
                            Exit Function
                        End If
                    End If

                    ' Any child page ends here with ProcBtnUp and the BtnTriggered session flag,
                    ' whether or not it was in view mode. It never reaches ProcCancelAction or the
                    ' trailing storage calls.
                    If IsChildPage Then
                        ProcBtnUp()
                        Session("BtnTriggered") = "BtnUp"

                        Exit Function
                    End If

                    ' Reached only on a non-child page whose tag was not "V".
                    FnChangeColValues("evOprtnTag", Action)
                    ProcCancelAction()

                ' Confirm, like Draft, passes True as the third argument when setting the tag
                ' outside view mode, before ProcConfirmAction runs.
                Case "C"
                    If Not blnFrmShowMsg Then
                        Call objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Confirm")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strSCID + "CALLED", "C")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName + "?ACR=" + strACR + "&MID=" + strMID + "&SCR=" + strSCID + "&MPT=" + System.Web.HttpUtility.UrlEncode(strMPT) + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" + strACR + "&MID=" + strMID + "&SCR=" + strSCID + "&MPT=" + System.Web.HttpUtility.UrlEncode(strMPT) + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcConfirmAction()
                    End If
                ' Approval follows the shared pattern, with "A" as the remembered code and
                ' ProcApprovalAction as the in-place handler.
                Case "A"
                    If Not blnFrmShowMsg Then
                        Call objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Approval")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strSCID + "CALLED", "A")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName + "?ACR=" + strACR + "&MID=" + strMID + "&SCR=" + strSCID + "&MPT=" + System.Web.HttpUtility.UrlEncode(strMPT) + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" + strACR + "&MID=" + strMID + "&SCR=" + strSCID + "&MPT=" + System.Web.HttpUtility.UrlEncode(strMPT) + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcApprovalAction()
                    End If

                ' Reject follows the shared pattern, with "R" as the remembered code and
                ' ProcRejectAction as the in-place handler.
                Case "R"
                    If Not blnFrmShowMsg Then
                        Call objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Reject")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strSCID + "CALLED", "R")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName + "?ACR=" + strACR + "&MID=" + strMID + "&SCR=" + strSCID + "&MPT=" + System.Web.HttpUtility.UrlEncode(strMPT) + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" + strACR + "&MID=" + strMID + "&SCR=" + strSCID + "&MPT=" + System.Web.HttpUtility.UrlEncode(strMPT) + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcRejectAction()

                    End If

                ' Clear follows the redirect pattern in view mode.
                Case "L"
                    If Not blnFrmShowMsg Then
                        Call objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Clear")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strSCID + "CALLED", "L")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName + "?ACR=" + strACR + "&MID=" + strMID + "&SCR=" + strSCID + "&MPT=" + System.Web.HttpUtility.UrlEncode(strMPT) + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" + strACR + "&MID=" + strMID + "&SCR=" + strSCID + "&MPT=" + System.Web.HttpUtility.UrlEncode(strMPT) + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else
                        ' Outside view mode the tag is not changed before ProcClearAction, so the
                        ' page keeps whatever mode it was in while clearing.
                        ProcClearAction()
                    End If
                ' Print never redirects and does not test for view mode.
                Case "P"
                    If Not blnFrmShowMsg Then
                        Call objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Print")
                    End If

                    ' The tag is "P" only while ProcPrintAction runs, then it is restored from
                    ' PreTBAction; a page in "M" mode prints and returns to "M".
                    FnChangeColValues("evOprtnTag", Action)
                    ProcPrintAction()
                    FnChangeColValues("evOprtnTag", ViewState("PreTBAction"))
                ' History follows the shared pattern, with "H" as the remembered code and
                ' ProcGetHistoryAction as the in-place handler.
                Case "H"
                    If Not blnFrmShowMsg Then
                        Call objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strSCID + "CALLED", "H")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName + "?ACR=" + strACR + "&MID=" + strMID + "&SCR=" + strSCID + "&MPT=" + System.Web.HttpUtility.UrlEncode(strMPT) + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" + strACR + "&MID=" + strMID + "&SCR=" + strSCID + "&MPT=" + System.Web.HttpUtility.UrlEncode(strMPT) + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetHistoryAction()

                    End If

                ' GetDraft follows the shared pattern, with "G" as the remembered code and
                ' ProcGetDraftAction as the in-place handler.
                Case "G"
                    If Not blnFrmShowMsg Then
                        Call objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strSCID + "CALLED", "G")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName + "?ACR=" + strACR + "&MID=" + strMID + "&SCR=" + strSCID + "&MPT=" + System.Web.HttpUtility.UrlEncode(strMPT) + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" + strACR + "&MID=" + strMID + "&SCR=" + strSCID + "&MPT=" + System.Web.HttpUtility.UrlEncode(strMPT) + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetDraftAction()
                    End If

                ' GetUnauthorised follows the shared pattern, with "U" as the remembered code and
                ' ProcGetUnauthorised as the in-place handler.
                Case "U"

                    If Not blnFrmShowMsg Then
                        Call objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strSCID + "CALLED", "U")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName + "?ACR=" + strACR + "&MID=" + strMID + "&SCR=" + strSCID + "&MPT=" + System.Web.HttpUtility.UrlEncode(strMPT) + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" + strACR + "&MID=" + strMID + "&SCR=" + strSCID + "&MPT=" + System.Web.HttpUtility.UrlEncode(strMPT) + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetUnauthorised()
                    End If
                ' Execute redirects like the others in view mode.
                Case "E"

                    If Not blnFrmShowMsg Then
                        Call objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Execute")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strSCID + "CALLED", "E")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName + "?ACR=" + strACR + "&MID=" + strMID + "&SCR=" + strSCID + "&MPT=" + System.Web.HttpUtility.UrlEncode(strMPT) + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" + strACR + "&MID=" + strMID + "&SCR=" + strSCID + "&MPT=" + System.Web.HttpUtility.UrlEncode(strMPT) + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcExecuteAction()
                        ' As with Print, the tag is restored from PreTBAction after
                        ' ProcExecuteAction. This restore happens only on this non-view branch;
                        ' the redirect branch leaves the tag as "E".
                        FnChangeColValues("evOprtnTag", ViewState("PreTBAction"))

                    End If


            End Select
            ' Runs after every case except the early exits in Cancel, including after redirects
            ' made with False. The stored copies therefore reflect the tag and columns as the
            ' handler or the restore step left them.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()

        Catch
            ' The bare Throw rethrows the original exception with its stack trace, so any failure
            ' in a handler, redirect or audit call reaches the caller unchanged.
            Throw
        End Try
    End Function
#End Region


End Class
End Namespace
