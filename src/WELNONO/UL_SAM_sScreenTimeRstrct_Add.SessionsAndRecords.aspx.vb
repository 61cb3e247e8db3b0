' Builds the data set behind a screen-time restriction form: one header row with menu ids, address
' grid fields, a start and end time for each weekday, and control and task-group tables. It sends
' that data set through objXmlMsg and objOMan to save, fetch or delete, and reads the reply back
' into the same dsFlds. The other methods keep the toolbar action (ToolTxt, HdnDynTlBrChange,
' ViewState) and hand values between parent and child pages through Session keys. They also turn
' TBLOMTASK rows into client script. FnInitDataset must run before any method that reads a dsFlds
' table, because it recreates every table from scratch.
Imports System.Xml
Imports System.Data
Imports System.Web.UI.WebControls
Imports System.Web.UI

Imports WELNONO.SAM
Imports WELNONO.SAM.OM

Imports TTDateWeb
Imports TTtext.FRW
Imports TTDataAccess

Namespace WELNONO
Partial Public Class UL_SAM_sScreenTimeRstrct_Add
    Inherits System.Web.UI.Page

#Region " DELEGATION DECLARATONS "

#End Region

#Region " FUNCTION MODIFY STATUS WHILE USER CHG VAL AFTER CLICK TOLLBAR "

    ''' <summary>
    ''' Parks or restores a pending toolbar change whose fields are separated by '#'. On a normal
    ''' call, if the hidden field's first field differs from the current action in ToolTxt, the
    ''' whole value moves to ViewState("DynTlBar") and the field is cleared. With IsFrmErrMsg True,
    ''' the parked value goes back only when its first field matches ToolTxt. Example: hidden "M#x"
    ''' with ToolTxt "Z" is parked; a later error call with ToolTxt "M" restores "M#x" and empties
    ''' the ViewState entry.
    ''' </summary>
    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False)
        Dim StrSv_DynTlbr As String()
        Dim StrHd_DynTlbr As String
        Dim StrVw_DynTlbr As String
        Dim HdVal() As String
        Dim VwVal() As String

        Try
            If IsFrmErrMsg = False Then
                If Not HdnDynTlBrChange.Value = "" Then
                    StrSv_DynTlbr = Split(HdnDynTlBrChange.Value, "#")
                    If Not StrSv_DynTlbr(0) = ToolTxt.Value Then
                        ViewState("DynTlBar") = HdnDynTlBrChange.Value
                        HdnDynTlBrChange.Value = ""
                    End If
                End If
            Else
                ' A missing ViewState entry compares equal to "" under VB string comparison, so
                ' nothing is restored when nothing was parked.
                If ViewState("DynTlBar") <> "" Then
                    VwVal = Split(ViewState("DynTlBar"), "#")
                    If VwVal(0) = ToolTxt.Value Then
                        HdnDynTlBrChange.Value = ViewState("DynTlBar")
                        ViewState("DynTlBar") = ""
                    End If
                End If
            End If
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "VERIFY CHILD PAGE"

    ''' <summary>
    ''' A CHILD query value of YES sets IsChildPage True, and an absent value or NO sets it False.
    ''' Any other value leaves IsChildPage as it was. The result is stored in ViewState so later
    ''' postbacks can read it.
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
        Catch
            Throw
        End Try
    End Function


#End Region

#Region " CONVERT CHECK VALUES TO BOOLEAN "


    ''' <summary>
    ''' Ctrl is late bound, so any object with a Checked property works; the result is the "Y"/"N"
    ''' flag form of that property.
    ''' </summary>
    Private Function FnRtnBlnValue(ByVal Ctrl) As String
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
    ''' Inverse of FnRtnBlnValue; only the exact string "Y" checks the control, so "y", "" or
    ''' Nothing all leave it unchecked.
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

#End Region

#Region " FUNCTION DB NULL "

    ''' <summary>
    ''' Maps DBNull to "" for "String" and to 0 for the numeric type names, matched
    ''' case-insensitively after trimming. It then strips line breaks and trims. The result always
    ''' comes back as a string, so a null Int32 gives "0".
    ''' </summary>
    Public Function FnChkDBNull(ByVal strValue, ByVal StrType)
        Try
            Select Case UCase(Trim(StrType))
                Case UCase("String")
                    If IsDBNull(strValue) Then strValue = ""
                Case UCase("Int16"), UCase("Int32"), UCase("Int64"), UCase("Double")
                    If IsDBNull(strValue) Then strValue = 0
            End Select
            ' Line breaks are removed rather than replaced, so the pieces join with no space: "ab"
            ' & vbCrLf & "cd " becomes "abcd".
            strValue = Replace(strValue, vbCrLf, "")
            strValue = Replace(strValue, vbCr, "")
            strValue = Replace(strValue, vbLf, "")
            Return (Trim(strValue))
        Catch
            Throw
        End Try
    End Function

#End Region

#Region " ITEM ACTION FUNCTION "


    ''' <summary>
    ''' Uses the value FnRetPageHdnVal returns for HdnPageQryStrVal and 2 as a prefix for Session
    ''' keys. Only when both the PrntTlBarAXN and CALLED keys exist is the parent's toolbar action
    ''' copied into evOprtnTag. The CALLED string is then unpacked by ProcRetKeyFldValFrmSes, which
    ''' sets the menu id and toolbar mode.
    ''' </summary>
    Private Function FnGetItAction()
        Dim prevpagemodule As String
        Dim strValue As String
        Try
            prevpagemodule = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not Session(prevpagemodule & "PrntTlBarAXN") Is Nothing Then
                If Not Session(prevpagemodule & "CALLED") Is Nothing Then
                    FnChangeColValues("evOprtnTag", Session(prevpagemodule & "PrntTlBarAXN"), False)
                    strValue = Session(prevpagemodule & "CALLED")
                    ProcRetKeyFldValFrmSes(strValue)
                End If
            End If
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "RR_BR_sAuthorityPlace_Add"

#Region "FUNCTION OM TASK GROUP "


    ''' <summary>
    ''' Turns each TBLOMTASK row into one script line calling FnTaskGroupsProp with the control id
    ''' and lower-cased flags, ending in CR LF. Example: CTLID "TXTMenu_Id", ENABLE "N", VISIBLE
    ''' "Y", others null gives FnTaskGroupsProp('TXTMenu_Id','n','y','','',''). Rows with a blank
    ''' CTLID are skipped, focus setting included. When no row qualifies, StrScript stays Nothing,
    ''' which callers comparing with "" treat as empty.
    ''' </summary>
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String
        Dim I As Integer
        Dim StrCtlId As String
        Dim StrEnable As String
        Dim StrVisible As String
        Dim StrReadonly As String
        Dim StrFocusToCtrl As String
        Dim StrRowHide As String
        Dim StrClearCtrl As String
        Dim StrScript As String
        Dim dtrRow As DataRow
        Try
            For I = 0 To (dsFlds.Tables("TBLOMTASK").Rows.Count - 1)
                dtrRow = dsFlds.Tables("TBLOMTASK").Rows(I)
                StrCtlId = ""
                StrCtlId = Trim(FnChkDBNull(dtrRow.Item("CTLID"), "String"))
                StrEnable = LCase(Trim(FnChkDBNull(dtrRow.Item("ENABLE"), "String")))
                StrVisible = LCase(Trim(FnChkDBNull(dtrRow.Item("VISIBLE"), "String")))
                StrReadonly = LCase(Trim(FnChkDBNull(dtrRow.Item("READONLY"), "String")))
                StrRowHide = LCase(Trim(FnChkDBNull(dtrRow.Item("ROWHIDE"), "String")))
                StrClearCtrl = LCase(Trim(FnChkDBNull(dtrRow.Item("CLEARCTL"), "String")))
                StrFocusToCtrl = Trim(FnChkDBNull(dtrRow.Item("FOCUSTOCTRL"), "String"))
                If StrCtlId <> "" Then
                    StrScript = StrScript & "FnTaskGroupsProp('" & StrCtlId & "','" & _
                    StrEnable & "','" & StrVisible & "','" & StrReadonly & "','" _
                    & StrRowHide & "','" & StrClearCtrl & "')" & Chr(13) & Chr(10)
                    ' Each non-blank FOCUSTOCTRL overwrites ViewState and calls SetFocus again, so
                    ' the last qualifying row decides the focused control.
                    If StrFocusToCtrl <> "" Then
                        ViewState("FocusToCtrl") = StrFocusToCtrl
                        SetFocus(StrFocusToCtrl)
                    End If
                End If
                dtrRow = Nothing
            Next
            Return StrScript
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "NAVIGATION CASE OF OM TASK GROUPS"


    ''' <summary>
    ''' Stores the built script in ViewState("OMTaskGroup") either way. ProcRegStartOMTask gets True
    ''' when a startup script keyed "OMTask" is already registered on the page and False otherwise.
    ''' An empty script registers nothing and leaves ViewState unchanged.
    ''' </summary>
    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet)
        Dim strOMTask As String
        Try
            strOMTask = FnOMTaskGroupsProp(dsFlds)
            If strOMTask <> "" Then
                If IsStartupScriptRegistered("OMTask") = False Then
                    ViewState("OMTaskGroup") = strOMTask
                    ProcRegStartOMTask(strOMTask, False)
                Else
                    ViewState("OMTaskGroup") = strOMTask
                    ProcRegStartOMTask(strOMTask, True)
                End If
            End If
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "ASSIGN CAPTION"

    ''' <summary>
    ''' Looks in xmlDoc for the DETAIL/Table element whose PageCtlName equals StrName and writes
    ''' ResValue into its first PageCtlCaption child. It returns ResValue only when that write
    ''' happened. In every other case it returns strCaptn and leaves the document untouched.
    ''' </summary>
    Private Function FnAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String
        Dim Strxpath As String
        Dim Ispop As Boolean
        Dim Node As XmlNode
        Dim XmlNodelst As XmlNodeList
        Try
            Ispop = False
            ' In VB an empty string equals Nothing, so an empty ResValue is treated as no value
            ' and the original caption is kept.
            If ResValue <> Nothing Then
                Strxpath = "DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName"
                Node = xmlDoc.SelectSingleNode(Strxpath)
                If Not IsNothing(Node) Then
                    XmlNodelst = Node.ParentNode.SelectNodes("PageCtlCaption")
                    If XmlNodelst.Count > 0 Then
                        XmlNodelst.Item(0).InnerText = ResValue
                        Ispop = True
                    End If
                End If
            End If

            If Ispop = True Then
                Return ResValue
            Else
                Return strCaptn
            End If
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "OMSESSIONVALUE"

    ''' <summary>
    ''' evOMSessionValue holds comma-separated name|value pairs, and each pair with a non-empty name
    ''' is copied into Session. Example: "A|1,B|2," sets Session("A")="1" and Session("B")="2", and
    ''' the empty segment after the trailing comma is skipped. Only the second '|' field is used, so
    ''' "A|1|2" stores "1".
    ''' </summary>
    Private Function FnAssgnSessValFrmOM()
        Dim GridStr As String
        Dim SessionStr() As String
        Dim GridArr() As String
        Dim GcolCount As Integer
        Dim GLoop As Integer
        Dim i As Integer
        Try
            If FnRtnColValue("evOMSessionValue") <> "" Then
                GridStr = FnRtnColValue("evOMSessionValue")
                SessionStr = FnSplit(GridStr, ",")
                GcolCount = SessionStr.Length - 1
                For GLoop = 0 To GcolCount
                    If SessionStr(GLoop) <> "" Then
                        ReDim GridArr(2)
                        GridArr = FnSplit(SessionStr(GLoop), "|")

                        If GridArr(0) <> "" Then
                            Session(GridArr(0)) = GridArr(1)
                        End If

                    End If

                Next
            End If
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "SPLIT"

    ''' <summary>
    ''' Wraps the VB Split function; an empty Value gives a one-element array holding "", which
    ''' callers filter with their own empty checks.
    ''' </summary>
    Private Function FnSplit(ByVal Value As String, ByVal Splitter As String) As String()
        Try
            Dim StrArr() As String = Split(Value, Splitter)
            Return StrArr
        Catch
            Throw
        End Try
    End Function

#End Region

#End Region

#Region " SPECIAL TASK FOR CONTROL "

    Private Function FnCtlSpecTasks(ByVal CtlID As String)
        Try
            Select Case CtlID
            End Select
        Catch
            Throw
        End Try
    End Function

#End Region

#Region " RETRIEVE KEY FIELD VLAUE FROM SESSION VARIABLE "

    ''' <summary>
    ''' Splits the key string on StrSeperator: field 3 becomes the menu id and field 2 the toolbar
    ''' action. Example: fields a, b, C, 101 set TXTMenu_Id to "101" and ToolTxt to "C", but run
    ''' FnToolbarActions("M", True). An empty action becomes "Z". With fewer than three fields
    ''' ToolTxt is set to "Z" without running any toolbar action, and with fewer than four the menu
    ''' id is left alone.
    ''' </summary>
    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)
        Dim ArrCol() As String
        Dim icol As Integer
        Dim ColCount As Integer
        Dim StrOpValue As String

        Try
            ArrCol = Split(KeyWords, StrSeperator)
            ColCount = ArrCol.Length - 1

            For icol = 3 To ColCount
                If icol = 3 Then
                    TXTMenu_Id.Text = ArrCol(3).ToString
                End If
            Next 'end of looping
            If ArrCol.Length > 2 Then
                StrOpValue = ArrCol(2)
                Select Case StrOpValue
                    Case "C"
                        ToolTxt.Value = ArrCol(2)
                        FnToolbarActions("M", True)
                    Case ""
                        ToolTxt.Value = "Z"
                        FnToolbarActions("Z", True)
                    Case Else
                        ToolTxt.Value = ArrCol(2)
                        FnToolbarActions(ToolTxt.Value, True)
                End Select
            Else
                ToolTxt.Value = "Z"
            End If
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "ASSIGN AND RETRIEVE SESSION VALUE"

    ''' <summary>
    ''' Stores the first letter of the current operation as ParentPgAction for the page that opens
    ''' next, mapping "G" to "N". ViewState("OprtnTagTemp") wins over evOprtnTag when present; an
    ''' empty string there counts as absent because "" equals Nothing in VB.
    ''' </summary>
    Public Function FnAsgnSessionVar()
        Try
            If ViewState("OprtnTagTemp") <> Nothing Then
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

    ''' <summary>
    ''' Reverses FnAsgnSessionVar: the saved action is put back into ToolTxt and evOprtnTag before
    ''' FnAssignToDataset runs, so the dataset sees the restored action.
    ''' </summary>
    Public Function FnRetSessionVar()
        Try
            ToolTxt.Value = Session("ParentPgAction")
            FnChangeColValues("evOprtnTag", ToolTxt.Value, False)
            FnAssignToDataset()
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "Add in Database.no argument is required"

    ''' <summary>
    ''' Save round trip in a fixed order: FnAssignToDataset, stamp evDateTime, serialise ColnEntVar
    ''' and dsFlds to XML, send to FnSetToDB, parse the reply back. The stamp is the date in
    ''' Global_asax.DateFormat, two spaces, then TimeOfDay text such as "14:05:09.1234567".
    ''' </summary>
    Public Function FnSaveValues()
        Dim objXmlDoc As XmlDocument
        Dim objXmlNdList As XmlNodeList
        Dim objxmlnod As XmlNode
        Dim makexmlstr As String
        Dim Appenddate As String

        Dim StrVal() As String
        Try
            Call FnAssignToDataset()
            Call FnChangeColValues("evDateTime", Format((Now.Date), Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            ' The reply array is used by position: element 1 is parsed back into dsFlds and the
            ' entity values, and element 0 is the function's result.
            StrVal = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)

            objXmlMsg.FuncGetXMLString(StrVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)


            Return (StrVal(0))
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "Retrieve value from database.no argument is required"

    ''' <summary>
    ''' Same order of steps as FnSaveValues, but through FnFetchFrmDB, so after the call dsFlds
    ''' holds the fetched record and the return value is element 0 of the reply.
    ''' </summary>
    Public Function FnRetValues() As String
        Dim strval() As String
        Try
            Call FnAssignToDataset()
            Call FnChangeColValues("evDateTime", Format((Now.Date), Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            strval = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strval(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            Return strval(0)
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "Get Unauthorised Result"
    ''' <summary>
    ''' The body matches FnRetValues step for step, so what comes back depends only on the entity
    ''' values the caller set before calling.
    ''' </summary>
    Public Function FnGetUnauthorised() As String
        Dim strval() As String
        Dim StrOM As String

        Try
            Call FnAssignToDataset()
            Call FnChangeColValues("evDateTime", Format((Now.Date), Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            strval = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strval(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            Return strval(0)
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "Get History Values"
    ''' <summary>
    ''' The body matches FnRetValues, so what comes back depends only on the entity values the
    ''' caller set before calling.
    ''' </summary>
    Public Function FnGetHistoryValues() As String
        Dim strval() As String
        Try
            Call FnAssignToDataset()
            Call FnChangeColValues("evDateTime", Format((Now.Date), Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            strval = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strval(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            Return strval(0)
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Get Draft Values"
    ''' <summary>
    ''' The body matches FnRetValues, so what comes back depends only on the entity values the
    ''' caller set before calling.
    ''' </summary>
    Public Function FnGetDraftValues() As String
        Dim strval() As String
        Try
            Call FnAssignToDataset()
            Call FnChangeColValues("evDateTime", Format((Now.Date), Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            strval = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strval(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            Return strval(0)
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Delete in Database. No argument is required"

    ''' <summary>
    ''' Same order of steps as FnSaveValues through FnDeleteFrmDB; the reply is still parsed back
    ''' into dsFlds, and element 0 is returned.
    ''' </summary>
    Public Function FnDeleteValues() As String
        Dim StrVal() As String
        Try
            Call FnAssignToDataset()
            Call FnChangeColValues("evDateTime", Format((Now.Date), Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            StrVal = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)

            objXmlMsg.FuncGetXMLString(StrVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            Return StrVal(0)
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "Initialise DataSet"

    ''' <summary>
    ''' Replaces dsFlds with a new data set named DETAIL holding six tables, each with one row.
    ''' Every table gets its row before its columns. ADO.NET fills the existing row with DBNull for
    ''' each added column, so every field starts null and FnChkDBNull reads it as "" or 0.
    ''' </summary>
    Public Function FnInitDataset()
        Dim dtrwfldrw As DataRow
        Dim dtcfldcol As DataColumnCollection

        'Details 
        Try
            dsFlds = New Data.DataSet
            dsFlds.DataSetName = "DETAIL"

            ' Details Header
            dsFlds.Tables.Add("SAM_tScrTimeRstrctHdr")
            dtrwfldrw = dsFlds.Tables("SAM_tScrTimeRstrctHdr").NewRow
            dsFlds.Tables("SAM_tScrTimeRstrctHdr").Rows.Add(dtrwfldrw)

            With dsFlds.Tables("SAM_tScrTimeRstrctHdr").Columns
                dtcfldcol = dsFlds.Tables("SAM_tScrTimeRstrctHdr").Columns
                dtcfldcol.Add("DMenu_Id", Type.GetType("System.String"))
                dtcfldcol.Add("Menu_Id", Type.GetType("System.String"))
            End With

            dsFlds.Tables.Add("SAM_tAddDetl")
            dtrwfldrw = dsFlds.Tables("SAM_tAddDetl").NewRow
            dsFlds.Tables("SAM_tAddDetl").Rows.Add(dtrwfldrw)

            With dsFlds.Tables("SAM_tAddDetl").Columns
                dtcfldcol = dsFlds.Tables("SAM_tAddDetl").Columns
                dtcfldcol.Add("Address_GrdXml", Type.GetType("System.String"))
                dtcfldcol.Add("Address_TotXml", Type.GetType("System.String"))
                dtcfldcol.Add("Address_DelRows", Type.GetType("System.String"))
                ' The only typed numeric column; the other address fields are strings holding grid
                ' XML, totals and deleted-row data.
                dtcfldcol.Add("Address_GridRecCnt", Type.GetType("System.Int32"))
            End With

            'Details 
            dsFlds.Tables.Add("SAM_tScrTimeRstrctDetl")
            dtrwfldrw = dsFlds.Tables("SAM_tScrTimeRstrctDetl").NewRow
            dsFlds.Tables("SAM_tScrTimeRstrctDetl").Rows.Add(dtrwfldrw)

            With dsFlds.Tables("SAM_tScrTimeRstrctDetl").Columns
                dtcfldcol = dsFlds.Tables("SAM_tScrTimeRstrctDetl").Columns
                ' Fourteen string columns, a start and an end time for each weekday from Sunday to
                ' Saturday, all in the single detail row.
                dtcfldcol.Add("SundayStartTime", Type.GetType("System.String"))
                dtcfldcol.Add("SundayEndTime", Type.GetType("System.String"))
                dtcfldcol.Add("MondayStartTime", Type.GetType("System.String"))
                dtcfldcol.Add("MondayEndTime", Type.GetType("System.String"))
                dtcfldcol.Add("TuesdayStartTime", Type.GetType("System.String"))
                dtcfldcol.Add("TuesdayEndTime", Type.GetType("System.String"))
                dtcfldcol.Add("WednesdayStartTime", Type.GetType("System.String"))
                dtcfldcol.Add("WednesdayEndTime", Type.GetType("System.String"))
                dtcfldcol.Add("ThursdayStartTime", Type.GetType("System.String"))
                dtcfldcol.Add("ThursdayEndTime", Type.GetType("System.String"))
                dtcfldcol.Add("FridayStartTime", Type.GetType("System.String"))
                dtcfldcol.Add("FridayEndTime", Type.GetType("System.String"))
                dtcfldcol.Add("SaturdayStartTime", Type.GetType("System.String"))
                dtcfldcol.Add("SaturdayEndTime", Type.GetType("System.String"))
            End With

            dsFlds.Tables.Add("TBLCONTROL")
            dtrwfldrw = dsFlds.Tables("TBLCONTROL").NewRow
            dsFlds.Tables("TBLCONTROL").Rows.Add(dtrwfldrw)

            With dsFlds.Tables("TBLCONTROL").Columns
                dtcfldcol = dsFlds.Tables("TBLCONTROL").Columns
                dtcfldcol.Add("HdnOprBrId", Type.GetType("System.String"))
            End With

            dsFlds.Tables.Add("TBLCONTROLDEF")
            dtrwfldrw = dsFlds.Tables("TBLCONTROLDEF").NewRow
            dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dtrwfldrw)

            With dsFlds.Tables("TBLCONTROLDEF").Columns
                dtcfldcol = dsFlds.Tables("TBLCONTROLDEF").Columns
                dtcfldcol.Add("HDU_PK_ID", Type.GetType("System.String"))
                dtcfldcol.Add("URL", Type.GetType("System.String"))
                dtcfldcol.Add("DynTlBrChange", Type.GetType("System.String"))
            End With

            ' Column names here must match the ones FnOMTaskGroupsProp reads. The blank starting
            ' row has a null CTLID, so a freshly initialised set produces no task-group script
            ' until real rows arrive.
            dsFlds.Tables.Add("TBLOMTASK")
            dtrwfldrw = dsFlds.Tables("TBLOMTASK").NewRow
            dsFlds.Tables("TBLOMTASK").Rows.Add(dtrwfldrw)

            With dsFlds.Tables("TBLOMTASK").Columns
                dtcfldcol = dsFlds.Tables("TBLOMTASK").Columns
                dtcfldcol.Add("CTLID", Type.GetType("System.String"))
                dtcfldcol.Add("ENABLE", Type.GetType("System.String"))
                dtcfldcol.Add("VISIBLE", Type.GetType("System.String"))
                dtcfldcol.Add("READONLY", Type.GetType("System.String"))
                dtcfldcol.Add("ROWHIDE", Type.GetType("System.String"))
                dtcfldcol.Add("CLEARCTL", Type.GetType("System.String"))
                dtcfldcol.Add("FOCUSTOCTRL", Type.GetType("System.String"))
            End With

        Catch
            Throw
        End Try

    End Function

#End Region

End Class
End Namespace
