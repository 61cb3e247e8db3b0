' Routes one toolbar action letter for the branch entity screen through audit logging, a change of
' the evOprtnTag column value and the matching Proc handler. The letter handlers share one
' pattern. While evOprtnTag is "V", the handler stores page state, records the letter in Session
' and redirects to StrAddPageName. Otherwise it runs its handler in place. The previous tag letter
' is kept in ViewState("PreTBAction") so that Print and Execute can put the mode back afterwards.
' Page and session state are stored again at the end of every path except the Cancel exits.
#Region "imports"

Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports OM = OM_SysAdmin
Imports UL_BL = WELNONO.UserLogin.BL
Imports DL = DAL_SysAdmin.SysAdmin
Imports DC = TTDataAccess.TTDataAccessUtils
Imports ACR = WELNONOFRW.FRW.TTAuditTrail
Imports DB = TTDB
Imports OC = WELNONO.UserLogin.OrdCommon
Imports ST = ST_Namespace.SysAdmin
Imports TTD = TTDateWeb.TTDate

#End Region

Namespace WELNONO
Partial Public Class UL_BranchEntity_Add
    Inherits System.Web.UI.Page

#Region "Toolbar Actions"
    ''' <summary>
    ''' Declared without an As clause, so it returns Object, and because no return value is ever
    ''' assigned, callers receive Nothing. An Action letter outside the cases below matches no
    ''' branch, so only the ViewState update and the final storage calls run.
    ''' </summary>
    Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)

        Try
            If Not blnFrmShowMsg And Right(FnRtnColValue("evOprtnTag"), 1) = Action Then
            End If
            ' Right(..., 1) keeps only the last character of the current tag. For example, "V"
            ' stays "V" and "XM" becomes "M". This value is saved before any case changes the tag,
            ' so Print and Execute can restore it later.
            Me.ViewState("PreTBAction") = Right(FnRtnColValue("evOprtnTag"), 1)

            Dim StrMID, StrSCR, StrMPT, StrACR As String
            ' Positions 1 to 4 of the hidden field become the MID, SCR, MPT and ACR query
            ' parameters used in every redirect below. Position 1 is also passed as the screen id
            ' in each audit call.
            StrMID = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            StrSCR = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            StrMPT = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            StrACR = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            ' Every case first writes an audit row labelled with the action's name, dated Now.Date
            ' formatted with Global_asax.DateFormat. When blnFrmShowMsg is True the audit row is
            ' skipped, so a repeat call with that flag does not log the action twice.
            Select Case Action
                Case "F"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Draft")
                    End If
                    ' A current tag of "V" means the screen is in view mode. In that mode the
                    ' action is not run here; it is handed to the add page by redirect.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        ' The requested letter is stored under a key made from the screen value.
                        ' For example, SCR "BR01" with action F stores "F" under "BR01CALLED".
                        ' Session.Add overwrites any earlier letter stored under that key.
                        Session.Add(StrSCR & "CALLED", "F")
                        ' The tag must be changed before AsgnEntColintoStorage runs, so that the
                        ' stored entity columns already carry the new action letter.
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        ' Child pages add CHILD=YES to the query string. Apart from that, both
                        ' redirect strings are identical, and only MPT is URL-encoded.
                        If IsChildPage Then
                            ' Redirect with False does not end the response. Execution therefore
                            ' continues past End Select, and the two storage calls at the end run
                            ' again after this redirect.
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMID & "&SCR=" & StrSCR & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrMPT) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMID & "&SCR=" & StrSCR & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrMPT) & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' Draft and Confirm are the only branches that pass True as the third
                        ' argument of FnChangeColValues. Every other tag change in this method
                        ' passes False.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcDraftAction()
                    End If
                Case "V"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "View")
                    End If
                    ' View has no redirect branch: it sets the tag to "V" and reopens the main
                    ' page every time, whatever the current tag.
                    FnChangeColValues("evOprtnTag", Action, False)
                    ProcMainPgOpenAction()
                Case "D"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Delete")
                    End If
                    ' Delete follows the same view-mode hand-off as Draft. Outside view mode, the
                    ' tag becomes "D" first and then ProcDeleteAction runs on this page.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrSCR & "CALLED", "D")


                        FnChangeColValues("evOprtnTag", Action, False)

                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMID & "&SCR=" & StrSCR & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrMPT) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMID & "&SCR=" & StrSCR & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrMPT) & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcDeleteAction()
                    End If
                ' Add (N) follows the common pattern: it redirects from view mode, and otherwise
                ' sets the tag and calls ProcAddAction.
                Case "N"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Add")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrSCR & "CALLED", "N")
                        FnChangeColValues("evOprtnTag", Action, False)

                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMID & "&SCR=" & StrSCR & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrMPT) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMID & "&SCR=" & StrSCR & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrMPT) & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcAddAction()
                    End If
                ' Modify (M) follows the common pattern: it redirects from view mode, and
                ' otherwise sets the tag to "M" before ProcEditAction.
                Case "M"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Modify")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrSCR & "CALLED", "M")

                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMID & "&SCR=" & StrSCR & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrMPT) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMID & "&SCR=" & StrSCR & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrMPT) & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcEditAction()
                    End If
                ' Cancel is the only case that treats child pages differently after the view-mode
                ' step, and the only one that can leave the method early.
                Case "Z"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Cancel")
                    End If
                    ' In view mode the tag, storage and session steps run for both kinds of page.
                    ' Only a non-child page then redirects.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrSCR & "CALLED", "Z")

                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If Not IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMID & "&SCR=" & StrSCR & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrMPT) & "&SCRTYP=" & StrScrType, False)
                            ' This exit skips the final storage calls, which is harmless here
                            ' because the state was stored just above.
                            Exit Function
                        End If
                    End If
                    ' A child page reaches this point whether or not the view-mode block ran. It
                    ' always moves up through ProcBtnUp and never calls ProcCancelAction.
                    If IsChildPage Then
                        ProcBtnUp()
                        ' This marks that the up button path was taken for this session. Exit
                        ' Function then skips the final storage calls, so outside view mode
                        ' nothing is stored for a child page's Cancel.
                        Session("BtnTriggered") = "BtnUp"
                        Exit Function
                    Else
                        ' Only a non-child page outside view mode gets here. It sets the tag to
                        ' "Z" and runs the cancel handler.
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcCancelAction()
                    End If
                ' Confirm (C) follows the common pattern. Outside view mode it shares Draft's True
                ' flag when setting the tag.
                Case "C"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Confirm")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrSCR & "CALLED", "C")

                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMID & "&SCR=" & StrSCR & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrMPT) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMID & "&SCR=" & StrSCR & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrMPT) & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcConfirmAction()
                    End If
                ' Approval (A) follows the common pattern: it redirects from view mode, and
                ' otherwise sets the tag to "A" and calls ProcApprovalAction.
                Case "A"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Approval")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrSCR & "CALLED", "A")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMID & "&SCR=" & StrSCR & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrMPT) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMID & "&SCR=" & StrSCR & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrMPT) & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcApprovalAction()
                    End If
                ' Reject (R) follows the common pattern: it redirects from view mode, and
                ' otherwise sets the tag to "R" and calls ProcRejectAction.
                Case "R"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Reject")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrSCR & "CALLED", "R")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMID & "&SCR=" & StrSCR & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrMPT) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMID & "&SCR=" & StrSCR & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrMPT) & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcRejectAction()
                    End If
                ' Clear (L) redirects from view mode like the others. Outside view mode, however,
                ' it calls ProcClearAction without setting the tag, so evOprtnTag keeps its
                ' earlier letter.
                Case "L"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Clear")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrSCR & "CALLED", "L")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMID & "&SCR=" & StrSCR & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrMPT) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMID & "&SCR=" & StrSCR & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrMPT) & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ProcClearAction()
                    End If
                ' Print has no view-mode redirect. The tag is set to "P" only while
                ' ProcPrintAction runs, then set back.
                Case "P"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Print")
                    End If
                    FnChangeColValues("evOprtnTag", Action, False)
                    ProcPrintAction()
                    ' This restores the letter saved in ViewState before the Select. For example,
                    ' printing while the tag is "M" leaves the tag at "M" afterwards, so printing
                    ' never changes the screen's mode.
                    FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"), False)
                ' History (H) follows the common pattern: it redirects from view mode, and
                ' otherwise sets the tag and calls ProcGetHistoryAction.
                Case "H"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrSCR & "CALLED", "H")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMID & "&SCR=" & StrSCR & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrMPT) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMID & "&SCR=" & StrSCR & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrMPT) & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetHistoryAction()
                    End If
                ' GetDraft (G) follows the common pattern: it redirects from view mode, and
                ' otherwise sets the tag and calls ProcGetDraftAction.
                Case "G"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrSCR & "CALLED", "G")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMID & "&SCR=" & StrSCR & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrMPT) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMID & "&SCR=" & StrSCR & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrMPT) & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetDraftAction()
                    End If
                ' GetUnauthorised (U) follows the common pattern: it redirects from view mode, and
                ' otherwise sets the tag and calls ProcGetUnauthorised.
                Case "U"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrSCR & "CALLED", "U")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMID & "&SCR=" & StrSCR & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrMPT) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMID & "&SCR=" & StrSCR & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrMPT) & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetUnauthorised()
                    End If
                ' Execute (E) redirects from view mode like the others. Outside view mode it
                ' behaves like Print: the tag is "E" only while ProcExecuteAction runs.
                Case "E"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Execute")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrSCR & "CALLED", "E")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMID & "&SCR=" & StrSCR & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrMPT) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMID & "&SCR=" & StrSCR & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrMPT) & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcExecuteAction()
                        ' This puts back the letter saved before the Select, so the tag after
                        ' Execute matches the tag before it.
                        FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"), False)
                    End If
            End Select
            ' Every path except the Cancel exits ends here. This includes the redirect branches,
            ' which store the same state twice, and unknown letters, which store state without
            ' running a handler.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()

        Catch
            ' A bare Throw rethrows the original exception with its stack trace intact. No cleanup
            ' or logging happens here, so any exception reaches the caller unchanged.
            Throw
        End Try

    End Function
#End Region
End Class
End Namespace
