Imports System.Xml
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace WELNONO
Partial Public Class UL_UserLeaveBlock_Add
    Inherits System.Web.UI.Page


#Region "Variables Declaration "

    ' This Variable used for Com+ DLL Functionality
    'This variable used to from the message of Error\Exception 
    'This variable used to return the Error Or Exception 
    ' This Variable hold the value that Page Is the Child Page Or Not 
    ' This variable used to for reading Xml Structure from path based
#End Region


#Region "Function & Procedure "
    'Return ColenValues To PageLevel variable of their Name
    Public Function FnRtnColValue(ByVal ItemName As String) As String
        ' Searches ColnEntVar linearly and returns the INNERTEXT of the first entry whose NAME
        ' equals ItemName exactly. It returns "" when ColnEntVar is Nothing or no entry matches,
        ' so callers cannot tell a missing name from an empty value.
        Try
            FnRtnColValue = ""
            Dim intCntr As Integer
            Dim intFrom As Integer
            Dim intUpto As Integer
            If Not (ColnEntVar Is Nothing) Then
                intFrom = 0
                intUpto = UBound(ColnEntVar)
                For intCntr = intFrom To intUpto
                    If ColnEntVar(intCntr).Item("NAME") = ItemName Then
                        FnRtnColValue = ColnEntVar(intCntr).Item("INNERTEXT")
                        Exit For
                    End If
                Next
            End If
        Catch Ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns True when the root ERRMSG element has at least one direct child named MsgType. When
    ''' there is none, the function falls through and returns the default False. Callers pass both
    ''' the XML and the type name through UCase, so the match ignores case, but the root must then
    ''' be ERRMSG.
    ''' </summary>
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        'Description: IF  message type exist in xml then returns true

        Try
            Dim XDoc As XmlDocument = New XmlDocument
            Dim XEle As XmlNode
            Dim CountErr As Integer

            XDoc.XmlResolver = Nothing
            XDoc.LoadXml(StrXML)
            XEle = XDoc.SelectSingleNode("ERRMSG")
            CountErr = XEle.SelectNodes(MsgType).Count

            If CountErr > 0 Then
                Return True
            End If

        Catch Ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Copies the BTNTYPE, DEFFOCUS and DEFEVENT texts under ERRMSG/MSGBOXSET into the ByRef
    ''' strings, so a message can carry its own message box settings. FnShowMsgPage calls it only
    ''' after checking that MSGBOXSET exists.
    ''' </summary>
    Private Function FnMsgBoxSettings(ByVal XDoc As XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)
        ' Description: The MsgBox Setting can be predefined through the Project Manager(HTML-XML Contents) In General Tab 
        '              If MsgBoxSet property is true then They get the Setting From the XMl
        '              Defined in the HTML-XML Contents and Pass The Setting As Parameters

        Try
            Dim XEle As XmlElement
            XEle = XDoc.SelectSingleNode("ERRMSG")("MSGBOXSET")
            StrBtnType = XEle("BTNTYPE").InnerText
            StrDefFocus = XEle("DEFFOCUS").InnerText
            StrDefEvent = XEle("DEFEVENT").InnerText
            XEle = Nothing
        Catch Ex As Exception
            Throw
        End Try

    End Function
    ''' <summary>
    ''' Turns the error, exception or confirmation XML held in StrRtnErrMsg into a startup script
    ''' that shows the message box. Action is a code from the toolbar or operation. AfterTbAction
    ''' marks a call made after a toolbar action has run.
    ''' </summary>
    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)
        'Purpose: Show the Messages Thrown Either Exception Or Error Or Confirm The User
        Dim StrScript As String
        Dim strBtnTy As String
        Dim strDefFocus As String
        Dim strDefEvent As String

        Try

            Dim xDoc As New XmlDocument
            Dim xEle As XmlNode
            Dim StrScrType As String

            Dim BlnIsMsgExist As Boolean
            xDoc.XmlResolver = Nothing
            xDoc.LoadXml(StrRtnErrMsg)
            xEle = xDoc.SelectSingleNode("ERRMSG")

            ' Settings embedded in the message take priority over the defaults chosen from the
            ' action code below.
            If xEle.SelectNodes("MSGBOXSET").Count > 0 Then
                FnMsgBoxSettings(xDoc, strBtnTy, strDefEvent, strDefFocus)
            Else
                ' Action codes not listed here leave the button, event and focus strings
                ' unassigned, so they go into the script as empty values.
                Select Case Action
                    Case "F", "V", "D", "N", "M", "R", "H", "G", "U", "E", "PB", "Z"
                        strBtnTy = "ok"
                        strDefEvent = "ok"
                        strDefFocus = "ok"
                    ' For C or A, a business-rule exception becomes a confirmation. For example, a
                    ' MSGVALUE of "Amount exceeds limit." becomes "Amount exceeds limit. Do You
                    ' Want to Continue? ", shown with Yes/No buttons, Yes as the default event and
                    ' focus on No.
                    Case "C", "A"
                        BlnIsMsgExist = FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("BRExceptions"))
                        If BlnIsMsgExist = True Then
                            StrRtnErrMsg = FnSetTagValue(StrRtnErrMsg, "MSGVALUE", " Do You Want to Continue? ")
                            strBtnTy = "yesno"
                            strDefEvent = "yes"
                            strDefFocus = "no"
                        Else
                            strBtnTy = "ok"
                            strDefEvent = "ok"
                            strDefFocus = "ok"
                        End If
                End Select
            End If
            ' An E action with no message text shows no box. It calls FnRetriveFromDs instead, and
            ' nothing is registered or saved to ViewState.
            If Action = "E" And FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "" Then
                FnRetriveFromDs()
            Else
                ' Every value is passed through JavaScriptStringEncode before it is placed between
                ' single quotes, so quotes or line breaks in the message cannot end the JavaScript
                ' string literal.
                StrScript = "<SCRIPT language='javascript'>FnDispMsg('" & System.Web.HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) & "','','','" & System.Web.HttpUtility.JavaScriptStringEncode(strBtnTy) & "', 'Alert',true,'" & System.Web.HttpUtility.JavaScriptStringEncode(strDefEvent) & "','" & System.Web.HttpUtility.JavaScriptStringEncode(strDefFocus) & "');"
                ' After a toolbar action that produced Process messages, the client is told the
                ' screen type so FnAfterTBaction can continue. The Validations branch is reached
                ' only when this condition fails.
                If AfterTbAction = True And FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("Process")) = True Then
                    ' Screen type resolution: a ScrType already stored in ViewState wins.
                    ' Otherwise it is "Y" when the page has a child page and "N" when it does not.
                    If Me.ViewState("ScrType") <> Nothing Then
                        StrScrType = ViewState("ScrType")
                    Else
                        If blnHasChildPage = True Then
                            StrScrType = "Y"
                        Else
                            StrScrType = "N"
                        End If
                    End If
                    Me.HdnScrType.Value = Trim(StrScrType)
                    StrScript = StrScript & "FnAfterTBaction('" & Trim(StrScrType) & "');"
                ElseIf FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("Validations")) = True Then
                    'Reset the Process Bar to the Stage prior to Error or Confirm messages
                    ToolTxt.Value = ViewState("PreTBAction")
                    ' Same screen type resolution as the Process branch. The value is also stored
                    ' in HdnScrType so later postbacks can read it.
                    If Me.ViewState("ScrType") <> Nothing Then
                        StrScrType = ViewState("ScrType")
                    Else
                        If blnHasChildPage = True Then
                            StrScrType = "Y"
                        Else
                            StrScrType = "N"
                        End If
                    End If
                    Me.HdnScrType.Value = Trim(StrScrType)
                    ' It checks whether the childpage and parentpage are there then ProcessBar displays for ParentPage
                    ' Otherwise It displays as Childpage

                    StrScript = StrScript & "objTB.Build('" & Trim(StrScrType) & "');objTB.fnChangeTBBtn('" & Trim(StrScrType) & "');"
                End If
                ' Closes the script block in every case, including when neither the Process nor
                ' the Validations branch added any calls.
                StrScript = StrScript & "</SCRIPT>"

                ' The fixed key "ErrorMsg" means only one message script can be registered for
                ' each page render.
                RegisterStartupScript("ErrorMsg", StrScript)
                ' The final message, including any appended confirmation question, is kept in
                ' ViewState for later postbacks.
                ViewState("StrRtnErrMsg") = StrRtnErrMsg

            End If
        Catch Ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Replaces the inner XML of the first TagName element with the current MSGVALUE content
    ''' followed by value, then returns the whole document as a string. With TagName "MSGVALUE" this
    ''' appends value to the existing message.
    ''' </summary>
    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        Try
            Dim XDoc As XmlDocument = New XmlDocument
            Dim XEle As XmlElement

            XDoc.XmlResolver = Nothing
            XDoc.LoadXml(XMLStr)
            XEle = XDoc.GetElementsByTagName(TagName).Item(0)
            XEle.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") + value
            Return XDoc.InnerXml
        Catch Ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns the inner XML of the first element named TagName at any depth, or "" when there is
    ''' no such element. Because it uses InnerXml, markup inside the element comes back as text.
    ''' </summary>
    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
        Try
            Dim XDoc As XmlDocument = New XmlDocument
            Dim xnlst As XmlNodeList

            XDoc.XmlResolver = Nothing
            XDoc.LoadXml(Str)
            xnlst = XDoc.GetElementsByTagName(TagName)

            If xnlst.Count > 0 Then Return xnlst(0).InnerXml
            Return ""

        Catch Ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Treats Value as "|"-separated parts and returns part ForMenuOrScreenOrPathOrRights, counting
    ''' from 1. For example, "M1|S7|Path|R" with 2 gives "S7", and with 5 gives "" because there are
    ''' only four parts.
    ''' </summary>
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        Try
            Dim ArrValue(4) As String
            ArrValue = Split(Value, "|")
            If ArrValue.Length < ForMenuOrScreenOrPathOrRights Then
                Return ""
            End If
            Return ArrValue(ForMenuOrScreenOrPathOrRights - 1)
        Catch Ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Passes the session UNQID, the screen id and the comma-separated key fields to
    ''' objUIFunctions.FnGetUnAuthorizedId and returns its result unchanged.
    ''' </summary>
    Private Function FnGetUnAuthorizedId(ByVal ScrId As String, ByVal KeyFields As String) 'Comma separated values 
        Try
            Dim arrFields(2) As String
            Dim StrUnqid As String
            StrUnqid = Session("UNQID")
            arrFields = objUIFunctions.FnGetUnAuthorizedId(StrUnqid, ScrId, KeyFields)
            Return arrFields

        Catch Ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Rebuilds HdnPageQryStrVal as "MID|SCR|MPT|ACR". Each part is taken from the query string
    ''' when it is present and non-empty; otherwise it is carried over from the value posted back.
    ''' This keeps the menu, screen, path and rights across postbacks that have no query string.
    ''' </summary>
    Private Function FnInitScrSessions()
        'Desc :  Procedure To get Query String Values Of Page For Calling Back With Necessary Query string Values  
        Try
            Dim StrPageSessions As String
            ' The old hidden value is captured first, because the lines below overwrite
            ' HdnPageQryStrVal before its remaining parts are read.
            StrPageSessions = HdnPageQryStrVal.Value
            'Query string Values Would be coming From Management Console 
            If Request.QueryString("MID") <> "" Then ' Management Ids 
                HdnPageQryStrVal.Value = Request.QueryString("MID") & "|"
            Else
                HdnPageQryStrVal.Value = FnRetPageHdnVal(StrPageSessions, 1) & "|"
            End If
            If Request.QueryString("SCR") <> "" Then 'Screen Ids 
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & Request.QueryString("SCR") & "|"
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & FnRetPageHdnVal(StrPageSessions, 2) & "|"
            End If
            If Request.QueryString("MPT") <> "" Then 'Menu Path
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & Request.QueryString("MPT") & "|"
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & FnRetPageHdnVal(StrPageSessions, 3) & "|"
            End If

            If Request.QueryString("ACR") <> "" Then ' Assigned Rights
                ' The rights part is last, so no trailing "|" is added after it.
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & Request.QueryString("ACR")
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & FnRetPageHdnVal(StrPageSessions, 4)
            End If

            ' The assigned rights also go into HdnStrTag, but only when they are non-empty, so an
            ' earlier tag is not cleared.
            If FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) <> "" Then
                HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            End If


        Catch Ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Maps a control's Checked property to "Y" or "N" through late binding. Ctrl must expose
    ''' Checked, such as a CheckBox.
    ''' </summary>
    Private Function FnRtnBlnValue(ByVal Ctrl As Object) As String

        Try
            If Ctrl.Checked = True Then Return "Y" Else Return ("N")

        Catch Ex As Exception
            Throw
        End Try


    End Function
    Private Function FnSetBlnValue(ByRef Ctrl As Object, ByVal CtrlValue As String)
        Try

            ' Only an exact "Y" checks the control. "y", "" or any other value unchecks it.
            If CtrlValue = "Y" Then Ctrl.Checked = True Else Ctrl.Checked = False

        Catch Ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Refills a drop-down with the items for strPurpose and keeps the user's selection when that
    ''' value still exists among the new items.
    ''' </summary>
    Private Function FnFillcombo(ByVal ctrlName As DropDownList, ByVal strPurpose As String)
        Try
            Dim DsCombo As DataSet
            Dim strValue As String
            Dim strText As String
            Dim Tb As DataTable
            Dim I As Integer
            Dim Ubound As Integer
            strText = "<Select>"
            strValue = ""
            ' Stamps the current date and time into evDateTime, so the XML built from ColnEntVar
            ' on the next line carries it to the list item query.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            DsCombo = objTdll.FnXMLToDS(objOMan.FnRtnListItem(strPurpose, objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg)), "")
            ' The current selection is read before Items.Clear, because clearing discards it.
            If Not (IsNothing(ctrlName.SelectedItem)) Then
                strText = ctrlName.SelectedItem.Text
                strValue = ctrlName.SelectedItem.Value
            End If
            ctrlName.Items.Clear()
            ' A "<Select>" entry with an empty value is always first. When the previous value was
            ' blank, this entry is the one reselected.
            ctrlName.Items.Add(New ListItem("<Select>", ""))

            If (DsCombo.Tables.Count > 0) Then
                Tb = DsCombo.Tables(0)
                If Tb.Rows.Count > 0 Then
                    Ubound = Tb.Rows.Count - 1
                    For I = 0 To Ubound
                        ' With two or more columns, column 0 is the text and column 1 the value. A
                        ' one-column table uses column 0 for both.
                        If Tb.Columns.Count > 1 Then
                            ctrlName.Items.Add(New ListItem(Tb.Rows(I).Item(0), Tb.Rows(I).Item(1)))
                        Else
                            ctrlName.Items.Add(New ListItem(Tb.Rows(I).Item(0), Tb.Rows(I).Item(0)))
                        End If
                    Next
                End If
                Tb = Nothing
            End If
            ' For example, if "02" was selected before and still appears among the new rows, it is
            ' selected again. If it is gone, no item is marked as selected.
            Dim SelItem As ListItem = ctrlName.Items.FindByValue(FnChkDBNull(strValue, "String"))
            If Not IsNothing(SelItem) Then SelItem.Selected = True
        Catch Ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Normalises a database value: DBNull becomes "" for String and 0 for Int16, Int32, Int64 or
    ''' Double. Carriage returns and line feeds are removed and the result is trimmed. For example,
    ''' " ab" &amp; vbCrLf &amp; "cd " becomes "abcd".
    ''' </summary>
    Public Function FnChkDBNull(ByVal strValue As Object, ByVal StrType As Object)
        ' Purpose : Check Null Value Or Data Base Null Value And Replace Those With Blank Value
        Dim StrDataType As String
        Try
            StrDataType = UCase(Trim(StrType))
            If StrDataType = UCase("String") Then
                If IsDBNull(strValue) Then strValue = ""
            ElseIf StrDataType = UCase("Int16") Or StrDataType = UCase("Int32") Or StrDataType = UCase("Int64") Or StrDataType = UCase("Double") Then
                If IsDBNull(strValue) Then strValue = 0
            End If
            ' CRLF pairs are removed before single CR and LF characters, and all three forms end
            ' up removed.
            strValue = Replace(strValue, ChrW(13) & ChrW(10), "")
            strValue = Replace(strValue, ChrW(13), "")
            strValue = Replace(strValue, ChrW(10), "")

            Return Trim(strValue)
        Catch Ex As Exception
            Throw
        End Try

    End Function
    ''' <summary>
    ''' Sets IsChildPage from the CHILD query value: missing means False, "YES" means True, "NO"
    ''' means False. Any other value, including a different case, leaves IsChildPage unchanged. The
    ''' result is kept in ViewState.
    ''' </summary>
    Private Function FnVerifyChildPage()

        Try
            If Request.QueryString("CHILD") Is Nothing Then
                IsChildPage = False
            ElseIf Request.QueryString("CHILD") = "YES" Then
                IsChildPage = True
            ElseIf Request.QueryString("CHILD") = "NO" Then
                IsChildPage = False
            End If
            ViewState("IsChildPage") = IsChildPage

        Catch Ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Uses the screen id (part 2 of HdnPageQryStrVal) as a prefix for session keys. Only when both
    ''' &lt;id&gt;PrntTlBarAXN and &lt;id&gt;CALLED exist does it copy the parent toolbar action
    ''' into evOprtnTag and restore key field values from the CALLED entry. FnInitScrSessions must
    ''' have run first so the screen id is available.
    ''' </summary>
    Private Function FnGetItAction()

        Try
            Dim StrCalledID As String
            StrCalledID = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

            If Session(StrCalledID & "PrntTlBarAXN") Is Nothing = False Then
                If Session(StrCalledID & "CALLED") Is Nothing = False Then
                    FnChangeColValues("evOprtnTag", Session(StrCalledID & "PrntTlBarAXN"), False)
                    ProcRetKeyFldValFrmSes(Session(StrCalledID & "CALLED"))
                End If
            End If


        Catch Ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Builds one FnTaskGroupsProp(...) call per TBLOMTASK row that has a non-empty CTLID, with the
    ''' calls separated by CRLF. Rows without a control id are skipped. With no qualifying rows the
    ''' result stays empty.
    ''' </summary>
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String
        Try
            Dim intLoopCount As Integer
            Dim dtrow As DataRow
            Dim strCtlId As String
            Dim strVisible As String
            Dim strEnable As String
            Dim strReadOnly As String
            Dim strRowHide As String
            Dim strClearCtl As String
            Dim strFocusToCtrl As String
            For intLoopCount = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                dtrow = dsFlds.Tables("TBLOMTASK").Rows(intLoopCount)
                strCtlId = ""
                strCtlId = Trim(FnChkDBNull(dtrow.Item("CTLID"), "String"))
                ' The flag columns are lower-cased, while the control id and the focus target keep
                ' their case because they name client controls.
                strEnable = LCase(Trim(FnChkDBNull(dtrow.Item("ENABLE"), "String")))
                strVisible = LCase(Trim(FnChkDBNull(dtrow.Item("VISIBLE"), "String")))
                strReadOnly = LCase(Trim(FnChkDBNull(dtrow.Item("READONLY"), "String")))
                strRowHide = LCase(Trim(FnChkDBNull(dtrow.Item("ROWHIDE"), "String")))
                strClearCtl = LCase(Trim(FnChkDBNull(dtrow.Item("CLEARCTL"), "String")))
                strFocusToCtrl = Trim(FnChkDBNull(dtrow.Item("FOCUSTOCTRL"), "String"))
                If strCtlId <> "" Then
                    FnOMTaskGroupsProp = FnOMTaskGroupsProp & "FnTaskGroupsProp('" & System.Web.HttpUtility.JavaScriptStringEncode(strCtlId) & "','" & System.Web.HttpUtility.JavaScriptStringEncode(strEnable) & "','" & System.Web.HttpUtility.JavaScriptStringEncode(strVisible) & "','" & System.Web.HttpUtility.JavaScriptStringEncode(strReadOnly) & "','" & System.Web.HttpUtility.JavaScriptStringEncode(strRowHide) & "','" & System.Web.HttpUtility.JavaScriptStringEncode(strClearCtl) & "')" & ChrW(13) & ChrW(10)
                    ' Each row that has a focus target overwrites FocusToCtrl, so the last such
                    ' row decides which control is stored and focused.
                    If strFocusToCtrl <> "" Then
                        ViewState("FocusToCtrl") = strFocusToCtrl
                        SetFocus(strFocusToCtrl)
                    End If
                End If
                dtrow = Nothing
            Next
        Catch Ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Registers the task group script built from dsFlds and keeps it in ViewState("OMTaskGroup")
    ''' for later postbacks. Nothing is registered when no rows produce calls.
    ''' </summary>
    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet)
        Try
            Dim strOMTaskGroup As String
            strOMTaskGroup = FnOMTaskGroupsProp(dsFlds)
            If strOMTaskGroup <> "" Then
                ' The second argument of ProcRegStartOMTask tells it whether an "OMTask" startup
                ' script was already registered during this request.
                If IsStartupScriptRegistered("OMTask") = False Then
                    ViewState("OMTaskGroup") = strOMTaskGroup
                    ProcRegStartOMTask(strOMTaskGroup, False)
                Else
                    ViewState("OMTaskGroup") = strOMTaskGroup
                    ProcRegStartOMTask(strOMTaskGroup, True)
                End If
            End If
        Catch Ex As Exception
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Finds the DETAIL/Table row whose PageCtlName equals StrName and sets its first
    ''' PageCtlCaption to ResValue. It returns ResValue when the caption was replaced and strCaptn
    ''' otherwise.
    ''' </summary>
    Private Function FnAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String
        Try
            Dim BlnStr As Boolean = False
            ' ResValue of Nothing or "" counts as no value, so the XML is left untouched and the
            ' original caption is returned.
            If Not ResValue = Nothing Then
                Dim strXPath As String
                strXPath = "DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName"
                Dim xNode As XmlNode
                xNode = xmlDoc.SelectSingleNode(strXPath)
                If Not IsNothing(xNode) Then
                    Dim xlist As XmlNodeList
                    xlist = xNode.ParentNode.SelectNodes("PageCtlCaption")
                    If xlist.Count > 0 Then
                        xlist.Item(0).InnerText = ResValue
                        BlnStr = True
                    End If
                End If
            End If
            If BlnStr = True Then Return ResValue
            Return strCaptn
        Catch Ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Reads evOMSessionValue as comma-separated "key|value" pairs and writes each pair into
    ''' Session. For example, "BRANCH|12,YEAR|2" sets Session("BRANCH")="12" and
    ''' Session("YEAR")="2".
    ''' </summary>
    Private Function FnAssgnSessValFrmOM()
        Try
            Dim IntUnBndCnt As Integer
            Dim IntCnt As Integer
            If FnRtnColValue("evOMSessionValue") <> "" Then
                Dim strSessVar() As String
                Dim strarrSessPair() As String
                strSessVar = FnSplit(FnRtnColValue("evOMSessionValue"), ",")
                IntCnt = strSessVar.Length - 1
                For IntUnBndCnt = 0 To IntCnt
                    ' Empty segments, such as the one after a trailing comma, are skipped.
                    If strSessVar(IntUnBndCnt) <> "" Then
                        Dim strArr(2) As String
                        strarrSessPair = FnSplit(strSessVar(IntUnBndCnt), "|")
                        ' A pair with an empty key, such as "|5", is ignored and nothing is
                        ' stored.
                        If Not (strarrSessPair(0) = "") Then Session(strarrSessPair(0)) = strarrSessPair(1)
                    End If
                Next
            End If
        Catch Ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Wraps VB Split on the whole Splitter string. The split is not limited and does not remove
    ''' empty entries.
    ''' </summary>
    Private Function FnSplit(ByVal Value As String, ByVal Splitter As String) As String()
        Try
            Return Split(Value, Splitter)
        Catch Ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Runs extra work tied to a control id. Only CBOBlockStatus is handled, which refills it with
    ''' the "PDC" list; any other id does nothing.
    ''' </summary>
    Private Function FnCtlSpecTasks(ByVal CtlID As String)

        Try
            Select Case CtlID
                Case "CBOBlockStatus"
                    FnFillcombo(CBOBlockStatus, "PDC")
            End Select

        Catch Ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Moves the dynamic toolbar change value ("action#...") between the HdnDynTlBrChange field and
    ''' ViewState("DynTlBar").
    ''' </summary>
    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False)
        Try
            If IsFrmErrMsg = False Then
                ' On a normal postback, a pending change whose action differs from the current
                ' ToolTxt is parked in ViewState and the hidden field is cleared.
                If Not HdnDynTlBrChange.Value = "" Then
                    Dim StrSplitValues() As String = Split(HdnDynTlBrChange.Value, "#")
                    If Not StrSplitValues(0) = Me.ToolTxt.Value Then
                        ViewState("DynTlBar") = HdnDynTlBrChange.Value
                        HdnDynTlBrChange.Value = ""
                    End If
                End If
            Else
                ' After an error message, the parked change is restored to the hidden field only
                ' if its action equals the current ToolTxt, and then ViewState is cleared. This
                ' lets the client apply the change again.
                If ViewState("DynTlBar") <> "" Then
                    Dim StrSplitValues() As String = Split(ViewState("DynTlBar"), "#")
                    If StrSplitValues(0) = Me.ToolTxt.Value Then
                        HdnDynTlBrChange.Value = ViewState("DynTlBar")
                        ViewState("DynTlBar") = ""
                    End If
                End If
            End If
        Catch Ex As Exception
            Throw
        End Try

    End Function
#End Region
End Class
End Namespace
