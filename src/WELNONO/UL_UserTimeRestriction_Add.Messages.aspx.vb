' Handles the get draft, history and unauthorised toolbar actions, the Get It quick-navigation box
' and the display of server messages held as ERRMSG XML. Page context travels in the
' pipe-delimited hidden field HdnPageQryStrVal, which FnInitScrSessions rebuilds from the query
' string and FnRetPageHdnVal reads by 1-based position. Row state lives in the ColnEntVar array of
' collections, which FnRtnColValue reads and FnChangeColValues rewrites. Message display parses
' StrRtnErrMsg, picks button settings either from a MSGBOXSET node or from the action code, and
' registers a startup script that calls FnDispMsg.
Imports OM_SysAdmin
Imports DAL_SysAdmin
Imports System.Web.UI
Imports TTActiveDirectory
Imports TTSystemAdmin
Imports System.Web.Configuration

Namespace WELNONO
Partial Public Class UL_UserTimeRestriction_Add
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Branches on the trimmed ToolTxt value; values other than G, H and U do nothing. An audit row
    ''' is written unless the call comes from the message flow. When the current operation tag is
    ''' "V", the action is recorded in session under the screen key plus "CALLED", and the page
    ''' redirects to StrAddPageName. Otherwise the matching action procedure runs in place.
    ''' </summary>
    Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try
            Dim StrlvMnuUrl, StrlvScrAcr, StrlvScrCalled, StrlvMPth As String
            ' Positions 1 to 4 of the hidden field are rebuilt from the query string values MID,
            ' SCR, MPT and ACR, so the redirects below pass them back under the same names.
            StrlvMnuUrl = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            StrlvScrAcr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            StrlvMPth = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            StrlvScrCalled = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            If ToolTxt.Value.Trim = "G" Then
                If blnFrmShowMsg = False Then
                    ' The audit row records the menu id from position 1, today's date in the
                    ' application date format and the label "GetDraft".
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(StrlvScrAcr & "CALLED", "G") 'In Close Click - Need Evolution Code to Set Session when the LT Button is enabled - Screen Even if Record is Found Only Called is "G" - in Close on the Page Initial is setting to "I"

                    ' The tag is changed before AsgnEntColintoStorage runs, so the stored copy
                    ' read by the redirected page already carries the new action.
                    FnChangeColValues("evOprtnTag", "G")
                    Call AsgnEntColintoStorage()
                    Call AsgnDsfldsintoSession()
                    If IsChildPage Then
                        ' Only the menu path is URL-encoded, which keeps it as a single query
                        ' value even if it contains reserved characters. Passing False to Redirect
                        ' lets the request finish normally instead of ending it at once.
                        Response.Redirect(StrAddPageName & "?ACR=" & StrlvScrCalled & "&MID=" & StrlvMnuUrl & "&SCR=" & StrlvScrAcr & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrlvMPth) & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrlvScrCalled & "&MID=" & StrlvMnuUrl & "&SCR=" & StrlvScrAcr & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrlvMPth), False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "G")
                    ' In the in-place branch the data is fetched before storage and session are
                    ' refreshed, so both hold the fetched result.
                    ProcGetDraftAction()
                    Call AsgnEntColintoStorage()
                    Call AsgnDsfldsintoSession()
                End If
            ElseIf ToolTxt.Value.Trim = "H" Then
                If blnFrmShowMsg = False Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then
                    ' HttpSessionState.Add overwrites an existing key, so repeated clicks keep
                    ' only the latest action letter.
                    Session.Add(StrlvScrAcr & "CALLED", "H") 'In Close Click - Need Evolution Code to Set Session when the LT Button is enabled - Screen Even if Record is Found Only Called is "H" - in Close on the Page Initial is setting to "I"
                    FnChangeColValues("evOprtnTag", "H")
                    Call AsgnEntColintoStorage()
                    Call AsgnDsfldsintoSession()
                    If IsChildPage Then
                        Response.Redirect(StrAddPageName & "?ACR=" & StrlvScrCalled & "&MID=" & StrlvMnuUrl & "&SCR=" & StrlvScrAcr & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrlvMPth) & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrlvScrCalled & "&MID=" & StrlvMnuUrl & "&SCR=" & StrlvScrAcr & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrlvMPth), False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "H")
                    ProcGetHistoryAction()
                    Call AsgnEntColintoStorage()
                    Call AsgnDsfldsintoSession()
                End If
            ElseIf ToolTxt.Value.Trim = "U" Then
                If blnFrmShowMsg = False Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(StrlvScrAcr & "CALLED", "U")  'In Close Click - Need Evolution Code to Set Session when the LT Button is enabled - Screen Even if Record is Found Only Called is "U" - in Close on the Page Initial is setting to "I"
                    FnChangeColValues("evOprtnTag", "U")
                    Call AsgnEntColintoStorage()
                    Call AsgnDsfldsintoSession()
                    If IsChildPage Then
                        Response.Redirect(StrAddPageName & "?ACR=" & StrlvScrCalled & "&MID=" & StrlvMnuUrl & "&SCR=" & StrlvScrAcr & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrlvMPth) & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrlvScrCalled & "&MID=" & StrlvMnuUrl & "&SCR=" & StrlvScrAcr & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrlvMPth), False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "U")
                    ProcGetUnauthorised()
                    Call AsgnEntColintoStorage()
                    Call AsgnDsfldsintoSession()
                End If
            End If

        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Sends the uppercased Get It text, the current screen id, the user and the job role to
    ''' FnGetItCommon. A Nothing result returns focus to the box. A result with a match switches the
    ''' hidden field to the target screen, fills its session entries and opens or redirects to the
    ''' target page.
    ''' </summary>
    Private Function FnGetIt()
        Try
            Dim StrGetItValue As String
            Dim strTag As String
            StrGetItValue = Request.Form("txtGetIt").ToUpper()
            Dim OutCollection As New Collection
            OutCollection = objUIFunctions.FnGetItCommon(StrGetItValue, FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Session("evUsrId"), Session("evJobRole"))
            If IsNothing(OutCollection) Then     '' Added to Set The Focus In Get It
                SetFocus("txtGetIt")
            Else 'Modified on 20110816 On Issue ID 929 Start
                Session("BtnTriggered") = "btnGetIt"
                ' -1 is the integer value of VB True, meaning the lookup found a target.
                If OutCollection("HasValues") = -1 Then
                    strTag = HdnPageQryStrVal.Value
                    HdnPageQryStrVal.Value = OutCollection("MnuId") + "|"
                    HdnPageQryStrVal.Value += OutCollection("ScreenId") + "|"
                    HdnPageQryStrVal.Value += OutCollection("MenuPath") + "|"
                    HdnPageQryStrVal.Value += OutCollection("AccessRights")
                    ' The target screen's CALLED entry holds acronym, screen type, mode and key
                    ' fields joined by StrSeperator, for example acronym, "EV", mode and key
                    ' fields in that order.
                    Session.Item(OutCollection("ScreenId") & "CALLED") = OutCollection("ScrAcronym") + StrSeperator
                    Session.Item(OutCollection("ScreenId") & "CALLED") += OutCollection("ScrType") + StrSeperator
                    Session.Item(OutCollection("ScreenId") & "CALLED") += OutCollection("Mode") + StrSeperator
                    Session.Item(OutCollection("ScreenId") & "CALLED") += OutCollection("KeyFields")
                    Session.Item(OutCollection("ScreenId") & "PrntTlBarAXN") = OutCollection("Mode")                        'Added on 20101229 for Parent Toolbar visibility off
                    ' With more than one part, EV and N screens open through the registered
                    ' "OpenNewWindow" script. EV also sets evScrType. Other types redirect, and a
                    ' single part always redirects.
                    If OutCollection("SplitLength") > 1 Then
                        Select Case UCase(OutCollection("ScrType"))
                            Case "EV"
                                Session.Item("evScrType") = "EV"
                                RegisterStartupScript("OpenNewWindow", CStr(OutCollection("PageType")))
                            Case "N"
                                RegisterStartupScript("OpenNewWindow", CStr(OutCollection("PageType")))
                            Case Else
                                Response.Redirect(CStr(OutCollection("PageType")), False)
                        End Select
                    Else
                        Response.Redirect(CStr(OutCollection("PageType")), False)
                    End If
                    HdnPageQryStrVal.Value = strTag
                End If
            End If    'Modified on 20110816 On Issue ID 929 End
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Updates every entry whose NAME matches, not just the first. A VB Collection item cannot be
    ''' replaced in place, so INNERTEXT is removed and added again. With Append, old "A" plus new
    ''' "B" gives "AB". Unlike FnRtnColValue this has no Nothing check, so ColnEntVar must already
    ''' be set.
    ''' </summary>
    Public Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)
        Try
            Dim i As Integer
            Dim GenValue As Object
            For i = 0 To UBound(ColnEntVar)
                If ColnEntVar(i)("NAME") = ItemName Then
                    GenValue = ColnEntVar(i)("INNERTEXT")
                    ColnEntVar(i).Remove("INNERTEXT")
                    If Append Then
                        ColnEntVar(i).Add(GenValue + ItemValue, "INNERTEXT")
                    Else
                        ColnEntVar(i).Add(ItemValue, "INNERTEXT")
                    End If
                End If
            Next i
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Returns the INNERTEXT of the first entry whose NAME matches. It returns "" when nothing
    ''' matches or ColnEntVar is Nothing, so a missing collection makes the "V" checks above fail.
    ''' </summary>
    Public Function FnRtnColValue(ByVal ItemName As String) As String
        Try
            Dim i As Integer
            FnRtnColValue = ""
            If Not (IsNothing(ColnEntVar)) Then   'Added on 20110816 On Issue ID 844
                For i = 0 To UBound(ColnEntVar)
                    If ColnEntVar(i)("NAME") = ItemName Then
                        FnRtnColValue = ColnEntVar(i)("INNERTEXT")
                        Exit For
                    End If
                Next i
            End If    'Added on 20110816 On Issue ID 844
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Counts only direct children of the ERRMSG root named MsgType, and is False when there are
    ''' none. Callers uppercase both the XML and the name, which makes the match case-insensitive
    ''' but requires an ERRMSG root in uppercase form. A missing root leaves objNode as Nothing and
    ''' the count call throws.
    ''' </summary>
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Try
            Dim objXMLDOc As New Xml.XmlDocument
            Dim objNode As Xml.XmlNode
            Dim CheckCount As Integer
            ' With no resolver, external entities or DTDs referenced by the message XML are not
            ' fetched while loading.
            objXMLDOc.XmlResolver = Nothing
            objXMLDOc.LoadXml(StrXML)
            objNode = objXMLDOc.SelectSingleNode("ERRMSG")
            ''Code to get the count of record in XMlDoc
            CheckCount = objNode.SelectNodes(MsgType).Count
            ''Code is written to Emunerate the xmlnodes from the ERRMSG node.
            ''Is MsgType count is greator than 0 then StrMsgType you call the FnShowPage
            If CheckCount > 0 Then
                FnIsMsgTypeExist = True
            End If

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Copies BTNTYPE, DEFFOCUS and DEFEVENT from ERRMSG/MSGBOXSET into the ByRef arguments. A
    ''' missing child element makes Item return Nothing and the InnerText read throws.
    ''' </summary>
    Private Function FnMsgBoxSettings(ByVal XDoc As Xml.XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)
        Try
            Dim ObjNodeList As Xml.XmlElement
            ObjNodeList = XDoc.SelectSingleNode("ERRMSG").Item("MSGBOXSET")
            StrBtnType = ObjNodeList.Item("BTNTYPE").InnerText
            StrDefFocus = ObjNodeList.Item("DEFFOCUS").InnerText
            StrDefEvent = ObjNodeList.Item("DEFEVENT").InnerText
            ObjNodeList = Nothing
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Explicit MSGBOXSET settings win over the defaults by action code. For C, A and E actions, a
    ''' BRExceptions entry turns the message into a yes/no question whose default event is "no".
    ''' Everything else gets a plain OK box.
    ''' </summary>
    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)
        Try
            Dim objXMLDOc As New Xml.XmlDocument
            Dim objNode As Xml.XmlNode
            Dim StrRunScript, BtnType, DefFocus, DefEvent As String
            objXMLDOc.XmlResolver = Nothing
            objXMLDOc.LoadXml(StrRtnErrMsg)
            objNode = objXMLDOc.SelectSingleNode("ERRMSG")
            If objNode.SelectNodes("MSGBOXSET").Count > 0 Then
                FnMsgBoxSettings(objXMLDOc, BtnType, DefFocus, DefEvent)
            Else
                Select Case Action
                    Case "F", "V", "D", "N", "M", "R", "H", "G", "U", "PB", "Z", "CN", "AP"
                        BtnType = "ok"
                        DefFocus = "ok"
                        DefEvent = "ok"
                    Case "C", "A", "E"
                        If FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("BRExceptions")) Then
                            ' The text is appended to the existing MSGVALUE, so "Rule failed"
                            ' becomes "Rule failed Do You Want to Continue? ".
                            StrRtnErrMsg = FnSetTagValue(StrRtnErrMsg, "MSGVALUE", " Do You Want to Continue? ")
                            BtnType = "yesno"
                            DefFocus = "yes"
                            DefEvent = "no"
                        Else
                            BtnType = "ok"
                            DefFocus = "ok"
                            DefEvent = "ok"
                        End If
                End Select
            End If
            ' An E action with an empty message shows no box and reloads the data through
            ' FnRetriveFromDs instead. And evaluates both sides, so FnGetTagValue runs for every
            ' action.
            If Action = "E" And FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "" Then
                FnRetriveFromDs()
                Exit Function
            End If
            ' Every value is JavaScript-string encoded because the XML message is embedded inside
            ' single-quoted script arguments.
            StrRunScript = "<SCRIPT language='javascript'>FnDispMsg('" & System.Web.HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) & "','','','" & System.Web.HttpUtility.JavaScriptStringEncode(BtnType) & "', 'Alert',true,'" & System.Web.HttpUtility.JavaScriptStringEncode(DefFocus) & "','" & System.Web.HttpUtility.JavaScriptStringEncode(DefEvent) & "');"
            Dim StrScrType As String
            ' A Process message after a toolbar action calls FnAfterTBaction. Otherwise a
            ' Validations message restores the previous toolbar action and rebuilds the toolbar.
            ' Both use the ViewState screen type, falling back to "Y" or "N" by blnHasChildPage.
            If AfterTbAction And FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("Process")) Then
                '' Changed if for if the msgtype =process OR both Process and validation exists in the errloc
                If Me.ViewState("ScrType") <> Nothing Then
                    StrScrType = Me.ViewState("ScrType")
                Else
                    If blnHasChildPage Then
                        StrScrType = "Y"
                    Else
                        StrScrType = "N"
                    End If
                End If
                HdnScrType.Value = Trim(StrScrType)
                StrRunScript = StrRunScript & "FnAfterTBaction('" & Trim(StrScrType) & "');"
            ElseIf FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("Validations")) Then
                ToolTxt.Value = Me.ViewState("PreTBAction")
                If Me.ViewState("ScrType") <> Nothing Then
                    StrScrType = Me.ViewState("ScrType")
                Else
                    If blnHasChildPage Then
                        StrScrType = "Y"
                    Else
                        StrScrType = "N"
                    End If
                End If
                HdnScrType.Value = Trim(StrScrType)
                StrRunScript = StrRunScript & "objTB.Build('" & Trim(StrScrType) & "');objTB.fnChangeTBBtn('" & Trim(StrScrType) & "');"
                'Button Click when validation error comes in the server then the value is not reflecting '
            End If
            StrRunScript = StrRunScript & "</SCRIPT>"
            RegisterStartupScript("ErrorMsg", StrRunScript)
            ' The final message, including any appended question, is kept in ViewState so it is
            ' still available on the next postback.
            ViewState("StrRtnErrMsg") = StrRtnErrMsg
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Sets the first element named TagName to the current MSGVALUE content plus value, and returns
    ''' the whole document. The existing text is always read from MSGVALUE, so it is only appended
    ''' for that tag. Because InnerXml is assigned, any markup in value is parsed as XML.
    ''' </summary>
    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        Try
            ''Code Written to set the TagValue based on the the TagName ,value,XMLStr
            ''XMLStr is The String to be manupulated
            ''TagName 	is the Name of the XMLNode to be manupulated
            ''value is the value to be Set
            Dim objXMLDoc As New Xml.XmlDocument
            objXMLDoc.XmlResolver = Nothing
            objXMLDoc.LoadXml(XMLStr)
            '//Getting the Element Tag value from the XMLStr
            Dim objXMLNode As Xml.XmlElement
            objXMLNode = objXMLDoc.GetElementsByTagName(TagName).Item(0)
            objXMLNode.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") & value
            FnSetTagValue = objXMLDoc.InnerXml
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Searches the whole document for the first element with this name and returns its InnerXml,
    ''' so child markup and escaped characters are kept. It returns "" when no element matches.
    ''' </summary>
    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
        Try
            Dim objXMLDOc As New Xml.XmlDocument
            Dim objXMLNodeList As Xml.XmlNodeList
            objXMLDOc.XmlResolver = Nothing
            objXMLDOc.LoadXml(Str)
            objXMLNodeList = objXMLDOc.GetElementsByTagName(TagName)
            If objXMLNodeList.Count > 0 Then
                FnGetTagValue = objXMLNodeList.Item(0).InnerXml
            Else
                FnGetTagValue = ""
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Returns a 1-based part of a pipe-split string. For "M1|S1|P1|A1", index 3 gives "P1" and
    ''' index 5 gives "". An empty string splits into one empty part. Index 0 passes the length test
    ''' and then throws on element -1.
    ''' </summary>
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        Try
            Dim strArr(4) As String
            ' Split replaces the five-slot array declared above, so the length test uses the real
            ' part count.
            strArr = Split(Value, "|")
            If strArr.Length >= ForMenuOrScreenOrPathOrRights Then
                FnRetPageHdnVal = strArr(ForMenuOrScreenOrPathOrRights - 1)
            Else
                FnRetPageHdnVal = ""
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Passes the session UNQID with the screen id and key fields to FnGetUnAuthorizedId and
    ''' returns its array unchanged.
    ''' </summary>
    Private Function FnGetUnAuthorizedId(ByVal ScrId As String, ByVal KeyFields As String)
        Try
            Dim ArrKeyValue(2) As String
            Dim StrUnqId As String = Session("UNQID")
            ArrKeyValue = objUIFunctions.FnGetUnAuthorizedId(StrUnqId, ScrId, KeyFields)

            Return ArrKeyValue

        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Rebuilds the four hidden-field parts, taking each from its query string key when present and
    ''' otherwise from the same position of the previous value. For example, "M1|S1|P1|A1" with only
    ''' SCR=S2 becomes "M1|S2|P1|A1".
    ''' </summary>
    Private Function FnInitScrSessions()
        Try
            Dim tempStr As String
            ' The old value is saved first because every fallback reads from it after the field is
            ' overwritten.
            tempStr = HdnPageQryStrVal.Value
            ' An absent query key returns Nothing, which VB treats as equal to "", so it falls
            ' back in the same way as an empty value.
            If Request.QueryString.Item("MID") <> "" Then
                HdnPageQryStrVal.Value = Request.QueryString.Item("MID") + "|"
            Else
                HdnPageQryStrVal.Value = FnRetPageHdnVal(tempStr, 1) + "|"
            End If
            If Request.QueryString.Item("SCR") <> "" Then
                HdnPageQryStrVal.Value += Request.QueryString.Item("SCR") + "|"
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(tempStr, 2) + "|"
            End If
            If Request.QueryString.Item("MPT") <> "" Then
                HdnPageQryStrVal.Value += Request.QueryString.Item("MPT") + "|"
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(tempStr, 3) + "|"
            End If
            If Request.QueryString.Item("ACR") <> "" Then
                HdnPageQryStrVal.Value += Request.QueryString.Item("ACR")
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(tempStr, 4)
            End If
            ' HdnStrTag changes only when the fourth part is non-empty, so an empty part keeps its
            ' earlier value.
            If FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) <> "" Then
                HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            End If
        Catch
            Throw
        End Try
    End Function
End Class
End Namespace
