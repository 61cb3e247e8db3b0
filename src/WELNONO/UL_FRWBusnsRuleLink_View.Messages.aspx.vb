Imports System.Xml

Namespace WELNONO

Partial Public Class UL_FRWBusnsRuleLink_View
    Inherits System.Web.UI.Page

#Region "Class Level Variables Declaration"
#End Region

#Region "Menu Functions"

    '******** Functions Written for the Menu ToolBar Starts Here  *****************
    Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        ' The branch is chosen by ToolTxt. In view mode the state is stored and the Add page is
        ' opened with the screen's query string; otherwise the action runs in place on this page.
        Try
            ' The hidden value has four pipe-delimited parts, menu id, screen id, menu path and
            ' rights: "M1|S2|P|R" gives "M1", "S2", "P" and "R".
            Dim StrPageMnuId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim StrPageSceenId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            Dim StrPageMenuPath As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            Dim StrPageRights As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            If ToolTxt.Value.Trim = "G" Then  'Get Draft
                ' A replay after a message box (blnFrmShowMsg True) writes no second audit row.
                If blnFrmShowMsg = False Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Date.Now.Date, Global_asax.DateFormat) _
                                                    , "GetDraft")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then
                    ' The CALLED key records the action for the Add page, and storage is written
                    ' before the redirect so that page loads this screen's values.
                    Session.Add(StrPageSceenId & "CALLED", "G")
                    FnChangeColValues("evOprtnTag", "G")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage = True Then
                        ' Redirect with False does not end the request, so the rest of this
                        ' request still runs; CHILD=YES is added only for a child page.
                        Response.Redirect(StrAddPageName & "?ACR=" & StrPageRights & "&MID=" & StrPageMnuId & "&SCR=" & StrPageSceenId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrPageMenuPath) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrPageRights & "&MID=" & StrPageMnuId & "&SCR=" & StrPageSceenId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrPageMenuPath) & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    ' Outside view mode the operation tag changes here and the action runs without
                    ' leaving the page.
                    FnChangeColValues("evOprtnTag", "G")
                    ProcGetDraftAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            ElseIf ToolTxt.Value.Trim = "H" Then 'History
                If blnFrmShowMsg = False Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Date.Now.Date, Global_asax.DateFormat) _
                                                   , "History")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(StrPageSceenId & "CALLED", "H")
                    FnChangeColValues("evOprtnTag", "H")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage = True Then
                        Response.Redirect(StrAddPageName & "?ACR=" & StrPageRights & "&MID=" & StrPageMnuId & "&SCR=" & StrPageSceenId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrPageMenuPath) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrPageRights & "&MID=" & StrPageMnuId & "&SCR=" & StrPageSceenId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrPageMenuPath) & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "H")
                    ProcGetHistoryAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            ElseIf ToolTxt.Value.Trim = "U" Then 'GetUnauthorised
                If blnFrmShowMsg = False Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Date.Now.Date, Global_asax.DateFormat) _
                                                    , "GetUnauthorised")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(StrPageSceenId & "CALLED", "U")
                    FnChangeColValues("evOprtnTag", "U")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage = True Then
                        Response.Redirect(StrAddPageName & "?ACR=" & StrPageRights & "&MID=" & StrPageMnuId & "&SCR=" & StrPageSceenId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrPageMenuPath) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrPageRights & "&MID=" & StrPageMnuId & "&SCR=" & StrPageSceenId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrPageMenuPath) & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "U")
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

#Region "Get It Functions"

    Private Function FnGetIt()
        Try
            ' The Get It text box is read straight from the posted form and upper-cased before the
            ' lookup.
            Dim StrGetItVal As String = Request.Form("txtGetIt").ToUpper
            Dim StrCurrentQueryStr As String

            Dim objGetItDtl As New Collection()

            objGetItDtl = objUIFunctions.FnGetItCommon(StrGetItVal, FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Session("evUsrId"), Session("evJobRole"))
            ' Nothing means no screen matched the value, so only the focus returns to the box.
            If IsNothing(objGetItDtl) Then
                SetFocus("txtGetIt")
            Else
                ' Set before leaving, so the target page's first load runs FnGetItAction.
                Session("BtnTriggered") = "btnGetIt"
                If objGetItDtl("HasValues") = -1 Then
                    ' The hidden value is pointed at the target screen's four parts while the
                    ' session keys are built, then restored from StrCurrentQueryStr afterwards.
                    StrCurrentQueryStr = HdnPageQryStrVal.Value
                    HdnPageQryStrVal.Value = objGetItDtl("MnuId") + "|"
                    HdnPageQryStrVal.Value += objGetItDtl("ScreenId") + "|"
                    HdnPageQryStrVal.Value += objGetItDtl("MenuPath") + "|"
                    HdnPageQryStrVal.Value += objGetItDtl("AccessRights")
                    ' The CALLED value joins ScrAcronym, ScrType, Mode and KeyFields with
                    ' StrSeperator, keyed by the target screen id.
                    Session(objGetItDtl("ScreenId") & "CALLED") = objGetItDtl("ScrAcronym") + StrSeperator
                    Session(objGetItDtl("ScreenId") & "CALLED") += objGetItDtl("ScrType") + StrSeperator
                    Session(objGetItDtl("ScreenId") & "CALLED") += objGetItDtl("Mode") + StrSeperator
                    Session(objGetItDtl("ScreenId") & "CALLED") += objGetItDtl("KeyFields")
                    ' The mode is also kept as the target's toolbar action, which Page_Load
                    ' replays and Page_PreRender removes.
                    Session(objGetItDtl("ScreenId") & "PrntTlBarAXN") = objGetItDtl("Mode")
                    ' With more than one split part, "EV" and "N" screen types open in a new
                    ' window through the PageType script; other types and single-part results
                    ' replace the current page.
                    If objGetItDtl("SplitLength") > 1 Then
                        If UCase(objGetItDtl("ScrType")) = "EV" Then
                            Session("evScrType") = "EV"
                            RegisterStartupScript("OpenNewWindow", objGetItDtl("PageType"))
                        Else
                            If UCase(objGetItDtl("ScrType")) = "N" Then
                                RegisterStartupScript("OpenNewWindow", objGetItDtl("PageType"))
                            Else
                                Response.Redirect(objGetItDtl("PageType"), False)
                            End If
                        End If
                    Else
                        Response.Redirect(objGetItDtl("PageType"), False)
                    End If

                    HdnPageQryStrVal.Value = StrCurrentQueryStr
                End If
            End If
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "Column Collection Functions"

    ''' <summary>
    ''' ColnEntVar is an array of Collections keyed "NAME" and "INNERTEXT". A Collection item cannot
    ''' be assigned, so the value is removed and added again; every entry with the name is changed,
    ''' and none when no name matches. With Append, "A" plus "B" gives "AB".
    ''' </summary>
    Public Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)

        Dim intMnuRows As Integer
        Dim ExColValue As Object
        Try
            For intMnuRows = 0 To UBound(ColnEntVar, 1)
                If ColnEntVar(intMnuRows).Item("NAME") = ItemName Then
                    ExColValue = ColnEntVar(intMnuRows).Item("INNERTEXT")
                    ColnEntVar(intMnuRows).Remove("INNERTEXT")
                    If Append Then
                        ColnEntVar(intMnuRows).Add(ExColValue + ItemValue, "INNERTEXT")
                    Else
                        ColnEntVar(intMnuRows).Add(ItemValue, "INNERTEXT")
                    End If
                End If
            Next
        Catch
            Throw
        End Try

    End Function
    ''' <summary>
    ''' Returns the INNERTEXT of the first entry with that name, or "" when there is no match or the
    ''' collection is Nothing.
    ''' </summary>
    Public Function FnRtnColValue(ByVal ItemName As String) As String
        Dim ColRows As Integer
        Try
            FnRtnColValue = ""
            If Not IsNothing(ColnEntVar) Then
                For ColRows = 0 To UBound(ColnEntVar, 1)
                    If ColnEntVar(ColRows).Item("NAME") = ItemName Then
                        FnRtnColValue = ColnEntVar(ColRows).Item("INNERTEXT")
                        Exit For
                    End If
                Next
            End If
        Catch
            Throw
        End Try
    End Function
#End Region


#Region "Message Handling"

#Region "Next Higher Job Authorization Functions"

    ''' <summary>
    ''' Counts child elements named MsgType under the root ERRMSG; the function stays False when
    ''' there are none. Callers upper-case both the XML and the type, so names compare in upper
    ''' case: "&lt;ERRMSG&gt;&lt;PROCESS/&gt;&lt;/ERRMSG&gt;" with "PROCESS" gives True.
    ''' </summary>
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Try
            Dim XDoc = New XmlDocument
            XDoc.LoadXml(StrXML)
            Dim ErrMsgNode As XmlNode = XDoc.SelectSingleNode("ERRMSG")
            Dim CountNode As Integer = ErrMsgNode.SelectNodes(MsgType).Count
            If CountNode > 0 Then
                FnIsMsgTypeExist = True
            End If
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "Message Box Setting Settings Handling"

    ''' <summary>
    ''' The button type, default focus and default event come from ERRMSG/MSGBOXSET and are returned
    ''' through the ByRef arguments.
    ''' </summary>
    Private Function FnMsgBoxSettings(ByVal XDoc As XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)
        Try
            Dim MsgBoxNode As XmlElement = XDoc.SelectSingleNode("ERRMSG")("MSGBOXSET")
            StrBtnType = MsgBoxNode("BTNTYPE").InnerText
            StrDefFocus = MsgBoxNode("DEFFOCUS").InnerText
            StrDefEvent = MsgBoxNode("DEFEVENT").InnerText
            MsgBoxNode = Nothing
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Settings in the message's own MSGBOXSET take precedence; without them the action code
    ''' chooses the buttons. The result is registered as a FnDispMsg client script, and the message
    ''' is kept for the answer postback.
    ''' </summary>
    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)
        Dim StrDefEvent As String
        Dim StrDefFocus As String
        Dim StrMsgCaption As String
        Dim StrBtnType As String
        Try
            Dim ErrMsgNode As XmlNode
            Dim StrScript As String
            Dim StrScrTyp As String
            Dim XDoc As New XmlDocument
            XDoc.LoadXml(StrRtnErrMsg)
            ErrMsgNode = XDoc.SelectSingleNode("ERRMSG")
            If ErrMsgNode.SelectNodes("MSGBOXSET").Count > 0 Then
                FnMsgBoxSettings(XDoc, StrBtnType, StrDefFocus, StrDefEvent)
            Else
                Select Case Action
                    ' Navigation and view actions get one ok button.
                    Case "F", "V", "D", "N", "M", "R", "H", "G", "U", "PB", "Z", "AP", "P"
                        StrBtnType = "ok"
                        StrDefFocus = "ok"
                        StrDefEvent = "ok"
                    Case "C", "A", "E"
                        ' For C, A and E a business-rule exception gets text from resource P038
                        ' appended to MSGVALUE and a yes/no box; "Y" is then handled as an
                        ' override in btnHdnErrMsg_ServerClick.
                        If FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("BRExceptions")) Then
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
                        ' "CN" asks yes/no with caption P039 only on a page with child pages.
                        If blnHasChildPage Then
                            StrMsgCaption = objTdll.FNReadResource("P039", strlang, "MSG")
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
            ' An "E" message with an empty MSGVALUE shows no box; the screen is only refilled from
            ' the dataset.
            If Action = "E" And FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "" Then
                FnRetriveFromDs()
                Exit Function
            End If
            ' The message XML is encoded for a single-quoted JavaScript string; StrMsgCaption
            ' stays empty outside the "CN" branch and so adds nothing.
            StrScript = "<SCRIPT language='javascript'>FnDispMsg('" & System.Web.HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) & "','','','" & StrBtnType & "', 'Alert',true,'" & StrDefFocus & "','" & StrDefEvent & "','" & StrMsgCaption & "');"
            If AfterTbAction And FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("Process")) Then
                ' The screen type comes from ViewState when set, else "Y" for a page with child
                ' pages and "N" for one without.
                If ViewState("ScrType") <> Nothing Then
                    StrScrTyp = ViewState("ScrType")
                Else
                    If blnHasChildPage Then
                        StrScrTyp = "Y"
                    Else
                        StrScrTyp = "N"
                    End If
                End If
                HdnScrType.Value = Trim(StrScrTyp)
                StrScript = StrScript & "FnAfterTBaction('" & Trim(StrScrTyp) & "');"
            ElseIf FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("Validations")) Then
                ' A validation message puts the toolbar back to the action before the failed one
                ' and rebuilds it for the screen type.
                ToolTxt.Value = ViewState("PreTBAction")
                If ViewState("ScrType") <> Nothing Then
                    StrScrTyp = ViewState("ScrType")
                Else
                    If blnHasChildPage Then
                        StrScrTyp = "Y"
                    Else
                        StrScrTyp = "N"
                    End If
                End If
                HdnScrType.Value = Trim(StrScrTyp)
                StrScript = StrScript & "objTB.Build('" & Trim(StrScrTyp) & "');objTB.fnChangeTBBtn('" & Trim(StrScrTyp) & "');"
            End If
            StrScript += "</SCRIPT>"
            RegisterStartupScript("ErrorMsg", StrScript)
            ' Kept so that btnHdnErrMsg_ServerClick can test the message type when the user
            ' answers.
            ViewState("StrRtnErrMsg") = StrRtnErrMsg
        Catch
            Throw
        End Try
    End Function

#End Region

#End Region

#Region "XML String Manipulation for Error Message"

    ''' <summary>
    ''' The new content is the current MSGVALUE text followed by value, written as InnerXml of the
    ''' first TagName element. With the call above, which passes "MSGVALUE", "X" plus "Y" gives
    ''' "XY".
    ''' </summary>
    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        Try
            Dim xdoc As New Xml.XmlDocument
            Dim Newvalue As String
            xdoc.LoadXml(XMLStr)
            Dim xNode As Xml.XmlElement = xdoc.GetElementsByTagName(TagName).Item(0)
            Newvalue = FnGetTagValue(XMLStr, "MSGVALUE")
            xNode.InnerXml = Newvalue & value
            Return xdoc.InnerXml
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Returns the inner XML of the first element with the name, or "" when the document has none.
    ''' </summary>
    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
        Try
            Dim xdoc As New Xml.XmlDocument
            xdoc.LoadXml(Str)
            Dim xnList As Xml.XmlNodeList = xdoc.GetElementsByTagName(TagName)
            If xnList.Count > 0 Then
                Return xnList.Item(0).InnerXml
            End If
            Return ""
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "Page Hidden Variable handling"

    ''' <summary>
    ''' The index is 1-based: "M1|S2|P|R" with 2 gives "S2". An index past the number of parts gives
    ''' "", and an empty value splits into one empty part, so index 1 also gives "".
    ''' </summary>
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        Try
            Dim arrHdnValues(4) As String
            arrHdnValues = Split(Value, "|")
            If arrHdnValues.Length >= ForMenuOrScreenOrPathOrRights Then
                FnRetPageHdnVal = arrHdnValues(ForMenuOrScreenOrPathOrRights - 1)
            Else
                Return ""
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Unauthorized ID Retrieving function"

    ''' <summary>
    ''' The session's unique id is passed with the screen id and key fields, and the array from
    ''' FnGetUnAuthorizedId of objUIFunctions is returned as it is.
    ''' </summary>
    Private Function FnGetUnAuthorizedId(ByVal ScrId As String, ByVal KeyFields As String)
        Try
            Dim Arr(2) As String
            Dim UnqId As String = Session("UNQID")

            'Call the business logic function of UIFunctions class for Getting Unauthirized ID for getting UNQDSFID
            Arr = objUIFunctions.FnGetUnAuthorizedId(UnqId, ScrId, KeyFields)
            Return Arr
        Catch
            Throw
        End Try
    End Function
#End Region

End Class
End Namespace
