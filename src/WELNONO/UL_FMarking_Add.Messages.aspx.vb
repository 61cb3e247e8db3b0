Imports System
Imports System.IO
Imports System.Data.OleDb
Imports System.Web.UI
Imports System.Web.Security
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.HttpServerUtility
Imports System.Xml
Imports System.Web


Imports TTConstant
Imports TTUIFunctions

Imports WELNONOFRW.FRW.TTWebControl
Imports WELNONOFRW.FRW.TTIcon
Imports WELNONOFRW.FRW.TTAuditTrail
Imports WELNONOFRW.FRW.TTDeveloper
Imports WELNONOFRW.FRW.TTLegends
Imports WELNONOFRW.FRW.TTSelector
Imports TTDataAccess
Imports TTText
Imports SysAdmin.OM_SysAdmin.TTGlobal
Imports SysAdmin.BS_SysAdmin.TTGlobal
Imports SysAdmin.DAL_SysAdmin.TTGlobal
Namespace WELNONO
    Partial Public Class UL_FMarking_Add
        Inherits System.Web.UI.Page

        ''' <summary>
        ''' Handles the Get Draft ("G"), History ("H") and Get Unauthorised ("U") toolbar actions,
        ''' chosen by the trimmed ToolTxt value. Any other ToolTxt value does nothing. Each branch
        ''' does three things. It writes an audit row. It switches evOprtnTag. Then it either
        ''' reloads this page (when the current tag is "V") or fetches in place.
        ''' </summary>
        Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
            Try
                ' The hidden field holds "MID|SCR|MPT|ACR", so positions 1 to 4 give the menu id,
                ' screen id, menu path and access rights. A missing part comes back as "".
                Dim FNGHUToolBarAction_MnuId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
                Dim FNGHUToolBarAction_ScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                Dim FNGHUToolBarAction_MnuPath As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                Dim FNGHUToolBarAction_Rights As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
                If ToolTxt.Value.Trim = "G" Then
                    ' The audit row is written only when blnFrmShowMsg is False. It carries
                    ' today's date in Global_asax.DateFormat and the label "GetDraft".
                    If blnFrmShowMsg = False Then
                        Call objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                    End If
                    ' In view mode the page does not fetch here. It records the requested action,
                    ' saves the collection and dataset, and redirects to itself so that the next
                    ' request starts in the new mode.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        ' The key is the screen id followed by "CALLED", and Session.Add
                        ' overwrites any earlier value under it. FnGetItAction reads this key
                        ' back, but only when a PrntTlBarAXN entry for the same screen also
                        ' exists.
                        Session.Add(FNGHUToolBarAction_ScrId & "CALLED", "G")
                        Call FnChangeColValues("evOprtnTag", "G")
                        ' Storage and session must be filled before the redirect, because the new
                        ' request has no other copy of the current entity values.
                        Call AsgnEntColintoStorage()
                        Call AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            ' Passing False to Redirect does not abort the thread, so the rest of
                            ' this request still runs. The menu path is URL-encoded because it is
                            ' free text. CHILD=YES keeps the child-page status that
                            ' FnVerifyChildPage reads on arrival.
                            Response.Redirect(StrAddPageName & "?ACR=" & FNGHUToolBarAction_Rights & "&MID=" & FNGHUToolBarAction_MnuId & "&SCR=" & FNGHUToolBarAction_ScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(FNGHUToolBarAction_MnuPath) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & FNGHUToolBarAction_Rights & "&MID=" & FNGHUToolBarAction_MnuId & "&SCR=" & FNGHUToolBarAction_ScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(FNGHUToolBarAction_MnuPath) & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' Outside view mode, evOprtnTag is set before ProcGetDraftAction runs, and
                        ' the collection and dataset are saved only after the fetch, so the stored
                        ' state holds its results.
                        Call FnChangeColValues("evOprtnTag", "G")
                        Call ProcGetDraftAction()
                        Call AsgnEntColintoStorage()
                        Call AsgnDsfldsintoSession()
                    End If
                ElseIf ToolTxt.Value.Trim = "H" Then
                    ' Same pattern as the draft branch, with "History" as the audit label and "H"
                    ' as the action.
                    If blnFrmShowMsg = False Then
                        Call objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                    End If
                    ' In view mode the "H" request is carried by session and redirect rather than
                    ' fetched on this page.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(FNGHUToolBarAction_ScrId & "CALLED", "H")
                        Call FnChangeColValues("evOprtnTag", "H")
                        Call AsgnEntColintoStorage()
                        Call AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & FNGHUToolBarAction_Rights & "&MID=" & FNGHUToolBarAction_MnuId & "&SCR=" & FNGHUToolBarAction_ScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(FNGHUToolBarAction_MnuPath) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & FNGHUToolBarAction_Rights & "&MID=" & FNGHUToolBarAction_MnuId & "&SCR=" & FNGHUToolBarAction_ScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(FNGHUToolBarAction_MnuPath) & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' The tag changes to "H" before ProcGetHistoryAction so the fetch runs
                        ' under the new action.
                        Call FnChangeColValues("evOprtnTag", "H")
                        Call ProcGetHistoryAction()
                        Call AsgnEntColintoStorage()
                        Call AsgnDsfldsintoSession()
                    End If
                ElseIf ToolTxt.Value.Trim = "U" Then
                    ' Same pattern again, with "GetUnauthorised" as the audit label and "U" as the
                    ' action.
                    If blnFrmShowMsg = False Then
                        Call objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                    End If
                    ' In view mode "U" is stored under the screen's CALLED key and the page
                    ' reloads itself.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(FNGHUToolBarAction_ScrId & "CALLED", "U")
                        Call FnChangeColValues("evOprtnTag", "U")
                        Call AsgnEntColintoStorage()
                        Call AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & FNGHUToolBarAction_Rights & "&MID=" & FNGHUToolBarAction_MnuId & "&SCR=" & FNGHUToolBarAction_ScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(FNGHUToolBarAction_MnuPath) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & FNGHUToolBarAction_Rights & "&MID=" & FNGHUToolBarAction_MnuId & "&SCR=" & FNGHUToolBarAction_ScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(FNGHUToolBarAction_MnuPath) & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' The tag changes to "U" before ProcGetUnauthorised, and the state is
                        ' saved after it.
                        Call FnChangeColValues("evOprtnTag", "U")
                        Call ProcGetUnauthorised()
                        Call AsgnEntColintoStorage()
                        Call AsgnDsfldsintoSession()
                    End If
                End If
            Catch
                ' A bare Throw rethrows the original exception with its stack intact, leaving
                ' handling to the caller.
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Jumps to another screen from the code typed in txtGetIt. A Nothing result from the
        ''' common lookup leaves this page as it is, with focus back on the box.
        ''' </summary>
        Private Function FnGetIt()
            Try
                Dim StrGtItValue As String
                Dim StrSplitScrnArray As String
                ' The typed code is upper-cased before the lookup, so "ab" and "AB" are sent the
                ' same.
                StrGtItValue = Request.Form("txtGetIt").ToUpper()
                Dim getItDetailsCollection As New Collection
                getItDetailsCollection = objUIFunctions.FnGetItCommon(StrGtItValue, FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Session("evUsrId"), Session("evJobRole"))
                If IsNothing(getItDetailsCollection) Then
                    Call SetFocus("txtGetIt")
                    Exit Function
                End If
                Session("BtnTriggered") = "btnGetIt"
                ' -1 is the numeric form of True in VB, so a Boolean True stored under HasValues
                ' also passes this test.
                If getItDetailsCollection("HasValues") = -1 Then
                    ' The page's own hidden value is kept here and written back at the end of the
                    ' block. The session string built next joins acronym, screen type, mode and
                    ' key fields with StrSeperator, e.g. "AC~T~M~b~p~a". ProcRetKeyFldValFrmSes
                    ' later reads index 2 as the action and 3 to 5 as branch, product and account.
                    StrSplitScrnArray = HdnPageQryStrVal.Value
                    'Initializing the Query String with Menu Id
                    HdnPageQryStrVal.Value = getItDetailsCollection("MnuId") + "|"
                    'then adding the Screen Id.
                    HdnPageQryStrVal.Value += getItDetailsCollection("ScreenId") + "|"
                    'then adding the Menu Path
                    HdnPageQryStrVal.Value += getItDetailsCollection("MenuPath") + "|"
                    'then adding the Access Rights.
                    HdnPageQryStrVal.Value += getItDetailsCollection("AccessRights")
                    'Adding the Acronym to the session
                    Session.Item(getItDetailsCollection("ScreenId") & "CALLED") = getItDetailsCollection("ScrAcronym") + StrSeperator
                    'Adding the screen type to the session
                    Session.Item(getItDetailsCollection("ScreenId") & "CALLED") += getItDetailsCollection("ScrType") + StrSeperator
                    'Adding the mode to the session
                    Session.Item(getItDetailsCollection("ScreenId") & "CALLED") += getItDetailsCollection("Mode") + StrSeperator
                    'Adding the KeyFields to the session
                    Session.Item(getItDetailsCollection("ScreenId") & "CALLED") += getItDetailsCollection("KeyFields")
                    'Adding the menu Acronym and mode .For this session name 'PrntTlBarAXN' will b used for all screen.
                    Session.Item(getItDetailsCollection("ScreenId") & "PrntTlBarAXN") = getItDetailsCollection("Mode")
                    'Open in single or double window .
                    If getItDetailsCollection("SplitLength") > 1 Then
                        ' With more than one split part, "EV" and "N" screen types open the target
                        ' through a startup script. Every other type, like the single-part case,
                        ' redirects in the same window.
                        Select Case UCase(getItDetailsCollection("ScrType"))
                            Case "EV" 'When it is a exception screen
                                Session("evScrType") = "EV"
                                ' Only exception screens set evScrType to "EV" before the new
                                ' window opens.
                                RegisterStartupScript("OpenNewWindow", getItDetailsCollection("PageType"))
                            Case "N" 'When Phase2 Button is there
                                RegisterStartupScript("OpenNewWindow", getItDetailsCollection("PageType"))
                            ' The redirect passes False, so the hidden value is still restored
                            ' after it.
                            Case Else
                                Response.Redirect(getItDetailsCollection("PageType"), False)
                        End Select
                    Else
                        Response.Redirect(getItDetailsCollection("PageType"), False)
                    End If
                    HdnPageQryStrVal.Value = StrSplitScrnArray
                End If
            Catch
                Throw
            End Try
        End Function

        ''' <summary>
        ''' ColnEntVar is an array of Collections, each holding a "NAME" and an "INNERTEXT" item. A
        ''' Collection item cannot be replaced in place, so the value is removed and re-added under
        ''' the same key. ColnEntVar must already be set, and each matching entry must hold
        ''' INNERTEXT, or the call throws.
        ''' </summary>
        Public Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)
            Try
                Dim IntCount As Integer
                Dim tmpVal As Object
                ' Every entry whose NAME matches is updated, not just the first one.
                For IntCount = 0 To UBound(ColnEntVar)
                    If ColnEntVar(IntCount).Item("NAME") = ItemName Then
                        tmpVal = ColnEntVar(IntCount).Item("INNERTEXT")
                        ColnEntVar(IntCount).Remove("INNERTEXT")
                        ' With Append the new text follows the old, e.g. "AB" and "C" give "ABC".
                        ' Without Append the old text is dropped.
                        If Append = True Then
                            ColnEntVar(IntCount).Add(tmpVal + ItemValue, "INNERTEXT")
                        Else
                            ColnEntVar(IntCount).Add(ItemValue, "INNERTEXT")
                        End If
                    End If
                Next
            Catch
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Returns the INNERTEXT of the first entry whose NAME matches. It returns "" when
        ''' ColnEntVar is Nothing or nothing matches, so a test such as = "V" is then False.
        ''' </summary>
        Public Function FnRtnColValue(ByVal ItemName As String) As String
            Try
                Dim IntCount As Integer
                FnRtnColValue = ""
                ' This guard lets callers ask for a value before the collection has been built.
                If Not IsNothing(ColnEntVar) Then
                    For IntCount = 0 To UBound(ColnEntVar)
                        If ColnEntVar(IntCount).Item("NAME") = ItemName Then
                            FnRtnColValue = ColnEntVar(IntCount).Item("INNERTEXT")
                            Exit For
                        End If
                    Next
                End If
            Catch
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Returns True when the ERRMSG root has at least one direct child named MsgType. Callers
        ''' upper-case both the XML and the type, so &lt;Process&gt; matches "PROCESS". With no
        ''' match the function falls through to its default, False.
        ''' </summary>
        Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
            Try
                Dim XDoc As XmlDocument
                Dim XEle As XmlNode
                Dim IntNodeCnt As Integer
                XDoc = New XmlDocument
                XDoc.LoadXml(StrXML)
                XEle = XDoc.SelectSingleNode("ERRMSG")
                ' SelectNodes takes only direct children of ERRMSG. If the root is not ERRMSG,
                ' XEle is Nothing and this line throws.
                IntNodeCnt = XEle.SelectNodes(MsgType).Count
                If IntNodeCnt > 0 Then Return True
            Catch
                Throw
            End Try
        End Function
        ''' <summary>
        ''' Copies BTNTYPE, DEFFOCUS and DEFEVENT from ERRMSG/MSGBOXSET into the ByRef arguments.
        ''' All three elements must exist, or the InnerText read throws.
        ''' </summary>
        Private Function FnMsgBoxSettings(ByVal XDoc As XmlDocument, _
                              ByRef StrBtnType As String, _
                              ByRef StrDefFocus As String, _
                              ByRef StrDefEvent As String)
            Try
                Dim xSetElem As XmlElement
                xSetElem = XDoc.SelectSingleNode("ERRMSG").Item("MSGBOXSET")
                StrBtnType = xSetElem.Item("BTNTYPE").InnerText
                StrDefFocus = xSetElem.Item("DEFFOCUS").InnerText
                StrDefEvent = xSetElem.Item("DEFEVENT").InnerText
                xSetElem = Nothing
            Catch
                Throw
            End Try

        End Function
        ''' <summary>
        ''' Shows StrRtnErrMsg in a client message box, or for a bare "E" refreshes from the dataset
        ''' instead. Button type, default focus and default event come from MSGBOXSET when present,
        ''' otherwise from the action code. The script then either calls FnAfterTBaction or rebuilds
        ''' the toolbar.
        ''' </summary>
        Private Function FnShowMsgPage(ByVal Action As String, _
                           Optional ByVal AfterTbAction As Boolean = False)
            Dim XDoc As XmlDocument
            Dim XEle As XmlNode
            Dim StrFuncToCall As String
            Dim StrBtnType As String
            Dim StrDefFocus As String
            Dim StrDefEvent As String
            Dim btnChdSave As String
            Dim btnChdCancel As String
            Dim btnChdNames As String

            Dim StrScriptToAppend As String
            Dim StrScrTypeToAftrTB As String
            Dim blnIsMsgTypeExist As Boolean

            Try
                XDoc = New XmlDocument
                XDoc.LoadXml(StrRtnErrMsg)
                XEle = XDoc.SelectSingleNode("ERRMSG")
                ' Settings embedded in the message take precedence over anything the action code
                ' would choose.
                If XEle.SelectNodes("MSGBOXSET").Count > 0 Then
                    Call FnMsgBoxSettings(XDoc, StrBtnType, StrDefFocus, StrDefEvent)
                Else
                    Select Case Action
                        ' Fetch, view and navigation actions get a single OK button. An action in
                        ' none of these lists leaves the three settings empty, and empty strings
                        ' go into the script.
                        Case "F", "V", "D", "N", "M", "R", "H", "G", "U", "PB", "Z", "AP", "P" 'DTL, Frw Err msg, no msg box setting needed
                            StrBtnType = "ok"
                            StrDefFocus = "ok"
                            StrDefEvent = "ok"
                        ' For save-type actions a BRExceptions node turns the message into a
                        ' yes/no question. Focus goes to yes, while the default event is no.
                        Case "C", "A", "E"  'Confirmation msg
                            blnIsMsgTypeExist = FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("BRExceptions"))
                            If blnIsMsgTypeExist = True Then
                                ' FnSetTagValue appends the P038 resource text to the existing
                                ' MSGVALUE rather than replacing it.
                                StrRtnErrMsg = FnSetTagValue(StrRtnErrMsg, "MSGVALUE", objTdll.FNReadResource("P038", strlang, "MSG"))
                                StrBtnType = "yesno"
                                StrDefFocus = "yes"
                                StrDefEvent = "no"
                            Else
                                StrBtnType = "ok"
                                StrDefFocus = "ok"
                                StrDefEvent = "ok"
                            End If
                        Case "CN"
                            If blnHasChildPage Then
                                ' The P039 text is passed as the last FnDispMsg argument, the
                                ' child-button names, only for "CN" on a screen with child pages.
                                btnChdNames = objTdll.FNReadResource("P039", strlang, "MSG")
                                StrBtnType = "yesno"
                                StrDefFocus = "yes"
                                StrDefEvent = "yes"
                            Else
                                StrBtnType = "ok"
                                StrDefFocus = "ok"
                                StrDefEvent = "ok"
                            End If
                    End Select
                End If
                'pretbaction is not considered because it will never come whrn enter is hit and event onclk in MSGBOXYESCLICK is triggered
                If Action = "E" And FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "" Then
                    FnRetriveFromDs()
                Else
                    ' Only the message is JavaScript-string-encoded, so its quotes and line breaks
                    ' cannot end the quoted argument. The other arguments are inserted as they
                    ' are.
                    StrScriptToAppend = "<SCRIPT language='javascript'>" & _
                                             "FnDispMsg('" & System.Web.HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) & "','','','" & StrBtnType & "', 'Alert',true,'" & _
                                       StrDefFocus & "','" & StrDefEvent & "','" & btnChdNames & "');"
                    ' And evaluates both sides, so FnIsMsgTypeExist parses the message even when
                    ' AfterTbAction is False.
                    blnIsMsgTypeExist = AfterTbAction And FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("Process"))
                    If blnIsMsgTypeExist = True Then
                        ' The screen type is the ViewState value when set, otherwise "Y" for a
                        ' page with children and "N" otherwise. HdnScrType keeps it for the
                        ' client.
                        If ViewState("ScrType") <> Nothing Then
                            StrScrTypeToAftrTB = ViewState("ScrType")
                        ElseIf blnHasChildPage = True Then
                            StrScrTypeToAftrTB = "Y"
                        Else
                            StrScrTypeToAftrTB = "N"
                        End If
                        HdnScrType.Value = Trim(StrScrTypeToAftrTB)
                        StrScriptToAppend = StrScriptToAppend & "FnAfterTBaction('" & Trim(StrScrTypeToAftrTB) & "');"
                    Else
                        ' A Validations node rebuilds the toolbar for the same screen type instead
                        ' of running the after-toolbar script.
                        blnIsMsgTypeExist = FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("Validations"))
                        If blnIsMsgTypeExist = True Then
                            ' ToolTxt returns to the action held before the toolbar press, and
                            ' CStr turns a missing ViewState entry into "".
                            ToolTxt.Value = CStr(ViewState("PreTBAction"))
                            If ViewState("ScrType") <> Nothing Then
                                StrScrTypeToAftrTB = ViewState("ScrType")
                            ElseIf blnHasChildPage = True Then
                                StrScrTypeToAftrTB = "Y"
                            Else
                                StrScrTypeToAftrTB = "N"
                            End If
                            HdnScrType.Value = Trim(StrScrTypeToAftrTB)
                            StrScriptToAppend = StrScriptToAppend & _
                                                "objTB.Build('" & Trim(StrScrTypeToAftrTB) & "');" & _
                                                "objTB.fnChangeTBBtn('" & Trim(StrScrTypeToAftrTB) & "');"
                        End If

                    End If
                    ' The closing tag is added last because both branches above may append more
                    ' calls to the same script block.
                    StrScriptToAppend = StrScriptToAppend & "</SCRIPT>"
                    ' ASP.NET keeps only the first script registered under a key, so a second
                    ' "ErrorMsg" in the same request is ignored. ViewState keeps the message for
                    ' later postbacks.
                    RegisterStartupScript("ErrorMsg", StrScriptToAppend)
                    ViewState("StrRtnErrMsg") = StrRtnErrMsg
                End If
            Catch
                Throw
            End Try
        End Function
        ''' <summary>
        ''' Puts the current MSGVALUE content followed by value into the first element named
        ''' TagName, then returns the whole document. For example, "Saved." and " Continue?" give
        ''' "Saved. Continue?".
        ''' </summary>
        Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
            Dim objXMLDoc As XmlDocument
            Dim objTagNameNode As XmlElement
            Dim objTagNameList As XmlNodeList
            Try
                objXMLDoc = New XmlDocument
                objXMLDoc.LoadXml(XMLStr)
                objTagNameList = objXMLDoc.GetElementsByTagName(TagName)
                objTagNameNode = objTagNameList.Item(0)
                ' The prefix is read from MSGVALUE whatever TagName is. InnerXml parses the text
                ' as markup, so a stray "<" throws. A missing tag leaves objTagNameNode as Nothing
                ' and throws.
                objTagNameNode.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") & value
                Return objXMLDoc.InnerXml
            Catch
                Throw
            End Try
        End Function
        ''' <summary>
        ''' Returns the inner XML of the first element with this name anywhere in the document,
        ''' markup included, or "" when there is none.
        ''' </summary>
        Private Function FnGetTagValue(ByVal Str As String, _
                         ByVal TagName As String) As String
            Dim objXMLDoc As XmlDocument
            Dim objTagNameList As XmlNodeList
            Dim objTagNameNode As XmlElement
            Try
                objXMLDoc = New XmlDocument
                objXMLDoc.LoadXml(Str)
                objTagNameList = objXMLDoc.GetElementsByTagName(TagName)
                If objTagNameList.Count > 0 Then
                    ' InnerXml keeps child tags and escapes, so "a&amp;b" stays escaped instead of
                    ' being decoded.
                    Return objTagNameList(0).InnerXml
                Else
                    Return ""
                End If

            Catch
                Throw
            End Try
        End Function
        ''' <summary>
        ''' Positions count from 1. For "M1|S2|Path|R", asking for 2 gives "S2", and asking for 5
        ''' gives "" because only four parts exist. An empty Value splits into one "" part.
        ''' </summary>
        Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
            Try
                Dim StrSplit(4) As String
                StrSplit = Split(Value, "|")
                ' Position 0 passes this test but then reads index -1 and throws, so callers must
                ' pass 1 or more.
                If StrSplit.Length >= ForMenuOrScreenOrPathOrRights Then
                    Return StrSplit(ForMenuOrScreenOrPathOrRights - 1)
                Else
                    Return ""
                End If
            Catch
                Throw
            End Try
        End Function
        ''' <summary>
        ''' Sends the session UNQID, the screen id and the key fields to the common UI function and
        ''' returns its array as is. With no declared return type, the function returns Object.
        ''' </summary>
        Private Function FnGetUnAuthorizedId(ByVal ScrId As String, ByVal KeyFields As String)
            Try
                Dim UnAuthRecID(2) As String
                Dim UnqSession As String = Session("UNQID")
                ' The session value is copied into a String first, so a missing UNQID is passed on
                ' as Nothing.
                UnAuthRecID = objUIFunctions.FnGetUnAuthorizedId(UnqSession, ScrId, KeyFields)
                Return UnAuthRecID
            Catch
                Throw
            End Try
        End Function

    End Class
End Namespace
