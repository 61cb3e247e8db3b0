' Dispatches a toolbar button that is identified by a one-letter action code. The current
' operation tag is read through FnRtnColValue("evOprtnTag"), and its last character is kept in
' ViewState. Unless the caller suppresses it, an audit row is written with a label for the action.
' When the current tag is "V", most actions store the requested letter in Session under the screen
' id plus "CALLED", switch the tag, save state and redirect to StrAddPageName. Otherwise the tag
' is switched and the matching Proc handler runs in place. After the Select, entity columns and
' dataset fields are saved through AsgnEntColintoStorage and AsgnDsfldsintoSession.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace WELNONO

    Partial Public Class UL_FMarking_Add
        Inherits System.Web.UI.Page

#Region "Toolbar"

        ''' <summary>
        ''' Action is one of the letters matched in the Select below. When blnFrmShowMsg is True,
        ''' every audit insert is skipped, and the rest of each case runs unchanged.
        ''' </summary>
        Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
            Try
                If blnFrmShowMsg = False And Right(FnRtnColValue("evOprtnTag"), 1) = Action Then
                End If
                ' Saved before any case changes the tag, because "P" and "E" write it back after
                ' their handler runs. Only the last character is kept, so a tag ending in "M" is
                ' saved as "M". ViewState keeps the value across postbacks of this page.
                Me.ViewState("PreTBAction") = Right(FnRtnColValue("evOprtnTag"), 1)

                ' The hidden field holds the query values by position. Positions 1 to 4 are later
                ' written back as the MID, SCR, MPT and ACR parameters of the redirect URL.
                ' strSCRID also prefixes the Session key that carries the requested action.
                Dim strMNUID As String = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1)
                Dim strSCRID As String = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2)
                Dim strMPT As String = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 3)
                Dim strACRID As String = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 4)


                ' There is no Case Else. An unrecognised code such as "X" does nothing here beyond
                ' the ViewState update above and the two storage calls after the Select.
                Select Case Action
                    Case "F"
                        'Added for Audittrial
                        If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Draft")
                        ' In view mode the action is not processed on this request. The requested
                        ' letter is stored in Session, the tag is switched, state is saved and the
                        ' browser is sent to the add page, with the key left in Session for the
                        ' next request. Every case except "V" and "P" has this branch, and "Z"
                        ' redirects differently.
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            ' For a screen id "S1", the key is "S1CALLED" and its value is "F".
                            Session.Add(strSCRID & "CALLED", "F")
                            ' The tag is changed before the two storage calls so that the saved
                            ' state already carries the new action.
                            FnChangeColValues("evOprtnTag", Action)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()
                            If IsChildPage Then
                                ' Passing False for endResponse lets this request keep running, so
                                ' the storage calls after the Select run a second time before the
                                ' redirect response is sent. Only MPT is URL-encoded: a value "a
                                ' b" becomes "a+b", while the other values are appended unchanged.
                                Response.Redirect(StrAddPageName & "?ACR=" & strACRID & "&MID=" & strMNUID & "&SCR=" & strSCRID & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                            Else
                                ' The same URL as the child branch, without the trailing
                                ' &CHILD=YES that marks a child page.
                                Response.Redirect(StrAddPageName & "?ACR=" & strACRID & "&MID=" & strMNUID & "&SCR=" & strSCRID & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType, False)
                            End If
                        Else
                            ' Only "F" and "C" pass True as the third argument when setting the
                            ' tag in place. Every other case uses the two-argument form.
                            FnChangeColValues("evOprtnTag", Action, True)
                            ProcDraftAction()
                        End If
                    ' Viewing has no redirect branch. It sets the tag to "V" and runs
                    ' ProcMainPgOpenAction in place, whatever the current tag is.
                    Case "V"
                        If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "View")
                        FnChangeColValues("evOprtnTag", Action)
                        ProcMainPgOpenAction()
                    Case "D"
                        If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Delete")
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(strSCRID & "CALLED", "D")
                            FnChangeColValues("evOprtnTag", Action)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()
                            If IsChildPage Then
                                Response.Redirect(StrAddPageName & "?ACR=" & strACRID & "&MID=" & strMNUID & "&SCR=" & strSCRID & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & strACRID & "&MID=" & strMNUID & "&SCR=" & strSCRID & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType, False)
                            End If
                        Else
                            FnChangeColValues("evOprtnTag", Action)
                            ProcDeleteAction()
                        End If
                    Case "N"
                        If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Add")
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(strSCRID & "CALLED", "N")
                            FnChangeColValues("evOprtnTag", Action)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()
                            If IsChildPage Then
                                Response.Redirect(StrAddPageName & "?ACR=" & strACRID & "&MID=" & strMNUID & "&SCR=" & strSCRID & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & strACRID & "&MID=" & strMNUID & "&SCR=" & strSCRID & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType, False)
                            End If
                        Else
                            FnChangeColValues("evOprtnTag", Action)
                            ProcAddAction()
                        End If
                    Case "M"
                        If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Modify")
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(strSCRID & "CALLED", "M")
                            FnChangeColValues("evOprtnTag", Action)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()
                            If IsChildPage Then
                                Response.Redirect(StrAddPageName & "?ACR=" & strACRID & "&MID=" & strMNUID & "&SCR=" & strSCRID & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & strACRID & "&MID=" & strMNUID & "&SCR=" & strSCRID & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType, False)
                            End If
                        Else
                            FnChangeColValues("evOprtnTag", Action)
                            ProcEditAction()
                        End If
                    Case "Z"
                        If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Cancel")
                        ' Cancel handles view mode and child pages differently from the other
                        ' actions. Only a non-child page redirects from here.
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(strSCRID & "CALLED", "Z")
                            FnChangeColValues("evOprtnTag", Action)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()
                            ' A non-child page in view mode redirects without the CHILD flag and
                            ' leaves the function at once, so the storage calls after the Select
                            ' do not run a second time. A child page in view mode does not
                            ' redirect and goes on to the check below with the tag already set to
                            ' "Z".
                            If IsChildPage = False Then
                                Response.Redirect(StrAddPageName & "?ACR=" & strACRID & "&MID=" & strMNUID & "&SCR=" & strSCRID & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType, False)
                                Exit Function
                            End If
                        End If
                        ' Every child page, whether in view mode or not, ends here with ProcBtnUp
                        ' and the "BtnUp" marker in Session. Exit Function skips both the tag
                        ' change below and the final storage calls, so nothing is saved after
                        ' ProcBtnUp.
                        If IsChildPage Then
                            ProcBtnUp()
                            Session("BtnTriggered") = "BtnUp"
                            Exit Function
                        Else
                            ' Reached only by a non-child page whose tag was not "V". Here the tag
                            ' becomes "Z" just before ProcCancelAction runs.
                            FnChangeColValues("evOprtnTag", Action)
                            ProcCancelAction()
                        End If
                    Case "C"
                        If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Confirm")
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(strSCRID & "CALLED", "C")
                            FnChangeColValues("evOprtnTag", Action)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()
                            If IsChildPage Then
                                Response.Redirect(StrAddPageName & "?ACR=" & strACRID & "&MID=" & strMNUID & "&SCR=" & strSCRID & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & strACRID & "&MID=" & strMNUID & "&SCR=" & strSCRID & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType, False)
                            End If
                        Else
                            FnChangeColValues("evOprtnTag", Action, True)
                            ProcConfirmAction()
                        End If
                    Case "A"
                        If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Approval")
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(strSCRID & "CALLED", "A")
                            FnChangeColValues("evOprtnTag", Action)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()
                            If IsChildPage Then
                                Response.Redirect(StrAddPageName & "?ACR=" & strACRID & "&MID=" & strMNUID & "&SCR=" & strSCRID & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & strACRID & "&MID=" & strMNUID & "&SCR=" & strSCRID & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType, False)
                            End If
                        Else
                            FnChangeColValues("evOprtnTag", Action)
                            ProcApprovalAction()
                        End If
                    Case "R"
                        If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Reject")
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(strSCRID & "CALLED", "R")
                            FnChangeColValues("evOprtnTag", Action)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()
                            If IsChildPage Then
                                Response.Redirect(StrAddPageName & "?ACR=" & strACRID & "&MID=" & strMNUID & "&SCR=" & strSCRID & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & strACRID & "&MID=" & strMNUID & "&SCR=" & strSCRID & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType, False)
                            End If
                        Else
                            FnChangeColValues("evOprtnTag", Action)
                            ProcRejectAction()
                        End If
                    Case "L"
                        If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Clear")
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(strSCRID & "CALLED", "L")
                            FnChangeColValues("evOprtnTag", Action)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()
                            If IsChildPage Then
                                Response.Redirect(StrAddPageName & "?ACR=" & strACRID & "&MID=" & strMNUID & "&SCR=" & strSCRID & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & strACRID & "&MID=" & strMNUID & "&SCR=" & strSCRID & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType, False)
                            End If
                        Else
                            ' In the non-view branch, "L" does not change the tag, so
                            ' ProcClearAction runs with the tag left as it was before the button
                            ' was pressed.
                            ProcClearAction()
                        End If
                    ' Print never redirects, even in view mode. The tag is "P" only while
                    ' ProcPrintAction runs and is then reset to the saved character, so a page at
                    ' tag "M" returns to "M" after printing.
                    Case "P"
                        If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Print")
                        FnChangeColValues("evOprtnTag", Action)
                        ProcPrintAction()
                        ' The saved value is the single last character taken before the Select,
                        ' not the full earlier tag.
                        FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"))
                    Case "H"
                        If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(strSCRID & "CALLED", "H")
                            FnChangeColValues("evOprtnTag", Action)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()
                            If IsChildPage Then
                                Response.Redirect(StrAddPageName & "?ACR=" & strACRID & "&MID=" & strMNUID & "&SCR=" & strSCRID & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & strACRID & "&MID=" & strMNUID & "&SCR=" & strSCRID & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType, False)
                            End If
                        Else
                            FnChangeColValues("evOprtnTag", Action)
                            ProcGetHistoryAction()
                        End If
                    Case "G"
                        If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(strSCRID & "CALLED", "G")
                            FnChangeColValues("evOprtnTag", Action)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()
                            If IsChildPage Then
                                Response.Redirect(StrAddPageName & "?ACR=" & strACRID & "&MID=" & strMNUID & "&SCR=" & strSCRID & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & strACRID & "&MID=" & strMNUID & "&SCR=" & strSCRID & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType, False)
                            End If
                        Else
                            FnChangeColValues("evOprtnTag", Action)
                            ProcGetDraftAction()
                        End If
                    Case "U"
                        If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(strSCRID & "CALLED", "U")
                            FnChangeColValues("evOprtnTag", Action)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()
                            If IsChildPage Then
                                Response.Redirect(StrAddPageName & "?ACR=" & strACRID & "&MID=" & strMNUID & "&SCR=" & strSCRID & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & strACRID & "&MID=" & strMNUID & "&SCR=" & strSCRID & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType, False)
                            End If
                        Else
                            FnChangeColValues("evOprtnTag", Action)
                            ProcGetUnauthorised()
                        End If
                    Case "E"
                        If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Execute")
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(strSCRID & "CALLED", "E")
                            FnChangeColValues("evOprtnTag", Action)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()
                            If IsChildPage Then
                                Response.Redirect(StrAddPageName & "?ACR=" & strACRID & "&MID=" & strMNUID & "&SCR=" & strSCRID & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & strACRID & "&MID=" & strMNUID & "&SCR=" & strSCRID & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMPT) & "&SCRTYP=" & StrScrType, False)
                            End If
                        Else
                            ' As with print, "E" outside view mode restores the saved tag after
                            ' ProcExecuteAction. The view-mode branch leaves the tag at "E" for
                            ' the redirected request.
                            FnChangeColValues("evOprtnTag", Action)
                            ProcExecuteAction()
                            FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"))
                        End If
                End Select
                ' Reached after every case that does not Exit Function, including the redirect
                ' branches, because their redirects do not end the response.
                AsgnEntColintoStorage()
                AsgnDsfldsintoSession()
            Catch
                Throw
            End Try
        End Function

#End Region
    End Class

End Namespace
