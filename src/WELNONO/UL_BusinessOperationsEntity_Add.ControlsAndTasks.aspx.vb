' Manages the control state of the business operations entry page and its round trips with
' objOMan. FnShowNonKeyFlds switches the page between key entry and detail entry by enabling one
' group of controls, disabling the other and moving focus. FnExecuteValues, FnUIEventRtnFuncs and
' FnPageInitFuncs follow one pattern: stamp evDateTime, serialize dsFlds through objXmlMsg, call
' objOMan, load the returned XML back into dsFlds, then run FnExecuteTask. FnExecuteTask reads
' evTaskName from the refreshed data and turns each pipe-separated task into a client script call
' and a server-side task dispatch. FnClearDataset makes sure each table in dsFlds has a first row
' and blanks its fields.
#Region "Imports... "
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Collections.Generic
Imports WELNONO
Imports Resources
#End Region 'End of Imports 

Namespace WELNONO

Partial Public Class UL_BusinessOperationsEntity_Add
    Inherits System.Web.UI.Page

#Region " Page Event "
    ''' <summary>
    ''' FnShowNonKeyFlds passes the inverse of its flag here, so TXTOprtnId is editable only while
    ''' the detail fields are locked. The function has no declared return type, so it returns
    ''' Nothing as Object.
    ''' </summary>
    Public Function FnEnableKeyCtls(ByVal Enabled As Boolean)
        Try
            Me.TXTOprtnId.Enabled = Enabled

        Catch exp As Exception
            Throw
        End Try
        Return Nothing
    End Function
    Public Function FnEnableParentFrmSubKeyCtls(ByVal Enabled As Boolean)
        Try

        Catch exp As Exception
            Throw
        End Try
        Return Nothing
    End Function
    Public Function FnEnableSubKeyCtls(ByVal Enabled As Boolean)
        Try

            ' The lookup control uses Disabled, the inverse of the Enabled flag that server
            ' controls use.
            Me.TTFTXTOprtnId.Disabled = Not Enabled

            ' The class is removed before it is re-added, so the lookup's style always matches its
            ' state: "find" when usable, "finddisabled" when not.
            Me.TTFTXTOprtnId.Attributes.Remove("Class")
            If (Enabled = True) Then
                Me.TTFTXTOprtnId.Attributes.Add("Class", "find")
            Else
                Me.TTFTXTOprtnId.Attributes.Add("Class", "finddisabled")
            End If
        Catch exp As Exception
            Throw
        End Try
        Return Nothing
    End Function
    Public Function FnEnableParentFrmSubCtls(ByVal Enabled As Boolean)
        Try

        Catch exp As Exception
            Throw
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' These five lookups belong to the detail fields, so they follow the non-key flag. Each gets
    ''' the same Disabled value and class swap as the key lookup in FnEnableSubKeyCtls.
    ''' </summary>
    Public Function FnEnableSubCtls(ByVal Enabled As Boolean)
        Try

            Me.TTFTXTOprtnTypeID.Disabled = Not Enabled
            Me.TTFTXTGLHeadId.Disabled = Not Enabled
            Me.TTFTXTOptnTypeId.Disabled = Not Enabled
            Me.TTFTXTSetlmntId.Disabled = Not Enabled
            Me.TTFTXTPrdID.Disabled = Not Enabled

            Me.TTFTXTOprtnTypeID.Attributes.Remove("Class")
            Me.TTFTXTGLHeadId.Attributes.Remove("Class")
            Me.TTFTXTOptnTypeId.Attributes.Remove("Class")
            Me.TTFTXTSetlmntId.Attributes.Remove("Class")
            Me.TTFTXTPrdID.Attributes.Remove("Class")
            If (Enabled = True) Then
                Me.TTFTXTOprtnTypeID.Attributes.Add("Class", "find")
                Me.TTFTXTGLHeadId.Attributes.Add("Class", "find")
                Me.TTFTXTOptnTypeId.Attributes.Add("Class", "find")
                Me.TTFTXTSetlmntId.Attributes.Add("Class", "find")
                Me.TTFTXTPrdID.Attributes.Add("Class", "find")
            Else
                Me.TTFTXTOprtnTypeID.Attributes.Add("Class", "finddisabled")
                Me.TTFTXTGLHeadId.Attributes.Add("Class", "finddisabled")
                Me.TTFTXTOptnTypeId.Attributes.Add("Class", "finddisabled")
                Me.TTFTXTSetlmntId.Attributes.Add("Class", "finddisabled")
                Me.TTFTXTPrdID.Attributes.Add("Class", "finddisabled")
            End If
        Catch exp As Exception
            Throw
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Only when SetXml is True does this copy column CtlName of row 0 of table TableName into the
    ''' hidden field Hdnxml. If that table has no rows, indexing Rows(0) throws. The exception is
    ''' rethrown to the caller.
    ''' </summary>
    Public Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean)
        Try

            If SetXml = True Then
                Me.Hdnxml.Value = dsFlds.Tables.Item(TableName).Rows(0).Item(CtlName)
            End If

        Catch exp As Exception
            Throw
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Rows are blanked rather than removed, so later code can always index Rows(0). A table that
    ''' starts empty gets one new row first. Only row 0 is reset, and any further rows keep their
    ''' values.
    ''' </summary>
    Public Function FnClearDataset()
        Try
            Dim DR As DataRow
            Dim DROPM As DataRow
            Dim DROP As DataRow
            Dim DRBO As DataRow
            Dim DRSO As DataRow
            Dim DRCT As DataRow
            Dim DRCD As DataRow
            With dsFlds
                If .Tables("SAM_tBusnsOprtnMst").Rows.Count <= 0 Then
                    DROPM = .Tables("SAM_tBusnsOprtnMst").NewRow
                    .Tables("SAM_tBusnsOprtnMst").Rows.Add(DROPM)
                End If
                With .Tables("SAM_tBusnsOprtnMst").Rows(0)
                    .Item("OprtnId") = ""
                    .Item("DPrdID") = ""
                    .Item("PrdID") = ""
                    .Item("OprtnName") = ""
                    .Item("DOprtnTypeID") = ""
                    .Item("OprtnTypeID") = ""
                    .Item("OprtnType") = ""
                End With
                If .Tables("TBLCONTROL").Rows.Count <= 0 Then
                    DROP = .Tables("TBLCONTROL").NewRow
                    .Tables("TBLCONTROL").Rows.Add(DROP)
                End If
                With .Tables("TBLCONTROL").Rows(0)
                    .Item("OperationDetails_GrdXml") = ""
                    .Item("OperationDetails_TotXml") = ""
                    .Item("OperationDetails_DelRows") = ""
                    ' The two grid record counts are reset to 0, while the other control fields
                    ' are set to empty strings.
                    .Item("OperationDetails_GridRecCnt") = 0
                    .Item("OptnID") = ""
                    .Item("SettlementDetails_GrdXml") = ""
                    .Item("SettlementDetails_TotXml") = ""
                    .Item("SettlementDetails_DelRows") = ""
                    .Item("SettlementDetails_GridRecCnt") = 0
                    .Item("SetlmntID") = ""
                    .Item("BrId") = ""

                End With
                If .Tables("SAM_tBusnsOprtnDetls").Rows.Count <= 0 Then
                    DRBO = .Tables("SAM_tBusnsOprtnDetls").NewRow
                    .Tables("SAM_tBusnsOprtnDetls").Rows.Add(DRBO)
                End If
                With .Tables("SAM_tBusnsOprtnDetls").Rows(0)
                    .Item("OptnID") = ""
                    .Item("GLHeadId") = ""
                    .Item("GLHeadName") = ""
                    .Item("GLHeadIdCD") = ""
                    .Item("SeqNo") = ""
                    .Item("OptnTypeId") = ""
                    .Item("OptnType") = ""
                    .Item("WaiveAllowed") = ""
                    .Item("Default") = ""
                    .Item("MainHead") = ""

                End With
                If .Tables("SAM_tBusnsSetlmntOptns").Rows.Count <= 0 Then
                    DRSO = .Tables("SAM_tBusnsSetlmntOptns").NewRow
                    .Tables("SAM_tBusnsSetlmntOptns").Rows.Add(DRSO)
                End If
                With .Tables("SAM_tBusnsSetlmntOptns").Rows(0)
                    .Item("SetlmntId") = ""
                    .Item("SetlmntName") = ""
                    .Item("SNo") = ""
                    .Item("GLHeadId_SAM_tBusnsSetlmntOptns") = ""
                    .Item("GLHeadIdCD_SAM_tBusnsSetlmntOptns") = ""
                    .Item("GLHeadGrp") = ""
                    .Item("IDHId") = ""
                    .Item("VchType") = ""
                    .Item("WaiveAllowed_SAM_tBusnsSetlmntOptns") = ""
                    .Item("Default_SAM_tBusnsSetlmntOptns") = ""
                    .Item("HOApprvYN") = ""

                End With
                If .Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                    DR = .Tables("TBLCONTROLDEF").NewRow
                    .Tables("TBLCONTROLDEF").Rows.Add(DR)
                End If
                With .Tables("TBLCONTROLDEF").Rows(0)
                    .Item("HDU_PK_ID") = ""

                End With
                ' The TBLOMTASK row is only created here; its fields are reset by
                ' ProcClearOMTaskDS, which receives the whole dataset.
                If .Tables("TBLOMTASK").Rows.Count <= 0 Then
                    DRCT = .Tables("TBLOMTASK").NewRow
                    .Tables("TBLOMTASK").Rows.Add(DRCT)
                End If
                ProcClearOMTaskDS(dsFlds)

            End With
        Catch exp As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' On a child page, every parent-form group is disabled whatever the flag. Otherwise parent
    ''' non-key groups follow the flag and parent key groups get its inverse. Example: ShwNonKeyflds
    ''' = True on a top-level page gives the five detail lookups class "find", disables TXTOprtnId,
    ''' and sends focus to FnFocusToFirstCtl.
    ''' </summary>
    Public Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True)
        Try
            If IsChildPage = True Then
                FnEnableParentFrmCtls(False)
                FnEnableParentFrmSubCtls(False)
                FnEnableParentFrmKeyCtls(False)
                FnEnableParentFrmSubKeyCtls(False)
            Else
                FnEnableParentFrmCtls(ShwNonKeyflds)
                FnEnableParentFrmSubCtls(ShwNonKeyflds)
                FnEnableParentFrmKeyCtls(Not ShwNonKeyflds)
                FnEnableParentFrmSubKeyCtls(Not ShwNonKeyflds)
            End If

            ' The page's own controls always follow the same split: non-key groups get the flag
            ' and key groups get its inverse.
            FnEnableCtls(ShwNonKeyflds)
            FnEnableSubCtls(ShwNonKeyflds)
            FnEnableKeyCtls(Not ShwNonKeyflds)
            FnEnableSubKeyCtls(Not ShwNonKeyflds)
            ' With IsSetFocus = False, the mode changes but focus stays where it was.
            If IsSetFocus = True Then
                If ShwNonKeyflds = True Then
                    FnFocusToFirstCtl()
                Else
                    FnFocusToFirstKCtl()
                End If
            End If

        Catch exp As Exception
            Throw
        End Try

    End Function
    ''' <summary>
    ''' Both branches behave the same. Focus goes to TXTOprtnId by its id, and only if
    ''' FnEnableKeyCtls left it enabled.
    ''' </summary>
    Public Function FnFocusToFirstKCtl()
        Try
            If IsChildPage Then
                If Me.TXTOprtnId.Enabled = True Then
                    SetFocus("TXTOprtnId")
                End If
            Else
                If Me.TXTOprtnId.Enabled = True Then
                    SetFocus("TXTOprtnId")
                End If
            End If
        Catch exp As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' The order matters. FnAssignToDataset runs first so the serialized dataset carries the
    ''' current form values. The timestamp is then written so the XML records when the call was
    ''' made.
    ''' </summary>
    Public Function FnExecuteValues()
        Try
            FnAssignToDataset()

            Dim AOMOC As String()
            ' The value is the date formatted with Global_asax.DateFormat, two spaces, then
            ' TimeSpan.ToString of the time of day, which looks like 14:05:09.1234567 when there
            ' is a fractional part.
            FnChangeColValues("evDateTime", CStr(Format(Now.Date, Global_asax.DateFormat)) & "  " & Now.TimeOfDay.ToString, False)

            ' Element 0 of the returned array is this function's result. Element 1 is XML that
            ' FuncGetXMLString loads back into dsFlds.
            AOMOC = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)

            objXmlMsg.FuncGetXMLString(AOMOC(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnExecuteValues = AOMOC(0)
            ' FnExecuteTask runs only after dsFlds is refreshed, so the evTaskName it reads comes
            ' from the server response.
            FnExecuteTask()
        Catch exp As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Follows the same steps as FnExecuteValues, but calls FnCallFrmUIEvent with the control and
    ''' event names. The returned object is cast to String() before indexing.
    ''' </summary>
    Public Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        Try
            FnAssignToDataset()
            Dim AOMOC As String()
            FnChangeColValues("evDateTime", CStr(Format(Now.Date, Global_asax.DateFormat)) & "  " & Now.TimeOfDay.ToString, False)

            AOMOC = DirectCast(objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName), String())

            objXmlMsg.FuncGetXMLString(AOMOC(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnUIEventRtnFuncs = AOMOC(0)
            FnExecuteTask()
        Catch exp As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' FnAssignToDataset is not called here, so dsFlds is sent as it already stands, with only
    ''' evDateTime updated.
    ''' </summary>
    Public Function FnPageInitFuncs() As String
        Try

            FnChangeColValues("evDateTime", CStr(Format(Now.Date, Global_asax.DateFormat)) & "  " & Now.TimeOfDay.ToString, False)

            Dim AOMOC As String()
            AOMOC = DirectCast(objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg)), String())
            objXmlMsg.FuncGetXMLString(AOMOC(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            FnPageInitFuncs = AOMOC(0)
            FnExecuteTask()
        Catch exp As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Splits Value on "|" and handles each piece in order. With a function name it builds script
    ''' text; for example, "A|B" with "FnExecuteTasks" gives
    ''' "FnExecuteTasks('A');FnExecuteTasks('B');". With an empty name, each piece goes to
    ''' FnExeCuteServerTasks and the returned string stays Nothing.
    ''' </summary>
    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        Try
            Dim ArrStr() As String
            Dim I As Integer
            Dim K As Integer

            'Split the incoming string and assign to string array
            ArrStr = Split(Value, "|")
            K = ArrStr.Length - 1

            'Based on the array index, the paramter is passed to
            'javascript function. Multiple Scripts will be built based on the array index
            For I = 0 To K
                If FnName <> "" Then
                    ' The accumulator starts as Nothing, which concatenation treats as an empty
                    ' string. Each task name is placed unchanged inside single quotes.
                    FnSplitTaskGrp = FnSplitTaskGrp & FnName & "('" & ArrStr(I) & "');"
                Else
                    FnExeCuteServerTasks(ArrStr(I))
                End If
            Next

            Return FnSplitTaskGrp

        Catch
            Throw
        End Try

    End Function
    ''' <summary>
    ''' evTaskName is kept in ViewState, so the last task list survives into later postbacks of this
    ''' page.
    ''' </summary>
    Public Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Try

            Me.ViewState("ScrTaskName") = FnRtnColValue("evTaskName")

            ' A missing or empty task list skips all work: no script is registered and no server
            ' task runs.
            If Me.ViewState("ScrTaskName") <> "" Then
                Dim ClientScript As String = "<SCRIPT language='javascript'>" & FnSplitTaskGrp(Me.ViewState("ScrTaskName"), "FnExecuteTasks") & "</SCRIPT>"
                ' Normal calls and postback calls register the script under different keys.
                ' RegisterStartupScript ignores a second registration under the same key in one
                ' request, so only the first script for each key is emitted.
                If Not IsFromPB Then
                    RegisterStartupScript("ExecuteTask", ClientScript)
                Else
                    RegisterStartupScript("DefaultExecuteTask", ClientScript)
                End If
                ' The same task list is split a second time with no function name, which runs the
                ' server-side handler for each task. AsgnEntColintoStorage is then called.
                FnSplitTaskGrp(Me.ViewState("ScrTaskName"), "")
                AsgnEntColintoStorage()
            End If

        Catch exp As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Returns fixed XML that maps each page control name to its display caption, one Table element
    ''' per control. The PGCaption entry holds the page title.
    ''' </summary>
    Public Function FnXMLforCaption() As String
        Try
            Return ("<DETAIL>  <Table>    <PageCtlName>BrId</PageCtlName>    <PageCtlCaption>BrId</PageCtlCaption>  </Table>  <Table>    <PageCtlName>Default</PageCtlName>    <PageCtlCaption>Default</PageCtlCaption>  </Table>  <Table>    <PageCtlName>Default_SAM_tBusnsSetlmntOptns</PageCtlName>    <PageCtlCaption>Default</PageCtlCaption>  </Table>  <Table>    <PageCtlName>GLHeadGrp</PageCtlName>    <PageCtlCaption>GLHeadGrp</PageCtlCaption>  </Table>  <Table>    <PageCtlName>GLHeadId</PageCtlName>    <PageCtlCaption>GL Head Id</PageCtlCaption>  </Table>  <Table>    <PageCtlName>GLHeadId_SAM_tBusnsSetlmntOptns</PageCtlName>    <PageCtlCaption>GLHeadId</PageCtlCaption>  </Table>  <Table>    <PageCtlName>GLHeadIdCD</PageCtlName>    <PageCtlCaption>GL Head Id C/D</PageCtlCaption>  </Table>  <Table>    <PageCtlName>GLHeadIdCD_SAM_tBusnsSetlmntOptns</PageCtlName>    <PageCtlCaption>GLHeadIdCD</PageCtlCaption>  </Table>  <Table>    <PageCtlName>GLHeadName</PageCtlName>    <PageCtlCaption>GL Head Name</PageCtlCaption>  </Table>  <Table>    <PageCtlName>HOApprvYN</PageCtlName>    <PageCtlCaption>HO Apprv Y/N</PageCtlCaption>  </Table>  <Table>    <PageCtlName>IDHId</PageCtlName>    <PageCtlCaption>IDHId</PageCtlCaption>  </Table>  <Table>    <PageCtlName>MainHead</PageCtlName>    <PageCtlCaption>Main Head</PageCtlCaption>  </Table>  <Table>    <PageCtlName>OperationDetails</PageCtlName>    <PageCtlCaption>OperationDetails</PageCtlCaption>  </Table>  <Table>    <PageCtlName>OprtnId</PageCtlName>    <PageCtlCaption>Operation ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>OprtnName</PageCtlName>    <PageCtlCaption>Operation Name</PageCtlCaption>  </Table>  <Table>    <PageCtlName>OprtnType</PageCtlName>    <PageCtlCaption>Operation Type Name</PageCtlCaption>  </Table>  <Table>    <PageCtlName>OprtnTypeID</PageCtlName>    <PageCtlCaption>Operation Type ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>OptnID</PageCtlName>    <PageCtlCaption>Option ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>OptnID</PageCtlName>    <PageCtlCaption>OptnID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>OptnType</PageCtlName>    <PageCtlCaption>Option Type Name</PageCtlCaption>  </Table>  <Table>    <PageCtlName>OptnTypeId</PageCtlName>    <PageCtlCaption>Option Type Id</PageCtlCaption>  </Table>  <Table>    <PageCtlName>PGCaption</PageCtlName>    <PageCtlCaption>Business Operations Entity</PageCtlCaption>  </Table>  <Table>    <PageCtlName>PrdID</PageCtlName>    <PageCtlCaption>Product Id</PageCtlCaption>  </Table>  <Table>    <PageCtlName>SeqNo</PageCtlName>    <PageCtlCaption>Sequence No.</PageCtlCaption>  </Table>  <Table>    <PageCtlName>SetlmntID</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>SetlmntId</PageCtlName>    <PageCtlCaption>SetlmntId</PageCtlCaption>  </Table>  <Table>    <PageCtlName>SetlmntName</PageCtlName>    <PageCtlCaption>SetlmntName</PageCtlCaption>  </Table>  <Table>    <PageCtlName>SettlementDetails</PageCtlName>    <PageCtlCaption>SettlementDetails</PageCtlCaption>  </Table>  <Table>    <PageCtlName>SNo</PageCtlName>    <PageCtlCaption>SNo</PageCtlCaption>  </Table>  <Table>    <PageCtlName>VchType</PageCtlName>    <PageCtlCaption>VchType</PageCtlCaption>  </Table>  <Table>    <PageCtlName>WaiveAllowed</PageCtlName>    <PageCtlCaption>Waive Allowed</PageCtlCaption>  </Table>  <Table>    <PageCtlName>WaiveAllowed_SAM_tBusnsSetlmntOptns</PageCtlName>    <PageCtlCaption>Waive Allowed</PageCtlCaption>  </Table></DETAIL>")
        Catch
            Throw
        End Try
    End Function
#End Region

#Region " Procedures "

    ''' <summary>
    ''' Task names come from FnSplitTaskGrp. The two names listed take no action here, and any other
    ''' name matches no case and is ignored.
    ''' </summary>
    Private Function FnExeCuteServerTasks(ByVal TaskName As String)
        Try
            Select Case TaskName

                Case "DisableOptionID"

                Case "DisableSettlementDet"

            End Select
        Catch
            Throw

        End Try
    End Function

#End Region

End Class
End Namespace
