Option Strict Off
Imports System.Data.SqlClient
Imports TTSelector
Imports TTDateWeb
Imports TTtext.clsDateTime
Imports System.Xml


Imports DAL_SysAdmin.UL_FRWBusnsRulesEnt
Namespace WELNONO
Partial Public Class UL_FRWBusnsRulesEnt_Add
    Inherits System.Web.UI.Page

#Region "TO and FRM Action Functions"

    ''' <summary>
    ''' Handles the three toolbar lookups, branching on the trimmed ToolTxt value: "G" runs
    ''' ProcGetDraftAction, "H" runs ProcGetHistoryAction and "U" runs ProcGetUnauthorised. Each
    ''' branch first writes an audit record, unless blnFrmShowMsg is True. It then does one of two
    ''' things. When the page is in view mode (evOprtnTag "V"), it saves state and reloads
    ''' StrAddPageName through a redirect. In any other mode it runs the matching procedure in
    ''' place. Any other ToolTxt value does nothing.
    ''' </summary>
    Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try
            Dim MId As String

            Dim HId As String
            Dim AId As String
            Dim SId As String

            ' HdnPageQryStrVal holds "menu|screen|path|rights" and FnRetPageHdnVal reads it by
            ' 1-based position. For example, "M10|S55|Admin>Rules|RW" gives MId "M10", SId "S55",
            ' HId "Admin>Rules" and AId "RW".
            MId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            SId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            HId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            AId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            If ToolTxt.Value.Trim() = "G" Then
                If Not blnFrmShowMsg Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                End If
                ' From view mode the letter is recorded under the screen id plus "CALLED", and the
                ' tag is switched. The entity collection and dsFlds are saved to session before
                ' the redirect. They are keyed by screen id, so GetEntColFrmStorage and
                ' GetDsfldsFrmSession can restore them on the reloaded page.
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(SId & "CALLED", "G")
                    FnChangeColValues("evOprtnTag", "G")
                    AsgnEntColintoStorage()

                    AsgnDsfldsintoSession()
                    If IsChildPage = True Then

                        ' The query string is rebuilt from the hidden value. Only the menu path is
                        ' URL-encoded. Passing False to Redirect lets the rest of the request
                        ' finish instead of ending it here.
                        Response.Redirect(StrAddPageName & "?ACR=" & AId & "&MID=" & MId & "&SCR=" & SId & "&MPT=" & System.Web.HttpUtility.UrlEncode(HId) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & AId & "&MID=" & MId & "&SCR=" & SId & "&MPT=" & System.Web.HttpUtility.UrlEncode(HId) & "&SCRTYP=" & StrScrType, False)
                    End If
                Else

                    ' Outside view mode no page change is needed. The tag is set before the
                    ' procedure runs, and state is saved after it, so the session copy holds the
                    ' result.
                    FnChangeColValues("evOprtnTag", "G")
                    ProcGetDraftAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            ElseIf ToolTxt.Value.Trim() = "H" Then
                If Not blnFrmShowMsg Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(SId & "CALLED", "H")
                    FnChangeColValues("evOprtnTag", "H")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()

                    If IsChildPage = True Then
                        Response.Redirect(StrAddPageName & "?ACR=" & AId & "&MID=" & MId & "&SCR=" & SId & "&MPT=" & System.Web.HttpUtility.UrlEncode(HId) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & AId & "&MID=" & MId & "&SCR=" & SId & "&MPT=" & System.Web.HttpUtility.UrlEncode(HId) & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "H")
                    ProcGetHistoryAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If

            ElseIf ToolTxt.Value.Trim() = "U" Then
                If Not blnFrmShowMsg Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(SId & "CALLED", "U")
                    FnChangeColValues("evOprtnTag", "U")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()

                    If IsChildPage = True Then
                        Response.Redirect(StrAddPageName & "?ACR=" & AId & "&MID=" & MId & "&SCR=" & SId & "&MPT=" & System.Web.HttpUtility.UrlEncode(HId) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & AId & "&MID=" & MId & "&SCR=" & SId & "&MPT=" & System.Web.HttpUtility.UrlEncode(HId) & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "U")
                    ProcGetUnauthorised()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            End If

        Catch ex As Exception
            ' Errors are rethrown unchanged; the server-click handlers publish them and redirect
            ' to the error page.
            Throw
        End Try
    End Function

#End Region

#Region "Column Collection Storage"

#End Region

#Region "Function Get It"
    ''' <summary>
    ''' Jumps to another screen from the code typed in the txtGetIt box, resolved by
    ''' objUIFunctions.FnGetItCommon for the current screen, user and job role. When it returns
    ''' Nothing, focus goes back to the box and nothing else happens. When it returns a match, the
    ''' target's settings are written into session before the page is opened. They go under the
    ''' target screen id plus "CALLED": acronym, type, mode and key fields joined by StrSeperator.
    ''' </summary>
    Private Function FnGetIt()
        Try
            Dim strGetIt As String
            Dim ColnGetIt As Collection
            Dim StrTmpQryStr As String

            strGetIt = Request.Form("txtGetIt").ToUpper
            ColnGetIt = New Collection
            ColnGetIt = objUIFunctions.FnGetItCommon(strGetIt, FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Session("evUsrId"), Session("evJobRole"))
            If IsNothing(ColnGetIt) Then
                SetFocus("txtGetIt")
                Exit Function
            End If

            Session("BtnTriggered") = "btnGetIt"
            ' -1 is the numeric value of True in Visual Basic, so this tests a Boolean flag stored
            ' in the collection.
            If ColnGetIt("HasValues") = -1 Then
                ' The hidden value is temporarily replaced by the target screen's four parts, and
                ' the original is kept in StrTmpQryStr.
                StrTmpQryStr = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = ColnGetIt("MnuId") + "|"
                HdnPageQryStrVal.Value += ColnGetIt("ScreenId") + "|"
                HdnPageQryStrVal.Value += ColnGetIt("MenuPath") + "|"
                HdnPageQryStrVal.Value += ColnGetIt("AccessRights")
                Session(ColnGetIt("ScreenId") & "CALLED") = ColnGetIt("ScrAcronym") + StrSeperator
                Session(ColnGetIt("ScreenId") & "CALLED") += ColnGetIt("ScrType") + StrSeperator
                Session(ColnGetIt("ScreenId") & "CALLED") += ColnGetIt("Mode") + StrSeperator
                Session(ColnGetIt("ScreenId") & "CALLED") += ColnGetIt("KeyFields")
                Session(ColnGetIt("ScreenId") & "PrntTlBarAXN") = ColnGetIt("Mode")
                ' With more than one split part, screen types "EV" and "N" open the target through
                ' a startup script. Any other type redirects the current page.
                If ColnGetIt("SplitLength") > 1 Then
                    Select Case UCase(ColnGetIt("ScrType"))
                        Case "EV"
                            Session("evScrType") = "EV"
                            'Script used for Opening new window in ATW screens
                            RegisterStartupScript("OpenNewWindow", ColnGetIt("PageType"))
                        Case "N"
                            RegisterStartupScript("OpenNewWindow", ColnGetIt("PageType"))
                        Case Else
                            Response.Redirect(ColnGetIt("PageType"), False)
                    End Select
                Else
                    Response.Redirect(ColnGetIt("PageType"), False)
                End If


                ' This restore still runs after a redirect because Redirect was called with False.
                ' The current page therefore keeps its own menu and screen ids.
                HdnPageQryStrVal.Value = StrTmpQryStr

            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

#End Region

#Region "Page Common Function Declarations"

#Region "Generic Functions like Change the Values in Column Collection"
    ''' <summary>
    ''' Replaces the INNERTEXT of every entry whose NAME matches, not just the first; with no match
    ''' nothing changes. A Collection item cannot be overwritten, so the old value is removed and
    ''' the new one added under the same key. ColnEntVar must already be built by procInitEntVar or
    ''' GetEntColFrmStorage.
    ''' </summary>
    Public Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)
        Try
            Dim CntValue As Integer
            For CntValue = 0 To UBound(ColnEntVar)
                If ColnEntVar(CntValue).Item("NAME") = ItemName Then
                    Dim OldValue As Object
                    OldValue = ColnEntVar(CntValue).Item("INNERTEXT")
                    ColnEntVar(CntValue).Remove("INNERTEXT")
                    If Append Then
                        ' With Option Strict Off, + joins two strings. For example, an old value
                        ' "AB" appended with "C" becomes "ABC".
                        ColnEntVar(CntValue).Add(OldValue + ItemValue, "INNERTEXT")
                    Else
                        ColnEntVar(CntValue).Add(ItemValue, "INNERTEXT")
                    End If

                End If
            Next
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Returns the INNERTEXT of the first entry whose NAME matches. It returns "" when nothing
    ''' matches or when ColnEntVar has not been built.
    ''' </summary>
    Public Function FnRtnColValue(ByVal ItemName As String) As String
        Try
            FnRtnColValue = ""
            Dim CntValue As Integer
            If Not IsNothing(ColnEntVar) Then
                For CntValue = 0 To UBound(ColnEntVar)
                    If ColnEntVar(CntValue).Item("NAME") = ItemName Then
                        FnRtnColValue = ColnEntVar(CntValue).Item("INNERTEXT")
                        Exit For
                    End If
                Next
            End If

        Catch
            Throw
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Returns True when the root ERRMSG element has at least one direct child named MsgType, and
    ''' False otherwise. Callers uppercase both the XML and the type name, so the match ignores the
    ''' original case. A root other than ERRMSG makes ErrMsgNode Nothing, and the next line throws.
    ''' </summary>
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Try
            Dim XmlDoc As New Xml.XmlDocument
            Dim ErrMsgNode As XmlNode
            Dim ValidsCount As Integer
            ' With no resolver, LoadXml does not fetch external DTDs or entities named in the
            ' message text.
            XmlDoc.XmlResolver = Nothing
            XmlDoc.LoadXml(StrXML)
            ErrMsgNode = XmlDoc.SelectSingleNode("ERRMSG")
            ValidsCount = ErrMsgNode.SelectNodes(MsgType).Count
            If ValidsCount > 0 Then FnIsMsgTypeExist = True
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Fills the three ByRef strings from ERRMSG/MSGBOXSET: button type, default focus and default
    ''' event. FnShowMsgPage passes its NoEnabled variable as the third. All three child elements
    ''' must exist, or .InnerText on Nothing throws. The return value is never set.
    ''' </summary>
    Private Function FnMsgBoxSettings(ByVal XDoc As XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String) As Object
        Try
            Dim MsgBoxSetNode As XmlElement

            MsgBoxSetNode = XDoc.SelectSingleNode("ERRMSG").Item("MSGBOXSET")
            StrBtnType = MsgBoxSetNode.Item("BTNTYPE").InnerText
            StrDefFocus = MsgBoxSetNode.Item("DEFFOCUS").InnerText
            StrDefEvent = MsgBoxSetNode.Item("DEFEVENT").InnerText

            MsgBoxSetNode = Nothing
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Shows StrRtnErrMsg in the browser through a startup script calling FnDispMsg. Button
    ''' settings come from MSGBOXSET when the message has one; otherwise they depend on the action
    ''' code. The message is also saved in ViewState for btnHdnErrMsg_ServerClick, which reads it on
    ''' the postback after the dialog closes.
    ''' </summary>
    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)
        Try
            Dim XmlDoc As New Xml.XmlDocument
            Dim ErrMsgNode As XmlNode
            Dim NoEnabled As String
            Dim MsgBoxButtons As String
            Dim ScrptAsSt As String
            Dim FocusEnabled As String
            Dim BtnNoTxt As String
            Dim StrScrType As String

            XmlDoc.XmlResolver = Nothing
            XmlDoc.LoadXml(StrRtnErrMsg)
            ErrMsgNode = XmlDoc.SelectSingleNode("ERRMSG")
            If ErrMsgNode.SelectNodes("MSGBOXSET").Count > 0 Then
                FnMsgBoxSettings(XmlDoc, MsgBoxButtons, FocusEnabled, NoEnabled)
            Else
                ' An action code not listed here leaves the button variables unset, and they
                ' become empty strings in the script.
                Select Case Action
                    Case "F", "V", "D", "N", "M", "R", "H", "G", "U", "PB", "Z", "AP", "P"
                        MsgBoxButtons = "ok"
                        FocusEnabled = "ok"
                        NoEnabled = "ok"
                    Case "C", "A", "E"
                        ' For a business-rule exception on C, A or E, resource text P038 is
                        ' appended to MSGVALUE and a yes/no choice is shown. On the postback,
                        ' btnHdnErrMsg_ServerClick treats "Y" plus BRExceptions as permission to
                        ' override and reruns the toolbar action.
                        If FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("BRExceptions")) Then
                            StrRtnErrMsg = FnSetTagValue(StrRtnErrMsg, "MSGVALUE", objTdll.FNReadResource("P038", strlang, "MSG"))
                            MsgBoxButtons = "yesno"
                            FocusEnabled = "yes"
                            NoEnabled = "no"
                        Else
                            MsgBoxButtons = "ok"
                            FocusEnabled = "ok"
                            NoEnabled = "ok"
                        End If
                    Case "CN"
                        ' When the page has a child page, CN gets a yes/no dialog whose No button
                        ' text comes from resource P039.
                        If blnHasChildPage = True Then
                            BtnNoTxt = objTdll.FNReadResource("P039", strlang, "MSG")
                            MsgBoxButtons = "yesno"
                            FocusEnabled = "yes"
                            NoEnabled = "yes"
                        Else
                            MsgBoxButtons = "ok"
                            FocusEnabled = "ok"
                            NoEnabled = "ok"
                        End If
                End Select
            End If
            ' An edit ("E") with an empty MSGVALUE shows no dialog and only reloads values from
            ' the dataset. VB's And does not short-circuit, so the XML is parsed whatever the
            ' action is.
            If Action = "E" And FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "" Then
                FnRetriveFromDs()
            Else
                ' JavaScriptStringEncode escapes quotes and line breaks so the XML can sit inside
                ' the single-quoted script argument.
                ScrptAsSt = "<SCRIPT language='javascript'>" & _
                            "FnDispMsg('" & System.Web.HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) & "','','','" & MsgBoxButtons & "', " & _
                            "'Alert',true,'" & FocusEnabled & "','" & NoEnabled & "','" & BtnNoTxt & "');"
                If AfterTbAction And FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("Process")) Then
                    ' This local StrScrType hides the page-level field of the same name, so the
                    ' field keeps its query-string value. The type comes from ViewState, or else
                    ' "Y" or "N" depending on whether a child page exists.
                    If ViewState("ScrType") <> Nothing Then
                        StrScrType = ViewState("ScrType")
                    Else
                        If blnHasChildPage = True Then
                            StrScrType = "Y"
                        Else
                            StrScrType = "N"
                        End If
                    End If

                    HdnScrType.Value = Trim(StrScrType)


                    ScrptAsSt = ScrptAsSt & "FnAfterTBaction('" & Trim(StrScrType) & "');"

                Else
                    ' On a validation message the toolbar is put back to the action held before
                    ' the failed one and rebuilt on the client for the same screen type.
                    If FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("Validations")) Then
                        ToolTxt.Value = ViewState("PreTBAction")
                        If ViewState("ScrType") <> Nothing Then
                            StrScrType = ViewState("ScrType")
                        Else
                            If blnHasChildPage = True Then
                                StrScrType = "Y"
                            Else
                                StrScrType = "N"
                            End If
                        End If
                        HdnScrType.Value = Trim(StrScrType)
                        ScrptAsSt = ScrptAsSt & "objTB.Build('" & Trim(StrScrType) & "');" & _
                                                "objTB.fnChangeTBBtn('" & Trim(StrScrType) & "');"
                    End If
                End If

                ScrptAsSt = ScrptAsSt & "</SCRIPT>"
                RegisterStartupScript("ErrorMsg", ScrptAsSt)
                ViewState("StrRtnErrMsg") = StrRtnErrMsg
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Sets the first TagName element to the current MSGVALUE content followed by value, and
    ''' returns the whole document as a string. For example, "Rule failed. " plus "Continue?" gives
    ''' "Rule failed. Continue?". MSGVALUE is always read, whatever TagName is. The text is assigned
    ''' as InnerXml, so it is parsed as markup. A missing tag makes SndElem Nothing and throws.
    ''' </summary>
    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        Dim XDoc As New XmlDocument
        Dim SndElem As XmlElement
        Try
            XDoc.XmlResolver = Nothing
            XDoc.LoadXml(XMLStr)
            SndElem = XDoc.GetElementsByTagName(TagName).Item(0)
            SndElem.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") + value
            Return XDoc.InnerXml
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Searches the whole document, not just direct children, and returns the inner XML of the
    ''' first match with markup kept. Returns "" when the tag is absent.
    ''' </summary>
    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
        Try
            Dim XDoc As New XmlDocument
            Dim NdList As XmlNodeList
            XDoc.XmlResolver = Nothing
            XDoc.LoadXml(Str)
            NdList = XDoc.GetElementsByTagName(TagName)
            If NdList.Count > 0 Then
                Return NdList(0).InnerXml
            Else
                Return ""
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Positions start at 1. A position beyond the number of parts returns "", and 0 would index -1
    ''' and throw. For example, "A|B" with position 3 gives "". Split replaces the four-slot array
    ''' declared above.
    ''' </summary>
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Int32) As String
        Try

            Dim PrntTabAxn(4) As String
            PrntTabAxn = Split(Value, "|")
            If PrntTabAxn.Length >= ForMenuOrScreenOrPathOrRights Then
                Return PrntTabAxn(ForMenuOrScreenOrPathOrRights - 1)
            Else
                Return ""
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Asks objUIFunctions for the unauthorised record ids for a screen and its key fields, using
    ''' the session's UNQID. The array from ReDim is discarded when the call's result is assigned.
    ''' </summary>
    Private Function FnGetUnAuthorizedId(ByVal ScrId As String, ByVal KeyFields As String)
        Try
            Dim StrKeyVals() As String
            Dim UnqId As String

            ReDim StrKeyVals(2)
            UnqId = Session("UNQID")

            StrKeyVals = objUIFunctions.FnGetUnAuthorizedId(UnqId, ScrId, KeyFields)

            Return StrKeyVals


        Catch ex As Exception
            Throw
        End Try
    End Function

#End Region


#Region "Added to manage events"

#End Region
End Class
End Namespace
