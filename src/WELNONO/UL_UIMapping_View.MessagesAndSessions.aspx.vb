' Helper routines for a mapping screen: reading and writing named entries in the ColnEntVar array,
' showing an ERRMSG XML message through a client script, tracking page context in hidden fields
' and view state, and turning TBLOMTASK rows into client calls. FnShowMsgPage parses the page
' field StrRtnErrMsg, chooses button settings from a MSGBOXSET element or from the action code,
' and registers a startup script. FnInitScrSessions fills the pipe-separated HdnPageQryStrVal
' field that FnGetItAction and FnRetPageHdnVal later read, so it has to run first. FnGetItAction
' can replay a parent page's toolbar action through ProcRetKeyFldValFrmSes. Every method wraps its
' body in Try/Catch and rethrows any error unchanged.
Imports Microsoft.VisualBasic
Imports System
Imports System.Xml
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web

Namespace WELNONO
Partial Public Class UL_UIMapping_View
    Inherits System.Web.UI.Page

    'trascation collection for Mapping tables.

#Region "Collection functions used for loading Mapping table values "
    ''' <summary>
    ''' Finds every ColnEntVar entry whose NAME key equals ItemName and replaces its INNERTEXT
    ''' value, or appends to it when Append is True (for example "ab" with ItemValue "c" gives
    ''' "abc"). Each entry is handled as a keyed collection, so the value is replaced by removing
    ''' the INNERTEXT key and adding it back.
    ''' </summary>
    Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)
        Try
            Dim ContUBound As Integer
            ContUBound = UBound(ColnEntVar) 'to get the last index of the collections OBJECTS

            Dim ContCount As Integer
            Dim RetVal As Object
            For ContCount = 0 To ContUBound
                ' Matching does not stop at the first hit, so duplicate names are all updated.
                If ColnEntVar(ContCount).Item("NAME") = ItemName Then
                    RetVal = ColnEntVar(ContCount).Item("INNERTEXT")
                    ColnEntVar(ContCount).Remove("INNERTEXT")
                    If Append Then
                        ColnEntVar(ContCount).Add(RetVal + ItemValue, "INNERTEXT") 'key
                    Else
                        ColnEntVar(ContCount).Add(ItemValue, "INNERTEXT") 'key
                    End If
                End If
            Next
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns the INNERTEXT of the first entry whose NAME equals ItemName. It returns "" when
    ''' ColnEntVar is Nothing or when no entry matches.
    ''' </summary>
    Function FnRtnColValue(ByVal ItemName As String) As String
        Try
            Dim ContUBound As Integer
            FnRtnColValue = ""
            If Not IsNothing(ColnEntVar) Then
                ContUBound = UBound(ColnEntVar) 'to get the last index of the collections OBJECTS
                Dim ContCount As Integer
                For ContCount = 0 To ContUBound
                    If ColnEntVar(ContCount).Item("NAME") = ItemName Then
                        Return ColnEntVar(ContCount).Item("INNERTEXT")
                    End If
                Next
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

#End Region


#Region " Function to Parse the string and get the parameter value based on the paramenter name "
    ''' <summary>
    ''' Reports whether the ERRMSG root has at least one child element named MsgType. Callers
    ''' upper-case both the XML and the tag name, so "BRExceptions" is matched as BREXCEPTIONS. A
    ''' document without an ERRMSG root makes XNodeRes Nothing, and the next line then throws.
    ''' </summary>
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Try
            Dim XNodeMsg, XNodeRes As XmlNode
            Dim XDoc As XmlDocument
            Dim intMsgCount As Integer
            XDoc = New XmlDocument
            XDoc.XmlResolver = Nothing
            XDoc.LoadXml(StrXML)
            XNodeRes = XDoc.SelectSingleNode("ERRMSG")
            intMsgCount = XNodeRes.SelectNodes(MsgType).Count
            ' When there are no matches the function falls through and returns the Boolean
            ' default, False.
            If intMsgCount > 0 Then
                Return True
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Copies the BTNTYPE, DEFFOCUS and DEFEVENT texts from ERRMSG/MSGBOXSET into the ByRef
    ''' arguments. FnShowMsgPage calls it only after checking that MSGBOXSET exists.
    ''' </summary>
    Private Function FnMsgBoxSettings(ByVal XDoc As XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, _
                                         ByRef StrDefEvent As String)
        Try
            Dim XNodeMsg As XmlElement
            XNodeMsg = XDoc.SelectSingleNode("ERRMSG").Item("MSGBOXSET")
            StrBtnType = XNodeMsg.Item("BTNTYPE").InnerText
            StrDefFocus = XNodeMsg.Item("DEFFOCUS").InnerText
            StrDefEvent = XNodeMsg.Item("DEFEVENT").InnerText
            XNodeMsg = Nothing
        Catch ex As Exception
            Throw
        End Try
    End Function

#End Region
    'Procedure Name    :   FnShowMsgPage
    'Creation Date     :   06-Oct-2007
    'Description       :   Function to Show the Error message 
    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)
        Try
            Dim strScript As String
            Dim XDoc As XmlDocument
            Dim XNode As XmlNode
            Dim StrBtnType, StrDefFocus, StrDefEvent, StrScrType As String
            Dim BlnHasPrcs, BlnMsgExist As Boolean

            ' The resolver is cleared before loading, so no external resources are fetched while
            ' the message XML is parsed.
            XDoc = New XmlDocument
            XDoc.XmlResolver = Nothing
            XDoc.LoadXml(StrRtnErrMsg)

            XNode = XDoc.SelectSingleNode("ERRMSG")
            ' A MSGBOXSET element in the message overrides the defaults based on the action code
            ' that follow.
            If XNode.SelectNodes("MSGBOXSET").Count > 0 Then
                FnMsgBoxSettings(XDoc, StrBtnType, StrDefFocus, StrDefEvent)
            Else
                ' Action codes without a case here leave the three button strings unset.
                Select Case Action
                    Case "F", "V", "D", "N", "M", "R", "H", "G", "U", "E", "PB", "Z"
                        StrBtnType = "ok"
                        StrDefFocus = "ok"
                        StrDefEvent = "ok"
                    Case "C", "A"
                        'In Close or Add or Modify or Close action If We find Exceptions in the XML then Popup needs to be displayed for user conformation
                        BlnMsgExist = FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("BRExceptions"))
                        If BlnMsgExist Then
                            StrRtnErrMsg = FnSetTagValue(StrRtnErrMsg, "MSGVALUE", " Do You Want to Continue? ")
                            StrBtnType = "yesno"
                            StrDefFocus = "yes"
                            StrDefEvent = "no"
                        Else
                            StrBtnType = "ok"
                            StrDefFocus = "ok"
                            StrDefEvent = "ok"
                        End If
                End Select
            End If
            '---------------------------------------------------------
            If (Action = "E" And FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "") Then
                FnRetriveFromDs()
            Else
                ' Each argument is JavaScript-string encoded so that quotes or line breaks in the
                ' XML cannot break the single-quoted literals of the FnDispMsg call.
                strScript = "<SCRIPT language='javascript'>FnDispMsg('" & HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) & "','','','" & HttpUtility.JavaScriptStringEncode(StrBtnType) & "', 'Alert',true,'" & HttpUtility.JavaScriptStringEncode(StrDefFocus) & "','" & HttpUtility.JavaScriptStringEncode(StrDefEvent) & "');"
                '-----------------------------------------------------------------------------------------
                If AfterTbAction And FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("Process")) Then
                    ' The screen type comes from view state when it holds a non-empty value, since
                    ' an empty string compares equal to Nothing here. Otherwise it is Y for pages
                    ' with a child page and N for the rest.
                    If ViewState("ScrType") <> Nothing Then
                        StrScrType = ViewState("ScrType")
                    Else
                        If blnHasChildPage Then
                            StrScrType = "Y"
                        Else
                            StrScrType = "N"
                        End If

                    End If
                    HdnScrType.Value = Trim(StrScrType)
                    strScript = strScript + "FnAfterTBaction('" + HttpUtility.JavaScriptStringEncode(Trim(StrScrType)) + "');"
                Else
                    If FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("Validations")) Then
                        ToolTxt.Value = ViewState("PreTBAction")
                        If ViewState("ScrType") <> Nothing Then
                            StrScrType = ViewState("ScrType")
                        Else
                            If blnHasChildPage Then
                                StrScrType = "Y"
                            Else
                                StrScrType = "N"
                            End If

                        End If
                        HdnScrType.Value = Trim(StrScrType)
                        strScript = strScript + "objTB.Build('" + HttpUtility.JavaScriptStringEncode(Trim(StrScrType)) + "');"
                        strScript = strScript + "objTB.fnChangeTBBtn('" + HttpUtility.JavaScriptStringEncode(Trim(StrScrType)) + "');"

                    End If
                End If
                '------------------------------------------------------------------------------------------

                strScript = strScript & "</SCRIPT>"
                ' The script is registered under the fixed key ErrorMsg, so a second registration
                ' under that key in the same request is ignored.
                RegisterStartupScript("ErrorMsg", strScript)
                ' The final message, including any appended question, is kept in view state for
                ' the next postback.
                ViewState("StrRtnErrMsg") = StrRtnErrMsg
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Loads XMLStr, sets the first element named TagName to the current MSGVALUE text followed by
    ''' value, and returns the whole document. For example, "Has exceptions." becomes "Has
    ''' exceptions. Do You Want to Continue? ". Assigning InnerXml parses the text as markup, and a
    ''' document with no TagName element throws.
    ''' </summary>
    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        Try
            Dim XDoc As XmlDocument
            Dim XNode As XmlElement
            Dim XList As XmlNodeList
            Dim intCtr As Integer
            XDoc = New XmlDocument
            XDoc.XmlResolver = Nothing
            XDoc.LoadXml(XMLStr)
            XNode = XDoc.GetElementsByTagName(TagName).Item(0)
            XNode.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") + value
            Return XDoc.InnerXml
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns the inner XML of the first element named TagName anywhere in the document, markup
    ''' included, or "" when there is no such element.
    ''' </summary>
    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
        Try
            Dim XDoc As XmlDocument
            Dim XList As XmlNodeList
            XDoc = New XmlDocument
            XDoc.XmlResolver = Nothing
            XDoc.LoadXml(Str)
            XList = XDoc.GetElementsByTagName(TagName)
            If XList.Count > 0 Then
                FnGetTagValue = XList(0).InnerXml
            Else
                FnGetTagValue = ""
            End If

        Catch ex As Exception
            Throw
        End Try
    End Function
#Region "Parse the Page Session Data maintained in Hidden Field"
    ''' <summary>
    ''' Reads one 1-based field from a pipe-separated value laid out as MID|SCR|MPT|ACR. For
    ''' example, "M1|S2|P3|R4" with position 2 gives "S2", and position 5 gives "". An empty Value
    ''' splits into one empty field, so every position gives "".
    ''' </summary>
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        Try
            Dim StrTemp(4) As String
            StrTemp = Split(Value, "|")
            If StrTemp.Length >= ForMenuOrScreenOrPathOrRights Then
                FnRetPageHdnVal = StrTemp(ForMenuOrScreenOrPathOrRights - 1)
            Else
                FnRetPageHdnVal = ""
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region 'Parse the Page Session Data maintained in Hidden Field
    '******************************************************************************
    'Procedure Name	   : FnGetUnAuthorizedId
    'Purpose           : Get Unauthorized id
    'Date              : Apr 20, 2006
    '******************************************************************************
    Private Function FnGetUnAuthorizedId(ByVal ScrId As String, ByVal KeyFields As String)
        Try
            Dim StrUnAuthKeyVal(2) As String
            Dim StrUnqId As String
            StrUnqId = Session("UNQID")
            StrUnAuthKeyVal = objUIFunctions.FnGetUnAuthorizedId(StrUnqId, ScrId, KeyFields)
            Return StrUnAuthKeyVal
        Catch ex As Exception
            Throw
        End Try
    End Function
#Region "Initialize Page Session Data maintained in Hidden Field "
    ''' <summary>
    ''' Rebuilds HdnPageQryStrVal as MID|SCR|MPT|ACR. Each part comes from the query string when it
    ''' is present and otherwise from the same position of the previous value, so the context
    ''' survives requests that lack some parameters.
    ''' </summary>
    Private Function FnInitScrSessions()
        Try
            Dim StrTemp As String
            ' The old value is captured before the field is overwritten, because every fallback
            ' below reads positions from it.
            StrTemp = HdnPageQryStrVal.Value
            If Not Request.QueryString("MID") = "" Then
                HdnPageQryStrVal.Value = Request.QueryString("MID") & "|"
            Else
                ' For example, an old value "M1|S1|P1|R1" and a query string with only SCR=S2
                ' produce "M1|S2|P1|R1".
                HdnPageQryStrVal.Value = FnRetPageHdnVal(StrTemp, 1) & "|"
            End If
            If Not Request.QueryString("SCR") = "" Then
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & Request.QueryString("SCR") & "|"
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & FnRetPageHdnVal(StrTemp, 2) & "|"
            End If
            If Not Request.QueryString("MPT") = "" Then
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & Request.QueryString("MPT") & "|"
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & FnRetPageHdnVal(StrTemp, 3) & "|"
            End If
            If Not Request.QueryString("ACR") = "" Then
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & Request.QueryString("ACR")
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & FnRetPageHdnVal(StrTemp, 4)
            End If
            ' A non-empty fourth part (ACR) is also copied into HdnStrTag.
            If Not (FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) = "") Then
                HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region 'Initialize Page Session Data maintained in Hidden Field 

    'Procedure Name	   :FnRtnBlnValue
    'Purpose           : Return Boolean Value
    'Date              : Jun 01, 2006
    '**********************************************************************************
    Private Function FnRtnBlnValue(ByVal Ctrl) As String
        Try
            If Ctrl.Checked = True Then
                Return "Y"
            Else
                Return "N"
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    'Procedure Name	   :FnSetBlnValue
    'Purpose           : Set Boolean Value Based on Status Value
    'Date              : Jun 01, 2006
    '**********************************************************************************
    Private Function FnSetBlnValue(ByRef Ctrl As Object, ByVal CtrlValue As String)
        Try
            If CtrlValue = "Y" Then
                Ctrl.Checked = True
            Else
                Ctrl.Checked = False
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Replaces DBNull with "" for String and with 0 for Int16, Int32, Int64 and Double, matched
    ''' without regard to case. It then strips CR/LF pairs and lone CR or LF characters and trims
    ''' the result, so "ab" &amp; vbCrLf &amp; "c " gives "abc".
    ''' </summary>
    Function FnChkDBNull(ByVal strValue, ByVal StrType)
        Try
            Dim strTypeValue As String
            strTypeValue = UCase(Trim(StrType))
            Select Case strTypeValue
                Case UCase("String")
                    If IsDBNull(strValue) Then
                        strValue = ""
                    End If
                Case UCase("Int16"), UCase("Int32"), UCase("Int64"), UCase("Double")
                    If IsDBNull(strValue) Then
                        strValue = 0
                    End If
                Case Else
                    'do Nothing
            End Select
            ' The CR/LF pair is removed before the single characters.
            strValue = Replace(strValue, vbNewLine, "")
            strValue = Replace(strValue, vbCr, "")
            strValue = Replace(strValue, vbLf, "")
            FnChkDBNull = Trim(strValue)
        Catch ex As Exception
            Throw
        End Try
    End Function
#Region "Verify query string contains Child page flag"
    ''' <summary>
    ''' Sets IsChildPage from the CHILD query value: absent or "NO" gives False and "YES" gives
    ''' True. Any other value leaves the current flag as it is. The result is kept in view state.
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
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region 'Verify query string contains Child page flag
#Region "Retrive action type"
    ''' <summary>
    ''' Uses the SCR part of HdnPageQryStrVal as the parent page name that prefixes the session
    ''' keys.
    ''' </summary>
    Private Function FnGetItAction()
        Try
            Dim ParentPage As String
            ParentPage = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            ' Nothing happens unless the parent has stored both a toolbar action and a CALLED key
            ' string in the session.
            If Session(ParentPage & "PrntTlBarAXN") Is Nothing Then

            Else
                If Not (Session(ParentPage & "CALLED") Is Nothing) Then
                    ' The parent's action is written to evOprtnTag before the key string is
                    ' replayed, so the value is already set when the toolbar action runs.
                    FnChangeColValues("evOprtnTag", Session(ParentPage & "PrntTlBarAXN"), False)
                    ProcRetKeyFldValFrmSes(Session(ParentPage & "CALLED"))
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region
    ''' <summary>
    ''' Turns each TBLOMTASK row with a non-empty CTLID into one line of client script. For example,
    ''' a row with CTLID txtA and ENABLE "Y" yields FnTaskGroupsProp('txtA','y',...) followed by
    ''' CRLF. The flag values are lower-cased and the lines are concatenated in row order.
    ''' </summary>
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String
        Try
            Dim intRow As Integer
            Dim ctlId As String
            Dim ctlStrings As String
            Dim RowCount As Integer
            Dim dr As DataRow
            Dim ctlBlock As String
            RowCount = dsFlds.Tables("TBLOMTASK").Rows.Count() - 1
            For intRow = 0 To RowCount
                dr = dsFlds.Tables("TBLOMTASK").Rows(intRow)

                ctlId = ""
                ctlId = Trim(FnChkDBNull(dr("CTLID"), "String"))
                'This is to retrieve from tbl_omtasks table
                Dim ctlEnable As String = LCase(Trim(FnChkDBNull(dr("ENABLE"), "String")))
                Dim ctlVisible As String = LCase(Trim(FnChkDBNull(dr("VISIBLE"), "String")))
                Dim ctlReadOnly As String = LCase(Trim(FnChkDBNull(dr("READONLY"), "String")))
                Dim ctlRowHide As String = LCase(Trim(FnChkDBNull(dr("ROWHIDE"), "String")))
                Dim ctlClearCtl As String = LCase(Trim(FnChkDBNull(dr("CLEARCTL"), "String")))
                Dim FocusThisCtl As String = Trim(FnChkDBNull(dr("FOCUSTOCTRL"), "String"))
                If Not (ctlId = "") Then
                    ' The function's own name is read here as its return variable, which is never
                    ' assigned, so ctlStrings holds only this row's call.
                    ctlStrings = FnOMTaskGroupsProp & _
                          "FnTaskGroupsProp('" & ctlId & "','" & ctlEnable & "','" & ctlVisible & "','" & ctlReadOnly & "','" & ctlRowHide & "','" & ctlClearCtl & "')" + vbCrLf
                    ctlBlock = ctlBlock & ctlStrings
                    ' Each row that names a focus control overwrites FocusToCtrl, so the last such
                    ' row decides the saved value.
                    If Not (FocusThisCtl = "") Then
                        ViewState("FocusToCtrl") = FocusThisCtl
                        SetFocus(FocusThisCtl)
                    End If
                End If
                dr = Nothing
            Next
            Return ctlBlock
        Catch ex As Exception
            Throw
        End Try
    End Function

    '**********************************************************************************
    'Procedure Name	:	FnGetOMTaskGroup
    'Purpose			    :	Get Object Mapping Task Groups to Save into clntOMTaskGroup
    'Date				      :	Apr 20, 2006
    '**********************************************************************************
    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet)
        Try
            Dim CtlString As String
            CtlString = FnOMTaskGroupsProp(dsFlds)
            If Not CtlString = "" Then
                If IsStartupScriptRegistered("OMTask") = False Then
                    ViewState("OMTaskGroup") = CtlString
                    ProcRegStartOMTask(CtlString, False)
                Else
                    ViewState("OMTaskGroup") = CtlString
                    ProcRegStartOMTask(CtlString, True)
                End If

            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Writes ResValue into the PageCtlCaption sibling of the DETAIL/Table row whose PageCtlName
    ''' equals StrName, and returns ResValue. If ResValue is empty, or no such row or caption node
    ''' exists, the document is unchanged and strCaptn is returned.
    ''' </summary>
    Private Function FnAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal strCaptn As String, ByVal StrName As String, _
                                ByVal ResValue As String) As String
        Try
            Const ChildName As String = "PageCtlCaption"
            Dim XPreName As String
            Dim XFulPath As String
            Dim Ready As Boolean
            Dim iPath() As String
            Dim PathNode As XmlNode
            Dim ChildNodeList As XmlNodeList
            Dim cnt As Integer
            Dim IsNameExt As Boolean
            Dim sIndex As Integer
            Dim Id As String
            Dim IdCollection As Hashtable

            Ready = False
            ' An empty string compares equal to Nothing here, so an empty ResValue also skips the
            ' update.
            If Not ResValue = Nothing Then
                ' The path starts from the document node, so the root element has to be DETAIL.
                XPreName = "DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName"

                PathNode = xmlDoc.SelectSingleNode(XPreName)
                If Not IsNothing(PathNode) Then
                    ChildNodeList = PathNode.ParentNode.SelectNodes(ChildName)
                    If ChildNodeList.Count > 0 Then
                        ChildNodeList.Item(0).InnerText = ResValue
                        Ready = True
                    End If
                End If
            End If

            If Ready Then
                Return ResValue
            Else
                Return strCaptn
            End If

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Copies the comma-separated key|value pairs held in evOMSessionValue into the session. For
    ''' example, "A|1,B|2" sets Session("A") to "1" and Session("B") to "2". Empty items and items
    ''' with an empty key are skipped.
    ''' </summary>
    Private Function FnAssgnSessValFrmOM()
        Try
            If Not FnRtnColValue("evOMSessionValue") = "" Then
                Dim StrSessVal() As String
                Dim StrCnt As Integer
                StrSessVal = FnSplit(FnRtnColValue("evOMSessionValue"), ",")
                StrCnt = StrSessVal.Length - 1
                For i As Integer = 0 To StrCnt
                    If Not StrSessVal(i) = "" Then
                        Dim StrTemp(2) As String
                        StrTemp = FnSplit(StrSessVal(i), "|")
                        If Not StrTemp(0) = "" Then
                            ' Only the first two parts are used, so "K|v|w" stores "v". An item
                            ' without a pipe has no second part and throws here.
                            Session(StrTemp(0)) = StrTemp(1)
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Thin wrapper over the Visual Basic Split function.
    ''' </summary>
    Private Function FnSplit(ByVal Value As String, ByVal Splitter As String) As String()
        Try
            Dim MyValue() As String
            MyValue = Split(Value, Splitter)
            Return MyValue
        Catch ex As Exception
            Throw
        End Try
    End Function

#Region "Screen Control Specific Tasks "
    Private Function FnCtlSpecTasks(ByVal CtlID As String)
        Try
            Select Case CtlID

            End Select

        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region 'Screen Control Specific Tasks

#Region "Page Level Change Watch Implementation"
    ''' <summary>
    ''' Parks and restores the '#'-separated HdnDynTlBrChange value, whose first part is compared
    ''' with the current toolbar action in ToolTxt.
    ''' </summary>
    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False)
        Try
            Dim StrTemp() As String
            Dim StrCntrls() As String
            If IsFrmErrMsg = False Then
                ' On a normal call, a pending change recorded for a different action is moved into
                ' view state and the hidden field is cleared.
                If Not (HdnDynTlBrChange.Value = "") Then
                    StrTemp = Split(HdnDynTlBrChange.Value, "#")
                    If Not (StrTemp(0) = ToolTxt.Value) Then
                        ViewState("DynTlBar") = HdnDynTlBrChange.Value
                        HdnDynTlBrChange.Value = ""
                    End If
                End If
                'change in control value
            Else
                ' When called from the error-message path, a parked value whose action matches
                ' ToolTxt again is moved back into the hidden field and cleared from view state.
                If ViewState("DynTlBar") <> "" Then
                    StrCntrls = Split(ViewState("DynTlBar"), "#")
                    If StrCntrls(0) = ToolTxt.Value Then
                        HdnDynTlBrChange.Value = ViewState("DynTlBar")
                        ViewState("DynTlBar") = ""
                    End If
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region 'Page Level Change Watch Implementation
    ''' <summary>
    ''' Splits KeyWords on StrSeperator. Part 3 gives the screen id and part 2 gives the toolbar
    ''' action to replay.
    ''' </summary>
    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)
        Try
            Dim StrKeyCnt As Integer
            Dim StrKeyVal() As String
            Dim StrVal As String
            Dim i As Integer
            StrKeyVal = Split(KeyWords, StrSeperator)

            StrKeyCnt = StrKeyVal.Length - 1
            ' Only index 3 is acted on in this loop, and higher indices do nothing.
            For i = 3 To StrKeyCnt
                Select Case i
                    Case 3
                        TXTScrId.Text = StrKeyVal(3).ToString
                    Case Else

                End Select
            Next
            If StrKeyVal.Length > 2 Then
                StrVal = StrKeyVal(2)
                Select Case StrVal
                    ' A C action keeps "C" in ToolTxt but runs the toolbar action as M.
                    Case "C"
                        ToolTxt.Value = StrKeyVal(2)
                        FnToolbarActions("M", True)
                    ' An empty action part is treated as Z.
                    Case ""
                        ToolTxt.Value = "Z"
                        FnToolbarActions("Z", True)
                    Case Else
                        ToolTxt.Value = StrKeyVal(2)
                        FnToolbarActions(ToolTxt.Value, True)
                End Select
            Else
                ' With fewer than three parts, ToolTxt is set to Z without running any toolbar
                ' action.
                ToolTxt.Value = "Z"
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

End Class
End Namespace
