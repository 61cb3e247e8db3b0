' Code-behind helpers for a page that maps UI items, covering its messages, page state and session
' values. An XML error string with an ERRMSG root is parsed into a client-side message box script,
' and the toolbar may be rebuilt or a follow-up action started depending on which child message
' types it holds. A pipe-joined hidden field carries the menu, screen, path and rights values
' across postbacks, and other routines read the screen part as a prefix for session keys.
' Name/value collections hold entity variables, and delimited values are written from them into
' session. Helpers turn DB nulls and check boxes into page strings, and turn task-group rows into
' a client script.
Imports DataAccessLayer
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Xml
Imports TagLibrary
Imports System.Web.UI.WebControls.TabStrip
Imports System.Web.UI.WebControls.TabStripTab
Imports System.Web.UI.WebControls.TabStripTabCollection
Imports System.Web.UI.WebControls.TabStripTemplate
Imports TriSMObjects

Namespace WELNONO
Partial Public Class UL_UIMapping_Add
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' XML message text with an ERRMSG root, which FnShowMsgPage reads, may rewrite and stores back
    ''' into ViewState, so it must be set before that call.
    ''' </summary>
    Private StrRtnErrMsg As String
    ''' <summary>
    ''' Each element is a Collection keyed "NAME" and "INNERTEXT"; FnChangeColValues and
    ''' FnRtnColValue find entries by a linear scan on NAME.
    ''' </summary>
    Private ColnEntVar() As Collection
    ''' <summary>
    ''' Receives the fourth (rights) part of HdnPageQryStrVal from FnInitScrSessions whenever that
    ''' part is non-empty.
    ''' </summary>
    Protected WithEvents HdnStrTag As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents TXTScrId As TTtext.FRW.TTtext

#Region "Function to DeviceScript"
    Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)
        Try
            Dim i As Integer, TmpStr As Object
            For i = 0 To UBound(ColnEntVar)
                If ColnEntVar(i)("NAME") = ItemName Then
                    TmpStr = ColnEntVar(i)("INNERTEXT")
                    ' A VB Collection value cannot be replaced by key, so the old INNERTEXT is
                    ' removed and a new one added under the same key; with Append the old text is
                    ' kept as a prefix, e.g. "ab" plus "cd" gives "abcd". There is no Exit For, so
                    ' every entry with a matching NAME is updated.
                    ColnEntVar(i).Remove("INNERTEXT")
                    If Append Then
                        ColnEntVar(i).Add((TmpStr + ItemValue), "INNERTEXT")
                    Else
                        ColnEntVar(i).Add(ItemValue, "INNERTEXT")
                    End If
                End If
            Next
        Catch ex As Exception
            Throw
        End Try
    End Function

    Function FnRtnColValue(ByVal ItemName As String) As String
        Try
            Dim i As Integer
            ' Returns "" when the array is Nothing or no entry has the name; otherwise the first
            ' match's INNERTEXT wins.
            FnRtnColValue = ""
            If Not ColnEntVar Is Nothing Then
                For i = 0 To UBound(ColnEntVar)
                    If ColnEntVar(i)("NAME") = ItemName Then
                        FnRtnColValue = ColnEntVar(i)("INNERTEXT")
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "Toolbar to xml"

    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Try
            Dim XmlDoc As New XmlDocument, XDoc As XmlNode, NofMsgNde As Integer
            XmlDoc.XmlResolver = Nothing
            XmlDoc.LoadXml(StrXML)
            XDoc = XmlDoc.SelectSingleNode("ERRMSG")
            ' Counts only direct children of ERRMSG with this element name. XML names are
            ' case-sensitive, so callers upper-case both the document and the name before
            ' comparing, e.g. "Validations" becomes VALIDATIONS.
            NofMsgNde = XDoc.SelectNodes(MsgType).Count
            If NofMsgNde > 0 Then FnIsMsgTypeExist = True
        Catch ex As Exception
            Throw
        End Try
    End Function

    Private Function FnMsgBoxSettings(ByVal XDoc As XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)

        Try
            Dim XMsgBox As XmlElement
            ' Reads BTNTYPE, DEFFOCUS and DEFEVENT from the MSGBOXSET child of ERRMSG and hands
            ' them back through the ByRef parameters.
            With XDoc.SelectSingleNode("ERRMSG")
                XMsgBox = .Item("MSGBOXSET")
                StrBtnType = XMsgBox.Item("BTNTYPE").InnerText
                StrDefFocus = XMsgBox.Item("DEFFOCUS").InnerText
                StrDefEvent = XMsgBox.Item("DEFEVENT").InnerText
                XMsgBox = Nothing
            End With

        Catch ex As Exception
            Throw
        End Try
    End Function

    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)
        Try
            Dim XDoc As XmlNode, XmlDoc As New XmlDocument
            Dim StrJvSCr As String
            Dim StrBtnType As String, StrDefEvent As String, StrDefFocus As String
            XmlDoc.XmlResolver = Nothing
            XmlDoc.LoadXml(StrRtnErrMsg)
            XDoc = XmlDoc.SelectSingleNode("ERRMSG")
            Dim StrScrType As String
            ' An explicit MSGBOXSET in the message overrides the button defaults that would
            ' otherwise be picked from the action code.
            If XDoc.SelectNodes("MSGBOXSET").Count > 0 Then
                FnMsgBoxSettings(XmlDoc, StrBtnType, StrDefEvent, StrDefFocus)
            Else
                Select Case Action
                    Case "F", "V", "D", "N", "M", "R", "H", "G", "U", "E", "PB", "Z"
                        StrBtnType = "ok" : StrDefEvent = "ok" : StrDefFocus = "ok"
                    Case "C", "A"
                        Dim BlnBRErreExist As Boolean
                        ' For actions C and A, a BREXCEPTIONS element turns the box into a yes/no
                        ' question: the prompt is appended to MSGVALUE, Enter means "yes", but
                        ' focus starts on "no". Without it a plain OK box is used.
                        BlnBRErreExist = FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("BRExceptions"))
                        If BlnBRErreExist Then
                            StrRtnErrMsg = FnSetTagValue(StrRtnErrMsg, "MSGVALUE", " Do You Want to Continue? ")
                            StrBtnType = "yesno" : StrDefEvent = "yes" : StrDefFocus = "no"
                        Else
                            StrBtnType = "ok" : StrDefEvent = "ok" : StrDefFocus = "ok"
                        End If
                End Select
            End If
            Dim BlnIsBRError As Boolean
            ' An E action with an empty MSGVALUE has nothing to show, so the data is reloaded and
            ' no script is registered.
            If Action = "E" And FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "" Then
                FnRetriveFromDs()
                Exit Function
            Else
                ' The message is JavaScript-string-encoded because it is placed inside single
                ' quotes in the generated call.
                StrJvSCr = "<SCRIPT language='javascript'>FnDispMsg('" + System.Web.HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) + "','','','" + _
                           StrBtnType + "', 'Alert',true,'" + StrDefEvent + "','" + StrDefFocus + "');"
            End If

            ' A PROCESS element after a toolbar action hands control to FnAfterTBaction on the
            ' client; otherwise a VALIDATIONS element restores the previous toolbar action and
            ' rebuilds the toolbar.
            BlnIsBRError = FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("Process"))
            If AfterTbAction And BlnIsBRError Then
                ' The screen type stored in ViewState is used first; otherwise it is "Y" when the
                ' page has a child page, else "N".
                If ViewState("ScrType") <> Nothing Then
                    StrScrType = CType(ViewState("ScrType"), String)
                Else
                    If blnHasChildPage Then
                        StrScrType = "Y"
                    Else
                        StrScrType = "N"
                    End If
                End If
                HdnScrType.Value = Trim(StrScrType)
                StrJvSCr += "FnAfterTBaction('" + Trim(StrScrType) + "');"
            Else
                If FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("Validations")) Then
                    ' On a validation message the toolbar goes back to the action saved in
                    ' PreTBAction, so the failed action does not stay selected.
                    ToolTxt.Value = ViewState("PreTBAction")
                    If ViewState("ScrType") <> Nothing Then
                        StrScrType = CType(ViewState("ScrType"), String)
                    Else
                        If blnHasChildPage Then
                            StrScrType = "Y"
                        Else
                            StrScrType = "N"
                        End If
                    End If
                    HdnScrType.Value = Trim(StrScrType)
                    StrJvSCr += "objTB.Build('" + Trim(StrScrType) + "');objTB.fnChangeTBBtn('" + Trim(StrScrType) + "');"
                End If
            End If
            StrJvSCr += "</SCRIPT>"
            ' The key "ErrorMsg" means only one such script is registered per request, and the
            ' final message is kept in ViewState for later postbacks.
            RegisterStartupScript("ErrorMsg", StrJvSCr)
            ViewState("StrRtnErrMsg") = StrRtnErrMsg
        Catch ex As Exception
            Throw
        End Try
    End Function

    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        Try
            Dim XmlDoc As New XmlDocument
            XmlDoc.XmlResolver = Nothing
            XmlDoc.LoadXml(XMLStr)
            Dim Xmlnode As XmlElement = XmlDoc.GetElementsByTagName(TagName).Item(0)
            ' Whatever TagName is given, its first element receives the current MSGVALUE text
            ' followed by value, and the whole document is serialised back.
            Xmlnode.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") + value
            FnSetTagValue = XmlDoc.InnerXml
        Catch ex As Exception
            Throw
        End Try
    End Function

    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
        Try
            Dim XmlDoc As New XmlDocument, XNds As XmlNodeList
            XmlDoc.XmlResolver = Nothing
            XmlDoc.LoadXml(Str)
            XNds = XmlDoc.GetElementsByTagName(TagName)
            If XNds.Count > 0 Then
                ' InnerXml of the first element with that name anywhere in the document, so any
                ' child markup is kept; "" when none exists.
                Return XNds(0).InnerXml
            Else
                Return ""
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "Manage Page Querystrings"

    ''' <summary>
    ''' The index is 1-based over the pipe-split parts: for "M1|S2|P3|R4", index 2 gives "S2", and
    ''' index 5 gives "" because only four parts exist.
    ''' </summary>
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        Try
            Dim StrVal(4) As String
            StrVal = Split(Value, "|")
            If StrVal.Length >= ForMenuOrScreenOrPathOrRights Then
                FnRetPageHdnVal = StrVal(ForMenuOrScreenOrPathOrRights - 1)
            Else
                FnRetPageHdnVal = ""
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    Private Function FnGetUnAuthorizedId(ByVal ScrId As String, ByVal KeyFields As String)
        Try
            Dim StrVal(2) As String
            Dim StrUnqID As String
            ' The user's unique id is taken from session and the lookup is delegated to
            ' objUIFunctions along with the screen and key fields.
            StrUnqID = Session("UNQID")
            StrVal = objUIFunctions.FnGetUnAuthorizedId(StrUnqID, ScrId, KeyFields)
            FnGetUnAuthorizedId = StrVal
        Catch ex As Exception
            Throw
        End Try
    End Function

    Private Function FnInitScrSessions()
        Try
            Dim StrHdnPageQrySTringVal As String
            ' The old hidden value is read before rebuilding, so any query string part that is
            ' missing or empty on a postback falls back to the value carried in the form.
            StrHdnPageQrySTringVal = HdnPageQryStrVal.Value
            If Not Request.QueryString("MID") = "" Then
                HdnPageQryStrVal.Value = Request.QueryString("MID") + "|"
            Else
                ' The result is always "MID|SCR|MPT|ACR", so later FnRetPageHdnVal calls with
                ' indexes 1 to 4 line up with these parts.
                HdnPageQryStrVal.Value = FnRetPageHdnVal(StrHdnPageQrySTringVal, 1) + "|"
            End If
            If Not Request.QueryString("SCR") = "" Then
                HdnPageQryStrVal.Value += Request.QueryString("SCR") + "|"
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(StrHdnPageQrySTringVal, 2) + "|"
            End If
            If Not Request.QueryString("MPT") = "" Then
                HdnPageQryStrVal.Value += Request.QueryString("MPT") + "|"
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(StrHdnPageQrySTringVal, 3) + "|"
            End If
            If Not Request.QueryString("ACR") = "" Then
                HdnPageQryStrVal.Value += Request.QueryString("ACR")
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(StrHdnPageQrySTringVal, 4)
            End If
            If Not FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) = "" Then
                HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

#End Region

#Region "Control Properties Set or Get"

    Private Function FnRtnBlnValue(ByVal Ctrl As Object) As String
        Try
            ' Late-bound, so any control exposing a Checked property works; the result is "Y" or
            ' "N".
            If Ctrl.Checked = True Then
                FnRtnBlnValue = "Y"
            Else
                FnRtnBlnValue = "N"
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    Private Function FnSetBlnValue(ByRef Ctrl As Object, ByVal CtrlValue As String)
        Try

            ' Only an exact "Y" checks the control; "y", "" or any other value clears it.
            If CtrlValue = "Y" Then
                Ctrl.Checked = True
            Else
                Ctrl.Checked = False
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    Function FnChkDBNull(ByVal strValue, ByVal StrType)
        Try
            ' The type name is matched without regard to case or surrounding spaces; a DB null
            ' becomes "" for String and 0 for the listed numeric types.
            Select Case UCase(Trim(StrType))
                Case UCase("String")
                    If IsDBNull(strValue) Then strValue = ""
                Case UCase("Int16"), UCase("Int32"), UCase("Int64"), UCase("Double")
                    If IsDBNull(strValue) Then strValue = 0
            End Select
            ' Line breaks are stripped in every case and the result is trimmed, e.g. "ab" CR LF
            ' "cd " becomes "abcd".
            strValue = Replace(strValue, Chr(13) & Chr(10), "")
            strValue = Replace(strValue, Chr(13), "")
            strValue = Replace(strValue, Chr(10), "")
            FnChkDBNull = Trim(strValue)
        Catch ex As Exception
            Throw
        End Try
    End Function

    Private Function FnVerifyChildPage()
        Try
            ' A missing CHILD parameter means not a child page; a value other than YES or NO
            ' leaves IsChildPage as it was, and the result is kept in ViewState either way.
            If Request.QueryString("CHILD") Is Nothing Then
                IsChildPage = False
            ElseIf Request.QueryString("CHILD") = "YES" Then
                IsChildPage = True
            ElseIf Request.QueryString("CHILD") = "NO" Then
                IsChildPage = False
            End If
            ViewState("IsChildPage") = IsChildPage
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "Action After Child Close"

    Private Function FnGetItAction()
        Try
            Dim StrHdnVal As String
            ' The screen part of the hidden query string value is the prefix for the session keys
            ' set for this screen.
            StrHdnVal = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            ' Both the parent toolbar action and the CALLED key string must be in session; the
            ' action is copied into evOprtnTag before the key fields are applied and their toolbar
            ' action replayed.
            If Session(StrHdnVal + "PrntTlBarAXN") IsNot Nothing Then
                If Session(StrHdnVal + "CALLED") IsNot Nothing Then
                    FnChangeColValues("evOprtnTag", Session(StrHdnVal + "PrntTlBarAXN"), False)
                    ProcRetKeyFldValFrmSes(Session(StrHdnVal + "CALLED"))
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

#End Region

#Region "Task Groups"
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String
        Try
            Dim i As Integer, dr As DataRow, StrCtlId As String, StrEnable As String, StrEviable As String, StrReadOnly As String
            Dim StrCleanUpCtls As String, StrFocusToCtrl As String, StrRowHide As String
            ' Each TBLOMTASK row with a non-empty CTLID adds one FnTaskGroupsProp call, ending in
            ' CR LF, with its flag columns lower-cased.
            For i = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                dr = dsFlds.Tables("TBLOMTASK").Rows(i)
                StrCtlId = ""
                StrCtlId = Trim(FnChkDBNull(dr("CTLID"), "String"))
                StrEnable = LCase(Trim(FnChkDBNull(dr("ENABLE"), "String")))
                StrEviable = LCase(Trim(FnChkDBNull(dr("VISIBLE"), "String")))
                StrReadOnly = LCase(Trim(FnChkDBNull(dr("READONLY"), "String")))
                StrRowHide = LCase(Trim(FnChkDBNull(dr("ROWHIDE"), "String")))
                StrCleanUpCtls = LCase(Trim(FnChkDBNull(dr("CLEARCTL"), "String")))
                StrFocusToCtrl = Trim(FnChkDBNull(dr("FOCUSTOCTRL"), "String"))
                If StrCtlId <> "" Then
                    FnOMTaskGroupsProp += "FnTaskGroupsProp('" + StrCtlId + "','" + StrEnable + "','" + StrEviable + "','" + StrReadOnly + "','" + StrRowHide + "','" + StrCleanUpCtls + "')" + ControlChars.CrLf
                    ' SetFocus runs for each row naming a focus target, and ViewState keeps the
                    ' last such target.
                    If StrFocusToCtrl <> "" Then
                        ViewState("FocusToCtrl") = StrFocusToCtrl
                        SetFocus(StrFocusToCtrl)
                    End If
                End If
                dr = Nothing
            Next
        Catch ex As Exception
            Throw
        End Try
    End Function
    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet)
        Try
            Dim StrOMTaskGroip As String
            StrOMTaskGroip = FnOMTaskGroupsProp(dsFlds)
            ' The script is saved in ViewState in both branches; only the flag passed to
            ' ProcRegStartOMTask differs, depending on whether an "OMTask" startup script is
            ' already registered.
            If StrOMTaskGroip <> "" Then
                If Not IsStartupScriptRegistered("OMTask") Then
                    ViewState("OMTaskGroup") = StrOMTaskGroip
                    ProcRegStartOMTask(StrOMTaskGroip, False)
                Else
                    ViewState("OMTaskGroup") = StrOMTaskGroip
                    ProcRegStartOMTask(StrOMTaskGroip, True)
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "Resource Bundle Caption Assignment"

    Private Function FnAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String
        Dim Xnds As XmlNodeList, Xnd As XmlNode, StrCaptnFlag As Boolean
        Try
            StrCaptnFlag = False
            ' In VB an empty string equals Nothing, so an empty resource value also leaves the
            ' caption unchanged.
            If Not ResValue = Nothing Then
                Dim XPathCtlName As String
                ' Selects the DETAIL/Table row whose PageCtlName equals StrName; its
                ' PageCtlCaption text is replaced, and the resource value is returned only when
                ' that replacement took place.
                XPathCtlName = "DETAIL/Table[PageCtlName='" + StrName + "']/PageCtlName"
                Xnd = xmlDoc.SelectSingleNode(XPathCtlName)
                If Not IsNothing(Xnd) Then
                    Xnds = Xnd.ParentNode.SelectNodes("PageCtlCaption")
                    If Xnds.Count > 0 Then
                        Xnds.Item(0).InnerText = ResValue
                        StrCaptnFlag = True
                    End If
                End If
            End If
            If StrCaptnFlag Then
                FnAsgnCaptn = ResValue
            Else
                FnAsgnCaptn = strCaptn
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

#End Region

#Region "Assign OM Session Value to HttpSession"

    Private Function FnAssgnSessValFrmOM()
        Try
            Dim StrSessionVlues As String
            Dim StrSesnVals() As String, i As Integer
            ' evOMSessionValue holds comma-separated "key|value" pairs, e.g. "A|1,,B|2" sets
            ' Session("A") to "1" and Session("B") to "2"; empty entries and empty keys are
            ' skipped.
            If Not FnRtnColValue("evOMSessionValue") = "" Then
                StrSessionVlues = FnRtnColValue("evOMSessionValue")
                StrSesnVals = FnSplit(StrSessionVlues, ",")
                For i = 0 To StrSesnVals.Length - 1
                    If Not StrSesnVals(i) = "" Then
                        Dim StrOMvalue(2) As String
                        StrOMvalue = FnSplit(StrSesnVals(i), "|")
                        If Not StrOMvalue(0) = "" Then
                            Session(StrOMvalue(0)) = StrOMvalue(1)
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "Splits Value for Array"
    Private Function FnSplit(ByVal Value As String, ByVal Splitter As String) As String()
        Try
            FnSplit = Split(Value, Splitter)
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "Control Specific Tasks on OnChange"
    Private Function FnCtlSpecTasks(ByVal CtlID As String)
        Try
            With CtlID
            End With
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "Follow up Toolbar Action"
    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False)
        Try
            Dim StrSplit() As String, StrValSplit() As String
            If IsFrmErrMsg = False Then
                If HdnDynTlBrChange.Value <> "" Then
                    ' The part before the first "#" is the toolbar action the dynamic change
                    ' belongs to.
                    StrSplit = Split(HdnDynTlBrChange.Value, "#")
                    ' On a normal pass, a change meant for a different action than the current one
                    ' is set aside in ViewState and cleared from the form.
                    If StrSplit(0) <> ToolTxt.Value Then
                        ViewState("DynTlBar") = HdnDynTlBrChange.Value
                        HdnDynTlBrChange.Value = ""
                    End If
                End If
            Else
                If ViewState("DynTlBar") <> "" Then
                    StrValSplit = Split(CType(ViewState("DynTlBar"), String), "#")
                    ' When called from the error message path, the stored change is put back only
                    ' if it belongs to the action now current, and the stored copy is then
                    ' cleared.
                    If StrValSplit(0) = ToolTxt.Value Then
                        HdnDynTlBrChange.Value = ViewState("DynTlBar")
                        ViewState("DynTlBar") = ""
                    End If
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "Assign Key Fields from Other Screen to Current Screen"
    ''' <summary>
    ''' After splitting on StrSeperator, part 2 is the operation and part 3 the screen id. Fewer
    ''' than three parts sets ToolTxt to "Z" without running an action.
    ''' </summary>
    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)
        Try
            Dim KeyFlds() As String
            Dim i As Integer, StrOperation As String
            KeyFlds = Split(KeyWords, StrSeperator)
            ' Only index 3 is used, so any parts after the fourth are ignored; e.g. parts
            ' "a","b","N","S01" set TXTScrId to "S01" and run action "N".
            For i = 3 To KeyFlds.Length - 1
                Select Case i
                    Case 3
                        TXTScrId.Text = KeyFlds(3).ToString
                End Select
            Next
            If KeyFlds.Length > 2 Then ' If the Record is Available and Success Run
                StrOperation = KeyFlds(2)
                Select Case StrOperation
                    ' A returned "C" leaves ToolTxt at "C" but runs the toolbar as action "M".
                    Case "C"
                        ToolTxt.Value = KeyFlds(2)
                        FnToolbarActions("M", True)
                    ' An empty operation falls back to "Z", the same value used when there are too
                    ' few parts.
                    Case ""
                        ToolTxt.Value = "Z"
                        FnToolbarActions("Z", True)
                    Case Else
                        ToolTxt.Value = KeyFlds(2)
                        FnToolbarActions(ToolTxt.Value, True)
                End Select
            Else
                ToolTxt.Value = "Z"
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

#End Region
End Class
End Namespace
