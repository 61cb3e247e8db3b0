#Region "Imports"
Imports WELNONOFRW.FRW
Imports System.Xml
Imports System.IO
#End Region

Namespace WELNONO
Partial Public Class UL_SAMSequenceCreator_Add
    Inherits System.Web.UI.Page

#Region "Variables"

#End Region

#Region "Controls"

#End Region

#Region "Code Added For TB Action"

    ''' <summary>
    ''' Function to process the toolbar actions (Get Draft , History,Get Unauthorised)
    ''' </summary>
    ''' <param name="Action"></param>
    ''' <param name="blnFrmShowMsg"></param>
    ''' <remarks> </remarks>
    Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        ' Picks one of three toolbar actions from the single-letter code in ToolTxt: G (draft), H
        ' (history) or U (unauthorised). Each branch follows the same pattern: write an audit row,
        ' then either redirect or run the action on this page.
        Try
            Dim strMenuId As String
            Dim strScreenId As String
            Dim strMenuPathh As String
            Dim strRights As String
            ' HdnPageQryStrVal holds "menu|screen|path|rights". Positions 1 to 4 give the menu id,
            ' screen id, menu path and access rights used to rebuild the query string below.
            strMenuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            strScreenId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            strMenuPathh = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            strRights = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            If ToolTxt.Value.Trim = "G" Then
                If Not blnFrmShowMsg Then
                    ' The audit row is skipped when blnFrmShowMsg is True, so reaching this method
                    ' from the message flow does not log the same action twice.
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                End If
                ' When the entity's operation tag is "V", the action is not run in place. The new
                ' mode is saved and the add page is reloaded through a redirect.
                If FnRtnColValue("evOprtnTag") = "V" Then
                    ' The session key is the screen id plus "CALLED", for example "S12CALLED" =
                    ' "G". It records which toolbar action caused the redirect.
                    Session.Add(strScreenId & "CALLED", "G")
                    FnChangeColValues("evOprtnTag", "G")
                    ' Storage and session must be written before redirecting, or the reloaded page
                    ' would not see the changed operation tag.
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then 'If called from Child page
                        ' The child-page variant adds CHILD=YES. The menu path is URL-encoded
                        ' because it may contain characters that are not valid in a query string.
                        ' Passing False does not end the response, so the rest of this method
                        ' still runs.
                        Response.Redirect(StrAddPageName & "?ACR=" & strRights & "&MID=" & strMenuId & "&SCR=" & strScreenId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMenuPathh) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)

                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & strRights & "&MID=" & strMenuId & "&SCR=" & strScreenId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMenuPathh) & "&SCRTYP=" & StrScrType, False)

                    End If
                Else
                    ' The tag is set before ProcGetDraftAction runs, so the draft logic sees the
                    ' "G" mode. The results are then persisted to storage and session.
                    FnChangeColValues("evOprtnTag", "G")
                    ProcGetDraftAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            ElseIf ToolTxt.Value.Trim = "H" Then
                If Not blnFrmShowMsg Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                End If
                ' Same redirect-or-run choice as the draft branch, using "H" for history.
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(strScreenId & "CALLED", "H")
                    FnChangeColValues("evOprtnTag", "H")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then 'If called from Child page
                        Response.Redirect(StrAddPageName & "?ACR=" & strRights & "&MID=" & strMenuId & "&SCR=" & strScreenId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMenuPathh) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & strRights & "&MID=" & strMenuId & "&SCR=" & strScreenId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMenuPathh) & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "H")
                    ' Runs the history action in place. Storage and session are then refreshed
                    ' from its results.
                    ProcGetHistoryAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            ElseIf ToolTxt.Value.Trim = "U" Then

                If Not blnFrmShowMsg Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                End If
                ' Same redirect-or-run choice as the other branches, using "U" for unauthorised
                ' records.
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(strScreenId & "CALLED", "U")
                    FnChangeColValues("evOprtnTag", "U")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then 'If called from Child page
                        Response.Redirect(StrAddPageName & "?ACR=" & strRights & "&MID=" & strMenuId & "&SCR=" & strScreenId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMenuPathh) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & strRights & "&MID=" & strMenuId & "&SCR=" & strScreenId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMenuPathh) & "&SCRTYP=" & StrScrType, False)
                    End If


                Else
                    FnChangeColValues("evOprtnTag", "U")
                    ' Runs the unauthorised fetch in place, then persists the entity columns and
                    ' dataset fields.
                    ProcGetUnauthorised()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If

            End If

        Catch
            ' Every method in this class rethrows the caught exception unchanged, so errors reach
            ' the page-level handling.
            Throw
        End Try

    End Function

#End Region

    'This subroutine gets the Scrid from the Hidden control and calls the FnGetItCommon for general GetIt functionality
    Private Function FnGetIt()

        Try
            Dim StrGetIt As String
            ' The Get It text box is read straight from the posted form and upper-cased before the
            ' lookup.
            StrGetIt = Request.Form("txtGetIt").ToUpper
            Dim GetItCol As New Collection
            ' The shared lookup resolves the typed code against the current screen id (position 2
            ' of the hidden value) and the user's id and job role.
            GetItCol = objUIFunctions.FnGetItCommon(StrGetIt, FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Session("evUsrId"), Session("evJobRole"))
            ' A Nothing result means the code could not be resolved. Focus returns to the text box
            ' and nothing else happens.
            If IsNothing(GetItCol) Then
                SetFocus("txtGetIt")
                Exit Function
            End If
            Session("BtnTriggered") = "btnGetIt"
            ' HasValues is compared with -1, the numeric value of True in Visual Basic.
            If GetItCol("HasValues") = -1 Then

                'Code to Assign Values to the Hidden Values Collection 
                Dim strTempPageQryStrVal As String
                ' The current hidden value is kept here so it can be restored at the end. The
                ' target screen's menu, screen, path and rights are written over it only while the
                ' navigation is prepared.
                strTempPageQryStrVal = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = GetItCol("MnuId") + "|"
                HdnPageQryStrVal.Value += GetItCol("ScreenId") + "|"
                HdnPageQryStrVal.Value += GetItCol("MenuPath") + "|"
                HdnPageQryStrVal.Value += GetItCol("AccessRights")

                'Storing the ScrType in the session according to the childorType.
                Session.Item(GetItCol("ScreenId") & "CALLED") = GetItCol("ScrAcronym") + StrSeperator
                ' Builds the target's "CALLED" entry as acronym, type, mode and key fields, joined
                ' by StrSeperator, so the opened screen can split them back out.
                Session.Item(GetItCol("ScreenId") & "CALLED") += GetItCol("ScrType") + StrSeperator
                Session.Item(GetItCol("ScreenId") & "CALLED") += GetItCol("Mode") + StrSeperator
                Session.Item(GetItCol("ScreenId") & "CALLED") += GetItCol("KeyFields")
                ' Stores the requested mode under "PrntTlBarAXN" for the target screen.
                Session.Item(GetItCol("ScreenId") & "PrntTlBarAXN") = GetItCol("Mode")
                ' When SplitLength is above 1, screen types "EV" and "N" open PageType in a new
                ' window through a startup script. Any other type, and any SplitLength of 1 or
                ' less, redirects the current page instead.
                If GetItCol("SplitLength") > 1 Then
                    Select Case UCase(GetItCol("ScrType"))
                        Case "EV"

                            ' Only the "EV" type also sets the session-wide evScrType before the
                            ' window is opened.
                            Session("evScrType") = "EV"
                            RegisterStartupScript("OpenNewWindow", GetItCol("PageType"))
                        Case "N"
                            RegisterStartupScript("OpenNewWindow", GetItCol("PageType"))
                        Case Else
                            Response.Redirect(GetItCol("PageType"), False)
                    End Select
                Else
                    Response.Redirect(GetItCol("PageType"), False)
                End If

                ' Restores the hidden value saved at the start. The redirect was called with
                ' False, so this line still runs.
                HdnPageQryStrVal.Value = strTempPageQryStrVal
            End If

        Catch
            Throw
        End Try


    End Function


    ''' <summary>
    ''' Replaces, or with Append extends, the INNERTEXT of every entry in ColnEntVar whose NAME
    ''' matches. For example, "ab" appended with "c" gives "abc". The loop does not stop at the
    ''' first match.
    ''' </summary>
    Public Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)

        Try
            Dim Temp
            For i As Integer = 0 To UBound(ColnEntVar)
                If ColnEntVar(i)("NAME") = ItemName Then
                    Temp = ColnEntVar(i)("INNERTEXT")
                    ' A Collection item cannot be reassigned by key, so the old INNERTEXT is
                    ' removed and a new item is added under the same key.
                    ColnEntVar(i).Remove("INNERTEXT")
                    If Append Then
                        ColnEntVar(i).Add(Temp + ItemValue, "INNERTEXT")
                    Else
                        ColnEntVar(i).Add(ItemValue, "INNERTEXT")
                    End If
                End If
            Next
        Catch
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Returns the INNERTEXT of the first ColnEntVar entry whose NAME matches. It returns an empty
    ''' string when ColnEntVar is Nothing or no entry matches.
    ''' </summary>
    Public Function FnRtnColValue(ByVal ItemName As String) As String

        Try
            FnRtnColValue = ""
            If Not IsNothing(ColnEntVar) Then
                For i As Integer = 0 To UBound(ColnEntVar)
                    If ColnEntVar(i)("NAME") = ItemName Then
                        FnRtnColValue = ColnEntVar(i)("INNERTEXT")
                        Exit For
                    End If
                Next
            End If
        Catch
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Reports whether the ERRMSG root has at least one child element named MsgType. Callers
    ''' upper-case both the XML and the type name so that the case-sensitive element names match.
    ''' </summary>
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Try
            Dim XDoc As New XmlDocument
            Dim MsgNode As XmlNode
            Dim intExists As Integer
            ' Setting the resolver to Nothing stops LoadXml from fetching external resources
            ' referenced by the text.
            XDoc.XmlResolver = Nothing
            XDoc.LoadXml(StrXML)
            MsgNode = XDoc.SelectSingleNode("ERRMSG")
            ' If the root is not ERRMSG, MsgNode is Nothing and this line throws. The function
            ' otherwise returns False when the count is zero.
            intExists = MsgNode.SelectNodes(MsgType).Count
            If intExists > 0 Then
                FnIsMsgTypeExist = True
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Reads BTNTYPE, DEFFOCUS and DEFEVENT from ERRMSG/MSGBOXSET into the three ByRef arguments. A
    ''' missing element throws.
    ''' </summary>
    Private Function FnMsgBoxSettings(ByVal XDoc As XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)
        Try
            Dim MsgBoxSet As XmlElement
            MsgBoxSet = XDoc.SelectSingleNode("ERRMSG").Item("MSGBOXSET")
            StrBtnType = MsgBoxSet.Item("BTNTYPE").InnerText
            StrDefFocus = MsgBoxSet.Item("DEFFOCUS").InnerText
            StrDefEvent = MsgBoxSet.Item("DEFEVENT").InnerText
            MsgBoxSet = Nothing
        Catch
            Throw
        End Try
    End Function

    ''This subroutine gets the Retrieve Error code depending on which appropriate message is picked up from the resource file.
    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)

        Try
            Dim XDoc As New XmlDocument()
            Dim MsgNode As XmlNode
            XDoc.XmlResolver = Nothing
            ' StrRtnErrMsg must be an XML string with an ERRMSG root. Every later lookup in this
            ' method depends on that.
            XDoc.LoadXml(StrRtnErrMsg)
            MsgNode = XDoc.SelectSingleNode("ERRMSG")
            Dim StrScript As String
            Dim StrAct As String

            Dim Yes, No, StrDefBtn As String
            Dim strConfirmMsg As String
            If MsgNode.SelectNodes("MSGBOXSET").Count > 0 Then
                ' An explicit MSGBOXSET overrides the per-action defaults. Its three values fill
                ' StrDefBtn, Yes and No in that order.
                FnMsgBoxSettings(XDoc, StrDefBtn, Yes, No)
            Else

                ' Without MSGBOXSET, the buttons depend on the action code. Most actions get a
                ' single "ok". Add, change and edit get yes/no only when business-rule exceptions
                ' are present. "CN" gets a confirmation only when a child page exists.
                Select Case Action
                    Case "N", "M", "F", "R", "H", "V", "G", "U", "PB", "D", "Z", "AP", "P"
                        StrDefBtn = "ok"
                        Yes = "ok"
                        No = "ok"
                    Case "C", "A", "E"
                        If FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("BRExceptions")) Then
                            ' Appends the P038 resource text for the current language to MSGVALUE,
                            ' so the yes/no question appears after the existing message.
                            StrRtnErrMsg = FnSetTagValue(StrRtnErrMsg, "MSGVALUE", objTdll.FNReadResource("P038", strlang, "MSG"))
                            StrDefBtn = "yesno"
                            Yes = "yes"
                            No = "no"
                        Else
                            StrDefBtn = "ok"
                            Yes = "ok"
                            No = "ok"
                        End If
                    Case "CN"
                        If blnHasChildPage Then 'If a PRE EVENT is attached to a screen, diaplaying a Confirmation Message(for adding C0)
                            ' The confirmation text is passed separately as the last argument of
                            ' FnDispMsg, not merged into StrRtnErrMsg.
                            strConfirmMsg = objTdll.FNReadResource("P039", strlang, "MSG")
                            StrDefBtn = "yesno"
                            Yes = "yes"
                            No = "yes"
                        Else
                            StrDefBtn = "ok"
                            Yes = "ok"
                            No = "ok"
                        End If

                End Select

            End If
            ' An "E" action with an empty MSGVALUE shows no message. It reloads from the dataset
            ' instead.
            If Action = "E" And FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "" Then
                FnRetriveFromDs()
            Else

                ' Both the message XML and the confirmation text are JavaScript-string-encoded, so
                ' quotes or line breaks in them cannot break the generated script literal.
                StrScript = "<SCRIPT language='javascript'>FnDispMsg('" & System.Web.HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) & "','','','" & _
                            StrDefBtn & "', 'Alert',true,'" & Yes & "','" & No & "','" & System.Web.HttpUtility.JavaScriptStringEncode(strConfirmMsg) & "');"

                ' After a toolbar action that produced a Process message, the client-side
                ' FnAfterTBaction is called with the screen type. The screen type is "Y" or "N"
                ' from blnHasChildPage when ViewState holds none.
                If AfterTbAction And FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("Process")) Then
                    Dim StrScrTyp As String
                    If Not Me.ViewState("ScrType") = Nothing Then
                        StrScrTyp = Me.ViewState("ScrType")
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
                    ' When the message contains validations, the toolbar value is rolled back to
                    ' the previous action stored in ViewState, and the toolbar is rebuilt for the
                    ' screen type.
                    ToolTxt.Value = Me.ViewState("PreTBAction")
                    Dim StrScrTyp As String
                    If Not Me.ViewState("ScrType") = Nothing Then
                        StrScrTyp = Me.ViewState("ScrType")
                    Else
                        If blnHasChildPage Then
                            StrScrTyp = "Y"
                        Else
                            StrScrTyp = "N"
                        End If
                    End If
                    HdnScrType.Value = Trim(StrScrTyp)
                    StrScript = StrScript & "objTB.Build('" & Trim(StrScrTyp) & "');" & _
                                            "objTB.fnChangeTBBtn('" & Trim(StrScrTyp) & "');"
                End If
                StrScript = StrScript & "</SCRIPT>"
                ' The script is registered under the fixed key "ErrorMsg", so only one message
                ' script is emitted per page request.
                RegisterStartupScript("ErrorMsg", StrScript)
                ' The final message, including any appended P038 text, is kept in ViewState for
                ' the next postback.
                Me.ViewState("StrRtnErrMsg") = StrRtnErrMsg
            End If
        Catch
            Throw
        End Try

    End Function

    'Use the NodeList collecion to get the elements in the XML that matches the expression.
    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        ' Sets the first element named TagName to the current MSGVALUE content followed by value,
        ' then returns the whole document as a string.
        Try
            Dim XDoc As New XmlDocument
            Dim NewElement As XmlElement
            Dim TagList As XmlNodeList
            XDoc.XmlResolver = Nothing
            XDoc.LoadXml(XMLStr)
            TagList = XDoc.GetElementsByTagName(TagName)
            NewElement = TagList.Item(0)
            ' The existing text is read from MSGVALUE whatever TagName is. Callers here only pass
            ' "MSGVALUE", so the new text is appended to the old message.
            NewElement.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") & value
            Return XDoc.InnerXml
        Catch
            Throw
        End Try
    End Function

    'This function loads the given string into a XmlDocument
    'and return the Inner Xml of Element.
    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
        ' Returns the inner XML of the first element named TagName anywhere in the document, or ""
        ' when there is none. Invalid XML throws.
        Try
            Dim XDoc As New XmlDocument
            Dim TagList As XmlNodeList
            Dim Node As XmlElement
            XDoc.XmlResolver = Nothing
            XDoc.LoadXml(Str)
            TagList = XDoc.GetElementsByTagName(TagName)
            If TagList.Count > 0 Then
                Node = TagList.Item(0)
                Return Node.InnerXml()
            Else
                Return ""
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The position argument is 1-based. For "M1|S2|Path|R", position 2 returns "S2". Position 5
    ''' returns "" because only four parts exist.
    ''' </summary>
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String

        Try
            Dim StrSplitPgHdnvalues(4) As String
            ' Split creates a new array, so the four-element declaration above has no effect on
            ' the length checked next.
            StrSplitPgHdnvalues = Split(Value, "|")
            If StrSplitPgHdnvalues.Length >= ForMenuOrScreenOrPathOrRights Then
                Return StrSplitPgHdnvalues(ForMenuOrScreenOrPathOrRights - 1)
            Else
                Return ""
            End If
        Catch
            Throw
        End Try
    End Function
#Region ""

    'Session("UnAuthData")(i) - Stores the UnauthrosedIds
    'Sessionn("UnAuthData")(i)(1) - Stores the UnauthroseIds index in the drop down box
    'This function is called when Get UnAuthorised is clicked
    Private Function FnGetUnAuthorizedId(ByVal ScrId As String, ByVal KeyFields As String)

        ' Passes the session's UNQID, with the screen id and key fields, to the shared lookup and
        ' returns its array unchanged.
        Try
            Dim StrGetUnAuthIds(2) As String
            Dim LngcmpyId As String = Session("UNQID")
            StrGetUnAuthIds = objUIFunctions.FnGetUnAuthorizedId(LngcmpyId, ScrId, KeyFields)
            Return StrGetUnAuthIds
        Catch
            Throw
        End Try

    End Function
#End Region

End Class
End Namespace
