Imports System
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web
Imports System.Web.HttpContext
Imports TTTextFileRtns
Imports System.Math
Imports TTTextBox
Imports TTDateTextBox
Imports TTCheckBoxList
Imports TTRadioButtonList
Imports TTCheckBox
Imports TTHyperLink
Imports TTHTMLEditor
Imports TTHTMLText
Imports TTDropDownList
Imports DAL_SysAdmin
Imports OM_SysAdmin
Imports TTSession
Imports TTSelectorCntrl
Imports TTRibbon
Imports TTActionList
Imports TTActionLine
Imports TTTabStrip
Imports TTTabItem
Imports TTDataList

Namespace WELNONO
Partial Public Class UL_FRWBusnsRulesEnt_Add
    Inherits System.Web.UI.Page

#Region "Toolbar Functions"

    ''' <summary>
    ''' Method to perform Toolbar actions
    ''' </summary>
    ''' <param name="Action"></param>
    ''' <param name="blnFrmShowMsg"></param>
    ''' <remarks></remarks>
    Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)

        ' Declared without an As clause, so the function returns Object. Every path returns
        ' Nothing, and callers get no result from it. The Catch rethrows unchanged, so failures
        ' from the audit call, the redirects and the Proc routines reach the caller.
        Try

            If Not blnFrmShowMsg And Right(FnRtnColValue("evOprtnTag"), 1) = Action Then

            End If

            ' Saved before any branch changes the operation tag. Print always puts this value back
            ' when its routine finishes, and so does execute outside view mode, so those actions
            ' leave the tag as it was. Example: with a tag ending in M, printing sets the tag to P
            ' during ProcPrintAction and back to M afterwards.
            ViewState("PreTBAction") = Right(FnRtnColValue("evOprtnTag"), 1)

            ' Positions 1 to 4 of the hidden field feed the redirect query string as MID, SCR, MPT
            ' and ACR. Position 1 is also read again for each audit call.
            Dim StrMnuId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim strScrName As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            Dim strMptScrName As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            Dim strAcr As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            ' An Action outside the listed letters matches no case. It writes no audit entry and
            ' makes no tag change, and only the two storage calls at the end run.
            Select Case Action
                Case "F"

                    ' An audit entry is written only when blnFrmShowMsg is False; a call with True
                    ' runs the same action without logging. The date passed is today's date
                    ' without a time part, formatted by Global_asax.DateFormat. Position 1 of the
                    ' hidden field goes in as the fourth argument.
                    If Not blnFrmShowMsg Then
                        'Trail the events with Unqid as pkvalue
                        'Call to Stored Procedure to write Audit Log Data
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Draft")
                    End If

                    'If the  current URL is 'V'(View) then Add another URL as 'F'
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        ' Session.Add overwrites an existing item of the same name, so this key
                        ' holds only the most recent action requested from view mode for this
                        ' screen.
                        Session.Add(strScrName & "CALLED", "F")
                        ' The third argument is False here. Only the draft and confirm branches
                        ' outside view mode pass True.
                        FnChangeColValues("evOprtnTag", Action, False) 'Assigining F in Operation Tag and Retrieving Current URL
                        ' Called after the tag change, so anything these two read from the tag
                        ' sees the new action rather than V. They are called again at the end of
                        ' the method.
                        AsgnEntColintoStorage()

                        'Assign the Data Fields Values into Session
                        AsgnDsfldsintoSession()

                        ' Child pages add CHILD=YES to the target URL. Otherwise both URLs carry
                        ' the same four hidden values plus StrScrType.
                        If Me.IsChildPage Then
                            ' Redirect is called with endResponse False, so no
                            ' ThreadAbortException is raised and execution carries on past End
                            ' Select. AsgnEntColintoStorage and AsgnDsfldsintoSession therefore
                            ' run a second time after the redirect has been set up. This holds for
                            ' every redirect in this method except the non-child one in the cancel
                            ' branch, which returns straight after.
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & StrMnuId & "&SCR=" & strScrName & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMptScrName) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)

                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & StrMnuId & "&SCR=" & strScrName & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMptScrName) & "&SCRTYP=" & StrScrType, False)
                        End If


                    Else 'Current URL <> Right of 'F'

                        'Assigining F in Operation Tag and Retrieving Current URL
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcDraftAction()
                    End If


                Case "V"

                    If Not blnFrmShowMsg Then
                        'Trail the events with Unqid as pkvalue
                        'Call to Stored Procedure to write Audit Log Data
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "View")
                    End If

                    ' View has no view-mode check and no redirect. It always sets the tag to V and
                    ' runs the main page routine in place.
                    FnChangeColValues("evOprtnTag", Action, False) 'Assigining F in Operation Tag and Retrieving Current URL
                    ProcMainPgOpenAction()

                Case "D"

                    If Not blnFrmShowMsg Then
                        'Trail the events with Unqid as pkvalue
                        'Call to Stored Procedure to write Audit Log Data
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Delete")
                    End If

                    'If the  current URL is 'V'(View) then Add another URL as 'F'
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrName & "CALLED", "D")
                        FnChangeColValues("evOprtnTag", Action, False) 'Assigining F in Operation Tag and Retrieving Current URL
                        AsgnEntColintoStorage()

                        'Assign the Data Fields Values into Session
                        AsgnDsfldsintoSession()

                        If Me.IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & StrMnuId & "&SCR=" & strScrName & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMptScrName) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)

                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & StrMnuId & "&SCR=" & strScrName & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMptScrName) & "&SCRTYP=" & StrScrType, False)
                        End If

                    Else 'Current URL <> Right of 'F'
                        FnChangeColValues("evOprtnTag", Action, False) 'Assigining F in Operation Tag and Retrieving Current URL
                        ProcDeleteAction()

                    End If

                Case "N"

                    If Not blnFrmShowMsg Then
                        'Trail the events with Unqid as pkvalue
                        'Call to Stored Procedure to write Audit Log Data
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Add")
                    End If

                    'If the  current URL is 'V'(View) then Add another URL as 'F'
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrName & "CALLED", "N")
                        FnChangeColValues("evOprtnTag", Action, False) 'Assigining F in Operation Tag and Retrieving Current URL
                        AsgnEntColintoStorage()

                        'Assign the Data Fields Values into Session
                        AsgnDsfldsintoSession()

                        If Me.IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & StrMnuId & "&SCR=" & strScrName & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMptScrName) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)

                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & StrMnuId & "&SCR=" & strScrName & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMptScrName) & "&SCRTYP=" & StrScrType, False)
                        End If


                    Else 'Current URL <> Right of 'F'
                        FnChangeColValues("evOprtnTag", Action, False) 'Assigining F in Operation Tag and Retrieving Current URL
                        ProcAddAction()
                    End If


                Case "M"

                    If Not blnFrmShowMsg Then
                        'Trail the events with Unqid as pkvalue
                        'Call to Stored Procedure to write Audit Log Data
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Modify")
                    End If

                    'If the  current URL is 'V'(View) then Add another URL as 'F'
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrName & "CALLED", "M")
                        FnChangeColValues("evOprtnTag", Action, False) 'Assigining F in Operation Tag and Retrieving Current URL
                        AsgnEntColintoStorage()

                        'Assign the Data Fields Values into Session
                        AsgnDsfldsintoSession()

                        If Me.IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & StrMnuId & "&SCR=" & strScrName & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMptScrName) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)

                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & StrMnuId & "&SCR=" & strScrName & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMptScrName) & "&SCRTYP=" & StrScrType, False)
                        End If


                    Else 'Current URL <> Right of 'F'
                        FnChangeColValues("evOprtnTag", Action, False) 'Assigining F in Operation Tag and Retrieving Current URL
                        ProcEditAction()
                    End If

                Case "Z"

                    If Not blnFrmShowMsg Then
                        'Trail the events with Unqid as pkvalue
                        'Call to Stored Procedure to write Audit Log Data
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Cancel")
                    End If

                    'If the  current URL is 'V'(View) then Add another URL as 'Z'
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        ' In view mode only non-child pages redirect. A child page in view mode
                        ' still has its tag, storage and session set here, and then falls through
                        ' to the child check below.
                        Session.Add(strScrName & "CALLED", "Z")
                        FnChangeColValues("evOprtnTag", Action, False) 'Assigining F in Operation Tag and Retrieving Current URL
                        AsgnEntColintoStorage()

                        'Assign the Data Fields Values into Session
                        AsgnDsfldsintoSession()

                        If Not Me.IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & StrMnuId & "&SCR=" & strScrName & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMptScrName) & "&SCRTYP=" & StrScrType, False) 'Page Redirected
                            ' Returns at once, so the storage calls at the end of the method do
                            ' not run a second time for this redirect.
                            Return Nothing
                        End If
                    End If

                    ' Child pages stop here in any mode, after ProcBtnUp. The cancel routine never
                    ' runs for them. Outside view mode their tag is not changed at all.
                    ' BtnTriggered is set only after ProcBtnUp returns, so ProcBtnUp does not yet
                    ' see this value.
                    If Me.IsChildPage Then
                        ProcBtnUp()
                        Session("BtnTriggered") = "BtnUp"
                        ' This early Return also skips the storage calls at the end of the method.
                        Return Nothing
                    End If

                    ' Only non-child pages reach this point in the cancel branch.
                    FnChangeColValues("evOprtnTag", Action, False)
                    ProcCancelAction()

                Case "C"

                    If Not blnFrmShowMsg Then
                        'Trail the events with Unqid as pkvalue
                        'Call to Stored Procedure to write Audit Log Data
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Confirm")
                    End If

                    'If the  current URL is 'V'(View) then Add another URL as 'F'
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrName & "CALLED", "C")
                        FnChangeColValues("evOprtnTag", Action, False) 'Assigining F in Operation Tag and Retrieving Current URL
                        AsgnEntColintoStorage()

                        'Assign the Data Fields Values into Session
                        AsgnDsfldsintoSession()

                        If Me.IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & StrMnuId & "&SCR=" & strScrName & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMptScrName) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)

                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & StrMnuId & "&SCR=" & strScrName & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMptScrName) & "&SCRTYP=" & StrScrType, False)
                        End If


                    Else 'Current URL <> Right of 'F'
                        ' As in draft, True is passed here while every other action passes False.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcConfirmAction()
                    End If

                Case "A"

                    If Not blnFrmShowMsg Then
                        'Trail the events with Unqid as pkvalue
                        'Call to Stored Procedure to write Audit Log Data
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Approval")
                    End If

                    'If the  current URL is 'V'(View) then Add another URL as 'F'
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrName & "CALLED", "A")
                        FnChangeColValues("evOprtnTag", Action, False) 'Assigining F in Operation Tag and Retrieving Current URL
                        AsgnEntColintoStorage()

                        'Assign the Data Fields Values into Session
                        AsgnDsfldsintoSession()

                        If Me.IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & StrMnuId & "&SCR=" & strScrName & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMptScrName) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)

                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & StrMnuId & "&SCR=" & strScrName & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMptScrName) & "&SCRTYP=" & StrScrType, False)
                        End If


                    Else 'Current URL <> Right of 'F'
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcApprovalAction()
                    End If

                Case "R"

                    If Not blnFrmShowMsg Then
                        'Trail the events with Unqid as pkvalue
                        'Call to Stored Procedure to write Audit Log Data
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Reject")
                    End If

                    'If the  current URL is 'V'(View) then Add another URL as 'F'
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrName & "CALLED", "R")
                        FnChangeColValues("evOprtnTag", Action, False) 'Assigining F in Operation Tag and Retrieving Current URL
                        AsgnEntColintoStorage()

                        'Assign the Data Fields Values into Session
                        AsgnDsfldsintoSession()

                        If Me.IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & StrMnuId & "&SCR=" & strScrName & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMptScrName) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)

                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & StrMnuId & "&SCR=" & strScrName & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMptScrName) & "&SCRTYP=" & StrScrType, False)
                        End If


                    Else 'Current URL <> Right of 'F'
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcRejectAction()
                    End If

                Case "L"

                    If Not blnFrmShowMsg Then
                        'Trail the events with Unqid as pkvalue
                        'Call to Stored Procedure to write Audit Log Data
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Clear")
                    End If

                    'If the  current URL is 'V'(View) then Add another URL as 'F'
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrName & "CALLED", "L")
                        FnChangeColValues("evOprtnTag", Action, False) 'Assigining F in Operation Tag and Retrieving Current URL
                        AsgnEntColintoStorage()

                        'Assign the Data Fields Values into Session
                        AsgnDsfldsintoSession()

                        If Me.IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & StrMnuId & "&SCR=" & strScrName & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMptScrName) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)

                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & StrMnuId & "&SCR=" & strScrName & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMptScrName) & "&SCRTYP=" & StrScrType, False)
                        End If


                    Else 'Current URL <> Right of 'F'
                        ' Outside view mode, clear does not change the operation tag, unlike the
                        ' other actions, so the current tag stays in place.
                        ProcClearAction()
                    End If

                Case "P"

                    If Not blnFrmShowMsg Then
                        'Trail the events with Unqid as pkvalue
                        'Call to Stored Procedure to write Audit Log Data
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Print")
                    End If

                    FnChangeColValues("evOprtnTag", Action, False) 'Assigining F in Operation Tag and Retrieving Current URL
                    ProcPrintAction()
                    ' Puts back the tag saved at the start, so the tag has its earlier value again
                    ' when the storage calls below run.
                    FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)

                Case "H"

                    If Not blnFrmShowMsg Then
                        'Trail the events with Unqid as pkvalue
                        'Call to Stored Procedure to write Audit Log Data
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                    End If

                    'If the  current URL is 'V'(View) then Add another URL as 'F'
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrName & "CALLED", "H")
                        FnChangeColValues("evOprtnTag", Action, False) 'Assigining F in Operation Tag and Retrieving Current URL
                        AsgnEntColintoStorage()

                        'Assign the Data Fields Values into Session
                        AsgnDsfldsintoSession()

                        If Me.IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & StrMnuId & "&SCR=" & strScrName & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMptScrName) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)

                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & StrMnuId & "&SCR=" & strScrName & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMptScrName) & "&SCRTYP=" & StrScrType, False)
                        End If

                    Else 'Current URL <> Right of 'F'
                        FnChangeColValues("evOprtnTag", Action, False) 'Assigining F in Operation Tag and Retrieving Current URL
                        ProcGetHistoryAction()
                    End If

                Case "G"

                    If Not blnFrmShowMsg Then
                        'Trail the events with Unqid as pkvalue
                        'Call to Stored Procedure to write Audit Log Data
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                    End If


                    'If the  current URL is 'V'(View) then Add another URL as 'F'
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrName & "CALLED", "G")
                        FnChangeColValues("evOprtnTag", Action, False) 'Assigining F in Operation Tag and Retrieving Current URL
                        AsgnEntColintoStorage()

                        'Assign the Data Fields Values into Session
                        AsgnDsfldsintoSession()

                        If Me.IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & StrMnuId & "&SCR=" & strScrName & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMptScrName) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)

                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & StrMnuId & "&SCR=" & strScrName & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMptScrName) & "&SCRTYP=" & StrScrType, False)
                        End If

                    Else 'Current URL <> Right of 'F'
                        FnChangeColValues("evOprtnTag", Action, False) 'Assigining F in Operation Tag and Retrieving Current URL
                        ProcGetDraftAction()
                    End If

                Case "U"

                    If Not blnFrmShowMsg Then
                        'Trail the events with Unqid as pkvalue
                        'Call to Stored Procedure to write Audit Log Data
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                    End If

                    'If the  current URL is 'V'(View) then Add another URL as 'F'
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrName & "CALLED", "U")
                        FnChangeColValues("evOprtnTag", Action, False) 'Assigining F in Operation Tag and Retrieving Current URL
                        AsgnEntColintoStorage()

                        'Assign the Data Fields Values into Session
                        AsgnDsfldsintoSession()

                        If Me.IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & StrMnuId & "&SCR=" & strScrName & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMptScrName) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)

                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & StrMnuId & "&SCR=" & strScrName & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMptScrName) & "&SCRTYP=" & StrScrType, False)
                        End If

                    Else 'Current URL <> Right of 'F'
                        FnChangeColValues("evOprtnTag", Action, False) 'Assigining F in Operation Tag and Retrieving Current URL
                        ProcGetUnauthorised()
                    End If

                Case "E"

                    If Not blnFrmShowMsg Then
                        'Trail the events with Unqid as pkvalue
                        'Call to Stored Procedure to write Audit Log Data
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Execute")
                    End If

                    'If the  current URL is 'V'(View) then Add another URL as 'F'
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrName & "CALLED", "E")
                        FnChangeColValues("evOprtnTag", Action, False) 'Assigining F in Operation Tag and Retrieving Current URL
                        AsgnEntColintoStorage()

                        'Assign the Data Fields Values into Session
                        AsgnDsfldsintoSession()

                        If Me.IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & StrMnuId & "&SCR=" & strScrName & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMptScrName) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)

                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & StrMnuId & "&SCR=" & strScrName & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMptScrName) & "&SCRTYP=" & StrScrType, False)
                        End If

                    Else 'Current URL <> Right of 'F'
                        FnChangeColValues("evOprtnTag", Action, False) 'Assigining F in Operation Tag and Retrieving Current URL
                        ProcExecuteAction()
                        ' The tag is restored only outside view mode. From view mode, execute
                        ' redirects with the tag left at E.
                        FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                    End If

            End Select

            ' Runs after every branch that does not return early, including branches that already
            ' made these calls just before a redirect.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()

        Catch

            Throw

        End Try

    End Function

#End Region

End Class
End Namespace
