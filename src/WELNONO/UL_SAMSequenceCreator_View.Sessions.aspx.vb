' Page code for a sequence-creator view that carries screen state across postbacks and passes its
' fields to an object manager for saving, fetching and deleting. FnInitScrSessions must run first,
' because it builds the pipe-separated HdnPageQryStrVal whose second part FnGetItAction uses as a
' prefix for session keys. Those keys restore the parent toolbar action and the key fields through
' ProcRetKeyFldValFrmSes. Each data operation runs the same steps: refresh dsFlds, stamp
' evDateTime, serialize the dataset, call objOMan, load the reply back into dsFlds, then run
' FnExecuteTask. FnInitDataset defines the tables of dsFlds, and FnOMTaskGroupsProp turns
' TBLOMTASK rows into client script that FnGetOMTaskGroup registers.
#Region "Imports"
Imports System
Imports System.Data
Imports System.Xml
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports WELNONO.SAM.OM
Imports WELNONOFRW.FRW
#End Region
Namespace WELNONO
Partial Public Class UL_SAMSequenceCreator_View
    Inherits System.Web.UI.Page

#Region "Generic Variable Declarations"
    '*******************************************************************************
    'START: GENERIC VARIABLE DECLARATIONS
    '*******************************************************************************
    'Generic variable declaration for Event Handler

    'END: GENERIC VARIABLE DECLARATIONS
    '*******************************************************************************

    '*******************************************************************************
    'START:USER CONTROLS AND VARIABLE DECLARATIONS
    '*******************************************************************************

    '*******************************************************************************
    'END:USER CONTROLS AND VARIABLE DECLARATIONS
    '*******************************************************************************
#End Region

    ''' <summary>
    ''' Rebuilds HdnPageQryStrVal as four pipe-separated parts, MID|SCR|MPT|ACR. Each part comes
    ''' from the query string when it is present, and otherwise from the same position of the value
    ''' posted back, so the parts survive postbacks that carry no query string. Example:
    ''' ?MID=5&amp;SCR=X&amp;MPT=1 with no ACR gives "5|X|1|" followed by whatever FnRetPageHdnVal
    ''' returns for position 4 of the old value.
    ''' </summary>
    Private Function FnInitScrSessions() As Object
        Try
            ' The old value must be captured before the hidden field is overwritten, because every
            ' fallback below reads from it.
            Dim strPrevPgHdnVal As String = HdnPageQryStrVal.Value
            If Not Request.QueryString("MID") = "" Then
                HdnPageQryStrVal.Value = Request.QueryString("MID") & "|"
            Else
                HdnPageQryStrVal.Value = FnRetPageHdnVal(strPrevPgHdnVal, 1) & "|"
            End If
            If Not Request.QueryString("SCR") = "" Then
                HdnPageQryStrVal.Value &= Request.QueryString("SCR") & "|"
            Else
                HdnPageQryStrVal.Value &= FnRetPageHdnVal(strPrevPgHdnVal, 2) & "|"
            End If
            If Not Request.QueryString("MPT") = "" Then
                HdnPageQryStrVal.Value &= Request.QueryString("MPT") & "|"
            Else
                HdnPageQryStrVal.Value &= FnRetPageHdnVal(strPrevPgHdnVal, 3) & "|"
            End If
            If Not Request.QueryString("ACR") = "" Then
                ' The fourth part is last, so no trailing separator is added.
                HdnPageQryStrVal.Value &= Request.QueryString("ACR")
            Else
                HdnPageQryStrVal.Value &= FnRetPageHdnVal(strPrevPgHdnVal, 4)
            End If
            ' HdnStrTag changes only when the fourth part is non-empty; otherwise it keeps its
            ' posted value.
            If Not FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) = "" Then HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Ctrl is late-bound, so any object exposing Checked works. Checked True gives "Y" and
    ''' anything else gives "N"; an object without Checked fails at run time and the exception is
    ''' rethrown.
    ''' </summary>
    Private Function FnRtnBlnValue(ByVal Ctrl As Object) As String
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
    ''' <summary>
    ''' Only the exact uppercase "Y" checks the control; "y", "N", empty or any other value unchecks
    ''' it.
    ''' </summary>
    Private Function FnSetBlnValue(ByRef Ctrl As Object, ByVal CtrlValue As String)
        Try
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
    ''' The type name is matched case-insensitively after trimming: "String" turns DBNull into ""
    ''' and the four numeric names turn it into 0. Carriage returns and line feeds are then stripped
    ''' and the result trimmed, e.g. " ab" &amp; vbCrLf &amp; "c " with "String" returns "abc".
    ''' </summary>
    Public Function FnChkDBNull(ByVal strValue, ByVal StrType)
        Try
            Select Case UCase(Trim(StrType))
                Case UCase("String")
                    If IsDBNull(strValue) Then
                        strValue = ""
                    End If
                Case UCase("Int16"), UCase("Int32"), UCase("Int64"), UCase("Double")
                    If IsDBNull(strValue) Then
                        strValue = 0
                    End If
            End Select
            strValue = Replace(strValue, vbCrLf, "")
            strValue = Replace(strValue, vbCr, "")
            strValue = Replace(strValue, vbLf, "")
            Return Trim(strValue)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Absent CHILD gives False, "YES" gives True and "NO" gives False; any other value leaves
    ''' IsChildPage unchanged. The result is stored in ViewState so later postbacks can read it.
    ''' </summary>
    Private Function FnVerifyChildPage() As Object
        Try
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
    Private Function FnGetItAction() As Object
        Try

            ' The session key prefix is the second part (SCR) of HdnPageQryStrVal, so this depends
            ' on FnInitScrSessions having run.
            Dim strPrevPgHdnVal As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)


            ' Both PrntTlBarAXN and CALLED must exist before the parent's toolbar action is copied
            ' into evOprtnTag and the key fields are restored from CALLED.
            If Not Session(strPrevPgHdnVal & "PrntTlBarAXN") Is Nothing Then
                If Not Session(strPrevPgHdnVal & "CALLED") Is Nothing Then
                    FnChangeColValues("evOprtnTag", CStr(Session(strPrevPgHdnVal & "PrntTlBarAXN")), False)
                    ProcRetKeyFldValFrmSes(CStr(Session(strPrevPgHdnVal & "CALLED")))
                End If
            End If

        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Emits one FnTaskGroupsProp(...) call per TBLOMTASK row with a non-empty CTLID, each ending
    ''' in a newline. For example, CTLID btnGo with ENABLE "True" and other flags empty gives
    ''' FnTaskGroupsProp('btnGo','true','','','',''). The flags are lowercased, but FOCUSTOCTRL
    ''' keeps its case and the last non-empty value wins in ViewState. Rows with an empty CTLID are
    ''' skipped, including their focus value.
    ''' </summary>
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String
        Try
            Dim intTaskCnt As Integer
            Dim intCnt As Integer
            Dim StrProcessString As String
            Dim StrCtlId As String
            Dim strEnableStr As String
            Dim StrVisibleStr As String
            Dim StrReadOnlyStr As String
            Dim StrHideStr As String
            Dim StrClearStr As String
            Dim StrFocusCtrl As String

            ' The upper bound is Count - 1, so an empty table runs no iterations. The single blank
            ' row from FnInitDataset reads as "" in every column and is skipped.
            intTaskCnt = dsFlds.Tables("TBLOMTASK").Rows.Count - 1

            For intCnt = 0 To intTaskCnt
                Dim dRow As DataRow
                'Declaring drow object as dataROw type of Dataset dsFields control data table
                dRow = dsFlds.Tables("TBLOMTASK").Rows(intCnt) 'Assigning datarow value to particular datatable row
                StrCtlId = ""
                'Reading each row from server control
                StrCtlId = CStr(Trim(FnChkDBNull(dRow("CTLID"), "String")))
                strEnableStr = LCase(CStr(Trim(FnChkDBNull(dRow("ENABLE"), "String"))))
                StrVisibleStr = LCase(CStr(Trim(FnChkDBNull(dRow("VISIBLE"), "String"))))
                StrReadOnlyStr = LCase(CStr(Trim(FnChkDBNull(dRow("READONLY"), "String"))))
                StrHideStr = LCase(CStr(Trim(FnChkDBNull(dRow("ROWHIDE"), "String"))))
                StrClearStr = LCase(CStr(Trim(FnChkDBNull(dRow("CLEARCTL"), "String"))))
                StrFocusCtrl = Trim(FnChkDBNull(dRow("FOCUSTOCTRL"), "String"))

                If Not StrCtlId = "" Then
                    StrProcessString &= "FnTaskGroupsProp('" & StrCtlId & "','" & strEnableStr & "','" & StrVisibleStr & "','" & _
                                        StrReadOnlyStr & "','" & StrHideStr & "','" & StrClearStr & "')" & vbNewLine
                    If Not StrFocusCtrl = "" Then
                        ViewState("FocusToCtrl") = StrFocusCtrl
                    End If
                End If
                dRow = Nothing
            Next
            ' When no row qualifies, nothing was appended, and the caller's comparison with ""
            ' treats the result as empty.
            Return StrProcessString

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Script is registered only when the row scan produced something. The second argument to
    ''' ProcRegStartOMTask tells it whether an "OMTask" startup script is already registered on the
    ''' page. Focus is set only when a focus control was recorded.
    ''' </summary>
    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet) As Object
        Try
            Dim strTaskGrp As String
            strTaskGrp = FnOMTaskGroupsProp(dsFlds)
            If Not strTaskGrp = "" Then
                If IsStartupScriptRegistered("OMTask") = False Then
                    ViewState("OMTaskGroup") = strTaskGrp
                    ProcRegStartOMTask(strTaskGrp, False)
                Else
                    ViewState("OMTaskGroup") = strTaskGrp
                    ProcRegStartOMTask(strTaskGrp, True)
                End If
                If ViewState("FocusToCtrl") <> Nothing Then
                    SetFocus(CStr(ViewState("FocusToCtrl")))
                End If
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Finds the DETAIL/Table element whose PageCtlName equals StrName. If that element has a
    ''' PageCtlCaption child, the first caption is overwritten in xmlDoc with ResValue and ResValue
    ''' is returned; otherwise strCaptn comes back unchanged. An empty ResValue compares equal to
    ''' Nothing, so the lookup is skipped.
    ''' </summary>
    Private Function FnAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String
        Try
            Dim blnFound As Boolean = False
            Dim objNodeList As XmlNodeList
            Dim objNode As XmlNode
            If Not ResValue = Nothing Then
                Dim stringXPath As String = "DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName"
                objNode = xmlDoc.SelectSingleNode(stringXPath)
                If Not IsNothing(objNode) Then
                    objNodeList = objNode.ParentNode.SelectNodes("PageCtlCaption")
                    If objNodeList.Count > 0 Then
                        objNodeList.Item(0).InnerText = ResValue
                        blnFound = True
                    End If
                End If
            End If
            If blnFound Then
                Return ResValue
            Else
                Return strCaptn
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Reads evOMSessionValue as comma-separated key|value pairs and copies each one into Session.
    ''' For example, "A|1,B|2" sets Session("A") = "1" and Session("B") = "2". Empty entries and
    ''' entries with an empty key are skipped.
    ''' </summary>
    Private Function FnAssgnSessValFrmOM() As Object
        Try
            Dim Counter As Integer
            Dim TotalKeys As Integer
            If Not FnRtnColValue("evOMSessionValue") = "" Then
                Dim sKeyWords() As String = FnSplit(FnRtnColValue("evOMSessionValue"), ",")
                TotalKeys = sKeyWords.Length - 1
                For Counter = 0 To TotalKeys
                    If Not sKeyWords(Counter) = "" Then
                        Dim sVal(2) As String
                        sVal = FnSplit(sKeyWords(Counter), "|")
                        If Not sVal(0) = "" Then
                            Session(sVal(0)) = sVal(1)
                        End If
                    End If
                Next
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Wraps the Visual Basic Split function; an empty Value yields a one-element array holding an
    ''' empty string.
    ''' </summary>
    Private Function FnSplit(ByVal Value As String, ByVal Splitter As String) As String()
        Try
            Dim StringArray() As String = Split(Value, Splitter)
            Return StringArray
        Catch
            Throw
        End Try
    End Function
    Private Function FnCtlSpecTasks(ByVal CtlID As String) As Object
        Try
            Select Case CtlID
                Case Else
            End Select
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Moves a pending dynamic toolbar change between HdnDynTlBrChange and ViewState("DynTlBar"),
    ''' comparing its first '#'-separated field with the current ToolTxt mode. On a normal pass, a
    ''' change whose mode differs is parked in ViewState and the hidden field is cleared. On an
    ''' error-page reload, the parked value is restored only when its mode now matches. Example:
    ''' "M#..." is parked while ToolTxt is "Z", then restored once ToolTxt is "M".
    ''' </summary>
    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False) As Object
        Try
            If IsFrmErrMsg = False Then
                If Not HdnDynTlBrChange.Value = "" Then
                    Dim strTemp() As String = Split(HdnDynTlBrChange.Value, "#")
                    If Not strTemp(0) = ToolTxt.Value Then
                        ViewState("DynTlBar") = HdnDynTlBrChange.Value
                        HdnDynTlBrChange.Value = ""
                    End If
                End If
            Else
                'IsFrmErrMsg will be True only when page is loaded by getting data from error messgae page
                If ViewState("DynTlBar") <> "" Then
                    Dim strTemp() As String = Split(ViewState("DynTlBar"), "#")
                    If strTemp(0) = ToolTxt.Value Then
                        HdnDynTlBrChange.Value = ViewState("DynTlBar")
                        ViewState("DynTlBar") = ""
                    End If
                End If
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Splits the session string on StrSeperator. Field 3 (the fourth) fills TXTPurpose, and the
    ''' loop starting at 3 only acts on that index, so later fields are ignored. Field 2 picks the
    ''' mode: "C" is stored as ToolTxt "C" but the toolbar actions run as "M", empty becomes "Z",
    ''' and any other value is used as is. Example: fields a, b, C, Pay give TXTPurpose "Pay",
    ''' ToolTxt "C" and FnToolbarActions("M", True).
    ''' </summary>
    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String) As Object
        Try
            Dim Counter As Integer
            Dim TotalKeys As Integer
            'get the keywords from current session and split
            Dim sKeyWords() As String = Split(KeyWords, StrSeperator)
            TotalKeys = sKeyWords.Length - 1
            For Counter = 3 To TotalKeys
                Select Case Counter
                    Case 3
                        TXTPurpose.Text = sKeyWords(3).ToString
                End Select
            Next
            If sKeyWords.Length > 2 Then
                Dim StrAction As String
                StrAction = sKeyWords(2)
                Select Case StrAction
                    Case "C"
                        ToolTxt.Value = sKeyWords(2)
                        FnToolbarActions("M", True)
                    Case ""
                        ToolTxt.Value = "Z"
                        FnToolbarActions("Z", True)
                    Case Else
                        ToolTxt.Value = sKeyWords(2)
                        FnToolbarActions(ToolTxt.Value, True)
                End Select
            Else
                ' With fewer than three fields, ToolTxt becomes "Z" without calling FnToolbarActions.
                ToolTxt.Value = "Z"
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Stores the first character of the operation tag as Session("ParentPgAction") for
    ''' FnRetSessionVar to read back. ViewState("OprtnTagTemp") takes precedence over the evOprtnTag
    ''' column, and a leading "G" is mapped to "N", e.g. "GX" gives "N" and "M1" gives "M".
    ''' </summary>
    Public Function FnAsgnSessionVar() As Object
        Try
            If ViewState("OprtnTagTemp") <> Nothing Then
                If Microsoft.VisualBasic.Left(ViewState("OprtnTagTemp"), 1) = "G" Then
                    Session("ParentPgAction") = "N"
                Else
                    Session("ParentPgAction") = Microsoft.VisualBasic.Left(ViewState("OprtnTagTemp"), 1)
                End If
            Else
                If Microsoft.VisualBasic.Left(FnRtnColValue("evOprtnTag"), 1) = "G" Then
                    Session("ParentPgAction") = "N"
                Else
                    Session("ParentPgAction") = Microsoft.VisualBasic.Left(FnRtnColValue("evOprtnTag"), 1)
                End If
            End If
        Catch
            Throw
        End Try
    End Function
    Public Function FnRetSessionVar()
        Try
            'This function is called from the toolbar to check for DisableAll(Enter QUery) action 
            If StrScrType = "V" Then
                ToolTxt.Value = "V"
            Else
                ToolTxt.Value = Session("ParentPgAction")
            End If
            ' The mode is written to evOprtnTag before FnAssignToDataset refreshes the dataset.
            FnChangeColValues("evOprtnTag", ToolTxt.Value, False)
            FnAssignToDataset()
        Catch
            Throw
        End Try

    End Function
    ''' <summary>
    ''' Save round trip: the current fields go into dsFlds, which is serialized with ColnEntVar and
    ''' sent to FnSetToDB. Element 0 of the reply array is returned, and element 1 is parsed back
    ''' into dsFlds. FnExecuteTask(False) runs only after the reply has been loaded.
    ''' </summary>
    Public Function FnSaveValues()
        Try
            FnAssignToDataset()
            ' The timestamp is the date in Global_asax.DateFormat, then two spaces, then
            ' TimeOfDay.ToString, such as 14:05:09.1234567.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            ' CStr turns blnAllowOverride into "True" or "False" for the call.
            Dim arrStr() As String = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CStr(blnAllowOverride))
            objXmlMsg.FuncGetXMLString(arrStr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnSaveValues = arrStr(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Same steps as FnSaveValues, except the serialized request goes to FnFetchFrmDB.
    ''' </summary>
    Public Function FnRetValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim arrStr() As String = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CStr(blnAllowOverride))
            objXmlMsg.FuncGetXMLString(arrStr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnRetValues = arrStr(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' The body matches FnRetValues line for line, including the FnFetchFrmDB call.
    ''' </summary>
    Public Function FnGetUnauthorised() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim arrStr() As String = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CStr(blnAllowOverride))
            objXmlMsg.FuncGetXMLString(arrStr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetUnauthorised = arrStr(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' The body matches FnRetValues line for line.
    ''' </summary>
    Public Function FnGetHistoryValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim arrStr() As String = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CStr(blnAllowOverride))
            objXmlMsg.FuncGetXMLString(arrStr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetHistoryValues = arrStr(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' The body matches FnRetValues line for line.
    ''' </summary>
    Public Function FnGetDraftValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim arrStr() As String = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CStr(blnAllowOverride))
            objXmlMsg.FuncGetXMLString(arrStr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetDraftValues = arrStr(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Same steps as FnSaveValues, except the request goes to FnDeleteFrmDB.
    ''' </summary>
    Public Function FnDeleteValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim arrStr() As String = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CStr(blnAllowOverride))
            objXmlMsg.FuncGetXMLString(arrStr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnDeleteValues = arrStr(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Replaces dsFlds with a new dataset named DETAIL holding four tables. SAM_tSeqInitial holds
    ''' the sequence fields, TBLCONTROL the grid state, TBLCONTROLDEF the page control values and
    ''' TBLOMTASK the rows read by FnOMTaskGroupsProp. Each table gets exactly one row.
    ''' </summary>
    Public Function FnInitDataset()
        Try
            dsFlds = New DataSet
            dsFlds.DataSetName = "DETAIL"
            dsFlds.Tables.Add("SAM_tSeqInitial")
            Dim dtrow As DataRow
            Dim objDtCols As DataColumnCollection
            dtrow = dsFlds.Tables("SAM_tSeqInitial").NewRow
            ' The row is added before any columns exist; columns added afterwards still apply to
            ' it, with DBNull values.
            dsFlds.Tables("SAM_tSeqInitial").Rows.Add(dtrow)
            objDtCols = dsFlds.Tables("SAM_tSeqInitial").Columns
            With objDtCols
                .Add("DPurpose", Type.GetType("System.String"))
                .Add("Purpose", Type.GetType("System.String"))
                .Add("Location", Type.GetType("System.String"))
                .Add("InitialVal", Type.GetType("System.String"))
                .Add("CurrentVal", Type.GetType("System.String"))
                .Add("Prefix", Type.GetType("System.String"))
                .Add("Sufix", Type.GetType("System.String"))
                .Add("IncBy", Type.GetType("System.String"))
                .Add("Maximum", Type.GetType("System.String"))
                .Add("PresentYear", Type.GetType("System.String"))
                .Add("PresentMonth", Type.GetType("System.String"))
                .Add("FormatDigit", Type.GetType("System.String"))

            End With
            dsFlds.Tables.Add("TBLCONTROL")
            dtrow = dsFlds.Tables("TBLCONTROL").NewRow
            dsFlds.Tables("TBLCONTROL").Rows.Add(dtrow)
            objDtCols = dsFlds.Tables("TBLCONTROL").Columns
            With objDtCols
                .Add("OprBrID", Type.GetType("System.String"))
                .Add("GRDItems_GrdXml", Type.GetType("System.String"))
                .Add("GRDItems_TotXml", Type.GetType("System.String"))
                .Add("GRDItems_DelRows", Type.GetType("System.String"))
                ' The grid record count is the only non-string column in these tables.
                .Add("GRDItems_GridRecCnt", Type.GetType("System.Int32"))
            End With
            dsFlds.Tables.Add("TBLCONTROLDEF")
            dtrow = dsFlds.Tables("TBLCONTROLDEF").NewRow
            dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dtrow)
            objDtCols = dsFlds.Tables("TBLCONTROLDEF").Columns
            With objDtCols
                .Add("HDU_PK_ID", Type.GetType("System.String"))
                .Add("URL", Type.GetType("System.String"))
                .Add("DynTlBrChange", Type.GetType("System.String"))
                .Add("DisableAll", Type.GetType("System.String"))
            End With

            dsFlds.Tables.Add("TBLOMTASK")
            dtrow = dsFlds.Tables("TBLOMTASK").NewRow
            dsFlds.Tables("TBLOMTASK").Rows.Add(dtrow)
            objDtCols = dsFlds.Tables("TBLOMTASK").Columns
            With objDtCols
                .Add("CTLID", Type.GetType("System.String"))
                .Add("ENABLE", Type.GetType("System.String"))
                .Add("VISIBLE", Type.GetType("System.String"))
                .Add("READONLY", Type.GetType("System.String"))
                .Add("ROWHIDE", Type.GetType("System.String"))
                .Add("CLEARCTL", Type.GetType("System.String"))
                .Add("FOCUSTOCTRL", Type.GetType("System.String"))
            End With
        Catch
            Throw
        End Try
    End Function

End Class
End Namespace
