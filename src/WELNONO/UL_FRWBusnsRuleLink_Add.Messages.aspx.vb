' Drives the toolbar actions, the get-it jump box and the message pop-ups of a web page whose
' field values live in ColnEntVar, an array of Collections that each hold a NAME item and an
' INNERTEXT item. FnChangeColValues and FnRtnColValue read and write that array, and the toolbar
' handler uses them to set the operation tag. It then either redirects to StrAddPageName or runs
' the matching draft, history or unauthorised procedure in place. HdnPageQryStrVal carries a
' pipe-separated menu id, screen id, menu path and mode, which FnRetPageHdnVal splits for the
' toolbar and get-it paths. Status and error text arrives as an XML string with an ERRMSG root in
' StrRtnErrMsg, and FnShowMsgPage turns it into a client-side FnDispMsg call registered as a
' startup script.
Imports WELNONOFRW.FRW
Imports TTDataAccessLayer
Imports TTDataAccessObject.DAO
Imports TTGridDAO.TTCustomDAO
Imports TTDAO_CustomGridDAO
Imports TTSelector.Selector
Imports WELNONOFRW.FRW.TTAuditTrail
Imports System.Web
Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Xml
Imports System.Xml.XPath
Imports WELNONO
Imports System.Web.UI.Page
Imports TTRTFDAO
Imports System.Web.Services
Imports System.Data.OleDb
Imports System.Collections.Generic

Namespace WELNONO
Partial Class UL_FRWBusnsRuleLink_Add
    Inherits System.Web.UI.Page

#Region "Global Declaration"
    ''' <summary>
    ''' Language code passed to objTdll.FNReadResource when FnShowMsgPage adds resource text to a
    ''' message.
    ''' </summary>
    Dim strlang As String

    'Error Handling Variables
    Dim StrRtnErrMsg As String
    ''' <summary>
    ''' Field store for the page: each element is a Collection keyed "NAME" and "INNERTEXT",
    ''' searched linearly by the two mapping functions below.
    ''' </summary>
    Dim ColnEntVar() As Collection

    '******************User Parameters**********************************

    Dim StrScrType As String                                                                'Holds the Screentype that has to be requested from the useritem in Java Script 

    ''' <summary>
    ''' Chooses whether toolbar redirects append CHILD=YES to the query string.
    ''' </summary>
    Dim IsChildPage As Boolean

    Protected WithEvents btnGetIt As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Pipe-separated page context "menuId|screenId|menuPath|mode", read by position through
    ''' FnRetPageHdnVal.
    ''' </summary>
    Protected WithEvents HdnPageQryStrVal As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnScrType As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents txtGetIt As System.Web.UI.HtmlControls.HtmlInputText
    ''' <summary>
    ''' Holds the toolbar action letter posted back from the client; FnShowMsgPage resets it from
    ''' ViewState("PreTBAction") when validation messages come back.
    ''' </summary>
    Protected WithEvents ToolTxt As System.Web.UI.HtmlControls.HtmlInputHidden

#End Region

#Region "GHU Functions"

    ''' <summary>
    ''' Handles the G, H and U toolbar letters found in ToolTxt; any other letter does nothing. When
    ''' evOprtnTag is "V" the action is handed to a fresh request for StrAddPageName, otherwise it
    ''' runs on this request. Either way the entity collection and dataset fields are saved to
    ''' storage and session afterwards, so the next request sees the new tag.
    ''' </summary>
    Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Dim strPageQryStrVal As String
        Dim strMnuId As String
        Dim strScrId As String
        Dim strMnuPath As String
        Dim strMode As String
        Try

            ' Parts 1 to 4 of the hidden value are the menu id, screen id, menu path and mode; a
            ' missing part comes back as an empty string.
            strPageQryStrVal = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            strScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            strMnuPath = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            strMode = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            If ToolTxt.Value.Trim = "G" Then
                ' Passing blnFrmShowMsg as True skips the audit row, so a repeat call after a
                ' message box does not log the action twice.
                If Not blnFrmShowMsg Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                End If
                ' In view mode the page is re-requested: the action letter is left in
                ' Session(screenId & "CALLED") for the target page, and the tag is changed before
                ' the store calls so the saved state already carries it.
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(strScrId & "CALLED", "G")
                    FnChangeColValues("evOprtnTag", "G")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        ' Redirect with False does not end the response, so the rest of the page
                        ' lifecycle still runs on this request after the redirect is queued.
                        Response.Redirect(StrAddPageName & "?ACR=" & strMode & "&MID=" & strPageQryStrVal & "&SCR=" & strScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMnuPath) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & strMode & "&MID=" & strPageQryStrVal & "&SCR=" & strScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMnuPath) & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    ' Outside view mode the tag is set first so ProcGetDraftAction sees "G"
                    ' through FnRtnColValue, and only then is the resulting state saved.
                    FnChangeColValues("evOprtnTag", "G")
                    ProcGetDraftAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            ElseIf ToolTxt.Value.Trim = "H" Then
                If Not blnFrmShowMsg Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(strScrId & "CALLED", "H")
                    FnChangeColValues("evOprtnTag", "H")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        Response.Redirect(StrAddPageName & "?ACR=" & strMode & "&MID=" & strPageQryStrVal & "&SCR=" & strScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMnuPath) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & strMode & "&MID=" & strPageQryStrVal & "&SCR=" & strScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMnuPath) & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "H")
                    ProcGetHistoryAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            ElseIf ToolTxt.Value.Trim = "U" Then
                If Not blnFrmShowMsg Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(strScrId & "CALLED", "U")
                    FnChangeColValues("evOprtnTag", "U")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        Response.Redirect(StrAddPageName & "?ACR=" & strMode & "&MID=" & strPageQryStrVal & "&SCR=" & strScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMnuPath) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & strMode & "&MID=" & strPageQryStrVal & "&SCR=" & strScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(strMnuPath) & "&SCRTYP=" & StrScrType, False)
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

#Region "Getit function"

    ''' <summary>
    ''' Resolves the upper-cased text of the get-it box through objUIFunctions.FnGetItCommon and
    ''' navigates to what it names, either by redirect or by a startup script that opens a new
    ''' window.
    ''' </summary>
    Private Function FnGetIt()
        Try
            Dim strGetIt As String = Me.Request.Form("txtGetIt").ToUpper  'Getting The Value from the getit Text Box

            Dim ColGetItAttribs As Collection = New Collection
            ' Lookup is scoped by the current screen id plus the session user id and job role.
            ColGetItAttribs = objUIFunctions.FnGetItCommon(strGetIt, FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Session("evUsrId"), Session("evJobRole")) 'Calling the Common GetIT.

            ' A Nothing result means no navigation; focus goes back to the box so the user can
            ' retype.
            If IsNothing(ColGetItAttribs) Then
                SetFocus("txtGetIt")                                                      'Getting Focus Inside the Getit textbox if getit is nothing
                Exit Function
            End If
            Session("BtnTriggered") = "btnGetIt"
            ' -1 is the Visual Basic value of True, so this branch runs only when the lookup found
            ' a target.
            If ColGetItAttribs.Item("HasValues") = -1 Then
                ' The hidden context is swapped for the target's menu|screen|path|rights and
                ' restored at the end, so the target is recorded in session without the current
                ' page losing its own context.
                Dim StrHdnValueTemp As String = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = ColGetItAttribs.Item("MnuId") + "|"
                HdnPageQryStrVal.Value += ColGetItAttribs.Item("ScreenId") + "|"
                HdnPageQryStrVal.Value += ColGetItAttribs.Item("MenuPath") + "|"
                HdnPageQryStrVal.Value += ColGetItAttribs.Item("AccessRights")
                ' Builds Session(targetScreenId & "CALLED") as acronym, screen type, mode and key
                ' fields joined by StrSeperator, for the target page to read.
                Session.Item(ColGetItAttribs.Item("ScreenId") & "CALLED") = ColGetItAttribs.Item("ScrAcronym") + StrSeperator 'Session Variable from Getit Object Attribs.

                Session.Item(ColGetItAttribs.Item("ScreenId") & "CALLED") += ColGetItAttribs.Item("ScrType") + StrSeperator 'Session Variable from Getit Object Attribs.

                Session.Item(ColGetItAttribs.Item("ScreenId") & "CALLED") += ColGetItAttribs.Item("Mode") + StrSeperator 'Session Variable from Getit Object Attribs.

                Session.Item(ColGetItAttribs.Item("ScreenId") & "CALLED") += ColGetItAttribs.Item("KeyFields") 'Session Variable from Getit Object Attribs.

                Session(ColGetItAttribs.Item("ScreenId") & "PrntTlBarAXN") = ColGetItAttribs.Item("Mode")

                ' A SplitLength above 1 means more than one screen is to open; for types EV and N,
                ' PageType is registered as the startup script rather than used as a URL.
                If ColGetItAttribs.Item("SplitLength") > 1 Then        'More Than one Screen should Open
                    Select Case UCase(ColGetItAttribs.Item("ScrType"))
                        Case "EV"
                            Session("evScrType") = "EV"
                            Page.RegisterStartupScript("OpenNewWindow", ColGetItAttribs.Item("PageType"))
                        Case "N"
                            Page.RegisterStartupScript("OpenNewWindow", ColGetItAttribs.Item("PageType"))
                        Case Else
                            Response.Redirect(ColGetItAttribs.Item("PageType"), False)
                    End Select
                Else
                    Response.Redirect(ColGetItAttribs.Item("PageType"), False)              'Cuurent Screen needs to be redirected
                End If
                ' Restores the value saved above so the posted-back page keeps its own menu
                ' context.
                HdnPageQryStrVal.Value = StrHdnValueTemp
            End If
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "Event Handlers"

#Region "Mapping Events"

    ''' <summary>
    ''' Replaces, or with Append concatenates onto, INNERTEXT of every entry whose NAME matches, not
    ''' just the first. Example: INNERTEXT "AB", ItemValue "C", Append True gives "ABC". A name with
    ''' no match changes nothing.
    ''' </summary>
    Public Function FnChangeColValues(ByVal ItemName As String, _
                                      ByVal ItemValue As String, _
                                     Optional ByVal Append As Boolean = False) As Object
        Try 'Changes Any Value Inside The Collection Object
            Dim intLoopTo, intLoop As Integer, ItempValue_Temp As Object
            ' ColnEntVar must be set here; Nothing makes UBound throw, which the Catch rethrows.
            intLoopTo = UBound(ColnEntVar)
            For intLoop = 0 To intLoopTo
                If ColnEntVar(intLoop).Item("NAME") = ItemName Then
                    ItempValue_Temp = ColnEntVar(intLoop).Item("INNERTEXT")
                    ' A Collection item cannot be assigned in place, so the old value is kept,
                    ' removed and re-added under the same "INNERTEXT" key.
                    ColnEntVar(intLoop).Remove("INNERTEXT")
                    If Append Then
                        ColnEntVar(intLoop).Add(ItempValue_Temp + ItemValue, "INNERTEXT")
                    Else
                        ColnEntVar(intLoop).Add(ItemValue, "INNERTEXT")
                    End If
                End If
            Next
        Catch
            Throw

        End Try

    End Function

    ''' <summary>
    ''' Returns INNERTEXT of the first entry whose NAME matches, or "" when the array is Nothing or
    ''' no entry matches.
    ''' </summary>
    Public Function FnRtnColValue(ByVal ItemName As String) As String    'Returns the Column value based on the column name
        Try 'This Function is Used to Return the Collection Value for a Particular Column
            Dim intLoop, intLoopTo As Integer
            FnRtnColValue = ""
            If Not IsNothing(ColnEntVar) Then
                intLoopTo = UBound(ColnEntVar)
                For intLoop = 0 To intLoopTo
                    If ColnEntVar(intLoop).Item("NAME") = ItemName Then
                        FnRtnColValue = ColnEntVar(intLoop).Item("INNERTEXT")
                        Exit For
                    End If
                Next
            End If

        Catch
            Throw
        End Try
    End Function

#End Region

#Region "ErrorHandling Functions"

    ''' <summary>
    ''' True when the ERRMSG root has at least one direct child element named MsgType. Callers
    ''' upper-case both the XML and the name, so the match ignores case; a document without an
    ''' ERRMSG root makes SelectNodes fail on Nothing.
    ''' </summary>
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Dim XDoc As XmlDocument
        Dim XNode As XmlNode
        Try

            XDoc = New XmlDocument
            ' Clearing XmlResolver stops the parser from fetching external DTDs or entities named
            ' in the message XML.
            XDoc.XmlResolver = Nothing
            XDoc.LoadXml(StrXML)
            XNode = XDoc.SelectSingleNode("ERRMSG")
            Dim lenoferrmsgs As Integer = XNode.SelectNodes(MsgType).Count

            If lenoferrmsgs > 0 Then
                FnIsMsgTypeExist = True
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Copies BTNTYPE, DEFFOCUS and DEFEVENT from ERRMSG/MSGBOXSET into the ByRef arguments; each
    ''' of the three elements must exist or the InnerText access throws.
    ''' </summary>
    Private Function FnMsgBoxSettings(ByVal XDoc As XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)
        Try
            Dim XEle As XmlElement
            XEle = XDoc.SelectSingleNode("ERRMSG").Item("MSGBOXSET")
            StrBtnType = XEle.Item("BTNTYPE").InnerText : StrDefFocus = XEle.Item("DEFFOCUS").InnerText : StrDefEvent = XEle.Item("DEFEVENT").InnerText
            XEle = Nothing
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Builds and registers the client script that shows StrRtnErrMsg, choosing buttons, default
    ''' focus and default event from the XML or from Action. It also decides whether the client then
    ''' runs FnAfterTBaction or rebuilds the toolbar, and keeps the message in ViewState.
    ''' </summary>
    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)
        Dim StrBtnType, StrDefFocus, StrDefEvent, StrBtnCloseTxt As String
        Try
            Dim XNode As XmlNode, StrMsg As String, StrScript As String, StrScrType As String
            Dim XDoc As New XmlDocument()                                               'XML document to load the error messages



            XDoc.XmlResolver = Nothing
            XDoc.LoadXml(StrRtnErrMsg)
            XNode = XDoc.SelectSingleNode("ERRMSG")
            ' Button settings carried in the message XML override every per-action default below.
            If (XNode.SelectNodes("MSGBOXSET").Count > 0) Then
                FnMsgBoxSettings(XDoc, StrBtnType:=StrBtnType, StrDefFocus:=StrDefFocus, StrDefEvent:=StrDefEvent)
            Else
                Select Case Action
                    ' Actions not listed in any Case leave the three settings as Nothing, which
                    ' the script string below turns into empty strings.
                    Case "F", "V", "D", "N", "M", "R", "H", "G", "U", "PB", "Z", "AP", "P"
                        StrBtnType = "ok"
                        StrDefFocus = "ok"
                        StrDefEvent = "ok"
                    Case "C", "A", "E"
                        ' For C, A and E, business-rule exceptions become a yes/no question:
                        ' resource P038 is appended to MSGVALUE, focus starts on yes and the
                        ' default event is no.
                        If (FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("BRExceptions"))) Then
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
                        ' CN offers a yes/no with close text from resource P039 only when a child
                        ' page exists; otherwise it is a plain ok.
                        If (blnHasChildPage) Then
                            StrBtnCloseTxt = objTdll.FNReadResource("P039", strlang, "MSG")
                            StrBtnType = "yesno" : StrDefFocus = "yes" : StrDefEvent = "yes"
                        Else
                            StrBtnType = "ok" : StrDefFocus = "ok" : StrDefEvent = "ok"
                        End If
                End Select
            End If
            ' For E with an empty MSGVALUE no box is shown and the data is reloaded through
            ' FnRetriveFromDs instead.
            If (Action = "E") And (FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "") Then
                FnRetriveFromDs()
            Else
                ' The message XML is JavaScript-string-encoded so quotes and line breaks in it
                ' cannot end the literal passed to FnDispMsg.
                StrScript = "<SCRIPT language='javascript'>" & "FnDispMsg('" & System.Web.HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) & "','','','" & StrBtnType & "', 'Alert',true,'" & StrDefFocus & "','" & StrDefEvent & "','" & StrBtnCloseTxt & "');"

                ' Process messages after a toolbar action hand the screen type to FnAfterTBaction;
                ' the type comes from ViewState, or is Y or N depending on blnHasChildPage.
                If (AfterTbAction And FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("Process"))) Then

                    If ViewState("ScrType") <> Nothing Then
                        StrScrType = ViewState("ScrType")
                    Else
                        If blnHasChildPage Then StrScrType = "Y" Else StrScrType = "N"
                    End If
                    HdnScrType.Value = Trim(StrScrType)
                    StrScript = StrScript + "FnAfterTBaction('" + Trim(StrScrType) + "');"
                ElseIf FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("Validations")) Then
                    ' On validation messages the previous toolbar letter is put back and the
                    ' toolbar is rebuilt client-side, so the failed action is not left showing.
                    ToolTxt.Value = ViewState("PreTBAction")
                    If ViewState("ScrType") <> Nothing Then
                        StrScrType = ViewState("ScrType")
                    Else
                        If blnHasChildPage Then StrScrType = "Y" Else StrScrType = "N"
                    End If
                    HdnScrType.Value = Trim(StrScrType)
                    StrScript = StrScript + "objTB.Build('" + Trim(StrScrType) + "');" + _
                    "objTB.fnChangeTBBtn('" + Trim(StrScrType) + "');"
                End If

                StrScript = StrScript & "</SCRIPT>"
                ' Registered under the key "ErrorMsg", so only one message script is emitted per
                ' page render.
                Page.RegisterStartupScript("ErrorMsg", StrScript)
                ' Kept in ViewState so the message survives the postback that answers the box.
                ViewState("StrRtnErrMsg") = StrRtnErrMsg
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Sets the first TagName element's inner XML to the current MSGVALUE content followed by value
    ''' and returns the whole document. Example: MSGVALUE "Rule exists." and value " Go on?" give
    ''' "Rule exists. Go on?".
    ''' </summary>
    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        Try
            Dim XDoc As New XmlDocument, XEle As XmlElement
            XDoc.XmlResolver = Nothing
            XDoc.LoadXml(XMLStr)
            XEle = XDoc.GetElementsByTagName(TagName).Item(0)
            ' Assigned as InnerXml, so markup inside value becomes child elements rather than
            ' escaped text.
            XEle.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") & value 'HardCoded to get value from MSGVALUE Tag.
            Return XDoc.InnerXml
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns the inner XML of the first element with this tag anywhere in the document, or "" if
    ''' there is none.
    ''' </summary>
    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
        Try
            Dim XDoc As XmlDocument, XNodeList As XmlNodeList
            XDoc = New XmlDocument
            XDoc.XmlResolver = Nothing
            XDoc.LoadXml(Str)
            XNodeList = XDoc.GetElementsByTagName(TagName)
            If XNodeList.Count > 0 Then
                Return XNodeList.Item(0).InnerXml
            Else
                Return ""
            End If
        Catch
            Throw
        End Try
    End Function


#End Region

    ''' <summary>
    ''' Returns the 1-based part of a pipe-separated string. Example: "M1|S2|Path|A" with 2 gives
    ''' "S2", and with 5 gives "" because there are only four parts.
    ''' </summary>
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        Try
            Dim StrValue(4) As String
            StrValue = Split(Value, "|")
            ' Only the upper bound is guarded; the position must be 1 or more or the index goes
            ' negative.
            If StrValue.Length < ForMenuOrScreenOrPathOrRights Then
                Return ""
            Else
                Return StrValue(ForMenuOrScreenOrPathOrRights - 1)
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Wraps objUIFunctions.FnGetUnAuthorizedId with the session's UNQID and returns whatever array
    ''' it gives back.
    ''' </summary>
    Private Function FnGetUnAuthorizedId(ByVal ScrId As String, ByVal KeyFields As String)
        Try
            Dim arrStrVal(2) As String
            Dim strUnqId As String
            'Storing values in the array
            strUnqId = Session("UNQID")

            arrStrVal = objUIFunctions.FnGetUnAuthorizedId(strUnqId, ScrId, KeyFields)
            Return arrStrVal
        Catch
            Throw
        End Try
    End Function

#End Region


End Class
End Namespace
