#Region " Option Statements "

Option Explicit On

#End Region

#Region " Imports "

Imports System
Imports System.Xml

#End Region

Namespace WELNONO
Partial Public Class UL_SAM_sScreenTimeRstrct_Add
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'SCR#1320
    'End SCR#1320

    Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        ' Each part of HdnPageQryStrVal is read once up front: 1 is the menu id, 2 the screen id
        ' (also the prefix of the CALLED session key), 3 the menu path and 4 the access rights;
        ' all four go into the redirect URL below.
        Try
            Dim StrPrntMnuId As String
            StrPrntMnuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim StrOrgnlScrId As String
            StrOrgnlScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            Dim StrModId As String
            StrModId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3) 'Mode is Stored in Path value of HdnPageQryStrVal 
            Dim StrAcr As String
            StrAcr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            ' The branch is chosen from the trimmed ToolTxt value, not from the Action argument.
            ' Letters other than G, H and U fall through and do nothing.
            Select Case ToolTxt.Value.Trim
                Case "G" ' Get Draft button
                    ' blnFrmShowMsg is True when the action is being re-run after a message, so
                    ' the audit entry is written only on the first attempt.
                    If Not blnFrmShowMsg Then
                        'SCR#1320
                        objAudTrl.FnCallFrmUIInsertAudit(CStr(Session("UNQID")), "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(DateAndTime.Now.Date, Global_asax.DateFormat), "GetDraft")
                        'End SCR#1320
                    End If
                    ' In view mode ("V") the screen cannot fetch the draft in place. It records
                    ' "G" under the screen's CALLED key, switches the tag, saves entity values and
                    ' fields to storage, and reloads the add page so the next first load picks
                    ' them up.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrOrgnlScrId + "CALLED", "G")
                        FnChangeColValues("evOprtnTag", "G")
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            ' Child pages add CHILD=YES so the reloaded page knows it is a child.
                            ' Only the menu path is URL-encoded.
                            Response.Redirect(StrAddPageName & "?ACR=" + StrAcr + "&MID=" & StrPrntMnuId + "&SCR=" & StrOrgnlScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrModId) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" + StrAcr + "&MID=" & StrPrntMnuId + "&SCR=" & StrOrgnlScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrModId), False)
                        End If
                        ' Redirect is called with False, so the response is not ended; leaving
                        ' here keeps later code from running before the redirect.
                        Exit Function
                    Else
                        ' Outside view mode the draft is loaded into this page directly, and the
                        ' new state is stored for the next postback.
                        FnChangeColValues("evOprtnTag", "G")
                        ProcGetDraftAction()
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                    End If
                Case "H" 'Get History
                    If Not blnFrmShowMsg Then
                        'SCR#1320
                        objAudTrl.FnCallFrmUIInsertAudit(CStr(Session("UNQID")), "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(DateAndTime.Now.Date, Global_asax.DateFormat), "History")
                        'End SCR#1320
                    End If
                    ' Same view-mode reload as the Get Draft branch, with "H" as the CALLED value
                    ' and operation tag.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrOrgnlScrId + "CALLED", "H")
                        FnChangeColValues("evOprtnTag", "H")
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" + StrAcr + "&MID=" & StrPrntMnuId + "&SCR=" & StrOrgnlScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrModId) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" + StrAcr + "&MID=" & StrPrntMnuId + "&SCR=" & StrOrgnlScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrModId), False)
                        End If
                        Exit Function
                    Else
                        FnChangeColValues("evOprtnTag", "H")
                        ProcGetHistoryAction()
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                    End If
                Case "U" 'Get Unauthorised
                    If Not blnFrmShowMsg Then
                        'SCR#1320
                        objAudTrl.FnCallFrmUIInsertAudit(CStr(Session("UNQID")), "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(DateAndTime.Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                        'End SCR#1320
                    End If
                    ' Same view-mode reload as the Get Draft branch, with "U" as the CALLED value
                    ' and operation tag.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrOrgnlScrId + "CALLED", "U")
                        FnChangeColValues("evOprtnTag", "U")
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" + StrAcr + "&MID=" & StrPrntMnuId + "&SCR=" & StrOrgnlScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrModId) & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" + StrAcr + "&MID=" & StrPrntMnuId + "&SCR=" & StrOrgnlScrId & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrModId), False)
                        End If
                        Exit Function
                    Else
                        FnChangeColValues("evOprtnTag", "U")
                        ProcGetUnauthorised()
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                    End If

            End Select
        Catch ex As Exception
            ' The exception is rethrown unchanged; the calling event handler publishes it and
            ' redirects to the error page.
            Throw
        End Try
    End Function

    Private Function FnGetIt()
        Dim strGetIt As String
        Try
            ' The typed text is upper-cased before lookup, so the shortcut match ignores case.
            strGetIt = Request.Form("txtGetIt").ToUpper
            Dim Coll As New Collection
            Coll = objUIFunctions.FnGetItCommon(strGetIt, FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), CStr(Session("evUsrId")), Session("evJobRole"))
            ' A Nothing result means no screen was found; focus goes back to the input box and
            ' nothing else changes.
            If IsNothing(Coll) Then
                SetFocus("txtGetIt")
                Exit Function
            Else
                ' The flag is set for every found screen. Page_Load removes it on the target's
                ' first load and runs FnGetItAction.
                Session("BtnTriggered") = "btnGetIt"
                If Coll("HasValues") = -1 Then
                    Dim strOldPgQry As String
                    strOldPgQry = HdnPageQryStrVal.Value
                    ' HdnPageQryStrVal is rebuilt in the same menu|screen|path|rights layout from
                    ' the lookup result, then put back at the end of this block so the current
                    ' page keeps its own values.
                    HdnPageQryStrVal.Value = Coll("MnuId") + "|"
                    HdnPageQryStrVal.Value += Coll("ScreenId") + "|"
                    HdnPageQryStrVal.Value += Coll("MenuPath") + "|"
                    HdnPageQryStrVal.Value += Coll("AccessRights")
                    'To set the Session variable CALLED status property (Like "ROCALLED" to "C") is used when we are calling a screen more than once from the parent screen.
                    Session.Item(Coll("ScreenId") & "CALLED") = Coll("ScrAcronym") + StrSeperator
                    Session.Item(Coll("ScreenId") & "CALLED") += Coll("ScrType") + StrSeperator
                    Session.Item(Coll("ScreenId") & "CALLED") += Coll("Mode") + StrSeperator
                    Session.Item(Coll("ScreenId") & "CALLED") += Coll("KeyFields")

                    ' The mode is stored as the target's parent toolbar action; Page_Load reads
                    ' this key, and Page_PreRender removes it on first load.
                    Session.Item(Coll("ScreenId") & "PrntTlBarAXN") = Coll("Mode")

                    ' When SplitLength is above 1, types "EV" and "N" register PageType as a
                    ' startup script instead of redirecting; "EV" also hands the screen type on
                    ' through Session("evScrType").
                    If Coll("SplitLength") > 1 Then

                        Select Case UCase(Coll("ScrType"))
                            Case "EV"
                                Session("evScrType") = "EV"
                                RegisterStartupScript("OpenNewWindow", Coll("PageType"))

                            Case "N"
                                RegisterStartupScript("OpenNewWindow", Coll("PageType"))

                            Case Else
                                Response.Redirect(Coll("PageType"), False)

                        End Select
                    Else
                        ' Redirect with False lets execution continue, so the old query string
                        ' value below is still restored.
                        Response.Redirect(Coll("PageType"), False)
                    End If

                    HdnPageQryStrVal.Value = strOldPgQry
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

#End Region

#Region " Column and message helpers "
    ''' <summary>
    ''' Every entry whose NAME matches is updated, not only the first. INNERTEXT is removed and
    ''' re-added under the same key, because a Collection item cannot be replaced in place. With
    ''' Append, "V" plus "G" gives "VG"; without it the value becomes "G". A name that matches
    ''' nothing changes nothing.
    ''' </summary>
    Public Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False) 'VValue
        Try
            Dim i As Integer
            Dim TmpData
            For i = 0 To UBound(ColnEntVar)
                If ColnEntVar(i).Item("NAME") = ItemName Then
                    TmpData = ColnEntVar(i).Item("INNERTEXT")
                    ColnEntVar(i).Remove("INNERTEXT")
                    If Append Then
                        ColnEntVar(i).Add(TmpData + ItemValue, "INNERTEXT") 'In Add Enuma
                    Else
                        ColnEntVar(i).Add(ItemValue, "INNERTEXT") 'In Add Enuma
                    End If
                End If
            Next i
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns the INNERTEXT of the first entry named ItemName. The result is "" when ColnEntVar is
    ''' Nothing or no entry matches, so callers can test with Left(...) or &lt;&gt; "" without a
    ''' null check.
    ''' </summary>
    Public Function FnRtnColValue(ByVal ItemName As String) As String
        Try
            Dim RtnVal As String
            RtnVal = ""
            If Not IsNothing(ColnEntVar) Then
                Dim ClnLoop As Integer
                Dim i As Integer
                i = UBound(ColnEntVar)
                For ClnLoop = 0 To i
                    If ColnEntVar(ClnLoop).Item("NAME") = ItemName Then
                        RtnVal = CStr(ColnEntVar(ClnLoop).Item("INNERTEXT"))
                        Exit For
                    End If
                Next ClnLoop
            End If
            Return RtnVal
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Counts child elements of the ERRMSG root named MsgType. Callers upper-case both the XML and
    ''' the type, so the match ignores case. The result stays False when none are found, and the XML
    ''' must have an ERRMSG root.
    ''' </summary>
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Dim ErrNode As XmlNode
        Dim valNodCount As Integer
        Try
            Dim XmlDoc As New Xml.XmlDocument
            XmlDoc.LoadXml(StrXML)
            ErrNode = XmlDoc.SelectSingleNode("ERRMSG")
            valNodCount = ErrNode.SelectNodes(MsgType).Count '"BRExceptions"
            If valNodCount > 0 Then
                FnIsMsgTypeExist = True
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Fills the three ByRef strings from ERRMSG/MSGBOXSET (BTNTYPE, DEFFOCUS, DEFEVENT).
    ''' FnShowMsgPage passes its default button variable as StrDefEvent.
    ''' </summary>
    Private Function FnMsgBoxSettings(ByVal XDoc As Xml.XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)
        Dim ErrNode As Xml.XmlElement
        Try
            ErrNode = CType(XDoc.SelectSingleNode("ERRMSG").Item("MSGBOXSET"), Xml.XmlElement)
            StrBtnType = ErrNode.Item("BTNTYPE").InnerText
            StrDefFocus = ErrNode.Item("DEFFOCUS").InnerText
            StrDefEvent = ErrNode.Item("DEFEVENT").InnerText
            ErrNode = Nothing
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Builds the client call to FnDispMsg from StrRtnErrMsg. Button settings come from MSGBOXSET
    ''' when the message has one; otherwise they are chosen by the action letter.
    ''' </summary>
    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)
        Try
            Dim ErrNode As XmlNode
            Dim XmlDoc As New Xml.XmlDocument
            XmlDoc.LoadXml(StrRtnErrMsg)
            ErrNode = XmlDoc.SelectSingleNode("ERRMSG")
            Dim StrScript As String
            Dim StrDefButton As String
            Dim StrDefFocus As String
            Dim StrBtnType As String
            If ErrNode.SelectNodes("MSGBOXSET").Count > 0 Then
                FnMsgBoxSettings(XmlDoc, StrBtnType, StrDefFocus, StrDefButton)
            Else
                ' Action letters not listed in either case leave the button settings unset.
                Select Case Action
                    Case "F", "V", "D", "N", "M", "R", "H", "G", "U", "PB", "Z", "CN", "AP" ' To Display the Alert at VL and FF and Deligation.
                        StrBtnType = "ok"
                        StrDefFocus = "ok"
                        StrDefButton = "ok"

                    Case "C", "A", "E" ' To Display the Conformation Message With "YES/NO" Button.
                        ' For C, A and E, a message with BRExceptions becomes a yes/no question
                        ' with "no" as the default button; without it a plain OK alert is shown.
                        If FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("BRExceptions")) Then ' If the Message contains Exception Display YES OR NO Button else OK Button
                            StrRtnErrMsg = FnSetTagValue(StrRtnErrMsg, "MSGVALUE", " Do You Want to Continue? ")
                            StrBtnType = "yesno"
                            StrDefFocus = "yes"
                            StrDefButton = "no"
                        Else
                            StrBtnType = "ok"
                            StrDefFocus = "ok"
                            StrDefButton = "ok"
                        End If

                End Select
            End If
            ' An edit action with an empty MSGVALUE shows nothing and only refills the screen from
            ' the dataset, so no message is stored in ViewState.
            If Action = "E" And FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "" Then
                FnRetriveFromDs()
            Else
                ' Every value is JavaScript-string encoded because it is placed inside
                ' single-quoted literals in the script.
                StrScript = "<SCRIPT language='javascript'>FnDispMsg('" & System.Web.HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) & "','','','" & System.Web.HttpUtility.JavaScriptStringEncode(StrBtnType) & "', 'Alert',true,'" & System.Web.HttpUtility.JavaScriptStringEncode(StrDefFocus) & "','" & System.Web.HttpUtility.JavaScriptStringEncode(StrDefButton) & "');"

                ' After a toolbar action, a "Process" message adds FnAfterTBaction. The screen
                ' type is taken from ViewState, or else "Y" when the page has a child page and "N"
                ' when it has not.
                If AfterTbAction And FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("Process")) Then
                    Dim StrScrType As String
                    If ViewState("ScrType") <> Nothing Then
                        StrScrType = CStr(ViewState("ScrType"))
                    Else
                        If blnHasChildPage Then
                            StrScrType = "Y"
                        Else
                            StrScrType = "N"
                        End If
                    End If

                    HdnScrType.Value = Trim(StrScrType)
                    StrScript = StrScript & "FnAfterTBaction('" & Trim(StrScrType) & "');"
                ElseIf FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("Validations")) Then
                    ToolTxt.Value = CStr(ViewState("PreTBAction"))
                    Dim StrScrType As String
                    If ViewState("ScrType") <> Nothing Then
                        StrScrType = CStr(ViewState("ScrType"))
                    Else
                        If blnHasChildPage Then
                            StrScrType = "Y"
                        Else
                            StrScrType = "N"
                        End If
                    End If
                    HdnScrType.Value = Trim(StrScrType)
                    StrScript = StrScript + "objTB.Build('" & Trim(StrScrType) & "');objTB.fnChangeTBBtn('" & Trim(StrScrType) & "');"
                End If

                StrScript = StrScript & "</SCRIPT>"
                RegisterStartupScript("ErrorMsg", StrScript)
                ' The message is kept in ViewState; btnHdnErrMsg reads it back to test for
                ' "Process" when the user answers.
                ViewState("StrRtnErrMsg") = StrRtnErrMsg
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Sets the first TagName element to the current MSGVALUE text plus value, so "Over limit."
    ''' becomes "Over limit. Do You Want to Continue? ". Since InnerXml is assigned, markup in the
    ''' text is parsed, not escaped.
    ''' </summary>
    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        Dim NodeElement As XmlElement
        Dim Xdoc As New Xml.XmlDocument
        Dim TmpStr As String
        Try
            Xdoc.LoadXml(XMLStr)
            NodeElement = CType(Xdoc.GetElementsByTagName(TagName).Item(0), XmlElement)
            TmpStr = FnGetTagValue(XMLStr, "MSGVALUE")
            NodeElement.InnerXml = TmpStr & value
            Return Xdoc.InnerXml
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns the inner XML of the first element with that tag name, or "" when there is none.
    ''' </summary>
    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
        Dim NodeElement As Xml.XmlNodeList
        Dim Xdoc As New Xml.XmlDocument
        Try
            Xdoc.LoadXml(Str)
            NodeElement = Xdoc.GetElementsByTagName(TagName)
            If NodeElement.Count > 0 Then
                Return NodeElement.Item(0).InnerXml
            Else
                Return ""
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Splits the pipe-separated value and returns the 1-based part. For "10|20|P|A", index 2 gives
    ''' "20" and index 5 gives "". An empty value splits into one empty part, so every index then
    ''' gives "".
    ''' </summary>
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        Try
            Dim RtnArray(4) As String
            RtnArray = Split(Value, "|")
            If RtnArray.Length >= ForMenuOrScreenOrPathOrRights Then
                FnRetPageHdnVal = RtnArray(ForMenuOrScreenOrPathOrRights - 1)
            Else
                FnRetPageHdnVal = ""
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Passes the session's unique id, the screen id and the key fields to objUIFunctions and
    ''' returns its string array as it is.
    ''' </summary>
    Private Function FnGetUnAuthorizedId(ByVal ScrId As String, ByVal KeyFields As String)
        Try
            Dim StrUnAuthId(2) As String
            Dim UnqId As String
            UnqId = CStr(Session("UNQID"))
            StrUnAuthId = objUIFunctions.FnGetUnAuthorizedId(UnqId, ScrId, KeyFields)
            Return StrUnAuthId
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds HdnPageQryStrVal as menu|screen|path|rights. Each part comes from the query string
    ''' (MID, SCR, MPT, ACR) or, when that is absent or empty, from the previous hidden value. For
    ''' example, ?MID=10&amp;SCR=20 over "1|2|P|A" gives "10|20|P|A".
    ''' </summary>
    Private Function FnInitScrSessions()
        Try
            Dim StrTemp As String
            StrTemp = HdnPageQryStrVal.Value
            If Request.QueryString("MID") <> "" Then
                HdnPageQryStrVal.Value = Request.QueryString("MID") + "|"
            Else
                HdnPageQryStrVal.Value = FnRetPageHdnVal(StrTemp, 1) + "|"
            End If

            If Request.QueryString("SCR") <> "" Then
                HdnPageQryStrVal.Value += Request.QueryString("SCR") + "|"
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(StrTemp, 2) + "|"
            End If

            If Request.QueryString("MPT") <> "" Then
                HdnPageQryStrVal.Value += Request.QueryString("MPT") + "|"
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(StrTemp, 3) + "|"
            End If

            If Request.QueryString("ACR") <> "" Then
                HdnPageQryStrVal.Value += Request.QueryString("ACR")
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(StrTemp, 4)
            End If

            ' The rights part is copied into HdnStrTag only when it is not empty, so an earlier
            ' tag value is kept otherwise.
            If FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) <> "" Then
                HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

#End Region

End Class
End Namespace
