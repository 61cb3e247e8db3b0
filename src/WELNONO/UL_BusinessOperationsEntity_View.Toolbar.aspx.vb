' Handles one toolbar action code on the entity view page. Each single-letter code first writes an
' audit entry, then either hands the record to another page or runs the matching local Proc
' routine. The current operation tag, read through FnRtnColValue and written through
' FnChangeColValues, picks the route. When the tag is "V", most codes store the chosen letter in
' Session, save entity columns and dataset fields, and redirect to StrAddPageName with the page's
' own query-string values. Otherwise the tag is set to the action and the Proc routine does the
' work here. After the Select, the same two save calls run again unless a branch exits early.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TTMessageManager
Imports System.Web.HttpContext
Imports System.xml
Imports TTSelector
Imports TTEnterprise
Imports WELNONOFRW.FRW.TTApplicationManager
Imports WELNONOFRW.FRW.TTAuditTrail
Imports WELNONOFRW.FRW.TTReportSelection
Imports TTQuery
Imports WELNONOFRW.FRW.TTFunctionValidation
Imports System.Data.SqlClient


Namespace WELNONO
Partial Public Class UL_BusinessOperationsEntity_View
    Inherits System.Web.UI.Page

 ''' <summary>
 ''' Action is a single letter. Passing blnFrmShowMsg as True skips the audit entry in every case,
 ''' so a repeat call made after a message does not log the event twice. The function never assigns
 ''' a return value, so callers receive Nothing.
 ''' </summary>
 Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try
            Dim strUNQTBMID, strUNQTBMALLRESID, strUNQSCRID, strUNQTBMACTNRESID As String
            If Not blnFrmShowMsg And Right(FnRtnColValue("evOprtnTag"), 1) = Action Then
            End If
            ' Saves the last character of the tag as it was before this action in ViewState, for
            ' example "V". The Print and Execute branches use it to put the tag back after their
            ' one-off work, and it survives postbacks of this page.
            Me.ViewState("PreTBAction") = Right(FnRtnColValue("evOprtnTag"), 1)
            ' All four values come from the same hidden field, picked by enumPageQueryStrings
            ' index, and are used only to rebuild the query string for a redirect. Each audit call
            ' reads MID from the hidden field again instead of using strUNQTBMID.
            strUNQTBMID = FnRetPageHdnVal(HdnPageQryStrVal.Value, CInt(enumPageQueryStrings.UNQMID))
            strUNQSCRID = FnRetPageHdnVal(HdnPageQryStrVal.Value, CInt(enumPageQueryStrings.UNQSCRID))
            strUNQTBMALLRESID = FnRetPageHdnVal(HdnPageQryStrVal.Value, CInt(enumPageQueryStrings.UNQMPGTYP))
            strUNQTBMACTNRESID = FnRetPageHdnVal(HdnPageQryStrVal.Value, CInt(enumPageQueryStrings.ACRNYM))
            ' A code not listed here matches no case, so it only triggers the two save calls after
            ' End Select. Most cases share one shape: an audit entry, a view-mode check with a
            ' redirect, then a Proc call. A new code should follow that shape unless it needs the
            ' Cancel, Print or View behaviour.
            Select Case Action
                Case "F"
                    If Not blnFrmShowMsg Then
                        'Call AuditTrail -> Insert Event Description - Draft 
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, CInt(enumPageQueryStrings.UNQMID)), Format(Now.Date, Global_asax.DateFormat), "Draft")
                    End If

                    ' Only from view mode does Draft leave this page. In any other mode the draft
                    ' is handled locally.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        ' The key is the screen id plus "CALLED", and the value is the action
                        ' letter, for example screen "34" stores "F" under "34CALLED". Session.Add
                        ' replaces an existing key, so only the latest action per screen is kept.
                        Session.Add((strUNQSCRID + "CALLED"), "F")
                        Call FnChangeColValues("evOprtnTag", Action)

                        ' Entity columns and dataset fields are both saved before the redirect, so
                        ' they are already stored when the next request arrives.
                        Call AsgnEntColintoStorage()

                        Call AsgnDsfldsintoSession()
                        ' The child URL differs only by the trailing CHILD=YES pair. Only MPT is
                        ' URL-encoded: an MPT of "a b" is sent as "a+b", while ACR, MID, SCR and
                        ' SCRTYP are appended exactly as read.
                        If IsChildPage Then
                            ' Passing False lets the response continue instead of ending it.
                            ' Control therefore falls through to the two save calls after End
                            ' Select, which run a second time.
                            Response.Redirect(StrAddPageName + "?ACR=" + strUNQTBMACTNRESID + "&MID=" + strUNQTBMID + "&SCR=" + strUNQSCRID + "&MPT=" + System.Web.HttpUtility.UrlEncode(strUNQTBMALLRESID) + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" + strUNQTBMACTNRESID + "&MID=" + strUNQTBMID + "&SCR=" + strUNQSCRID + "&MPT=" + System.Web.HttpUtility.UrlEncode(strUNQTBMALLRESID) + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else

                        ' Outside view mode, Draft passes True as the third argument, as Confirm
                        ' does. The other non-view branches use the two-argument form.
                        Call FnChangeColValues("evOprtnTag", Action, True)
                        Call ProcDraftAction()
                    End If

                ' View has no view-mode check and no redirect. It always sets the tag to "V" and
                ' calls ProcMainPgOpenAction, in any mode.
                Case "V"

                    If Not blnFrmShowMsg Then
                        'Call AuditTrail -> Insert Event Description - View 
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, CInt(enumPageQueryStrings.UNQMID)), Format(Now.Date, Global_asax.DateFormat), "View")
                    End If

                    Call FnChangeColValues("evOprtnTag", Action)
                    Call ProcMainPgOpenAction()
                Case "D"
                    'CLICK OF DELETE STARTS
                    If Not blnFrmShowMsg Then
                        'Call AuditTrail -> Insert Event Description - Delete
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, CInt(enumPageQueryStrings.UNQMID)), Format(Now.Date, Global_asax.DateFormat), "Delete")
                    End If

                    ' Delete follows the Draft pattern. From view mode the record is handed to
                    ' StrAddPageName with "D" in the session marker. Otherwise ProcDeleteAction
                    ' runs here, with the tag already set to "D".
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add((strUNQSCRID + "CALLED"), "D")
                        Call FnChangeColValues("evOprtnTag", Action)

                        Call AsgnEntColintoStorage()

                        Call AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName + "?ACR=" + strUNQTBMACTNRESID + "&MID=" + strUNQTBMID + "&SCR=" + strUNQSCRID + "&MPT=" + System.Web.HttpUtility.UrlEncode(strUNQTBMALLRESID) + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" + strUNQTBMACTNRESID + "&MID=" + strUNQTBMID + "&SCR=" + strUNQSCRID + "&MPT=" + System.Web.HttpUtility.UrlEncode(strUNQTBMALLRESID) + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else

                        Call FnChangeColValues("evOprtnTag", Action)

                        Call ProcDeleteAction()
                    End If

                ' Add follows the same pattern, with "N" as the session marker and ProcAddAction
                ' as the local routine.
                Case "N"

                    If Not blnFrmShowMsg Then
                        'Call AuditTrail -> Insert Event Description - Add
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, CInt(enumPageQueryStrings.UNQMID)), Format(Now.Date, Global_asax.DateFormat), "Add")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add((strUNQSCRID + "CALLED"), "N")

                        Call FnChangeColValues("evOprtnTag", Action)

                        Call AsgnEntColintoStorage()

                        Call AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName + "?ACR=" + strUNQTBMACTNRESID + "&MID=" + strUNQTBMID + "&SCR=" + strUNQSCRID + "&MPT=" + System.Web.HttpUtility.UrlEncode(strUNQTBMALLRESID) + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" + strUNQTBMACTNRESID + "&MID=" + strUNQTBMID + "&SCR=" + strUNQSCRID + "&MPT=" + System.Web.HttpUtility.UrlEncode(strUNQTBMALLRESID) + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else

                        Call FnChangeColValues("evOprtnTag", Action)

                        Call ProcAddAction()
                    End If

                ' Modify follows the same pattern, with "M" as the marker and ProcEditAction as
                ' the local routine.
                Case "M"

                    If Not blnFrmShowMsg Then
                        'Call AuditTrail -> Insert Event Description - Modify
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, CInt(enumPageQueryStrings.UNQMID)), Format(Now.Date, Global_asax.DateFormat), "Modify")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add((strUNQSCRID + "CALLED"), "M")

                        Call FnChangeColValues("evOprtnTag", Action)

                        Call AsgnEntColintoStorage()

                        Call AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName + "?ACR=" + strUNQTBMACTNRESID + "&MID=" + strUNQTBMID + "&SCR=" + strUNQSCRID + "&MPT=" + System.Web.HttpUtility.UrlEncode(strUNQTBMALLRESID) + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" + strUNQTBMACTNRESID + "&MID=" + strUNQTBMID + "&SCR=" + strUNQSCRID + "&MPT=" + System.Web.HttpUtility.UrlEncode(strUNQTBMALLRESID) + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else


                        Call FnChangeColValues("evOprtnTag", Action)

                        Call ProcEditAction()
                    End If

                ' Cancel differs from the other codes. It has two paths that exit early, and both
                ' skip the save calls after End Select.
                Case "Z"
                    If Not blnFrmShowMsg Then
                        'Call AuditTrail -> Insert Event Description - Cancel
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, CInt(enumPageQueryStrings.UNQMID)), Format(Now.Date, Global_asax.DateFormat), "Cancel")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add((strUNQSCRID + "CALLED"), "Z")
                        Call FnChangeColValues("evOprtnTag", Action)

                        Call AsgnEntColintoStorage()

                        Call AsgnDsfldsintoSession()
                        ' From view mode only a non-child page redirects. A child page in view
                        ' mode still has its tag set to "Z" and its values saved, but it stays on
                        ' the page and continues to the child path below.
                        If Not IsChildPage Then
                            Response.Redirect(StrAddPageName + "?ACR=" + strUNQTBMACTNRESID + "&MID=" + strUNQTBMID + "&SCR=" + strUNQSCRID + "&MPT=" + System.Web.HttpUtility.UrlEncode(strUNQTBMALLRESID) + "&SCRTYP=" + StrScrType, False)
                            Exit Function
                        End If
                    End If

                    ' A child page, whether or not it was in view mode, ends Cancel by calling
                    ' ProcBtnUp and recording "BtnUp" in Session("BtnTriggered"). A child page
                    ' that was not in view mode keeps its tag unchanged on this path.
                    If IsChildPage Then
                        Call ProcBtnUp()
                        Session("BtnTriggered") = "BtnUp"
                        Exit Function
                    End If

                    ' Reached only by a non-child page that was not in view mode.
                    Call FnChangeColValues("evOprtnTag", Action)
                    Call ProcCancelAction()

                ' Confirm follows the shared pattern, with "C" as the marker.
                Case "C"
                    If Not blnFrmShowMsg Then
                        'Call AuditTrail -> Insert Event Description - Confirm
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, CInt(enumPageQueryStrings.UNQMID)), Format(Now.Date, Global_asax.DateFormat), "Confirm")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add((strUNQSCRID + "CALLED"), "C")
                        Call FnChangeColValues("evOprtnTag", Action)

                        Call AsgnEntColintoStorage()

                        Call AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName + "?ACR=" + strUNQTBMACTNRESID + "&MID=" + strUNQTBMID + "&SCR=" + strUNQSCRID + "&MPT=" + System.Web.HttpUtility.UrlEncode(strUNQTBMALLRESID) + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" + strUNQTBMACTNRESID + "&MID=" + strUNQTBMID + "&SCR=" + strUNQSCRID + "&MPT=" + System.Web.HttpUtility.UrlEncode(strUNQTBMALLRESID) + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else

                        ' As with Draft, the non-view path passes True as the third argument
                        ' before ProcConfirmAction runs.
                        Call FnChangeColValues("evOprtnTag", Action, True)

                        Call ProcConfirmAction()
                    End If

                Case "A"

                    ' The audit label for this case is "Approval", while the other cases mostly
                    ' log the action's own name.
                    If Not blnFrmShowMsg Then
                        'Call AuditTrail -> Insert Event Description - Approve
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, CInt(enumPageQueryStrings.UNQMID)), Format(Now.Date, Global_asax.DateFormat), "Approval")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add((strUNQSCRID + "CALLED"), "A")

                        Call FnChangeColValues("evOprtnTag", Action)

                        Call AsgnEntColintoStorage()

                        Call AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName + "?ACR=" + strUNQTBMACTNRESID + "&MID=" + strUNQTBMID + "&SCR=" + strUNQSCRID + "&MPT=" + System.Web.HttpUtility.UrlEncode(strUNQTBMALLRESID) + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" + strUNQTBMACTNRESID + "&MID=" + strUNQTBMID + "&SCR=" + strUNQSCRID + "&MPT=" + System.Web.HttpUtility.UrlEncode(strUNQTBMALLRESID) + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else

                        Call FnChangeColValues("evOprtnTag", Action)

                        Call ProcApprovalAction()

                    End If

                ' Reject follows the shared pattern, with "R" as the marker and ProcRejectAction
                ' as the local routine.
                Case "R"

                    If Not blnFrmShowMsg Then
                        'Call AuditTrail -> Insert Event Description - Reject
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, CInt(enumPageQueryStrings.UNQMID)), Format(Now.Date, Global_asax.DateFormat), "Reject")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add((strUNQSCRID + "CALLED"), "R")

                        Call FnChangeColValues("evOprtnTag", Action)

                        Call AsgnEntColintoStorage()

                        Call AsgnDsfldsintoSession()

                        If IsChildPage Then
                            Response.Redirect(StrAddPageName + "?ACR=" + strUNQTBMACTNRESID + "&MID=" + strUNQTBMID + "&SCR=" + strUNQSCRID + "&MPT=" + System.Web.HttpUtility.UrlEncode(strUNQTBMALLRESID) + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" + strUNQTBMACTNRESID + "&MID=" + strUNQTBMID + "&SCR=" + strUNQSCRID + "&MPT=" + System.Web.HttpUtility.UrlEncode(strUNQTBMALLRESID) + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else

                        Call FnChangeColValues("evOprtnTag", Action)

                        Call ProcRejectAction()
                    End If

                ' Clear redirects from view mode like the others, with "L" as the marker.
                Case "L"

                    If Not blnFrmShowMsg Then
                        'Call AuditTrail -> Insert Event Description - Clear
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, CInt(enumPageQueryStrings.UNQMID)), Format(Now.Date, Global_asax.DateFormat), "Clear")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add((strUNQSCRID + "CALLED"), "L")

                        Call FnChangeColValues("evOprtnTag", Action)

                        Call AsgnEntColintoStorage()

                        Call AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName + "?ACR=" + strUNQTBMACTNRESID + "&MID=" + strUNQTBMID + "&SCR=" + strUNQSCRID + "&MPT=" + System.Web.HttpUtility.UrlEncode(strUNQTBMALLRESID) + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" + strUNQTBMACTNRESID + "&MID=" + strUNQTBMID + "&SCR=" + strUNQSCRID + "&MPT=" + System.Web.HttpUtility.UrlEncode(strUNQTBMALLRESID) + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else

                        ' Unlike the other non-view branches, Clear does not change the operation
                        ' tag before its routine runs.
                        Call ProcClearAction()
                    End If

                ' Print never redirects and runs the same way in every mode.
                Case "P"

                    If Not blnFrmShowMsg Then
                        'Call AuditTrail -> Insert Event Description - Print
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, CInt(enumPageQueryStrings.UNQMID)), Format(Now.Date, Global_asax.DateFormat), "Print")
                    End If

                    Call FnChangeColValues("evOprtnTag", Action)

                    Call ProcPrintAction()

                    ' Restores the tag saved in PreTBAction, so printing does not leave the page
                    ' in a print state. For example, a tag of "M" becomes "P" while
                    ' ProcPrintAction runs and then returns to "M".
                    Call FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"))

                ' History follows the shared pattern, with "H" as the marker and
                ' ProcGetHistoryAction as the local routine.
                Case "H"

                    If Not blnFrmShowMsg Then
                        'Call AuditTrail -> Insert Event Description - History
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, CInt(enumPageQueryStrings.UNQMID)), Format(Now.Date, Global_asax.DateFormat), "History")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add((strUNQSCRID + "CALLED"), "H")

                        Call FnChangeColValues("evOprtnTag", Action)

                        Call AsgnEntColintoStorage()

                        Call AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName + "?ACR=" + strUNQTBMACTNRESID + "&MID=" + strUNQTBMID + "&SCR=" + strUNQSCRID + "&MPT=" + System.Web.HttpUtility.UrlEncode(strUNQTBMALLRESID) + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" + strUNQTBMACTNRESID + "&MID=" + strUNQTBMID + "&SCR=" + strUNQSCRID + "&MPT=" + System.Web.HttpUtility.UrlEncode(strUNQTBMALLRESID) + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else

                        Call FnChangeColValues("evOprtnTag", Action)

                        Call ProcGetHistoryAction()
                    End If

                ' GetDraft follows the shared pattern, with "G" as the marker and
                ' ProcGetDraftAction as the local routine.
                Case "G"

                    If Not blnFrmShowMsg Then
                        'Call AuditTrail -> Insert Event Description - GetDraft
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, CInt(enumPageQueryStrings.UNQMID)), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add((strUNQSCRID + "CALLED"), "G")

                        Call FnChangeColValues("evOprtnTag", Action)

                        Call AsgnEntColintoStorage()

                        Call AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName + "?ACR=" + strUNQTBMACTNRESID + "&MID=" + strUNQTBMID + "&SCR=" + strUNQSCRID + "&MPT=" + System.Web.HttpUtility.UrlEncode(strUNQTBMALLRESID) + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" + strUNQTBMACTNRESID + "&MID=" + strUNQTBMID + "&SCR=" + strUNQSCRID + "&MPT=" + System.Web.HttpUtility.UrlEncode(strUNQTBMALLRESID) + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else

                        Call FnChangeColValues("evOprtnTag", Action)

                        Call ProcGetDraftAction()
                    End If

                ' GetUnauthorised follows the shared pattern, with "U" as the marker and
                ' ProcGetUnauthorised as the local routine.
                Case "U"

                    If Not blnFrmShowMsg Then
                        'Call AuditTrail -> Insert Event Description - GetUnauthorised
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, CInt(enumPageQueryStrings.UNQMID)), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add((strUNQSCRID + "CALLED"), "U")

                        Call FnChangeColValues("evOprtnTag", Action)

                        Call AsgnEntColintoStorage()

                        Call AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName + "?ACR=" + strUNQTBMACTNRESID + "&MID=" + strUNQTBMID + "&SCR=" + strUNQSCRID + "&MPT=" + System.Web.HttpUtility.UrlEncode(strUNQTBMALLRESID) + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" + strUNQTBMACTNRESID + "&MID=" + strUNQTBMID + "&SCR=" + strUNQSCRID + "&MPT=" + System.Web.HttpUtility.UrlEncode(strUNQTBMALLRESID) + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else

                        Call FnChangeColValues("evOprtnTag", Action)

                        Call ProcGetUnauthorised()
                    End If

                ' Execute redirects from view mode with "E" as the marker. Only the local path
                ' restores the earlier tag afterwards.
                Case "E"

                    If Not blnFrmShowMsg Then
                        'Call AuditTrail -> Insert Event Description - Execute
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, CInt(enumPageQueryStrings.UNQMID)), Format(Now.Date, Global_asax.DateFormat), "Execute")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add((strUNQSCRID + "CALLED"), "E")

                        Call FnChangeColValues("evOprtnTag", Action)

                        Call AsgnEntColintoStorage()

                        Call AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName + "?ACR=" + strUNQTBMACTNRESID + "&MID=" + strUNQTBMID + "&SCR=" + strUNQSCRID + "&MPT=" + System.Web.HttpUtility.UrlEncode(strUNQTBMALLRESID) + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" + strUNQTBMACTNRESID + "&MID=" + strUNQTBMID + "&SCR=" + strUNQSCRID + "&MPT=" + System.Web.HttpUtility.UrlEncode(strUNQTBMALLRESID) + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else

                        Call FnChangeColValues("evOprtnTag", Action)

                        Call ProcExecuteAction()

                        ' As with Print, the tag goes back to its value from before this call once
                        ' ProcExecuteAction finishes. On the view-mode path the tag stays "E" when
                        ' the redirect is issued.
                        Call FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"))

                    End If

            End Select
            ' Runs after every case that does not exit early, including after a redirect, because
            ' the redirects do not end the response. It saves the page's entity columns and
            ' dataset fields once the action's work is done.
            Call AsgnEntColintoStorage()
            Call AsgnDsfldsintoSession()
        Catch
            ' Rethrows the caught exception with its original stack trace. The Try block adds no
            ' handling of its own.
            Throw
        End Try
    End Function

End Class
End Namespace
