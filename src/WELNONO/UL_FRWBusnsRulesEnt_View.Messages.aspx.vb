' Code-behind for a page that drives a record screen from toolbar codes and shows server messages
' in a client-side dialog. FnGHUToolBarAction and FnGetIt read the pipe-delimited HdnPageQryStrVal
' field through FnRetPageHdnVal. They then either redirect or run a fetch procedure, after
' updating the operation tag held in ColnEntVar. FnChangeColValues and FnRtnColValue are the write
' and read paths for that array of name/value collections. FnShowMsgPage parses the ERRMSG XML in
' StrRtnErrMsg with the tag helpers, picks a button set and registers a startup script; XML that
' does not parse raises an exception that is rethrown to the caller.
Imports OM_SysAdmin.SysAdmin
Imports WELNONOFRW.FRW
Imports System.Xml
Imports System.Web.UI
Imports System.IO
Imports WELNONOFRW.FRW.TTDeveloper
Imports PL_SysAdmin.SysAdmin.PL_SysAdmin
Imports WELNONOFRW
Namespace WELNONO
Partial Public Class UL_FRWBusnsRulesEnt_View
    Inherits System.Web.UI.Page

#Region "Function to get button Got It and store into Hidden variable"
    '---------------------------------------------------------------------------------------------------------------
    'Modified  On    : 28-OCT-2008
    'Description     : Called from Javascript when user click GETITEM button
    'Parameters      : 
    '---------------------------------------------------------------------------------------------------------------
    Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        ' Handles toolbar codes G, H and U in ToolTxt the same way, apart from the code itself,
        ' the audit label and the fetch procedure; any other code does nothing. When blnFrmShowMsg
        ' is True the audit row is skipped. The operation tag decides the route: from view mode
        ' ("V") the page hands off to StrAddPageName, otherwise it fetches in place.
        Try
            'Added on 14-APR-2008
            Dim StrScope As String
            Dim strQueryStringValue As String
            Dim StrSetAcrnCalled As String
            Dim StrSelMnuId As String
            ' The hidden value is laid out as menu id|screen id|menu path|access rights. Positions
            ' 1 to 4 therefore give the menu id, the screen code, the scope sent as MPT and the
            ' value sent as ACR; a missing position yields an empty string.
            StrSelMnuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            StrSetAcrnCalled = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            StrScope = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            strQueryStringValue = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            If ToolTxt.Value.Trim = "G" Then

                If blnFrmShowMsg = False Then
                    ' The audit row uses today's date in the application's date format and the
                    ' label GetDraft; the H and U branches differ only in the label.
                    objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                End If

                ' we should check whether it is called by 'Other' module or by 'Release lock' button
                If FnRtnColValue("evOprtnTag") = "V" Then
                    ' Store screen code - called by which screen
                    Me.Session.Add(StrSetAcrnCalled & "CALLED", "G")
                    ' The tag change and both persistence calls run before the redirect, so the
                    ' new state is stored before the browser moves on. Session.Add replaces any
                    ' earlier entry under the same key, so the screen's CALLED entry holds the
                    ' latest code.
                    FnChangeColValues("evOprtnTag", "G")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    ' Redirect with False does not end the response, so control comes back and the
                    ' function exits normally. Only MPT is URL-encoded, and CHILD=YES is added for
                    ' child pages. Example: hidden value 86|PTOTP|SAD.SCO.SCC|CEVAD gives
                    ' ACR=CEVAD&MID=86&SCR=PTOTP&MPT=SAD.SCO.SCC plus SCRTYP.
                    If IsChildPage Then
                        Response.Redirect(StrAddPageName & "?ACR=" & strQueryStringValue & "&MID=" & StrSelMnuId & "&SCR=" & StrSetAcrnCalled & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrScope) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & strQueryStringValue & "&MID=" & StrSelMnuId & "&SCR=" & StrSetAcrnCalled & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrScope) & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    ' Outside view mode the tag is set first, so it is already G when
                    ' ProcGetDraftAction runs; the refreshed entity and dataset fields are stored
                    ' afterwards.
                    FnChangeColValues("evOprtnTag", "G")
                    ProcGetDraftAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If

            ElseIf ToolTxt.Value.Trim = "H" Then
                If blnFrmShowMsg = False Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                End If
                ' we should check whether it is called by 'Other' module or by 'Release lock' button
                If FnRtnColValue("evOprtnTag") = "V" Then
                    ' Store screen code - called by which screen
                    Me.Session.Add(StrSetAcrnCalled & "CALLED", "H")
                    FnChangeColValues("evOprtnTag", "H")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        Response.Redirect(StrAddPageName & "?ACR=" & strQueryStringValue & "&MID=" & StrSelMnuId & "&SCR=" & StrSetAcrnCalled & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrScope) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & strQueryStringValue & "&MID=" & StrSelMnuId & "&SCR=" & StrSetAcrnCalled & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrScope) & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "H")
                    ' Same in-place path as the G branch, with the history fetch in place of the
                    ' draft fetch.
                    ProcGetHistoryAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()

                End If

            ElseIf ToolTxt.Value.Trim = "U" Then
                If blnFrmShowMsg = False Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                End If
                ' we should check whether it is called by 'Other' module or by 'Release lock' button
                If FnRtnColValue("evOprtnTag") = "V" Then
                    ' Store screen code - called by which screen
                    Me.Session.Add(StrSetAcrnCalled & "CALLED", "U")
                    FnChangeColValues("evOprtnTag", "U")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        Response.Redirect(StrAddPageName & "?ACR=" & strQueryStringValue & "&MID=" & StrSelMnuId & "&SCR=" & StrSetAcrnCalled & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrScope) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & strQueryStringValue & "&MID=" & StrSelMnuId & "&SCR=" & StrSetAcrnCalled & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrScope) & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "U")
                    ' Same in-place path again, fetching unauthorised records.
                    ProcGetUnauthorised()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()

                End If
            End If


        Catch
            Throw
        End Try
    End Function
#End Region
#Region "Function to show Dialog to get Item"
    '------------------------------------------------------------------------------------------------------------
    'Modified  On    : 16-JUN-2004
    'Description     : function to retrive the lable captions for fields in the form and
    'Parameters      : 
    '-------------------------------------------------------------------------------------------------------------
    Private Function FnGetIt()
        ' Resolves the code typed in txtGetIt into a target screen and opens it. The upper-cased
        ' code, current screen code, user id and job role go to FnGetItCommon, and a Nothing
        ' result puts focus back on the box. Otherwise the target's details are written to
        ' session, keyed by its screen id, before navigating.
        Try
            'Now we check:
            'Which script file is to be included to
            'render the entry of data to that field.
            ' We call function in DAL_PickListControl_Setting
            'giving fields id as the parameter. It returns
            'an xml with tags of that fields values
            'and two more tags.

            'One tag value is the page of inclusion
            'and the second one is the name of funtion of javascript
            'to include. Funtion name and page name are met
            'with concatinating Js and Ph with field id.
            Dim ColnGetIt As Collection
            Dim StrCurrentPage As String
            Dim StrFormValue As String
            ' Upper-casing means lower-case input reaches the lookup the same as upper-case, e.g.
            ' "ptotp" is sent as "PTOTP".
            StrFormValue = (Me.Request.Form("txtGetIt")).ToUpper
            ' This empty collection is replaced by the returned one on the next line.
            ColnGetIt = New Collection ' create a new instance of collection object
            ColnGetIt = objUIFunctions.FnGetItCommon(StrFormValue, FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Session.Item("evUsrId"), Session.Item("evJobRole"))

            If IsNothing(ColnGetIt) Then
                SetFocus("txtGetIt")
                Exit Function
            Else
                Me.Session.Item("BtnTriggered") = "btnGetIt"
                ' HasValues is compared with -1, the numeric form of True in Visual Basic. Any
                ' other value skips navigation, but BtnTriggered has already been set.
                If ColnGetIt.Item("HasValues") = -1 Then
                    'Adding of the other details.
                    StrCurrentPage = HdnPageQryStrVal.Value
                    ' The hidden field is rebuilt in the same menu|screen|path|rights layout that
                    ' FnRetPageHdnVal reads, this time describing the target. The page's own value
                    ' was saved just before this and is put back once navigation is set up.
                    HdnPageQryStrVal.Value = ColnGetIt.Item("MnuId") + "|"
                    HdnPageQryStrVal.Value += ColnGetIt.Item("ScreenId") + "|" 'Case 34231 - Added this code
                    HdnPageQryStrVal.Value += ColnGetIt.Item("MenuPath") + "|" 'Case 34231 - Added in Loop - 02/06/2010
                    HdnPageQryStrVal.Value += ColnGetIt.Item("AccessRights")
                    ' The CALLED entry joins the acronym, screen type, mode and key fields,
                    ' separated by StrSeperator; the mode is also stored on its own as
                    ' PrntTlBarAXN.
                    Me.Session.Item(ColnGetIt.Item("ScreenId") & "CALLED") = ColnGetIt.Item("ScrAcronym") + StrSeperator
                    Me.Session.Item(ColnGetIt.Item("ScreenId") & "CALLED") += ColnGetIt.Item("ScrType") + StrSeperator
                    Me.Session.Item(ColnGetIt.Item("ScreenId") & "CALLED") += ColnGetIt.Item("Mode") + StrSeperator
                    Me.Session.Item(ColnGetIt.Item("ScreenId") & "CALLED") += ColnGetIt.Item("KeyFields")
                    Me.Session.Item(ColnGetIt.Item("ScreenId") & "PrntTlBarAXN") = ColnGetIt.Item("Mode")
                    ' With SplitLength above 1, the EV and N types (in any case) register PageType
                    ' as a startup script, and EV also sets evScrType. Other types, and every
                    ' result with SplitLength of 1 or less, redirect to PageType.
                    If ColnGetIt.Item("SplitLength") > 1 Then
                        Select Case UCase(ColnGetIt.Item("ScrType"))
                            Case "EV"
                                Me.Session.Item("evScrType") = "EV"
                                RegisterStartupScript("OpenNewWindow", ColnGetIt.Item("PageType"))
                            Case "N"
                                'Case of New Window.She opens a new window
                                RegisterStartupScript("OpenNewWindow", ColnGetIt.Item("PageType"))
                            Case Else
                                Response.Redirect(ColnGetIt.Item("PageType"), False)
                        End Select
                    Else
                        Response.Redirect(ColnGetIt.Item("PageType"), False)
                    End If
                    ' Because Redirect is called with False, this restore still runs, so the
                    ' hidden field ends the request holding the page's own value.
                    HdnPageQryStrVal.Value = StrCurrentPage
                End If
            End If
        Catch
            Throw
        End Try
    End Function

#End Region
#Region "Function to Change Value of Column in Entity Variable"
    ' -----------------------------------------------------------------------------------------
    ' Modified on      :   06-Jun-2009
    ' Purpose          :   Function to change value, of an item name specified in entity
    '-------------------------------------------------------------------------------------------
    Public Function FnChangeColValues(ByVal ItemName As String, _
                                ByVal ItemValue As String, _
                                Optional ByVal Append As Boolean = False)
        ' Sets INNERTEXT on every ColnEntVar entry whose NAME equals ItemName. The loop does not
        ' stop at the first match, so duplicates all change, and no match changes nothing. A
        ' Collection item cannot be overwritten in place, so it is removed and re-added under the
        ' same key. With Append True the old text stays in front, e.g. "AB" plus "C" gives "ABC".
        Try
            Dim LVar As Integer
            Dim StrTemp As Object
            For LVar = 0 To UBound(ColnEntVar)
                If ColnEntVar(LVar).Item("NAME") = ItemName Then
                    StrTemp = ColnEntVar(LVar).Item("INNERTEXT") 'Store original value
                    ColnEntVar(LVar).Remove("INNERTEXT")
                    If Append Then
                        ColnEntVar(LVar).Add(StrTemp + ItemValue, "INNERTEXT")
                    Else
                        ColnEntVar(LVar).Add(ItemValue, "INNERTEXT")
                    End If
                End If
            Next
        Catch
            Throw
        End Try
    End Function
#End Region
#Region "Function to return Value from Entity Variable for given item entity name"
    '-------------------------------------------------------------------------------------------
    ' Purpose          :   Function to return value, of an item name specified in entity
    '-------------------------------------------------------------------------------------------
    Public Function FnRtnColValue(ByVal ItemName As String) As String
        ' Returns the INNERTEXT of the first entry whose NAME matches. It returns an empty string
        ' when ColnEntVar is Nothing or nothing matches; FnGHUToolBarAction uses it to test for
        ' view mode.
        Try
            Dim LVar As Integer
            FnRtnColValue = ""
            If Not IsNothing(ColnEntVar) Then
                For LVar = 0 To UBound(ColnEntVar)
                    If ColnEntVar(LVar).Item("NAME") = ItemName Then
                        FnRtnColValue = ColnEntVar(LVar).Item("INNERTEXT")
                        Exit For
                    End If
                Next
            End If
        Catch
            Throw
        End Try
    End Function
#End Region
#Region "Function to check whether a message type exists"
    ''' <summary>
    ''' Counts the direct children of the ERRMSG root that are named MsgType, and leaves the
    ''' function False when there are none. Element names are case-sensitive, so callers upper-case
    ''' both the XML and the type, e.g. a BRExceptions child is found as BREXCEPTIONS. The root must
    ''' be ERRMSG for the lookup to work.
    ''' </summary>
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Dim IntCount As Integer
        Dim ObjNode As XmlNode
        Try
            Dim XDoc As New System.Xml.XmlDocument
            XDoc.LoadXml(StrXML)
            ObjNode = XDoc.SelectSingleNode("ERRMSG")
            IntCount = ObjNode.SelectNodes(MsgType).Count
            If IntCount > 0 Then FnIsMsgTypeExist = True
        Catch
            Throw
        End Try
    End Function
#End Region
#Region "Function to read Message Box settings"
    ''' <summary>
    ''' Copies the texts of BTNTYPE, DEFFOCUS and DEFEVENT under ERRMSG/MSGBOXSET into the three
    ''' ByRef arguments, in that order. FnShowMsgPage passes its button set, yes-focus and no-focus
    ''' variables. All three elements are required.
    ''' </summary>
    Private Function FnMsgBoxSettings(ByVal XDoc As System.Xml.XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)
        Try
            Dim XmlEle As Xml.XmlElement
            XmlEle = XDoc.SelectSingleNode("ERRMSG").Item("MSGBOXSET")
            StrBtnType = XmlEle.Item("BTNTYPE").InnerText
            StrDefFocus = XmlEle.Item("DEFFOCUS").InnerText
            StrDefEvent = XmlEle.Item("DEFEVENT").InnerText
            XmlEle = Nothing
        Catch
            Throw
        End Try
    End Function
#End Region
#Region "Function to Display Msg Page"
    '------------------------------------------------------------------------------------------------------------
    'Created   On    : 03-Aug-2007
    'Modified  On    : 26-SEP-2007
    'Description     : Handles and Pass value to MsgPage
    'Parameters      : Action - Action for Screen
    '                 : AfterTbAction - Handles Server side and Client side for Showing MsgPage
    '-------------------------------------------------------------------------------------------------------------
    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)
        ' Chooses the dialog's button set and focus from StrRtnErrMsg, then registers one startup
        ' script that calls FnDispMsg. For action E with an empty MSGVALUE it reloads from the
        ' dataset instead. A MSGBOXSET element in the XML overrides the per-action defaults. The
        ' message is also saved in ViewState under StrRtnErrMsg.
        Dim StrYesFocus As String 'Sets Focus of the button - Yes 
        Dim StrNoFocus As String 'Sets Focus of the button - No
        Dim StrMessage As String 'Message Variable 
        Dim StrBtnSet As String 'Sets the set of buttons to be display
        Try
            Dim XmlNode As XmlNode
            Dim StrRegisterCommand As String ' Variable added for StrRegisterStartUpCommand
            Dim XDoc As New System.Xml.XmlDocument
            Dim StrCurScrType As String
            XDoc.LoadXml(StrRtnErrMsg)
            XmlNode = XDoc.SelectSingleNode("ERRMSG")
            If XmlNode.SelectNodes("MSGBOXSET").Count > 0 Then
                FnMsgBoxSettings(XDoc, StrBtnSet, StrYesFocus, StrNoFocus)
            Else
                Select Case Action

                    ' These actions get a single OK button. An action code outside every case
                    ' leaves the button and focus strings unset.
                    Case "F", "V", "D", "N", "M", "R", "H", "G", "U", "PB", "Z", "AP", "P"
                        StrBtnSet = "ok"
                        StrYesFocus = "ok"
                        StrNoFocus = "ok"
                    Case "C", "A", "E"
                        ' For C, A and E, a BREXCEPTIONS node turns the dialog into a yes/no
                        ' prompt and appends resource text P038, in the user's language, to
                        ' MSGVALUE. Without that node the dialog is a plain OK.
                        If FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("BRExceptions")) Then
                            StrRtnErrMsg = FnSetTagValue(StrRtnErrMsg, "MSGVALUE", objTdll.FNReadResource("P038", strlang, "MSG"))
                            StrBtnSet = "yesno"
                            StrYesFocus = "yes"
                            StrNoFocus = "no"
                        Else
                            StrBtnSet = "ok"
                            StrYesFocus = "ok"
                            StrNoFocus = "ok"
                        End If
                        'added on 22-SEP-2007 for close confirm
                    Case "CN"
                        ' CN asks yes/no, with focus on yes, only when the page has a child page.
                        ' The P039 text travels as the separate message argument rather than
                        ' inside the XML.
                        If blnHasChildPage Then
                            StrMessage = objTdll.FNReadResource("P039", strlang, "MSG")
                            StrBtnSet = "yesno"
                            StrYesFocus = "yes"
                            StrNoFocus = "yes"
                            ' Starts and Ends With if Condition to Over Come the empty PopUpMessage 
                            'for New Tabbing window 
                        Else
                            StrBtnSet = "ok"
                            StrYesFocus = "ok"
                            StrNoFocus = "ok"
                        End If
                End Select
            End If
            ' An E action with an empty MSGVALUE shows no dialog and calls FnRetriveFromDs
            ' instead. After the P038 append above, MSGVALUE is empty only if both its parts were.
            If Action = "E" And FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "" Then
                FnRetriveFromDs()
            Else
                ' Each value is JavaScript-string-encoded before going between single quotes, so
                ' quotes or line breaks in the XML message cannot end the literal early.
                StrRegisterCommand = "<SCRIPT language='javascript'>FnDispMsg('" + System.Web.HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) + "','','','" + System.Web.HttpUtility.JavaScriptStringEncode(StrBtnSet) + "', 'Alert',true,'" + System.Web.HttpUtility.JavaScriptStringEncode(StrYesFocus) + "','" + System.Web.HttpUtility.JavaScriptStringEncode(StrNoFocus) + "','" + System.Web.HttpUtility.JavaScriptStringEncode(StrMessage) + "');"
                ' After a toolbar action, a PROCESS node adds a call to FnAfterTBaction; otherwise
                ' a VALIDATIONS node restores the previous toolbar code and rebuilds the toolbar.
                ' Both branches take the screen type from ViewState, falling back to Y with a
                ' child page and N without, and copy it to HdnScrType.
                If AfterTbAction And FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("Process")) Then

                    If Me.ViewState("ScrType") <> Nothing Then
                        StrCurScrType = Me.ViewState("ScrType")
                    Else
                        If blnHasChildPage Then
                            StrCurScrType = "Y"
                        Else
                            StrCurScrType = "N"
                        End If
                    End If
                    HdnScrType.Value = Trim(StrCurScrType)
                    StrRegisterCommand = StrRegisterCommand & "FnAfterTBaction('" & Trim(StrCurScrType) & "');"

                ElseIf FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("Validations")) Then
                    ' Restoring PreTBAction puts ToolTxt back to the code that was active before
                    ' the action that failed validation.
                    ToolTxt.Value = Me.ViewState("PreTBAction")
                    If Me.ViewState("ScrType") <> Nothing Then
                        StrCurScrType = Me.ViewState("ScrType")
                    Else
                        If blnHasChildPage Then
                            StrCurScrType = "Y"
                        Else
                            StrCurScrType = "N"
                        End If
                    End If
                    HdnScrType.Value = Trim(StrCurScrType)

                    StrRegisterCommand = StrRegisterCommand & "objTB.Build('" & Trim(StrCurScrType) & "');objTB.fnChangeTBBtn('" & Trim(StrCurScrType) & "');"
                End If
                ' The script tag is closed only after any extra calls are added. It is registered
                ' under the fixed key ErrorMsg, and a second registration under that key in the
                ' same request is ignored.
                StrRegisterCommand = StrRegisterCommand & "</SCRIPT>"
                RegisterStartupScript("ErrorMsg", StrRegisterCommand)
                Me.ViewState("StrRtnErrMsg") = StrRtnErrMsg
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Function to set Tag Value -Fn_SetTagValue"

    '************************************************************************
    'Name      :   Fn_SetTagValue
    'Arguments :   Xml String - Xml Node will be added to this Xml string    
    '              Tag Name - Tag name whoes Valued needs to be set
    '              
    'Returns   :  XmlString with Value set
    '
    'Purpose   :   set tag value
    '************************************************************************
    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        ' Sets the first TagName element to the current MSGVALUE content followed by value, and
        ' returns the reworked document as a string. The only caller passes MSGVALUE, so the
        ' effect is an append, e.g. "Rule failed." followed by the resource text. Because value is
        ' assigned as inner XML, markup in it becomes nodes, and a TagName element must exist.
        Try
            Dim xdoc As New System.Xml.XmlDocument
            xdoc.LoadXml(XMLStr)
            Dim ele As Xml.XmlElement
            ele = xdoc.GetElementsByTagName(TagName).Item(0)
            ele.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") + value
            Return xdoc.InnerXml
        Catch
            Throw
        End Try

    End Function
#End Region
#Region "Function get Tag Value - Fn_GetTagValue"

    '************************************************************************
    'Name      :   Fn_GetTagValue
    'Arguments :   Xml String - Xml Node will be added to this Xml string    
    '              Tag Name - Tag name whoes Valued needs to be Get
    '              
    'Returns   :  value of given tag name
    '
    'Purpose   :   to get the value of xml tag 
    '************************************************************************
    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
        ' Returns the inner XML of the first TagName element anywhere in the document, or an empty
        ' string if there is none. An empty element also gives an empty string, and FnShowMsgPage
        ' treats both cases alike.
        Try
            Dim XDoc As New System.Xml.XmlDocument
            XDoc.LoadXml(Str)
            Dim xnodelis As Xml.XmlNodeList
            xnodelis = XDoc.GetElementsByTagName(TagName)
            If xnodelis.Count > 0 Then
                Return xnodelis.Item(0).InnerXml
            Else
                Return ""
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Function return individual menu id from hidden stored value"

    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        ' Splits on | and returns the part at the given 1-based position, or an empty string when
        ' the value has fewer parts. Example: "86|PTOTP|SAD.SCO.SCC|CEVAD" with 3 gives
        ' "SAD.SCO.SCC", and with 5 gives "". The array sized here is replaced by Split's result.
        Try
            'Format - ACR=GWTN&MID=86|SCR=PTOTP|MPT=SAD.SCO.SCC|RGHT=CEVAD
            Dim Arr(4) As String
            Arr = Split(Value, "|")
            If Arr.Length >= ForMenuOrScreenOrPathOrRights Then
                Return (Arr(ForMenuOrScreenOrPathOrRights - 1))
            Else
                Return ""
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Function to Get Unauthorized Key ID"
    '------------------------------------------------------------------------------------------------------------
    'Description     : Get.Unauthorised button click event
    'Parameters      : String
    '---------------------------------------------------------------------------------------------------------------
    Private Function FnGetUnAuthorizedId(ByVal ScrId As String, ByVal KeyFields As String)
        ' Passes the session's UNQID, with the screen id and key fields, to
        ' objUIFunctions.FnGetUnAuthorizedId and returns that result unchanged. The array sized
        ' here is replaced by the returned value.
        Try
            Dim Arr(2) As String
            Dim key As String
            key = Session.Item("UNQID")
            Arr = objUIFunctions.FnGetUnAuthorizedId(key, ScrId, KeyFields)
            Return Arr
        Catch
            Throw
        End Try
    End Function
#End Region
End Class
End Namespace
