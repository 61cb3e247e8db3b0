' Handles the toolbar and quick-navigation actions of the business operations entity view page,
' and shows server messages to the user. Screen context travels in the pipe-delimited hidden field
' HdnPageQryStrVal (menu id, screen id, menu path, access rights), and FnRetPageHdnVal reads it by
' position. The entity's values live in the ColnEntVar array of collections, which FnRtnColValue
' reads and FnChangeColValues changes. The draft, history and unauthorised actions switch its
' evOprtnTag and persist it before redirecting or reloading. Messages arrive as an ERRMSG XML
' string in StrRtnErrMsg, which the XML helpers inspect and edit before FnShowMsgPage emits a
' client script that displays them.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Xml
Imports WELNONOFRW.FRW.TTAuditTrail
Imports WELNONOFRW.FRW.TTDeveloper

Namespace WELNONO
Partial Public Class UL_BusinessOperationsEntity_View
    Inherits System.Web.UI.Page

#Region "          <<< SHOW DRAFT  & HISTORY DETAILS >>>"




    ''' <summary>
    ''' Runs the Get Draft (G), History (H) or Get Unauthorised (U) toolbar action. The branch is
    ''' picked by the trimmed value of the hidden ToolTxt field, not by the Action argument.
    ''' blnFrmShowMsg suppresses the audit-trail row, so a repeat triggered from a message does not
    ''' log twice.
    ''' </summary>
    Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try
            ' The four positions of HdnPageQryStrVal are read up front because they feed the
            ' redirect URL.
            Dim StrMenuId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim strScreenId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            Dim StrAcro As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            Dim StrScrName As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            If ToolTxt.Value.Trim = "G" Then
                If Not blnFrmShowMsg Then
                    objAudTrl.FnCallFrmUIInsertAudit(CStr(Session("UNQID")), "Screen", CStr(Session("evUsrId")), _
                    FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                End If
                ' In view mode the action is handed to the add page by redirect. In any other mode
                ' it is processed here on the same page.
                If FnRtnColValue("evOprtnTag") = "V" Then
                    ' Records which action called the add page, under a key made from the screen
                    ' id. HttpSessionState.Add overwrites an existing key, so repeated clicks just
                    ' replace the letter.
                    Session.Add(strScreenId & "CALLED", "G")
                    ' The tag is changed before the entity is stored so that the persisted copy,
                    ' and therefore the add page, sees G instead of V.
                    FnChangeColValues("evOprtnTag", "G")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    'Showpage according to Ivew And Edit 
                    If IsChildPage Then
                        ' Passing False to Redirect does not end the response, so no
                        ' ThreadAbortException is raised inside the Try. Only the menu path is
                        ' URL-encoded. CHILD=YES tells the target that it opens as a child page.
                        Response.Redirect(StrAddPageName & "?ACR=" & StrScrName & "&MID=" & StrMenuId & "&SCR=" & strScreenId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrAcro) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrScrName & "&MID=" & StrMenuId & "&SCR=" & strScreenId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrAcro) & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "G")
                    ' Outside view mode the draft is loaded in place. Storage and session are
                    ' refreshed afterwards so that they hold the loaded values.
                    ProcGetDraftAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            ElseIf ToolTxt.Value.Trim = "H" Then
                If Not blnFrmShowMsg Then
                    objAudTrl.FnCallFrmUIInsertAudit(CStr(Session("UNQID")), "Screen", CStr(Session("evUsrId")), _
                    FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(strScreenId & "CALLED", "H")
                    FnChangeColValues("evOprtnTag", "H")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    'Showpage according to Ivew And Edit 
                    If IsChildPage Then
                        Response.Redirect(StrAddPageName & "?ACR=" & StrScrName & "&MID=" & StrMenuId & "&SCR=" & strScreenId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrAcro) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrScrName & "&MID=" & StrMenuId & "&SCR=" & strScreenId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrAcro) & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "H")
                    ' Same flow as the draft branch, loading history instead.
                    ProcGetHistoryAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            ElseIf ToolTxt.Value.Trim = "U" Then
                If Not blnFrmShowMsg Then
                    objAudTrl.FnCallFrmUIInsertAudit(CStr(Session("UNQID")), "Screen", CStr(Session("evUsrId")), _
                    FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(strScreenId & "CALLED", "U")
                    FnChangeColValues("evOprtnTag", "U")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    'Showpage according to Ivew And Edit 
                    If IsChildPage Then
                        Response.Redirect(StrAddPageName & "?ACR=" & StrScrName & "&MID=" & StrMenuId & "&SCR=" & strScreenId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrAcro) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrScrName & "&MID=" & StrMenuId & "&SCR=" & strScreenId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrAcro) & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "U")
                    ' Same flow as the draft branch, loading the unauthorised record instead.
                    ProcGetUnauthorised()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            End If
        Catch
            ' A bare Throw rethrows with the original stack trace. The same pattern is used in
            ' every method here.
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Handles the "Get It" quick-jump box. It resolves the typed code through FnGetItCommon, then
    ''' opens the resulting screen either in a new window or by redirect.
    ''' </summary>
    Private Function FnGetIt()
        Try
            Dim StrPageQueryStrValue As String
            ' The posted text is upper-cased so that lookup codes match regardless of how the user
            ' typed them.
            Dim StrGetItValue As String = Request.Form("txtGetIt").ToUpper
            Dim ColResult As New Collection
            ColResult = objUIFunctions.FnGetItCommon(StrGetItValue, FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), CStr(Session("evUsrId")), CStr(Session("evJobRole")))
            ' A Nothing result means nothing could be resolved, so focus returns to the input box
            ' and nothing else changes.
            If IsNothing(ColResult) Then
                SetFocus("txtGetIt")
                Exit Function
            End If
            Session("BtnTriggered") = "btnGetIt"
            ' -1 is the integer value of VB True, so this tests a Boolean flag stored in the
            ' collection.
            If ColResult("HasValues") = -1 Then
                ' The current hidden value is saved because the field is overwritten with the
                ' target screen's context only for the duration of the navigation. It is restored
                ' at the end.
                StrPageQueryStrValue = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = ColResult("MnuId") + "|"
                HdnPageQryStrVal.Value += ColResult("ScreenId") + "|"
                HdnPageQryStrVal.Value += ColResult("MenuPath") + "|"
                HdnPageQryStrVal.Value += ColResult("AccessRights")
                ' Builds the target screen's CALLED entry as acronym, screen type, mode and key
                ' fields joined by StrSeperator. Example: "ACR", "EV", "V" and "K1" give "ACR" &
                ' sep & "EV" & sep & "V" & sep & "K1".
                Session.Item(ColResult("ScreenId") & "CALLED") = ColResult("ScrAcronym") + StrSeperator
                Session.Item(ColResult("ScreenId") & "CALLED") += ColResult("ScrType") + StrSeperator
                Session.Item(ColResult("ScreenId") & "CALLED") += ColResult("Mode") + StrSeperator
                Session.Item(ColResult("ScreenId") & "CALLED") += ColResult("KeyFields")
                ' The mode is also stored on its own so that the target can rebuild its parent
                ' toolbar state.
                Session.Item(ColResult("ScreenId") & "PrntTlBarAXN") = ColResult("Mode")
                ' Screens of type EV or N open a new window. In that case PageType is registered
                ' as startup script, so it holds script text rather than a URL. Every other case
                ' redirects to PageType.
                If ColResult("SplitLength") > 1 Then
                    If UCase(ColResult("ScrType")) = "EV" Then
                        Session("evScrType") = "EV"
                        RegisterStartupScript("OpenNewWindow", ColResult("PageType"))
                    ElseIf UCase(ColResult("ScrType")) = "N" Then
                        RegisterStartupScript("OpenNewWindow", ColResult("PageType"))
                    Else
                        Response.Redirect(ColResult("PageType"), False)
                    End If
                Else
                    Response.Redirect(ColResult("PageType"), False)
                End If
                ' This runs even after a redirect because Redirect was called with False, so the
                ' original context is always put back.
                HdnPageQryStrVal.Value = StrPageQueryStrValue
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Sets the INNERTEXT of every ColnEntVar entry whose NAME equals ItemName. The loop does not
    ''' stop at the first match. With Append, the new text is concatenated after the old, for
    ''' example "AB" plus "C" gives "ABC". ColnEntVar must already be populated, because UBound is
    ''' called without a Nothing check.
    ''' </summary>
    Public Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)
        Try
            Dim intCtr As Integer
            Dim intMaxVal As Integer
            Dim ItemValues As Object
            intMaxVal = UBound(ColnEntVar, 1)
            For intCtr = 0 To intMaxVal
                If ColnEntVar(intCtr)("NAME") = ItemName Then
                    ItemValues = ColnEntVar(intCtr)("INNERTEXT")
                    ' A VB Collection item cannot be replaced in place, so the key is removed and
                    ' re-added. This moves INNERTEXT to the end of that entry's collection.
                    ColnEntVar(intCtr).Remove("INNERTEXT")
                    If Append Then
                        ColnEntVar(intCtr).Add(ItemValues + ItemValue, "INNERTEXT")
                    Else
                        ColnEntVar(intCtr).Add(ItemValue, "INNERTEXT")
                    End If
                End If
            Next
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns the INNERTEXT of the first entry whose NAME matches. It returns an empty string when
    ''' ColnEntVar is Nothing or no entry matches, so callers comparing against "V" simply see no
    ''' match.
    ''' </summary>
    Public Function FnRtnColValue(ByVal ItemName As String) As String
        Try
            FnRtnColValue = ""
            Dim intCtr, intMaxVal As Integer
            If Not IsNothing(ColnEntVar) Then
                intMaxVal = UBound(ColnEntVar, 1)
                For intCtr = 0 To intMaxVal
                    If ColnEntVar(intCtr)("NAME") = ItemName Then
                        FnRtnColValue = ColnEntVar(intCtr)("INNERTEXT")
                        Exit For
                    End If
                Next
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Reports whether the ERRMSG root has at least one direct child element named MsgType. Callers
    ''' upper-case both the XML and the type name, which makes the check case-insensitive. When
    ''' there is no such child the function falls through and returns the Boolean default, False.
    ''' </summary>
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Try
            Dim ObjXmlDoc As New XmlDocument
            Dim ObjXmlError As XmlNode
            ' Clearing XmlResolver stops LoadXml from fetching external DTDs or entities
            ' referenced by the message XML.
            ObjXmlDoc.XmlResolver = Nothing
            ObjXmlDoc.LoadXml(StrXML)
            ' The root must be ERRMSG. Otherwise the node is Nothing and the next line throws.
            ObjXmlError = ObjXmlDoc.SelectSingleNode("ERRMSG")
            Dim intCount As Integer
            intCount = ObjXmlError.SelectNodes(MsgType).Count
            If intCount > 0 Then Return True
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Copies the button type, default focus and default event from ERRMSG/MSGBOXSET into the ByRef
    ''' arguments. Each of the three child elements must exist.
    ''' </summary>
    Private Function FnMsgBoxSettings(ByVal XDoc As XmlDocument, ByRef StrBtnType As String, _
    ByRef StrDefFocus As String, ByRef StrDefEvent As String)
        Try
            With XDoc.SelectSingleNode("ERRMSG").Item("MSGBOXSET")
                StrBtnType = .Item("BTNTYPE").InnerText
                StrDefFocus = .Item("DEFFOCUS").InnerText
                StrDefEvent = .Item("DEFEVENT").InnerText
            End With
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Shows the message XML held in StrRtnErrMsg by registering a client script that calls
    ''' FnDispMsg. Explicit MSGBOXSET settings in the XML take priority. Otherwise the dialog style
    ''' is derived from the action code.
    ''' </summary>
    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)
        Dim StrBtnType As String
        Dim StrYesNoRegistered As String
        Dim DefaultEvent As String
        Dim StrTmpMsg As String
        Try
            'Action=F - Fetch
            Dim ObjXmlElement As XmlNode
            Dim Msg_Box As String
            Dim ObjXmlDoc As New XmlDocument
            ObjXmlDoc.XmlResolver = Nothing
            ObjXmlDoc.LoadXml(StrRtnErrMsg)
            ObjXmlElement = ObjXmlDoc.SelectSingleNode("ERRMSG")
            Dim StrScrTyp As String
            Dim hasMsgSetting As Boolean = ObjXmlElement.SelectNodes("MSGBOXSET").Count > 0
            If hasMsgSetting Then
                FnMsgBoxSettings(ObjXmlDoc, StrBtnType, StrYesNoRegistered, DefaultEvent)
            Else
                Select Case Action
                    ' Fetch, view, history, draft and similar read-style actions always get a
                    ' plain OK box.
                    Case "F", "V", "D", "N", "M", "R", "H", "G", "U", "PB", "Z", "AP", "P"
                        StrBtnType = "ok"
                        StrYesNoRegistered = "ok"
                        DefaultEvent = "ok"
                    ' For create, amend and edit, business-rule exceptions turn into a yes/no
                    ' confirmation. Resource P038 is appended to the existing MSGVALUE text as the
                    ' question.
                    Case "C", "A", "E"
                        If FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("BRExceptions")) Then
                            StrRtnErrMsg = FnSetTagValue(StrRtnErrMsg, "MSGVALUE", objTdll.FNReadResource("P038", strlang, "MSG"))
                            StrBtnType = "yesno"
                            StrYesNoRegistered = "yes"
                            DefaultEvent = "no"
                        Else
                            StrBtnType = "ok"
                            StrYesNoRegistered = "ok"
                            DefaultEvent = "ok"
                        End If
                    ' For CN on a page with child pages, a second message from resource P039 is
                    ' passed as the extra text with a yes/no box defaulting to yes.
                    Case "CN"
                        If blnHasChildPage Then
                            StrTmpMsg = objTdll.FNReadResource("P039", strlang, "MSG")
                            StrBtnType = "yesno"
                            StrYesNoRegistered = "yes"
                            DefaultEvent = "yes"
                        Else
                            StrBtnType = "ok"
                            StrYesNoRegistered = "ok"
                            DefaultEvent = "ok"
                        End If
                End Select
            End If
            ' An edit that returns no message text shows no dialog. The page data is reloaded from
            ' the dataset and no script is registered.
            If Action = "E" And FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "" Then
                FnRetriveFromDs()
                Exit Function
            End If
            ' Every value is JavaScript-string-encoded because it is placed inside single-quoted
            ' script literals, and the message XML can contain quotes.
            Msg_Box = "<SCRIPT language='javascript'>FnDispMsg('" + HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) + "','','','" + HttpUtility.JavaScriptStringEncode(StrBtnType) + "', 'Alert',true,'" + HttpUtility.JavaScriptStringEncode(StrYesNoRegistered) + "','" + HttpUtility.JavaScriptStringEncode(DefaultEvent) + "','" + HttpUtility.JavaScriptStringEncode(StrTmpMsg) + "');"
            ' After a toolbar action, Process messages make the client continue through
            ' FnAfterTBaction. Validation messages instead roll ToolTxt back to the previous
            ' toolbar action and rebuild the toolbar. Both resolve the screen type from ViewState
            ' first, then Y for pages with children, else N.
            If AfterTbAction And FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("Process")) Then
                If Not ViewState("ScrType") = Nothing Then
                    StrScrTyp = ViewState("ScrType")
                ElseIf blnHasChildPage Then
                    StrScrTyp = "Y"
                Else
                    StrScrTyp = "N"
                End If
                HdnScrType.Value = Trim(StrScrTyp)
                Msg_Box += "FnAfterTBaction('" + HttpUtility.JavaScriptStringEncode(Trim(StrScrTyp)) + "');"
            ElseIf FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("Validations")) Then
                ToolTxt.Value = ViewState("PreTBAction")
                If Not ViewState("ScrType") = Nothing Then
                    StrScrTyp = ViewState("ScrType")
                ElseIf blnHasChildPage Then
                    StrScrTyp = "Y"
                Else
                    StrScrTyp = "N"
                End If
                HdnScrType.Value = Trim(StrScrTyp)
                Msg_Box += "objTB.Build('" + HttpUtility.JavaScriptStringEncode(Trim(StrScrTyp)) + "');objTB.fnChangeTBBtn('" + HttpUtility.JavaScriptStringEncode(Trim(StrScrTyp)) + "');"
            End If
            ' The closing tag is added last because either branch may have appended calls after
            ' FnDispMsg.
            Msg_Box += "</SCRIPT>"
            RegisterStartupScript("ErrorMsg", Msg_Box)
            'ViewState for save Validation Error Details  
            ViewState("StrRtnErrMsg") = StrRtnErrMsg
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Replaces the content of the first TagName element with the current MSGVALUE content followed
    ''' by value, and returns the whole document as a string. Called with MSGVALUE, this appends to
    ''' the message. Example: "Saved." plus " Continue?" gives "Saved. Continue?". value is assigned
    ''' as InnerXml, so it is parsed as markup.
    ''' </summary>
    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        Try
            Dim ObjXmlDoc As New XmlDocument
            ObjXmlDoc.XmlResolver = Nothing
            ObjXmlDoc.LoadXml(XMLStr)
            Dim ObjXmlElement As XmlElement = CType(ObjXmlDoc.GetElementsByTagName(TagName).Item(0), XmlElement)
            ObjXmlElement.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") + value
            Return ObjXmlDoc.InnerXml
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns the inner XML of the first element named TagName anywhere in the document, or an
    ''' empty string when none exists.
    ''' </summary>
    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
        Try
            Dim ObjXmlDoc As New XmlDocument
            ObjXmlDoc.XmlResolver = Nothing
            ObjXmlDoc.LoadXml(Str)
            Dim ObjXmlNodeList As XmlNodeList = ObjXmlDoc.GetElementsByTagName(TagName)
            If ObjXmlNodeList.Count > 0 Then
                Return ObjXmlNodeList(0).InnerXml
            Else
                Return ""
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Picks a 1-based field from a pipe-delimited string. Example: "M1|S2|Path|R" with 2 gives
    ''' "S2". With 5 it gives "" because the split yields only four parts. An empty Value splits
    ''' into one empty part, so position 1 returns "".
    ''' </summary>
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        Try
            Dim StrArray(4) As String
            StrArray = Split(Value, "|")
            If Not StrArray.Length < ForMenuOrScreenOrPathOrRights Then
                Return StrArray(ForMenuOrScreenOrPathOrRights - 1)
            Else
                Return ""
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Asks objUIFunctions for the unauthorised record's identifiers for this screen and key
    ''' fields, using the session's UNQID. It returns that array unchanged.
    ''' </summary>
    Private Function FnGetUnAuthorizedId(ByVal ScrId As String, ByVal KeyFields As String)
        Try
            Dim StrParam(2) As String
            Dim StrUId As String = CStr(Session("UNQID"))
            StrParam = objUIFunctions.FnGetUnAuthorizedId(StrUId, ScrId, KeyFields)
            Return StrParam
        Catch
            Throw
        End Try
    End Function

#End Region

End Class
End Namespace
