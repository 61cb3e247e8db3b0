' Routes a toolbar button press on this page to the matching handler, keyed by a one-letter action
' code. Each call first saves the last character of the current operation tag in ViewState, then
' reads four values from the hidden query-string field to rebuild the page URL later. For most
' actions, when the current tag is "V" it records the action in Session under the screen key,
' switches the tag, saves entity columns and dataset fields, and redirects to StrAddPageName;
' otherwise it switches the tag and runs the matching Proc handler. An audit row is written first
' unless blnFrmShowMsg is True, and the columns and fields are saved again after the Select.
Imports System.Data.SqlClient
Imports TTUtils
Imports TableConstants
Imports TTTranslations
Imports TTUtils.CultureSessionInfo
Imports TTUtils.CommonUtils

Imports System
Imports System.Web


Imports FRWConstants
Imports Sel_ReturnText
Imports System.Web.UI.WebControls
Imports AjaxControlToolkit

Imports TTDateWeb.TTDateWeb

Namespace WELNONO
    Partial Public Class UL_FRWBusnsRuleLink_Add
        Inherits System.Web.UI.Page

#Region "Function Part"
        'Function to decide the function to call based on the Tool Bar Action
        Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
            'blnFrmShowMsg is added as a workaround for auditlog getting entered again when confirm/approval/reject action are called from FnShowMessage confirmation choices.
            Try
                If blnFrmShowMsg = False And Right(FnRtnColValue("evOprtnTag"), 1) = Action Then
                End If
                ' Print and Execute read this value back to restore the tag after their handler
                ' runs. Right keeps only the last character, so a tag of "XM" stores "M".
                Me.ViewState("PreTBAction") = Right(FnRtnColValue("evOprtnTag"), 1)

                Dim strCrntMID As String
                Dim strCrntScr As String
                Dim strCrntMPgType As String
                Dim strCrntACR As String
                ' Positions 1 to 4 of the hidden field feed the four locals below. All four go
                ' into the redirect URL, and position 1 is read again for every audit call.
                strCrntMID = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
                strCrntScr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                strCrntMPgType = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                strCrntACR = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
                'Calling PageAction by uploading from UItoolbar

                Select Case Action
                    ' Draft and Confirm are the only cases that pass True as the third argument to
                    ' FnChangeColValues in their non-view branch. Every other branch passes False,
                    ' or omits the argument as View, Print and the restore steps do, or, for
                    ' Clear, makes no call.
                    Case "F" '-------------DRAFT
                        ' Each audit call takes the session's UNQID and evUsrId, the position-1
                        ' hidden value, today's date formatted with Global_asax.DateFormat, and a
                        ' label naming the action. That label is "Approval" for A and
                        ' "GetUnauthorised" for U.
                        If Not blnFrmShowMsg Then
                            'Call the Audit Insert Method for Draft Acion
                            objAudTrl.FnCallFrmUIInsertAudit(CType(Session("UNQID"), String), "Screen", CType(Session("evUsrId"), String), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Draft")
                        End If

                        ' View-mode branch, repeated for most actions below. It does not run the
                        ' handler here. It marks the action, switches the tag, persists state and
                        ' reloads the add page so the handler can run on the next request.
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            ' The key is the screen value plus "CALLED". For example, screen "S1"
                            ' stores "F" under "S1CALLED".
                            Session.Add(strCrntScr & "CALLED", "F") ' To pass to Main Page - Optional
                            ' The tag is switched before the two save calls, so anything they
                            ' persist is taken after the tag already holds the new action code.
                            FnChangeColValues("evOprtnTag", Action)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()

                            ' Child pages get the same URL plus "&CHILD=YES". Only the MPT value
                            ' is URL-encoded; ACR, MID, SCR and SCRTYP are concatenated as they
                            ' are.
                            If IsChildPage Then
                                ' Passing False leaves the response running, so control falls out
                                ' of the Select and the two save calls after it run a second time
                                ' before the function returns.
                                Response.Redirect(StrAddPageName & "?ACR=" & strCrntACR & "&MID=" & strCrntMID & "&SCR=" & strCrntScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(strCrntMPgType) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & strCrntACR & "&MID=" & strCrntMID & "&SCR=" & strCrntScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(strCrntMPgType) & "&SCRTYP=" & StrScrType, False)
                            End If
                        Else
                            ' Outside view mode the draft is processed in this same request, with
                            ' no redirect.
                            FnChangeColValues("evOprtnTag", Action, True)
                            ProcDraftAction()
                        End If
                    ' View has no view-mode check and no redirect. It always switches the tag to
                    ' "V" and runs the main-page open handler.
                    Case "V" '-------------VIEW
                        If Not blnFrmShowMsg Then
                            'Call the Audit Insert Method
                            objAudTrl.FnCallFrmUIInsertAudit(CType(Session("UNQID"), String), "Screen", CType(Session("evUsrId"), String), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "View")
                        End If
                        FnChangeColValues("evOprtnTag", Action)
                        ProcMainPgOpenAction()
                    Case "D" '-------------DeLETE
                        If Not blnFrmShowMsg Then
                            'Call the Audit Insert Method
                            objAudTrl.FnCallFrmUIInsertAudit(CType(Session("UNQID"), String), "Screen", CType(Session("evUsrId"), String), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Delete")
                        End If
                        ' Same view-mode pattern as Draft. Only the Session value "D" and the
                        ' handler differ.
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(strCrntScr & "CALLED", "D") ' To pass to Main Page - Optional
                            FnChangeColValues("evOprtnTag", Action)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()

                            If IsChildPage Then
                                Response.Redirect(StrAddPageName & "?ACR=" & strCrntACR & "&MID=" & strCrntMID & "&SCR=" & strCrntScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(strCrntMPgType) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & strCrntACR & "&MID=" & strCrntMID & "&SCR=" & strCrntScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(strCrntMPgType) & "&SCRTYP=" & StrScrType, False)
                            End If
                        Else
                            ' The tag is set to "D" before ProcDeleteAction runs, so the handler
                            ' sees the delete tag.
                            FnChangeColValues("evOprtnTag", Action, False)
                            ProcDeleteAction()
                        End If
                    Case "N" '-------------ADD
                        If Not blnFrmShowMsg Then
                            'Call the Audit Insert Method
                            objAudTrl.FnCallFrmUIInsertAudit(CType(Session("UNQID"), String), "Screen", CType(Session("evUsrId"), String), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Add")
                        End If

                        ' An Add pressed while viewing stores "N" and reloads the add page rather
                        ' than calling ProcAddAction directly.
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(strCrntScr & "CALLED", "N") ' To pass to Main Page - Optional
                            FnChangeColValues("evOprtnTag", Action)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()

                            If IsChildPage Then
                                Response.Redirect(StrAddPageName & "?ACR=" & strCrntACR & "&MID=" & strCrntMID & "&SCR=" & strCrntScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(strCrntMPgType) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & strCrntACR & "&MID=" & strCrntMID & "&SCR=" & strCrntScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(strCrntMPgType) & "&SCRTYP=" & StrScrType, False)
                            End If
                        Else
                            FnChangeColValues("evOprtnTag", Action, False)
                            ProcAddAction()
                        End If

                    Case "M" '-------------Modify
                        If Not blnFrmShowMsg Then
                            'Call the Audit Insert Method
                            objAudTrl.FnCallFrmUIInsertAudit(CType(Session("UNQID"), String), "Screen", CType(Session("evUsrId"), String), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Modify")
                        End If
                        ' A Modify pressed while viewing reloads the page with tag "M". The edit
                        ' handler runs only when the tag is already something other than "V".
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(strCrntScr & "CALLED", "M") ' To pass to Main Page - Optional
                            FnChangeColValues("evOprtnTag", Action)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()

                            If IsChildPage Then
                                Response.Redirect(StrAddPageName & "?ACR=" & strCrntACR & "&MID=" & strCrntMID & "&SCR=" & strCrntScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(strCrntMPgType) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & strCrntACR & "&MID=" & strCrntMID & "&SCR=" & strCrntScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(strCrntMPgType) & "&SCRTYP=" & StrScrType, False)
                            End If
                        Else
                            FnChangeColValues("evOprtnTag", Action, False)
                            ProcEditAction()
                        End If
                    ' Cancel differs from the other cases because a child page never redirects
                    ' here. For example, a child page in view mode switches the tag to "Z" and
                    ' saves state, then runs ProcBtnUp and exits.
                    Case "Z" '-------------CANCEL
                        If Not blnFrmShowMsg Then
                            'Call the Audit Insert Method
                            objAudTrl.FnCallFrmUIInsertAudit(CType(Session("UNQID"), String), "Screen", CType(Session("evUsrId"), String), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Cancel")
                        End If

                        If FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(strCrntScr & "CALLED", "Z") ' To pass to Main Page - Optional
                            FnChangeColValues("evOprtnTag", Action)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()
                            ' Only a non-child page redirects out of view mode. Exit Function
                            ' skips the trailing save calls, which already ran just above.
                            If Not IsChildPage Then
                                Response.Redirect(StrAddPageName & "?ACR=" & strCrntACR & "&MID=" & strCrntMID & "&SCR=" & strCrntScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(strCrntMPgType) & "&SCRTYP=" & StrScrType, False)
                                Exit Function
                            End If
                        End If
                        ' This test runs whether or not the view-mode block ran, so a child page
                        ' always ends in ProcBtnUp, whatever the current tag was.
                        If IsChildPage Then
                            ProcBtnUp()
                            ' The Session flag is set after ProcBtnUp returns, and the early exit
                            ' skips the trailing save calls for child pages.
                            Session("BtnTriggered") = "BtnUp"
                            Exit Function
                        Else
                            ' A non-child page reaches here only when the tag was not "V", because
                            ' the view-mode path already exited after its redirect.
                            FnChangeColValues("evOprtnTag", Action, False)
                            ProcCancelAction()
                        End If

                    Case "C" '-------------CONFIRM
                        If Not blnFrmShowMsg Then
                            'Call the Audit Insert Method
                            objAudTrl.FnCallFrmUIInsertAudit(CType(Session("UNQID"), String), "Screen", CType(Session("evUsrId"), String), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Confirm")
                        End If

                        ' Confirm in view mode reloads the page; outside view mode it sets the tag
                        ' with True and runs the confirm handler.
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(strCrntScr & "CALLED", "C") ' To pass to Main Page - Optional
                            FnChangeColValues("evOprtnTag", Action)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()

                            If IsChildPage Then
                                Response.Redirect(StrAddPageName & "?ACR=" & strCrntACR & "&MID=" & strCrntMID & "&SCR=" & strCrntScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(strCrntMPgType) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & strCrntACR & "&MID=" & strCrntMID & "&SCR=" & strCrntScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(strCrntMPgType) & "&SCRTYP=" & StrScrType, False)
                            End If
                        Else
                            ' Besides Draft, this is the only branch that passes True to
                            ' FnChangeColValues.
                            FnChangeColValues("evOprtnTag", Action, True)
                            ProcConfirmAction()
                        End If
                    Case "A" '-------------APPROVE
                        If Not blnFrmShowMsg Then
                            'Call the Audit Insert Method
                            objAudTrl.FnCallFrmUIInsertAudit(CType(Session("UNQID"), String), "Screen", CType(Session("evUsrId"), String), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Approval")
                        End If
                        ' Approve follows the same redirect-or-handle split. The Session value is
                        ' "A" and the audit label is "Approval".
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(strCrntScr & "CALLED", "A") ' To pass to Main Page - Optional
                            FnChangeColValues("evOprtnTag", Action)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()

                            If IsChildPage Then
                                Response.Redirect(StrAddPageName & "?ACR=" & strCrntACR & "&MID=" & strCrntMID & "&SCR=" & strCrntScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(strCrntMPgType) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & strCrntACR & "&MID=" & strCrntMID & "&SCR=" & strCrntScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(strCrntMPgType) & "&SCRTYP=" & StrScrType, False)
                            End If
                        Else
                            FnChangeColValues("evOprtnTag", Action, False)
                            ProcApprovalAction()
                        End If
                    Case "R" '-------------REJECT
                        If Not blnFrmShowMsg Then
                            'Call the Audit Insert Method
                            objAudTrl.FnCallFrmUIInsertAudit(CType(Session("UNQID"), String), "Screen", CType(Session("evUsrId"), String), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Reject")
                        End If

                        ' Reject in view mode stores "R" and reloads; otherwise ProcRejectAction
                        ' runs with the tag set to "R".
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(strCrntScr & "CALLED", "R") ' To pass to Main Page - Optional
                            FnChangeColValues("evOprtnTag", Action)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()

                            If IsChildPage Then
                                Response.Redirect(StrAddPageName & "?ACR=" & strCrntACR & "&MID=" & strCrntMID & "&SCR=" & strCrntScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(strCrntMPgType) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & strCrntACR & "&MID=" & strCrntMID & "&SCR=" & strCrntScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(strCrntMPgType) & "&SCRTYP=" & StrScrType, False)
                            End If
                        Else
                            FnChangeColValues("evOprtnTag", Action, False)
                            ProcRejectAction()
                        End If

                    Case "L" '-------------CLEAR
                        If Not blnFrmShowMsg Then
                            'Call the Audit Insert Method
                            objAudTrl.FnCallFrmUIInsertAudit(CType(Session("UNQID"), String), "Screen", CType(Session("evUsrId"), String), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Clear")
                        End If

                        ' Clear redirects from view mode like the others, but its direct branch
                        ' below leaves the tag as it was.
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(strCrntScr & "CALLED", "L") ' To pass to Main Page - Optional
                            FnChangeColValues("evOprtnTag", Action)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()

                            If IsChildPage Then
                                Response.Redirect(StrAddPageName & "?ACR=" & strCrntACR & "&MID=" & strCrntMID & "&SCR=" & strCrntScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(strCrntMPgType) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & strCrntACR & "&MID=" & strCrntMID & "&SCR=" & strCrntScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(strCrntMPgType) & "&SCRTYP=" & StrScrType, False)
                            End If
                        Else
                            ' No FnChangeColValues call here, so the tag keeps its current value
                            ' while the clear handler runs.
                            ProcClearAction()
                        End If
                    ' Print has no view-mode check and no redirect, and the tag change lasts only
                    ' for the duration of the print handler.
                    Case "P" '--------------------PRINT
                        If Not blnFrmShowMsg Then
                            'Call the Audit Insert Method
                            objAudTrl.FnCallFrmUIInsertAudit(CType(Session("UNQID"), String), "Screen", CType(Session("evUsrId"), String), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Print")
                        End If
                        ' Worked case: with a tag of "M", ViewState holds "M", the tag becomes "P"
                        ' for ProcPrintAction, then is set back to "M".
                        FnChangeColValues("evOprtnTag", Action)
                        ProcPrintAction()

                        ' Restoring from ViewState keeps Print from leaving the page in a print
                        ' state, so later toolbar presses still see the earlier mode.
                        FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"))
                    Case "H" '--------------------GET HISTORY
                        If Not blnFrmShowMsg Then
                            'Call the Audit Insert Method
                            objAudTrl.FnCallFrmUIInsertAudit(CType(Session("UNQID"), String), "Screen", CType(Session("evUsrId"), String), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                        End If
                        ' History in view mode stores "H" and reloads; otherwise the history
                        ' handler runs with the tag set to "H".
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(strCrntScr & "CALLED", "H") ' To pass to Main Page - Optional
                            FnChangeColValues("evOprtnTag", Action)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()

                            If IsChildPage Then
                                Response.Redirect(StrAddPageName & "?ACR=" & strCrntACR & "&MID=" & strCrntMID & "&SCR=" & strCrntScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(strCrntMPgType) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & strCrntACR & "&MID=" & strCrntMID & "&SCR=" & strCrntScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(strCrntMPgType) & "&SCRTYP=" & StrScrType, False)
                            End If
                        Else
                            FnChangeColValues("evOprtnTag", Action, False)
                            ProcGetHistoryAction()
                        End If

                    Case "G" '--------------------GET DRAFT
                        If Not blnFrmShowMsg Then
                            'Call the Audit Insert Method
                            objAudTrl.FnCallFrmUIInsertAudit(CType(Session("UNQID"), String), "Screen", CType(Session("evUsrId"), String), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                        End If
                        ' Get Draft follows the same split. Its Session value is "G" and its audit
                        ' label is "GetDraft".
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(strCrntScr & "CALLED", "G") ' To pass to Main Page - Optional
                            FnChangeColValues("evOprtnTag", Action)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()

                            If IsChildPage Then
                                Response.Redirect(StrAddPageName & "?ACR=" & strCrntACR & "&MID=" & strCrntMID & "&SCR=" & strCrntScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(strCrntMPgType) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & strCrntACR & "&MID=" & strCrntMID & "&SCR=" & strCrntScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(strCrntMPgType) & "&SCRTYP=" & StrScrType, False)
                            End If
                        Else
                            FnChangeColValues("evOprtnTag", Action, False)
                            ProcGetDraftAction()
                        End If

                    Case "U" '--------------------GET UNAUTHORISED
                        If Not blnFrmShowMsg Then
                            'Call the Audit Insert Method
                            objAudTrl.FnCallFrmUIInsertAudit(CType(Session("UNQID"), String), "Screen", CType(Session("evUsrId"), String), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                        End If
                        ' The U action uses the same pattern. Its handler is ProcGetUnauthorised
                        ' and its audit label is "GetUnauthorised".
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(strCrntScr & "CALLED", "U") ' To pass to Main Page - Optional
                            FnChangeColValues("evOprtnTag", Action)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()

                            If IsChildPage Then
                                Response.Redirect(StrAddPageName & "?ACR=" & strCrntACR & "&MID=" & strCrntMID & "&SCR=" & strCrntScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(strCrntMPgType) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & strCrntACR & "&MID=" & strCrntMID & "&SCR=" & strCrntScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(strCrntMPgType) & "&SCRTYP=" & StrScrType, False)
                            End If
                        Else
                            FnChangeColValues("evOprtnTag", Action, False)
                            ProcGetUnauthorised()
                        End If

                    Case "E" '--------------------EXECUTE
                        If Not blnFrmShowMsg Then
                            'Call the Audit Insert Method
                            objAudTrl.FnCallFrmUIInsertAudit(CType(Session("UNQID"), String), "Screen", CType(Session("evUsrId"), String), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Execute")
                        End If
                        ' Execute redirects from view mode like the others. Only its direct branch
                        ' restores the previous tag afterwards.
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(strCrntScr & "CALLED", "E") ' To pass to Main Page - Optional
                            FnChangeColValues("evOprtnTag", Action)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()

                            If IsChildPage Then
                                Response.Redirect(StrAddPageName & "?ACR=" & strCrntACR & "&MID=" & strCrntMID & "&SCR=" & strCrntScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(strCrntMPgType) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & strCrntACR & "&MID=" & strCrntMID & "&SCR=" & strCrntScr & "&MPT=" & System.Web.HttpUtility.UrlEncode(strCrntMPgType) & "&SCRTYP=" & StrScrType, False)
                            End If
                        Else
                            FnChangeColValues("evOprtnTag", Action, False)
                            ProcExecuteAction()

                            ' Worked case: if the tag was "N", it becomes "E" for
                            ' ProcExecuteAction and is then set back to "N" from ViewState.
                            FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"))
                        End If
                End Select
                ' Runs after every case that reaches End Select, including redirects made with
                ' False and action codes that match no case. It is skipped only on the two Cancel
                ' paths that exit early.
                AsgnEntColintoStorage()
                AsgnDsfldsintoSession()
            Catch ex As Exception
                ' Rethrows with the original stack, so the Try adds no handling. The function
                ' never assigns its return value, so callers get Nothing.
                Throw
            End Try
        End Function
#End Region

    End Class
End Namespace
