' Keeps the screen's query-string state in a hidden field, converts checkbox and database values,
' turns rows of a task table into client-side calls, fills dropdowns, and wraps the save, fetch
' and delete round trips through objOMan. Every data method follows one order: FnAssignToDataset,
' stamp evDateTime, serialize ColnEntVar and dsFlds to XML, send it to objOMan, parse element 1 of
' the reply back into the same objects, return element 0, then run FnExecuteTask(False). Session
' keys prefixed with the screen name carry a toolbar action and key values between parent and
' child pages. All exceptions are rethrown unchanged.
Imports System.Xml
Imports System.Data.SqlClient
Imports TTDBCommon

Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Imports System.Web
Imports System.Web.UI

Imports TTDBCommon.DBGlobals


Namespace WELNONO
Partial Public Class UL_FRWBusnsRuleLink_Add
    Inherits System.Web.UI.Page

#Region " Form Designer Code "

    '****************************************************************
    '* Dont put your code in this area - The code editor may not    *
    '* recognize it and therfore mess it up.                        *
    '****************************************************************

#End Region

    '****************************************************************
    '* Declare Global dim variables and const that used in the app *
    '****************************************************************

    '****************************************************************
    '* 1. Declare Page Level Classes that Inherited to all modules  *
    '*    Moreover you can use the naming convention 'ObjOMan' for  *
    '*    this classes, hence u can easily GET UP BOY...!!!         *
    '****************************************************************

    '1.1 Declare Page Level Class

#Region "DESCRIPTION ABOUT SCREEN SESSION VARIABLE"
    ' SCREEN LEVEL VARIABLES:
    '1. PAGE QUERY STRING VALUE (PQS) - THIS VARIABLE IS HIDDEN VARIABLE WHICH STORES ALL THE 
    '   QUERY STRING VALUES THAT CAMES INITIALY

    '2. PageHdnVal(PHV) & ScreenHdnVal(SHV)       - Seperator is '|'
    '   [PQS]|[SHV]|[THV]|[CHV]|[PHV]
    '           |     |     |     |-> PARENT PAGE CALLED HIDDEN VALUES (PHV)
    '           |     |     | 
    '           |     |     | 
    '           |     |-> CURRENT TAG HIDDEN VALUES (CHV)
    '           |       
    '           |
    '           |-> TOOLBAR HIDDEN VALUES
    '3. CURRENT TAG HIDDEN VALUES (CHV) -         - Seperator is '~'
    '   REPRESENTS HIDDEN VALUES AND PAGE STATUS DOR SEPCIFIC TAG BUTTON CLICK OF PAGE
    '   [MResult]~[DetailTag]~[Ctl1]^[Ctl1Value]~[Ctl2]^[Ctl2Value]~[Ctl3]^[Ctl3Value]
    '      |           |            | 
    '      |           |            | 
    '      |           |            |-> CTR[NO]'S HOLDS PAGE CONTROLS AND ITS VALUES
    '      |           |
    '      |           |-> TAG NAME OF PAGE
    '      |
    '      |-> STORES MESSAGE BOX RESULT AND OTAHER INFORMATIONS 
    '4. RT CONSTANTS. WrittenS in Session[SesId&"Constants"] = StrRtVal  stGrDt|Br0001|d|m  - Seperator is "|"

#End Region

#Region "COMMON FOR ALL MODULES AND OPERATIONS----------------------->"

#Region "SET OM PROPERTIES"

    ' 1.1.1. INITIALIZE SCREEN HIDDEN VALUES AT FIRST TIME
    Private Function FnInitScrSessions() As Object
        ' Holds the previous hidden value, so that on a postback without a query string each of
        ' the four slots is rebuilt from what FnRetPageHdnVal gives for that position of the old
        ' value; the result has the form MID|SCR|MPT|ACR, with no separator after the last slot.
        Dim StrSesPgQryVal As String
        Try
            StrSesPgQryVal = HdnPageQryStrVal.Value
            ' A missing key returns Nothing, and in Visual Basic Nothing = "" is True, so an
            ' absent key and an empty key both take the Else branch.
            If Not Request.QueryString("MID") = "" Then
                HdnPageQryStrVal.Value = Request.QueryString("MID") & "|"
            Else
                HdnPageQryStrVal.Value = FnRetPageHdnVal(StrSesPgQryVal, 1) & "|"
            End If
            If Not Request.QueryString("SCR") = "" Then
                HdnPageQryStrVal.Value += Request.QueryString("SCR") & "|"
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(StrSesPgQryVal, 2) & "|"
            End If
            If Not Request.QueryString("MPT") = "" Then
                HdnPageQryStrVal.Value += Request.QueryString("MPT") & "|"
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(StrSesPgQryVal, 3) & "|"
            End If
            If Not Request.QueryString("ACR") = "" Then
                HdnPageQryStrVal.Value += Request.QueryString("ACR")
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(StrSesPgQryVal, 4)
            End If
            ' A non-empty fourth slot also becomes HdnStrTag; when it is empty HdnStrTag keeps its
            ' earlier value. The function returns Nothing and is called only for these side
            ' effects.
            If Not FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) = "" Then
                HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            End If
        Catch
            Throw
        End Try
    End Function

    '1.1.6 SET CHECK BOX VALUES
    Private Function FnRtnBlnValue(ByVal Ctrl As Object) As String
        ' Ctrl is late-bound, so any object with a Checked property works; an object without one
        ' fails at run time and the error is rethrown.
        Try
            If Ctrl.Checked = True Then
                Return "Y"
            Else
                Return "N"
            End If
        Catch
            Throw
        End Try
    End Function

    ' 1.1.7 ASSIGN Y/N TO CHECKBOX
    Private Function FnSetBlnValue(ByRef Ctrl As Object, ByVal CtrlValue As String) As Object
        Try
            ' Any value other than "Y", including "" or "y", unchecks the control, so it is the
            ' inverse of FnRtnBlnValue only for "Y" and "N".
            If CtrlValue = "Y" Then
                Ctrl.Checked = True
            Else
                Ctrl.Checked = False
            End If
        Catch
            Throw
        End Try
    End Function

    ' 1.4.39 THIS FUNCION CHECK NULL VALUES FROM DATABASE & COVERT TO STRING/NUMERIC
    Function FnChkDBNull(ByVal strValue As Object, ByVal StrType As Object) As Object
        'StrTypeString, StrTypeLong, StrTypeDouble
        Try
            ' The type name is trimmed and upper-cased, so "string" or " Int32 " also match.
            ' DBNull becomes "" for String and 0 for the integer and Double names; an unlisted
            ' type name skips this substitution.
            Select Case UCase(Trim(StrType))
                Case UCase("String")
                    If IsDBNull(strValue) Then strValue = ""
                Case UCase("Int16"), UCase("Int32"), UCase("Int64")
                    If IsDBNull(strValue) Then strValue = 0
                Case UCase("Double")
                    If IsDBNull(strValue) Then strValue = 0
            End Select
            ' Every CR and LF character is removed and the value trimmed, so the result is always
            ' a String; for example DBNull with "Int32" comes back as "0".
            strValue = Replace(strValue, vbCrLf, "")
            strValue = Replace(strValue, vbCr, "")
            strValue = Replace(strValue, vbLf, "")
            Return Trim(strValue)
        Catch
            Throw
        End Try
    End Function

    'VERIFY WHEATHER CURRENT PAGE IS CHILD OR PARENT - BASED ON QUERY STRING VALUE
    Private Function FnVerifyChildPage() As Object
        Try
            ' An absent CHILD key gives False and "YES" or "NO" set the flag; any other value
            ' leaves IsChildPage as it was. The result is kept in ViewState for later postbacks.
            If Request.QueryString("CHILD") Is Nothing Then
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

#End Region

    '1.5.40 GETS SESSION VALUE AND ACTION TO BE EXCUTED WHEN NAVIGATED FROM ANY CHLID PAGES
    Private Function FnGetItAction() As Object
        Dim strPrntPg As String
        Try
            ' Slot 2 of the hidden value prefixes the session keys. Both PrntTlBarAXN and CALLED
            ' must exist; the operation tag is set from the stored action first, then
            ' ProcRetKeyFldValFrmSes restores the key fields and runs a toolbar action.
            strPrntPg = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not Session(strPrntPg & "PrntTlBarAXN") Is Nothing Then
                If Not Session(strPrntPg & "CALLED") Is Nothing Then
                    FnChangeColValues("evOprtnTag", Session(strPrntPg & "PrntTlBarAXN"), False)
                    ProcRetKeyFldValFrmSes(Session(strPrntPg & "CALLED"))
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    ' 1.5.30.  @@OMTASK WILL HOLD ALL THE FORMS TASK ITAMES TO CALL VIA JAVA SCRIPT
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String
        Try
            Dim intTSKCount, Incr As Integer
            Dim RwTaskDtls As DataRow
            Dim StrFnCall, StrEnVar, StrCtrlID, StrFcsCtrlID As String
            Dim StrEnblVar, StrVsblVar, StrRdOnlyVar, StrRwHdVar As String
            ' An empty TBLOMTASK table gives -1, so the loop is skipped and the function returns
            ' Nothing, which the caller treats like an empty string.
            intTSKCount = dsFlds.Tables("TBLOMTASK").Rows.Count - 1
            For Incr = 0 To intTSKCount
                RwTaskDtls = dsFlds.Tables("TBLOMTASK").Rows(Incr)
                StrCtrlID = ""
                StrCtrlID = Trim(FnChkDBNull(RwTaskDtls("CTLID"), "String"))
                ' Flag values are lower-cased, while control IDs are only trimmed, so their case
                ' is kept.
                StrEnblVar = LCase(Trim(FnChkDBNull(RwTaskDtls("ENABLE"), "String")))
                StrVsblVar = LCase(Trim(FnChkDBNull(RwTaskDtls("VISIBLE"), "String")))
                StrRdOnlyVar = LCase(Trim(FnChkDBNull(RwTaskDtls("READONLY"), "String")))
                StrRwHdVar = LCase(Trim(FnChkDBNull(RwTaskDtls("ROWHIDE"), "String")))
                StrEnVar = LCase(Trim(FnChkDBNull(RwTaskDtls("CLEARCTL"), "String")))
                StrFcsCtrlID = Trim(FnChkDBNull(RwTaskDtls("FOCUSTOCTRL"), "String"))
                ' A row with an empty CTLID adds nothing, not even its focus target. Each other
                ' row adds one line; for example CTLID "TXTA" with ENABLE "True" and the rest
                ' empty gives FnTaskGroupsProp('TXTA','true','','','','') followed by CRLF.
                If Not StrCtrlID = "" Then
                    StrFnCall += "FnTaskGroupsProp('" & StrCtrlID & "','" & StrEnblVar & "','" & StrVsblVar & _
                                "','" & StrRdOnlyVar & "','" & StrRwHdVar & "','" & StrEnVar & "')" & vbCrLf
                    ' SetFocus runs for each such row, and when several rows carry a focus target,
                    ' the last one processed is the one left in ViewState.
                    If Not StrFcsCtrlID = "" Then
                        ViewState("FocusToCtrl") = StrFcsCtrlID
                        SetFocus(StrFcsCtrlID)
                    End If
                End If
                RwTaskDtls = Nothing
            Next
            Return StrFnCall
        Catch
            Throw
        End Try
    End Function

    '@@NOTE: CALLED FROM 'FORMPAGELOAD' & 'FNEXECUETASKS'
    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet) As Object
        Dim StrFnGObj As String
        Try
            ' Both branches keep the script in ViewState; the Boolean given to ProcRegStartOMTask
            ' says whether an "OMTask" startup script is already registered. An empty script
            ' registers nothing and leaves ViewState unchanged.
            StrFnGObj = FnOMTaskGroupsProp(dsFlds)
            If Not StrFnGObj = "" Then
                If Not IsStartupScriptRegistered("OMTask") Then
                    ViewState("OMTaskGroup") = StrFnGObj
                    ProcRegStartOMTask(StrFnGObj, False)
                Else
                    ViewState("OMTaskGroup") = StrFnGObj
                    ProcRegStartOMTask(StrFnGObj, True)
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    ' 4.1.1. ASSIGN VALUE TO CAPTION(S) FROM XMLMESSAGE-> ERRORS/RESDESC...
    Private Function FnAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal strCaptn As String, _
                                 ByVal StrName As String, ByVal ResValue As String) As String
        ' Edits xmlDoc in place. The first DETAIL/Table whose PageCtlName equals StrName gets
        ' ResValue in its first PageCtlCaption child, and ResValue is returned. When ResValue is
        ' Nothing or "" (equal to Nothing for strings), or no node matches, strCaptn comes back
        ' unchanged.
        Dim blnAsgnd As Boolean
        Dim StrXpath As String, ndeDtltable As System.Xml.XmlNodeList, xmNode As XmlNode
        Try
            blnAsgnd = False
            If Not ResValue = Nothing Then
                StrXpath = "DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName"
                xmNode = xmlDoc.SelectSingleNode(StrXpath)
                If Not IsNothing(xmNode) Then
                    ndeDtltable = xmNode.ParentNode.SelectNodes("PageCtlCaption")
                    If ndeDtltable.Count > 0 Then
                        ndeDtltable.Item(0).InnerText = ResValue
                        blnAsgnd = True
                    End If
                End If
            End If
            If blnAsgnd = True Then
                Return ResValue
            Else
                Return strCaptn
            End If
        Catch
            Throw
        End Try
    End Function

    '1.1.3 ASSIGN OM SESSION VARIABLES
    Private Function FnAssgnSessValFrmOM() As Object
        Dim StrEvalArr(), StrSesArr() As String
        Dim LenVal, Incr As Integer
        Try
            'EVOMSessVals : [SessionVariableName]|[SessionVariableValues] --> EACH SES Var. IS SEPERATED by ",".
            If Not FnRtnColValue("evOMSessionValue") = "" Then
                StrEvalArr = FnSplit(FnRtnColValue("evOMSessionValue"), ",")
                LenVal = StrEvalArr.Length - 1
                For Incr = 0 To LenVal
                    If Not StrEvalArr(Incr) = "" Then
                        ' The ReDim is replaced at once by the array that FnSplit returns, so the
                        ' array length comes from the entry itself.
                        ReDim StrSesArr(2)
                        StrSesArr = FnSplit(StrEvalArr(Incr), "|")
                        If Not StrSesArr(0) = "" Then
                            Session(StrSesArr(0)) = StrSesArr(1)
                        End If
                    End If
                Next
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Wraps the Visual Basic Split; an empty input gives a one-element array holding "", which is
    ''' why callers test elements for "".
    ''' </summary>
    Private Function FnSplit(ByVal Value As String, ByVal Splitter As String) As String()
        Try
            FnSplit = Split(Value, Splitter)
        Catch
            Throw
        End Try
    End Function

    '@@ASSIGN AND DISPLAY CONTROL SPECIFIC FUNCTION CALLS
    Private Function FnCtlSpecTasks(ByVal CtlID As String) As Object
        Try
            ' Only these two control IDs refill a list, each passing its own purpose code to
            ' FnFillcombo; any other ID does nothing.
            Select Case CtlID
                Case "CBOCallerType"
                    FnFillcombo(CBOCallerType, "CT")
                Case "CBOOperation"
                    FnFillcombo(CBOOperation, "OPN")
            End Select

        Catch
            Throw
        End Try
    End Function

    ' 4.1.18 MAKE SURE TOOLBAR HAS RIGHT VALUES TO TOGGLE CORRECT IMAGES 
    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False) As Object
        Dim StrArr() As String
        Try
            ' On the normal path the value has the form action#rest. When its action differs from
            ' ToolTxt, it is parked in ViewState and the hidden field is cleared. On the
            ' error-message path it is put back only when the parked action equals ToolTxt. For
            ' example, "A#ASD" is parked while ToolTxt is "M" and restored on an error once
            ' ToolTxt is "A".
            If IsFrmErrMsg = False Then
                If Not HdnDynTlBrChange.Value = "" Then ' AXN#ASD
                    StrArr = Split(HdnDynTlBrChange.Value, "#")
                    If Not StrArr(0) = ToolTxt.Value Then
                        ViewState("DynTlBar") = HdnDynTlBrChange.Value
                        HdnDynTlBrChange.Value = ""
                    End If
                End If
            Else
                If Not ViewState("DynTlBar") = "" Then
                    StrArr = Split(ViewState("DynTlBar"), "#")
                    If StrArr(0) = ToolTxt.Value Then
                        HdnDynTlBrChange.Value = ViewState("DynTlBar")
                        ViewState("DynTlBar") = ""
                    End If
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    '3.1.5 FILL DROPDOWN ONCE FORM LOADS 
    Private Function FnFillcombo(ByVal ctrlName As DropDownList, ByVal strPurpose As String) As Object
        ' The timestamp is written before serialization, so the list request carries the current
        ' time.
        Dim strSelect As String = "<Select>"
        Dim strSelectVal As String = ""
        Dim incr, intRowCount As Integer
        Dim DsCombo As DataSet
        Try
            FnChangeColValues("evDateTime", _
                                     Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            DsCombo = objTdll.FnXMLToDS(objOMan.FnRtnListItem(strPurpose, _
                                objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg)), "")
            ' The current selection is read before Items.Clear, because clearing loses it; it is
            ' selected again by value after the refill.
            If Not IsNothing(ctrlName.SelectedItem) Then
                strSelect = ctrlName.SelectedItem.Text
                strSelectVal = ctrlName.SelectedItem.Value
            End If
            ctrlName.Items.Clear()
            ctrlName.Items.Add(New ListItem("<Select>", ""))
            If DsCombo.Tables.Count > 0 Then
                With DsCombo.Tables(0)
                    If .Rows.Count > 0 Then
                        intRowCount = .Rows.Count - 1
                        For incr = 0 To intRowCount
                            ' With two or more columns, column 0 is the text and column 1 the
                            ' value; a single column supplies both. The "<Select>" item with value
                            ' "" always comes first.
                            If .Columns.Count > 1 Then
                                ctrlName.Items.Add(New ListItem(.Rows(incr).Item(0), .Rows(incr).Item(1)))
                            Else
                                ctrlName.Items.Add(New ListItem(.Rows(incr).Item(0), .Rows(incr).Item(0)))
                            End If
                        Next
                    End If
                End With
            End If
            ' When the old value is not among the new items, nothing is marked selected, so the
            ' list shows its first item, the placeholder.
            Dim liSelItem As ListItem = ctrlName.Items.FindByValue(FnChkDBNull(strSelectVal, "String"))
            If Not IsNothing(liSelItem) Then liSelItem.Selected = True
        Catch
            Throw
        End Try
    End Function

    '3.1.17 GETS EXECUTED WHEN PAGE LOADS (EVERY POST BACK)
    ' KEYWORDS =KEYFIELDVALUE§TOOLBARTAG§VALUE;~KEYFIELDNAME|GRIDKEY|ROWNO§TOOLBARTAG
    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String) As Object
        Dim incr, LenVal As Integer
        Dim StrCtrlTag() As String
        Dim ResDBNullStr As String
        Try
            ' Only elements 3 and 4 restore controls (the caller-type selection and
            ' TXTCallerTypeId); later elements are ignored. For example {"K","G","A","CT01","77"}
            ' selects CT01, sets the text to 77, sets ToolTxt to "A" and runs
            ' FnToolbarActions("A", True).
            StrCtrlTag = Split(KeyWords, StrSeperator)
            LenVal = StrCtrlTag.Length - 1
            For incr = 3 To LenVal
                Select Case incr
                    Case 3 : CBOCallerType.ClearSelection() : CBOCallerType.Items.FindByValue(StrCtrlTag(3).ToString).Selected = True
                    Case 4 : TXTCallerTypeId.Text = StrCtrlTag(4).ToString
                    Case Else
                End Select
            Next
            'TOOLBARTAG§VALUE
            If StrCtrlTag.Length > 2 Then
                ResDBNullStr = StrCtrlTag(2)
                ' Element 2 is the toolbar tag. "C" is stored in ToolTxt as it is, but the action
                ' run is "M". An empty tag becomes "Z". Any other tag is both stored and run.
                Select Case ResDBNullStr
                    Case "C"
                        ToolTxt.Value = StrCtrlTag(2)
                        FnToolbarActions("M", True)
                    Case ""
                        ToolTxt.Value = "Z"
                        FnToolbarActions("Z", True)
                    Case Else
                        ToolTxt.Value = StrCtrlTag(2)
                        FnToolbarActions(ToolTxt.Value, True)
                End Select
            Else
                ' With fewer than three elements no toolbar action runs; only ToolTxt is set to "Z".
                ToolTxt.Value = "Z"
            End If
        Catch
            Throw
        End Try
    End Function

    ' 2.1. ASSIGN SESSION VARIABLE USED TO RETURN THE VALUES
    Public Function FnAsgnSessionVar() As Object
        Try
            ' The temporary tag in ViewState wins over evOprtnTag. Only its first character is
            ' stored, and "G" is mapped to "N"; for example "GRID" gives "N" and "M1" gives "M".
            If Not ViewState("OprtnTagTemp") = Nothing Then
                If Left(ViewState("OprtnTagTemp"), 1) = "G" Then
                    Session("ParentPgAction") = "N"
                Else
                    Session("ParentPgAction") = Left(ViewState("OprtnTagTemp"), 1)
                End If
            Else
                If Left(FnRtnColValue("evOprtnTag"), 1) = "G" Then
                    Session("ParentPgAction") = "N"
                Else
                    Session("ParentPgAction") = Left(FnRtnColValue("evOprtnTag"), 1)
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    Public Function FnRetSessionVar() As Object
        Try
            ' Screen type "V" forces "V". Otherwise the action comes from the ParentPgAction value
            ' written by FnAsgnSessionVar, and it is pushed into evOprtnTag before the dataset is
            ' refreshed.
            If StrScrType = "V" Then
                ToolTxt.Value = "V"
            Else
                ToolTxt.Value = Session("ParentPgAction")
            End If
            FnChangeColValues("evOprtnTag", ToolTxt.Value, False)
            FnAssignToDataset()
        Catch
            Throw
        End Try
    End Function

    '3.1.13 THIS FUNCCTION SAVES AND RETURN VALUES FOR THE KEY FIELD SELECTED
    Public Function FnSaveValues() As Object
        ' FnAssignToDataset runs first, so the serialized XML holds the current form values. The
        ' reply in element 1 is parsed back into ColnEntVar and dsFlds before FnExecuteTask runs,
        ' and element 0 is returned as the status.
        Dim strDbVal() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", _
                       Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            strDbVal = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strDbVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnSaveValues = strDbVal(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    '3.1.15 THIS FUNCCTION RETURN VALUES FOR THE KEY FIELD SELECTED
    Public Function FnRetValues() As String
        Dim strDbVal() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", _
            Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            ' Same sequence as FnSaveValues, but through FnFetchFrmDB, so the parsed reply refills
            ' dsFlds with the fetched record.
            strDbVal = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strDbVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnRetValues = strDbVal(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Makes the same FnFetchFrmDB call as FnRetValues; only the state already held in the page and
    ''' dataset sets this request apart.
    ''' </summary>
    Public Function FnGetUnauthorised() As String
        Dim strDbVal() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", _
            Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            strDbVal = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strDbVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetUnauthorised = strDbVal(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    'History Function
    Public Function FnGetHistoryValues() As String
        ' Same fetch sequence; element 0 of the reply is returned and element 1 refills dsFlds
        ' before the tasks run.
        Dim strDbVal() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", _
            Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            strDbVal = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strDbVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetHistoryValues = strDbVal(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    'SaveAndDraft Function
    Public Function FnGetDraftValues() As String
        ' Same fetch sequence as the other read methods, with the same reply handling and the same
        ' order of steps.
        Dim strDbVal() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", _
            Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            strDbVal = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strDbVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetDraftValues = strDbVal(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ' FNDELETEVALUES - Used to delete the particular record from the database
    Public Function FnDeleteValues() As String
        Dim strDbVal() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", _
                                     Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            ' Same sequence through FnDeleteFrmDB; the reply is still parsed back into dsFlds, so
            ' the page shows whatever the delete call returns.
            strDbVal = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strDbVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnDeleteValues = strDbVal(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

#End Region

End Class
End Namespace
