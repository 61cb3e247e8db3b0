Imports System.Xml
Imports TTUtility
Imports TTTransObj

Namespace WELNONO
Partial Public Class UL_BranchEntity_Add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Acts on the trimmed ToolTxt value, not on Action. "G" (draft), "H" (history) and "U"
    ''' (unauthorised) follow the same steps, and any other value does nothing. The four parts of
    ''' HdnPageQryStrVal are read first because the redirect rebuilds the query string from them.
    ''' When the entity variables show view mode ("V"), the action is recorded and the page reloads
    ''' itself through StrAddPageName. Otherwise the matching fetch runs on this request.
    ''' </summary>
    Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try
            Dim strMenuId As String, strAccRites As String, strMenuPath As String
            strMenuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim strScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            strMenuPath = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            strAccRites = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            Select Case ToolTxt.Value.Trim
                Case "G"
                    ' A true blnFrmShowMsg skips the audit row. The audit row records the menu id,
                    ' today's date in Global_asax.DateFormat and the action name.
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                    End If
                    ' In view mode nothing is fetched here. The action goes into Session(screen id
                    ' & "CALLED"), and evOprtnTag is changed before storing so the stored entity
                    ' variables already carry "G". Both the entity variables and dsFlds are
                    ' written under the screen-id keys that GetEntColFrmStorage and
                    ' GetDsfldsFrmSession read.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrId & "CALLED", "G")
                        FnChangeColValues("evOprtnTag", "G")
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            ' Passing False to Response.Redirect does not end the response, so the
                            ' rest of the page lifecycle still runs. CHILD=YES lets
                            ' FnVerifyChildPage keep child-page status after the reload. MPT is
                            ' URL-encoded so reserved characters in the menu path survive the
                            ' query string.
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccRites & "&MID=" & strMenuId & "&SCR=" & strScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMenuPath) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccRites & "&MID=" & strMenuId & "&SCR=" & strScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMenuPath) & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' Outside view mode the fetch runs in place, and only afterwards are the
                        ' entity variables and dataset saved, so session holds the fetched state.
                        FnChangeColValues("evOprtnTag", "G")
                        ProcGetDraftAction()
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                    End If
                Case "H"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrId & "CALLED", "H")
                        FnChangeColValues("evOprtnTag", "H")
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccRites & "&MID=" & strMenuId & "&SCR=" & strScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMenuPath) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccRites & "&MID=" & strMenuId & "&SCR=" & strScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMenuPath) & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", "H")
                        ProcGetHistoryAction()
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                    End If
                Case "U"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrId & "CALLED", "U")
                        FnChangeColValues("evOprtnTag", "U")
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccRites & "&MID=" & strMenuId & "&SCR=" & strScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMenuPath) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccRites & "&MID=" & strMenuId & "&SCR=" & strScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMenuPath) & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", "U")
                        ProcGetUnauthorised()
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                    End If
            End Select
        Catch
            ' Throw with no argument rethrows the caught exception with its original stack trace,
            ' as in every Catch block here.
            Throw
        End Try
    End Function

    ''' <summary>
    ''' FnGetItCommon receives the upper-cased input, this screen's id, and the user's id and job
    ''' role. It returns a Collection describing the target screen, or Nothing, in which case the
    ''' box is refocused and nothing else changes. The hidden field is borrowed to describe the
    ''' target and then given back its own value.
    ''' </summary>
    Private Function FnGetIt()
        Try
            Dim StrUsrInput As String = Request.Form("txtGetIt").ToUpper
            Dim ht As New Collection
            ht = objUIFunctions.FnGetItCommon(StrUsrInput, FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Session("evUsrId"), Session("evJobRole"))
            If IsNothing(ht) = True Then
                SetFocus("txtGetIt")
                Exit Function
            End If
            Session("BtnTriggered") = "btnGetIt"
            ' -1 is True as an integer in VB, so both a stored -1 and a Boolean True pass this
            ' test.
            If ht("HasValues") = -1 Then
                Dim StrOldPageId As String = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = ht("MnuId") + "|"
                HdnPageQryStrVal.Value += ht("ScreenId") + "|"
                HdnPageQryStrVal.Value += ht("MenuPath") + "|"
                HdnPageQryStrVal.Value += ht("AccessRights")
                ' The CALLED entry for the target screen joins ScrAcronym, ScrType, Mode and
                ' KeyFields with StrSeperator. This is the layout ProcRetKeyFldValFrmSes parses:
                ' part 3 is the mode and parts 4 onwards are key fields. PrntTlBarAXN is set too,
                ' since FnGetItAction acts only when both entries exist.
                Session.Item(ht("ScreenId") & "CALLED") = ht("ScrAcronym") + StrSeperator
                Session.Item(ht("ScreenId") & "CALLED") += ht("ScrType") + StrSeperator
                Session.Item(ht("ScreenId") & "CALLED") += ht("Mode") + StrSeperator
                Session.Item(ht("ScreenId") & "CALLED") += ht("KeyFields")
                Session.Item(ht("ScreenId") & "PrntTlBarAXN") = ht("Mode")
                ' With SplitLength above 1, screen types "EV" and "N" register ht("PageType") as a
                ' startup script under "OpenNewWindow", and "EV" also sets Session("evScrType").
                ' Every other case redirects to PageType as a URL.
                If ht("SplitLength") > 1 Then
                    Select Case UCase(ht("ScrType"))
                        Case "EV"
                            Session("evScrType") = "EV"
                            RegisterStartupScript("OpenNewWindow", ht("PageType"))
                        Case "N"
                            RegisterStartupScript("OpenNewWindow", ht("PageType"))
                        Case Else
                            Response.Redirect(ht("PageType"), False)
                    End Select
                Else
                    Response.Redirect(ht("PageType"), False)
                End If
                ' Restores this page's own MID|SCR|MPT|ACR so later code on this request works on
                ' the current screen.
                HdnPageQryStrVal.Value = StrOldPageId
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Sets INNERTEXT on every entity variable whose NAME equals ItemName. The loop does not stop
    ''' at the first match, and an unknown name changes nothing. With Append true the text is
    ''' concatenated: "Z" appended with "G" becomes "ZG".
    ''' </summary>
    Public Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)
        Dim intCnt As Integer
        Dim tmpItem
        Try
            For intCnt = 0 To UBound(ColnEntVar)
                If ColnEntVar(intCnt)("NAME") = ItemName Then
                    tmpItem = ColnEntVar(intCnt)("INNERTEXT")
                    ' A VB Collection item cannot be assigned in place, so the value is removed
                    ' and added again under the same "INNERTEXT" key.
                    ColnEntVar(intCnt).Remove("INNERTEXT")
                    If Append Then
                        ColnEntVar(intCnt).Add(tmpItem + ItemValue, "INNERTEXT")
                    Else
                        ColnEntVar(intCnt).Add(ItemValue, "INNERTEXT")
                    End If

                End If
            Next
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns the INNERTEXT of the first entity variable named ItemName. It returns "" when
    ''' ColnEntVar is Nothing or no name matches.
    ''' </summary>
    Public Function FnRtnColValue(ByVal ItemName As String) As String
        Dim intCnt As Integer
        Try
            FnRtnColValue = ""
            If IsNothing(ColnEntVar) = False Then
                For intCnt = 0 To UBound(ColnEntVar)
                    If ColnEntVar(intCnt)("NAME") = ItemName Then
                        FnRtnColValue = ColnEntVar(intCnt)("INNERTEXT")
                        Exit For
                    End If
                Next
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Counts the direct children of root ERRMSG named MsgType and returns True for one or more,
    ''' otherwise False. XML names are case-sensitive, so callers upper-case both the document and
    ''' the name. A document without an ERRMSG root makes SelectSingleNode return Nothing, and the
    ''' count then raises an exception.
    ''' </summary>
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Dim XDoc As XmlDocument
        Dim XParentNode As XmlNode
        Dim LenCnt As Integer
        Try
            XDoc = New XmlDocument
            XDoc.LoadXml(StrXML)
            XParentNode = XDoc.SelectSingleNode("ERRMSG")
            LenCnt = XParentNode.SelectNodes(MsgType).Count
            If LenCnt > 0 Then FnIsMsgTypeExist = True
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Copies the BTNTYPE, DEFFOCUS and DEFEVENT texts of ERRMSG/MSGBOXSET into the three ByRef
    ''' arguments. The caller checks that MSGBOXSET exists first.
    ''' </summary>
    Private Function FnMsgBoxSettings(ByVal XDoc As XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)
        Try
            Dim XTempElem As XmlElement
            XTempElem = XDoc.SelectSingleNode("ERRMSG").Item("MSGBOXSET")
            StrBtnType = XTempElem.Item("BTNTYPE").InnerText
            StrDefFocus = XTempElem.Item("DEFFOCUS").InnerText
            StrDefEvent = XTempElem.Item("DEFEVENT").InnerText
            XTempElem = Nothing
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Shows the reply held in StrRtnErrMsg as a client dialog through FnDispMsg. Button type,
    ''' default focus and default event come from MSGBOXSET when the reply has one, otherwise from
    ''' Action. After the dialog call, a Process message following a toolbar action adds
    ''' FnAfterTBaction. A Validations message instead restores the previous action and rebuilds the
    ''' toolbar.
    ''' </summary>
    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)
        Dim XDoc As XmlDocument
        Dim XParentNode As XmlNode
        Dim StrScript As String
        Dim StrBtnType As String
        Dim StrDefFocus As String
        Dim StrDefEvent As String
        Dim StrDefStrType As String
        Dim StrGetItMsg As String
        Try
            XDoc = New XmlDocument
            XDoc.LoadXml(StrRtnErrMsg)
            XParentNode = XDoc.SelectSingleNode("ERRMSG")
            If XParentNode.SelectNodes("MSGBOXSET").Count > 0 Then
                FnMsgBoxSettings(XDoc, StrBtnType, StrDefFocus, StrDefEvent)
            Else
                Select Case Action
                    ' For "F", "V" and "D" the three settings stay Nothing and concatenate into
                    ' the script as empty strings.
                    Case "F", "V", "D"
                        'Do nothing
                    Case "N", "M", "R", "H", "G", "U", "PB", "Z", "AP", "P"
                        StrBtnType = "ok"
                        StrDefFocus = "ok"
                        StrDefEvent = "ok"
                    Case "C", "A", "E"
                        ' A business-rule exception on "C", "A" or "E" gets the P038 resource text
                        ' appended to MSGVALUE. It then shows a yes/no dialog focused on yes whose
                        ' default event is no.
                        If FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("BRExceptions")) = True Then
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
                        ' Only with a child page does "CN" pass the P039 resource text as the last
                        ' FnDispMsg argument; otherwise that argument is empty.
                        If blnHasChildPage Then
                            StrGetItMsg = objTdll.FNReadResource("P039", strlang, "MSG")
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
            ' An "E" reply without message text shows no dialog. FnRetriveFromDs runs instead, and
            ' neither the script nor ViewState("StrRtnErrMsg") is written.
            If Action = "E" And FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "" Then
                FnRetriveFromDs()
                Exit Function
            End If
            ' Only the message goes through JavaScriptStringEncode, so quotes and line breaks in
            ' it cannot end the string literal. The other arguments are inserted as they are.
            StrScript = "<SCRIPT language='javascript'>FnDispMsg('" & System.Web.HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) & "','','','" & StrBtnType & "', 'Alert',true,'" & StrDefFocus & "','" & StrDefEvent & "','" & StrGetItMsg & "');"
            ' Screen type falls back in order: ViewState("ScrType"), then "Y" for a page with a
            ' child page, otherwise "N". The result is copied into HdnScrType.
            If AfterTbAction = True And FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("Process")) = True Then
                If Me.ViewState("ScrType") <> Nothing Then
                    StrDefStrType = Me.ViewState("ScrType")
                Else
                    If blnHasChildPage Then
                        StrDefStrType = "Y"
                    Else
                        StrDefStrType = "N"
                    End If
                End If
                HdnScrType.Value = Trim(StrDefStrType)
                StrScript &= "FnAfterTBaction('" & Trim(StrDefStrType) & "');"
            Else
                If FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("Validations")) = True Then
                    ' A failed validation puts ToolTxt back to ViewState("PreTBAction"). The
                    ' toolbar is then rebuilt and its buttons switched for the chosen screen type.
                    ToolTxt.Value = Me.ViewState("PreTBAction")
                    If Me.ViewState("ScrType") <> Nothing Then
                        StrDefStrType = Me.ViewState("ScrType")
                    Else
                        If blnHasChildPage Then
                            StrDefStrType = "Y"
                        Else
                            StrDefStrType = "N"
                        End If
                    End If
                    HdnScrType.Value = Trim(StrDefStrType)
                    StrScript &= "objTB.Build('" & Trim(StrDefStrType) & "');objTB.fnChangeTBBtn('" & Trim(StrDefStrType) & "');"
                End If
            End If
            StrScript &= "</SCRIPT>"
            RegisterStartupScript("ErrorMsg", StrScript)
            ViewState("StrRtnErrMsg") = StrRtnErrMsg
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Sets the first element named TagName anywhere in the document to the current MSGVALUE
    ''' content followed by value, and returns the whole document. InnerXml parses the result as
    ''' markup. Example: MSGVALUE "Limit exceeded. " with value "Continue?" becomes "Limit exceeded.
    ''' Continue?".
    ''' </summary>
    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        Try
            Dim XDoc As New XmlDocument
            XDoc.LoadXml(XMLStr)
            Dim XTemp As XmlElement
            XTemp = XDoc.GetElementsByTagName(TagName).Item(0)
            XTemp.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") & value
            Return XDoc.InnerXml
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns the inner XML of the first element named TagName anywhere in Str, or "" when there
    ''' is none. LoadXml throws if Str is not well-formed.
    ''' </summary>
    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
        Try
            Dim XDoc As New XmlDocument
            XDoc.LoadXml(Str)
            Dim NList As XmlNodeList
            NList = XDoc.GetElementsByTagName(TagName)
            If NList.Count > 0 Then
                Return NList.Item(0).InnerXml
            Else
                Return ""
            End If

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Picks a 1-based part of a "|"-separated value. For "M01|S05|Home|RW", part 2 gives "S05",
    ''' and part 5 gives "" because only four parts exist.
    ''' </summary>
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        Try
            Dim tmpStr(4) As String
            tmpStr = Split(Value, "|")
            If tmpStr.Length >= ForMenuOrScreenOrPathOrRights Then
                Return tmpStr(ForMenuOrScreenOrPathOrRights - 1)
            Else
                Return ""
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Passes the session's UNQID, the screen id and the key fields to
    ''' objUIFunctions.FnGetUnAuthorizedId, and returns its array unchanged.
    ''' </summary>
    Private Function FnGetUnAuthorizedId(ByVal ScrId As String, ByVal KeyFields As String)
        Try
            Dim StrRtnvalFromFun(2) As String
            Dim UniqueId As String
            UniqueId = Session("UNQID")
            StrRtnvalFromFun = objUIFunctions.FnGetUnAuthorizedId(UniqueId, ScrId, KeyFields)
            Return StrRtnvalFromFun
        Catch
            Throw
        End Try
    End Function
End Class
End Namespace
