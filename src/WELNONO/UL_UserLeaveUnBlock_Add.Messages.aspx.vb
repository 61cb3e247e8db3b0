' Helpers for an ASP.NET page that turn an ERRMSG XML string into a client-side message box and
' carry screen context across postbacks. FnShowMsgPage parses StrRtnErrMsg and takes button
' settings from MSGBOXSET through FnMsgBoxSettings, or from the action code. It may append a
' question through FnSetTagValue, then registers a startup script and saves the final message in
' ViewState. FnInitScrSessions keeps menu, screen, path and rights values as "MID|SCR|MPT|ACR" in
' HdnPageQryStrVal, so FnGetItAction, which reads the screen id from that field, must run after
' it. The other helpers read ColnEntVar values, refill a drop-down, build control-property script
' from a task table, and each Catch block only rethrows.
#Region "Directives"

Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web
Imports System.Xml
Imports Microsoft.VisualBasic
Imports System.Web.HttpContext
Imports System.Data
Imports System.Web.HttpServerUtility
Imports WELNONO.SAM.OM
Imports WELNONO.SAM.DAL
Imports WELNONOFRW.FRW.TTFunctions
Imports WELNONOFRW.FRW.TTXMLMessage
Imports WELNONOFRW.FRW.TTDeveloper
#End Region

Namespace WELNONO
Partial Public Class UL_UserLeaveUnBlock_Add
    Inherits System.Web.UI.Page

    '**********************************************************
    '''*********************   Variables   **********************
    '**********************************************************
    '*****************************************
    '******* Common Variables Define *********
    '*****************************************
    '----- The following are nothing but Screen specific shared variable
    '-----

    Function FnRtnColValue(ByVal ItemName As String) As String
        ' Searches ColnEntVar in order and returns the "INNERTEXT" of the first entry whose "NAME"
        ' equals ItemName, or "" when the array is Nothing or nothing matches.
        Try
            FnRtnColValue = ""

            ' UBound would throw on a Nothing array, so the search only runs once the array
            ' exists.
            If ColnEntVar Is Nothing = False Then
                Dim UBnd As Integer
                Dim ClCount As Integer
                UBnd = UBound(ColnEntVar)
                For ClCount = 0 To UBnd
                    If ColnEntVar(ClCount).Item("NAME") = ItemName Then
                        FnRtnColValue = CStr(ColnEntVar(ClCount).Item("INNERTEXT"))
                        ' Stopping at the first hit means that, with duplicate names, the lowest
                        ' index wins.
                        Exit For
                    End If
                Next ClCount
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Counts the direct children of the ERRMSG root named MsgType and returns True if there is at
    ''' least one, else the default False. Callers upper-case both the XML and the type, so
    ''' "BRExceptions" is looked up as BREXCEPTIONS. A document without an ERRMSG root leaves
    ''' optionList Nothing, and the SelectNodes call then throws.
    ''' </summary>
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Try
            Dim XDoc As XmlDocument
            Dim optionList As XmlNode
            Dim count As Integer
            Dim objTb As XmlNode
            XDoc = New XmlDocument()
            XDoc.LoadXml(StrXML)
            optionList = XDoc.SelectSingleNode("ERRMSG")
            count = optionList.SelectNodes(MsgType).Count
            If count > 0 Then
                FnIsMsgTypeExist = True
            End If
        Catch

            Throw
        End Try
    End Function
    ''' <summary>
    ''' Copies the BTNTYPE, DEFFOCUS and DEFEVENT texts under ERRMSG/MSGBOXSET into the ByRef
    ''' arguments. It is only called once MSGBOXSET is known to exist, and a missing child element
    ''' makes the InnerText access throw.
    ''' </summary>
    Private Function FnMsgBoxSettings(ByVal XDoc As XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)
        Try
            Dim objNode As XmlElement
            objNode = XDoc.SelectSingleNode("ERRMSG")("MSGBOXSET")

            StrBtnType = objNode("BTNTYPE").innerText
            StrDefFocus = objNode("DEFFOCUS").innerText
            StrDefEvent = objNode("DEFEVENT").innerText

            objNode = Nothing
        Catch

            Throw
        End Try
    End Function
    ''' <summary>
    ''' Requires StrRtnErrMsg to hold ERRMSG XML; the action code only matters when the message
    ''' carries no MSGBOXSET of its own.
    ''' </summary>
    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)
        Try
            Dim v_XDoc As XmlDocument
            Dim v_Child As XmlNode
            Dim v_ErrMsg As String
            Dim v_DtButton As String
            Dim v_DefFocus As String
            Dim v_DefEvent As String
            Dim v_Param As String
            Dim v_TempText As String
            Dim blnExist As Boolean

            v_XDoc = New XmlDocument()
            v_XDoc.LoadXml(StrRtnErrMsg)
            v_Child = v_XDoc.SelectSingleNode("ERRMSG")


            'Check if the MsgBoxSet xmlTag is present or not
            If v_Child.SelectNodes("MSGBOXSET").Count > 0 Then
                Call FnMsgBoxSettings(v_XDoc, v_DtButton, v_DefFocus, v_DefEvent)
            Else
                ' Actions outside both Case lists leave the three settings Nothing, and they then
                ' enter the script as empty strings.
                Select Case Action
                    Case "F", "V", "D", _
                         "N", "M", "R", "H", "G", "U", "E", "PB", "Z"
                        v_DtButton = "ok"
                        v_DefFocus = "ok"
                        v_DefEvent = "ok"

                    Case "C", "A"
                        'If the Confirm message contains BRException then "Yes" should be default value and "No,Yes " value should be show
                        'If the Confirm message contains VAlidations and BRException then "Yes" should be default value and "No,Yes " value should be show
                        'If the Confirm message contains VAlidations then "No" should be default value and "Yes,No " value should be show
                        blnExist = FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("BRExceptions"))
                        ' With a BREXCEPTIONS child the box becomes a yes/no confirmation: an
                        ' MSGVALUE of "Limit exceeded" becomes "Limit exceeded Do You Want to
                        ' Continue? ". Without that child an ok box is used.
                        If blnExist = True Then

                            ' StrRtnErrMsg itself is rewritten, so both the script and the
                            ' ViewState copy carry the appended question.
                            StrRtnErrMsg = FnSetTagValue(StrRtnErrMsg, "MSGVALUE", " Do You Want to Continue? ")
                            v_DtButton = "yesno"
                            v_DefFocus = "yes"
                            v_DefEvent = "no"
                        Else
                            v_DtButton = "ok"
                            v_DefFocus = "ok"
                            v_DefEvent = "ok"
                        End If
                End Select


            End If

            ' An "E" action with an empty MSGVALUE shows no box: FnRetriveFromDs runs and the
            ' method leaves before any script is registered or ViewState is updated. Because And
            ' does not short-circuit, the message is parsed for every action.
            If Action = "E" And FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "" Then
                Call FnRetriveFromDs()
                Exit Function
            End If

            ' JavaScriptStringEncode escapes the XML so that it fits inside the single-quoted
            ' script argument. The script element stays open here so the branches below can append
            ' calls before it is closed.
            v_ErrMsg = "<SCRIPT language='javascript'>" & _
                   "FnDispMsg('" & System.Web.HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) & "','','','" & v_DtButton & "', " & _
                   "'Alert',true,'" & v_DefFocus & "','" & v_DefEvent & "');"

            ' After a toolbar action, a PROCESS child adds an FnAfterTBaction call with the screen
            ' type. That type is ViewState ScrType when set, otherwise "Y" or "N" from
            ' blnHasChildPage.
            If (AfterTbAction = True And FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("Process"))) Then
                If ViewState("ScrType") <> Nothing Then
                    v_TempText = ViewState("ScrType")
                Else
                    If blnHasChildPage = True Then
                        v_TempText = "Y"
                    Else
                        v_TempText = "N"
                    End If
                End If
                HdnScrType.Value = Trim(v_TempText)
                v_ErrMsg = v_ErrMsg + "FnAfterTBaction('" & Trim(v_TempText) & "');"
            ElseIf (FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("Validations"))) Then
                ' On a VALIDATIONS message, the toolbar value saved in ViewState PreTBAction is
                ' put back before the toolbar is rebuilt with the same screen-type rule.
                ToolTxt.Value = ViewState("PreTBAction")
                If ViewState("ScrType") <> Nothing Then
                    v_TempText = ViewState("ScrType")
                Else
                    If blnHasChildPage = True Then
                        v_TempText = "Y"
                    Else
                        v_TempText = "N"
                    End If
                End If

                HdnScrType.Value = Trim(v_TempText)
                v_ErrMsg = v_ErrMsg + "objTB.Build('" & Trim(v_TempText) & "');" & _
                "objTB.fnChangeTBBtn('" & Trim(v_TempText) & "');"
            End If

            v_ErrMsg = v_ErrMsg + "</SCRIPT>"

            ' Uses the fixed key "ErrorMsg", so only the first such script registered in a request
            ' is emitted.
            Call RegisterStartupScript("ErrorMsg", v_ErrMsg)

            ' Stored after any MSGVALUE change, so the next postback sees the message exactly as
            ' it was shown.
            ViewState("StrRtnErrMsg") = StrRtnErrMsg

        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Replaces the content of the first element named TagName with the current MSGVALUE content
    ''' followed by value, whatever TagName is, and returns the re-serialised XML. For example,
    ''' MSGVALUE "A" and value " B" give "A B". If no element is named TagName the cast yields
    ''' Nothing and the assignment throws. Since InnerXml is set, the new text is parsed as markup.
    ''' </summary>
    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        Try
            Dim v_XDoc As XmlDocument
            Dim v_Child As XmlNodeList
            Dim v_Element As XmlElement

            v_XDoc = New XmlDocument()

            v_XDoc.LoadXml(XMLStr)

            v_Element = DirectCast(v_XDoc.GetElementsByTagName(TagName).Item(0), XmlElement)
            v_Element.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") & value

            Return v_XDoc.InnerXml

        Catch

            Throw

        End Try
    End Function
    ''' <summary>
    ''' Returns the InnerXml of the first element named TagName anywhere in the document, so child
    ''' markup and escaped entities come back as written, or "" when there is no such element. Text
    ''' that is not well-formed XML makes LoadXml throw.
    ''' </summary>
    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
        Try
            Dim v_XDoc As XmlDocument
            Dim v_Node As XmlNodeList

            v_XDoc = New XmlDocument()

            v_XDoc.LoadXml(Str)

            v_Node = v_XDoc.GetElementsByTagName(TagName)

            If v_Node.Count > 0 Then
                Return v_Node.Item(0).InnerXml
            Else
                Return ""
            End If
        Catch

            Throw

        End Try

    End Function
    ''' <summary>
    ''' Picks a 1-based position from a pipe-separated value: "M1|S2|P3|R4" with 2 gives "S2", and
    ''' with 5 gives "". An empty Value splits into one empty piece, so position 1 gives "".
    ''' Position 0 passes the length test and then fails on index -1.
    ''' </summary>
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        Try
            Dim arr(4) As String

            arr = Split(Value, "|")

            If arr.Length >= ForMenuOrScreenOrPathOrRights Then
                Return arr(ForMenuOrScreenOrPathOrRights - 1).ToString()
            Else
                Return ""
            End If
        Catch

            Throw

        End Try
    End Function
    Private Function FnGetUnAuthorizedId(ByVal ScrId As String, ByVal KeyFields As String)
        '--
        '-- Returns an array.
        '-- First element contains a boolean flag.
        '-- For each field passed, it will then contain three more elments.
        '-- Those three elements are nothing but Field tag, value tag, Message values 
        '--
        Try
            Dim arr(2) As String
            Dim UnqCltId As String

            ' The session's UNQID, the screen id and the key fields go to objUIFunctions
            ' unchanged, and its array is returned as is; the arr(2) sizing is replaced by that
            ' result.
            UnqCltId = Session("UNQID")
            arr = objUIFunctions.FnGetUnAuthorizedId(UnqCltId, ScrId, KeyFields)

            Return arr
        Catch

            Throw

        End Try
    End Function
    ''' <summary>
    ''' Rebuilds HdnPageQryStrVal as "MID|SCR|MPT|ACR", taking each part from the query string when
    ''' it is non-empty and otherwise from the same position of the previous hidden value. For
    ''' example, "M1|S1|P1|R1" with ?SCR=S9 becomes "M1|S9|P1|R1". An absent parameter compares
    ''' equal to "" in VB, so it falls back to the hidden value.
    ''' </summary>
    Private Function FnInitScrSessions()
        Try
            Dim Value As String

            ' The old value is captured first because the steps below overwrite and then append to
            ' the same field.
            Value = HdnPageQryStrVal.Value

            If Request.QueryString("MID") <> "" Then
                HdnPageQryStrVal.Value = Request.QueryString("MID") & "|"
            Else
                HdnPageQryStrVal.Value = FnRetPageHdnVal(Value, 1) & "|"
            End If

            If Request.QueryString("SCR") <> "" Then
                HdnPageQryStrVal.Value &= Request.QueryString("SCR") & "|"
            Else
                HdnPageQryStrVal.Value &= FnRetPageHdnVal(Value, 2) & "|"
            End If

            If Request.QueryString("MPT") <> "" Then
                HdnPageQryStrVal.Value &= Request.QueryString("MPT") & "|"
            Else
                HdnPageQryStrVal.Value &= FnRetPageHdnVal(Value, 3) & "|"
            End If

            If Request.QueryString("ACR") <> "" Then
                HdnPageQryStrVal.Value &= Request.QueryString("ACR")
            Else
                HdnPageQryStrVal.Value &= FnRetPageHdnVal(Value, 4)
            End If

            ' HdnStrTag is only overwritten when the rights part is non-empty; otherwise its
            ' earlier value stays.
            If FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) <> "" Then
                HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            End If

        Catch

            Throw

        End Try
    End Function
    Private Function FnRtnBlnValue(ByVal Ctrl) As String
        '---- This function returns "Y" or "N" depending on the control passed

        Try

            ' Checked is read late-bound, so any control exposing Checked works and others fail at
            ' run time.
            If Ctrl.Checked = True Then
                Return "Y"
            Else
                Return "N"
            End If

        Catch

            Throw

        End Try
    End Function
    Private Function FnSetBlnValue(ByRef Ctrl As Object, ByVal CtrlValue As String)
        '--- This function sets the check mark for the control based on CtrlValue
        Try

            ' Only an exact "Y" checks the control; "y", "N", "" or anything else clears it.
            If CtrlValue = "Y" Then
                Ctrl.Checked = True
            Else
                Ctrl.Checked = False
            End If

        Catch

            Throw

        End Try
    End Function
    ''' <summary>
    ''' Refills a drop-down with a "&lt;Select&gt;" entry of value "" followed by the rows of the
    ''' first table built from objOMan's list for strPurpose. The request XML is made from
    ''' ColnEntVar and dsFlds by objXmlMsg.
    ''' </summary>
    Private Function FnFillcombo(ByVal ctrlName As DropDownList, ByVal strPurpose As String)
        Try
            Dim dsListOptions As DataSet
            Dim optionTable As DataTable
            Dim optionCount As Integer
            Dim newFillCount As Integer
            Dim SelItem As String = "<Select>"
            Dim SelValue As String = ""

            ' evDateTime is set first so that the request XML built on the next line carries the
            ' current date in Global_asax.DateFormat, then two spaces, then the time of day.
            FnChangeColValues("evDateTime", Format(Now.Date(), Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)

            dsListOptions = objTdll.FnXMLToDS(objOMan.FnRtnListItem(strPurpose, objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg)), "")

            ' The old selection is read before Items.Clear, which would discard it.
            If Not IsNothing(ctrlName.SelectedItem) Then
                SelItem = ctrlName.SelectedItem.Text
                SelValue = ctrlName.SelectedItem.Value
            End If

            ctrlName.Items.Clear()

            ctrlName.Items.Add(New ListItem("<Select>", ""))

            If dsListOptions.Tables.Count > 0 Then
                optionTable = dsListOptions.Tables(0)
                If optionTable.Rows.Count > 0 Then
                    For newFillCount = 0 To optionTable.Rows.Count - 1  'change the table name
                        ' With two or more columns, column 0 is the text and column 1 the value,
                        ' and further columns are ignored; a single column serves as both.
                        If optionTable.Columns.Count > 1 Then
                            ctrlName.Items.Add(New ListItem(optionTable.Rows(newFillCount).Item(0), optionTable.Rows(newFillCount).Item(1)))
                        Else
                            ctrlName.Items.Add(New ListItem(optionTable.Rows(newFillCount).Item(0), optionTable.Rows(newFillCount).Item(0)))
                        End If

                    Next
                End If
                optionTable = Nothing
            End If

            ' The value selected before the refill is selected again when it is still listed. When nothing was selected,
            ' SelValue is "" and the "<Select>" entry is chosen.
            Dim liSelItem As ListItem = ctrlName.Items.FindByValue(FnChkDBNull(SelValue, "String"))
            If Not IsNothing(liSelItem) Then liSelItem.Selected = True
        Catch

            Throw

        End Try
    End Function
    Function FnChkDBNull(ByVal strValue, ByVal StrType)
        '***Designed for testing the Database null value for status. 
        '***By passing the value, function replaces some sought of values if the value is null
        '***if StrType is "String" test for empty value is done
        '***if StrType is "Integer32" test for null is done and it replace the value with 0.
        Try
            Select Case UCase(Trim(StrType))
                Case UCase("String")
                    If IsDBNull(strValue) = True Then
                        strValue = ""
                    End If

                Case UCase("Int16"), UCase("Int32"), UCase("Int64"), UCase("Double")
                    If IsDBNull(strValue) = True Then
                        strValue = 0
                    End If
            End Select
            ' After the null substitution every CR and LF is removed and the result trimmed, so "
            ' abc" & vbCrLf returns "abc". A numeric DBNull comes back as the string "0".
            strValue = Replace(strValue, vbCrLf, "")
            strValue = Replace(strValue, Chr(13), "")
            strValue = Replace(strValue, vbLf, "")
            Return Trim(strValue)
        Catch

            Throw

        End Try

    End Function
    Private Function FnVerifyChildPage()
        Try
            'Check If the Page is already has been called from Child Page
            If Request.QueryString("CHILD") Is Nothing = True Then
                IsChildPage = False
            ElseIf Request.QueryString("CHILD") = "YES" Then
                IsChildPage = True
            ElseIf Request.QueryString("CHILD") = "NO" Then
                IsChildPage = False
            End If

            ViewState("IsChildPage") = IsChildPage

        Catch

            Throw

        End Try
    End Function
    Private Function FnGetItAction()
        Try
            Dim Value As String
            Dim v_StrSes As String

            ' Relies on FnInitScrSessions having filled HdnPageQryStrVal, since the screen id is
            ' its second part.
            Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            'Value= SCR ID


            If Session(Value & "PrntTlBarAXN") IsNot Nothing Then
                If Session(Value & "CALLED") IsNot Nothing Then
                    FnChangeColValues("evOprtnTag", Session(Value & "PrntTlBarAXN"), False)
                    ProcRetKeyFldValFrmSes(Session(Value & "CALLED"))
                End If
            End If

        Catch

            Throw

        End Try
    End Function
    ''' <summary>
    ''' Builds one FnTaskGroupsProp call per TBLOMTASK row with a non-empty CTLID, each followed by
    ''' CRLF, with lower-cased flags and the id left as written. A row with CTLID "txtA", ENABLE
    ''' "Y", VISIBLE "N" and the rest empty gives FnTaskGroupsProp('txtA','y','n','','',''). Rows
    ''' without CTLID are skipped even when they name a focus control.
    ''' </summary>
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As System.Data.DataSet) As String
        Try
            Dim strFuncStr As String
            Dim count As Integer
            Dim tempRow As System.Data.DataRow
            Dim IntNum As String
            Dim strCtrlName As String
            Dim strCaptn As String
            Dim strEnable As String
            Dim strVisible As String

            Dim strReadOnly As String
            Dim strRowHide As String
            Dim strClearCtl As String
            Dim strFocusToCtrl As String

            ' The TBLOMTASK table must exist in dsFlds, or the Rows access throws.
            For count = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                tempRow = dsFlds.Tables("TBLOMTASK").Rows.Item(count)

                IntNum = ""
                strCtrlName = Trim(FnChkDBNull(tempRow.Item("CTLID"), "String"))
                strEnable = LCase(Trim(FnChkDBNull(tempRow.Item("ENABLE"), "String")))
                strVisible = LCase(Trim(FnChkDBNull(tempRow.Item("VISIBLE"), "String")))
                strReadOnly = LCase(Trim(FnChkDBNull(tempRow.Item("READONLY"), "String")))
                strRowHide = LCase(Trim(FnChkDBNull(tempRow.Item("ROWHIDE"), "String")))
                strClearCtl = LCase(Trim(FnChkDBNull(tempRow.Item("CLEARCTL"), "String")))
                strFocusToCtrl = Trim(FnChkDBNull(tempRow.Item("FOCUSTOCTRL"), "String"))

                If strCtrlName <> "" Then
                    strFuncStr = strFuncStr & "FnTaskGroupsProp('" & strCtrlName & _
                            "','" & strEnable & "','" & strVisible & "','" & strReadOnly & "','" & strRowHide & "','" & strClearCtl & "')" & vbCrLf
                    ' When several rows name a focus control, the last one is the value left in
                    ' ViewState FocusToCtrl.
                    If strFocusToCtrl <> "" Then
                        ViewState("FocusToCtrl") = strFocusToCtrl
                        Call SetFocus(strFocusToCtrl)
                    End If
                End If
                tempRow = Nothing
            Next
            ' With no usable rows the string was never assigned and is Nothing, which the caller's
            ' <> "" test treats as empty.
            Return strFuncStr

        Catch

            Throw

        End Try
    End Function
    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet)
        Try
            Dim strFuncStr As String

            strFuncStr = FnOMTaskGroupsProp(dsFlds)

            ' The script is kept in ViewState OMTaskGroup in both cases, and the flag tells
            ' ProcRegStartOMTask whether a script keyed "OMTask" is already registered.
            If strFuncStr <> "" Then
                If IsStartupScriptRegistered("OMTask") = False Then
                    ViewState("OMTaskGroup") = strFuncStr
                    ProcRegStartOMTask(strFuncStr, False)
                Else
                    ViewState("OMTaskGroup") = strFuncStr
                    ProcRegStartOMTask(strFuncStr, True)
                End If
            End If

        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' When ResValue is set, it is written into the first PageCtlCaption beside the DETAIL/Table
    ''' PageCtlName equal to StrName, changing xmlDoc in place, and returned. Otherwise strCaptn is
    ''' returned untouched.
    ''' </summary>
    Private Function FnAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String

        Try

            Dim xmlSelNodeList As XmlNodeList
            Dim xmlSelNode As XmlNode
            Dim StrFindNode As String
            Dim NodeFlg As Boolean

            NodeFlg = False
            ' In VB an empty string equals Nothing, so an empty ResValue is treated like no value
            ' at all.
            If ResValue <> Nothing Then
                ' An apostrophe in StrName ends the XPath literal early, and the query then fails
                ' to parse.
                StrFindNode = "DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName"
                xmlSelNode = xmlDoc.SelectSingleNode(StrFindNode)
                If Not IsNothing(xmlSelNode) Then
                    xmlSelNodeList = xmlSelNode.ParentNode.SelectNodes("PageCtlCaption")
                    If xmlSelNodeList.Count > 0 Then
                        xmlSelNodeList.Item(0).InnerText = ResValue
                        NodeFlg = True
                    End If
                End If
            End If

            If NodeFlg = True Then
                Return ResValue
            Else
                Return strCaptn
            End If

        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Splits evOMSessionValue on commas and each piece on "|", so "k1|v1,k2|v2" sets Session("k1")
    ''' to "v1" and Session("k2") to "v2". Empty pieces and empty keys are skipped.
    ''' </summary>
    Private Function FnAssgnSessValFrmOM()
        Try
            Dim arrSessionValues() As String
            Dim arrCommaValues() As String
            Dim CntLoop As Integer
            Dim MaxCnt As Integer

            If FnRtnColValue("evOMSessionValue") <> "" Then

                arrCommaValues = Me.FnSplit(FnRtnColValue("evOMSessionValue"), ",")
                MaxCnt = arrCommaValues.Length - 1

                For CntLoop = 0 To MaxCnt
                    If arrCommaValues(CntLoop) <> "" Then
                        ReDim arrSessionValues(2)
                        ' The Split result replaces the ReDim array. A piece without "|" has no
                        ' second element, so index 1 throws, and text after a second "|" is
                        ' dropped.
                        arrSessionValues = FnSplit(arrCommaValues(CntLoop), "|")
                        If arrSessionValues(0) <> "" Then
                            Session(arrSessionValues(0)) = arrSessionValues(1)
                        End If
                    End If
                Next
            End If

        Catch
            Throw
        End Try
    End Function
    Private Function FnSplit(ByVal Value As String, ByVal Splitter As String) As String()
        Try
            Return Split(Value, Splitter)
        Catch
            Throw
        End Try
    End Function
    Private Function FnCtlSpecTasks(ByVal CtlID As String)

        Try
            ' Only CBOBlockStatus has a task, a refill with purpose "PDC"; any other id does
            ' nothing.
            Select Case CtlID
                Case "CBOBlockStatus"
                    FnFillcombo(CBOBlockStatus, "PDC")
            End Select
        Catch
            Throw
        End Try

    End Function
    ''' <summary>
    ''' Moves a pending dynamic-toolbar change between the hidden field and ViewState DynTlBar,
    ''' comparing the part before the first "#" with ToolTxt.
    ''' </summary>
    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False)
        Try
            Dim arr() As String
            Dim arr1() As String

            If IsFrmErrMsg = False Then
                ' Normal call: "SAVE#x" with ToolTxt "EDIT" differs, so it is parked in ViewState
                ' and the hidden field is cleared.
                If HdnDynTlBrChange.Value <> "" Then
                    arr = Split(HdnDynTlBrChange.Value, "#")
                    If arr(0) <> ToolTxt.Value Then
                        ViewState("DynTlBar") = HdnDynTlBrChange.Value
                        HdnDynTlBrChange.Value = ""
                    End If
                End If
            Else
                ' Error-message call: a parked value whose first part matches ToolTxt again is
                ' moved back to the hidden field and cleared from ViewState.
                If ViewState("DynTlBar") <> "" Then
                    arr = Split(ViewState("DynTlBar"), "#")
                    If arr(0) = ToolTxt.Value Then
                        HdnDynTlBrChange.Value = ViewState("DynTlBar")
                        ViewState("DynTlBar") = ""

                    End If
                End If
            End If
        Catch
            Throw
        End Try
    End Function
End Class
End Namespace
