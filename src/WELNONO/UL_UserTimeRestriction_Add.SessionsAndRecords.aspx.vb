' Holds the data-handling half of the page that adds a user's time restrictions, where a head row
' for the user, fourteen start and end times for Sunday through Saturday, an address grid and
' control tables live in one DataSet (dsFlds). FnInitDataset builds that DataSet, and each save,
' fetch or delete method serialises it through objXmlMsg, hands the XML to objOMan and parses the
' reply back into dsFlds. TBLOMTASK rows in the reply become client-side FnTaskGroupsProp calls
' that set control state. Session and ViewState carry the toolbar action and key values between
' parent and child pages.
#Region "Imports"
Imports System.Math
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Xml
Imports System.Xml.Schema
Imports System.Resources
Imports System.Web
Imports TTConfig
Imports TTutils
Imports TTtext
Imports System.Drawing

Imports Microsoft.Web.UI.WebControls 'for tabstrip
Imports TTSession
Imports TTUser
Imports TTException
Imports TTDateWeb
Imports System.Web.UI.Page
Imports System.Web.Mail
Imports System.Text.Encoding
Imports TTMessages
Imports TTListItem
Imports TTSelector
Imports delightTabs
Imports Resources
Imports WELNONO.SAM.DOM
Imports WELNONO.SAM.OM
#End Region

Namespace WELNONO
Partial Public Class UL_UserTimeRestriction_Add
	Inherits System.Web.UI.Page
	
    ''' <summary>
    ''' Reads Checked late-bound, so any control exposing that property works; a checked box gives
    ''' "Y" and anything else gives "N". An object without Checked fails at run time and the Catch
    ''' passes the error on unchanged.
    ''' </summary>
    Private Function FnRtnBlnValue(ByVal Ctrl As Object) As String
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
    ''' <summary>
    ''' Only the exact string "Y" checks the control; "y", "N", an empty string or any other text
    ''' unchecks it.
    ''' </summary>
    Private Function FnSetBlnValue(ByRef Ctrl As Object, ByVal CtrlValue As String)
        Try
            If CtrlValue = "Y" Then Ctrl.Checked = True Else Ctrl.Checked = False
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Normalises a database value to trimmed single-line text. The type name is matched
    ''' case-insensitively after trimming, so " int32 " counts as Int32. For example, a DBNull with
    ''' "Int32" becomes 0 and comes back as "0", while "ab" &amp; vbCrLf &amp; "cd " comes back as
    ''' "abcd".
    ''' </summary>
    Public Function FnChkDBNull(ByVal strValue, ByVal StrType)
        Try
            Dim StrTyp As String
            StrTyp = UCase(Trim(StrType))

            ' Only the listed type names get a DBNull substitute: "" for String, 0 for the numeric
            ' names. Other type names pass the value through as it is.
            Select Case StrTyp

                Case UCase("String")
                    If IsDBNull(strValue) Then
                        strValue = ""
                    End If
                Case UCase("Int16"), UCase("Int32"), UCase("Int64"), UCase("Double")
                    If IsDBNull(strValue) Then
                        strValue = 0
                    End If
            End Select

            ' vbCrLf is removed before the lone vbCr and vbLf so that no half of a pair is left
            ' behind. The result is always a String because Replace and Trim return strings, even
            ' when a number went in.
            strValue = Replace(strValue, vbCrLf, "")
            strValue = Replace(strValue, vbCr, "")
            strValue = Replace(strValue, vbLf, "")

            Return Trim(strValue)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Sets IsChildPage from the CHILD query value: a missing value or "NO" gives False and "YES"
    ''' gives True. Any other value leaves IsChildPage as it was.
    ''' </summary>
    Private Function FnVerifyChildPage()
        Try
            'Below code is added to find out whether the page is opend as a child page
            If Request.QueryString("CHILD") Is Nothing Then
                IsChildPage = False
            ElseIf Request.QueryString("CHILD") = "YES" Then
                IsChildPage = True
            ElseIf Request.QueryString("CHILD") = "NO" Then
                IsChildPage = False
            End If

            ' Copies the flag into ViewState so that it is still available on postbacks, where the
            ' query string may no longer carry CHILD.
            ViewState("IsChildPage") = IsChildPage
        Catch ex As Exception
            Throw
        End Try
    End Function

    '****************CODE ADDED FOR OM STARTS************************
    Private Function FnGetItAction()
        ' Restores a child page's state from its parent. Nothing happens unless both the parent
        ' toolbar action (PrntTlBarAXN) and the CALLED key string are in Session under this page's
        ' prefix.
        Try
            Dim strPageSession As String
            ' The prefix is part 2 of the hidden page query value, and it keeps the Session
            ' entries of different page instances apart.
            strPageSession = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            'If the parent page is in draftsave mode then u hav to call the same
            'task from the child
            If Not Session(strPageSession & "PrntTlBarAXN") Is Nothing Then
                If Not Session(strPageSession & "CALLED") Is Nothing Then
                    ' The parent's action goes into evOprtnTag before ProcRetKeyFldValFrmSes runs,
                    ' and that call then sets ToolTxt and the toolbar from the CALLED string.
                    FnChangeColValues("evOprtnTag", Session(strPageSession & "PrntTlBarAXN"), False)
                    ProcRetKeyFldValFrmSes(Session(strPageSession & "CALLED"))
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Builds one line of client script for each TBLOMTASK row whose CTLID is not empty. The flag
    ''' columns are lowercased and the control IDs keep their case. For example, a row with CTLID
    ''' "TXTUsrId", ENABLE "N" and VISIBLE "Y" yields FnTaskGroupsProp('TXTUsrId','n','y',...). With
    ''' no usable rows the result is Nothing.
    ''' </summary>
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String
        Try
            Dim ICount As Integer
            Dim strScript As String
            Dim StrCtlID As String
            Dim StrEnable As String
            Dim StrVisible As String
            Dim strReadOnly As String
            Dim StrRowHide As String
            Dim strClearCtl As String

            For ICount = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                StrCtlID = ""
                StrCtlID = Trim(FnChkDBNull(dsFlds.Tables("TBLOMTASK").Rows(ICount).Item("CTLID"), "String"))
                StrEnable = LCase(Trim(FnChkDBNull(dsFlds.Tables("TBLOMTASK").Rows(ICount).Item("ENABLE"), "String")))
                StrVisible = LCase(Trim(FnChkDBNull(dsFlds.Tables("TBLOMTASK").Rows(ICount).Item("VISIBLE"), "String")))
                strReadOnly = LCase(Trim(FnChkDBNull(dsFlds.Tables("TBLOMTASK").Rows(ICount).Item("READONLY"), "String")))
                StrRowHide = LCase(Trim(FnChkDBNull(dsFlds.Tables("TBLOMTASK").Rows(ICount).Item("ROWHIDE"), "String")))
                strClearCtl = LCase(Trim(FnChkDBNull(dsFlds.Tables("TBLOMTASK").Rows(ICount).Item("CLEARCTL"), "String")))
                Dim strctrlfocus As String
                strctrlfocus = Trim(FnChkDBNull(dsFlds.Tables("TBLOMTASK").Rows(ICount).Item("FOCUSTOCTRL"), "String"))
                ' Rows without a control ID are skipped entirely, including any focus target they
                ' carry.
                If (Not (StrCtlID = "")) Then
                    strScript = strScript & "FnTaskGroupsProp('" & StrCtlID & "','" & StrEnable & "','" & StrVisible & "','" & strReadOnly & "','" & StrRowHide & "','" & strClearCtl & "')" & vbCrLf
                    ' Each row that names a focus target overwrites ViewState("FocusToCtrl") and
                    ' calls SetFocus again, so the last such row in table order wins.
                    If Not strctrlfocus = "" Then
                        ViewState("FocusToCtrl") = strctrlfocus
                        SetFocus(strctrlfocus)
                    End If
                End If
            Next
            ' strScript is never initialised. It starts as Nothing, and in VB string comparisons
            ' Nothing equals "", which is why the caller's check treats "no rows" as empty.
            Return strScript
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Turns the TBLOMTASK rows into script and registers it. The script is also kept in
    ''' ViewState("OMTaskGroup"), and ProcRegStartOMTask is told whether a startup script named
    ''' "OMTask" is already registered.
    ''' </summary>
    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet)
        Try
            Const strTaskName As String = "OMTask"
            Dim strScriptCon As String
            strScriptCon = FnOMTaskGroupsProp(dsFlds)
            If strScriptCon <> "" Then
                If Not IsStartupScriptRegistered(strTaskName) Then
                    ViewState("OMTaskGroup") = strScriptCon
                    ProcRegStartOMTask(strScriptCon, False)
                Else
                    ViewState("OMTaskGroup") = strScriptCon
                    ProcRegStartOMTask(strScriptCon, True)
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Looks up the DETAIL/Table entry whose PageCtlName equals StrName and writes ResValue into
    ''' its first PageCtlCaption. It returns ResValue when that write happened and strCaptn
    ''' otherwise. StrName is placed between single quotes in the XPath as it is given.
    ''' </summary>
    Private Function FnAsgnCaptn(ByRef xmlDoc As System.Xml.XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String
        Try
            Dim CapIsSet As Boolean = False
            ' In VB, an empty string compares equal to Nothing, so an empty resource value is
            ' treated as absent and the default caption is kept.
            If ResValue <> Nothing Then
                Dim xmlNode As System.Xml.XmlNode
                Dim StrNodeName As String = "DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName"
                xmlNode = xmlDoc.SelectSingleNode(StrNodeName)
                If Not IsNothing(xmlNode) Then
                    Dim xmlNodeList As System.Xml.XmlNodeList
                    xmlNodeList = xmlNode.ParentNode.SelectNodes("PageCtlCaption")
                    If xmlNodeList.Count > 0 Then
                        xmlNodeList.Item(0).InnerText = ResValue
                        CapIsSet = True
                    End If
                End If
            End If
            'for setting the default value
            If CapIsSet Then Return ResValue Else Return strCaptn
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Copies pairs from the evOMSessionValue column into Session. The column holds comma-separated
    ''' key|value pairs, so "A|1,B|2" sets Session("A")="1" and Session("B")="2".
    ''' </summary>
    Private Function FnAssgnSessValFrmOM()
        Try
            If FnRtnColValue("evOMSessionValue") <> "" Then
                Dim strArrayVal() As String
                strArrayVal = FnSplit(FnRtnColValue("evOMSessionValue"), ",")
                Dim iCount As Integer
                Dim iLoop As Integer
                iCount = strArrayVal.Length - 1
                For iLoop = 0 To iCount
                    If (Not (strArrayVal(iLoop) = "")) Then
                        Dim strArrayKeyVal() As String
                        ReDim strArrayKeyVal(2)
                        strArrayKeyVal = FnSplit(strArrayVal(iLoop), "|")
                        ' Empty entries between commas and pairs with an empty key are skipped.
                        If (Not (strArrayKeyVal(0) = "")) Then
                            Session(strArrayKeyVal(0)) = CType(strArrayKeyVal(1), String)
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' A thin wrapper around the VB Split function; the whole separator string is the delimiter.
    ''' </summary>
    Private Function FnSplit(ByVal Value As String, ByVal Splitter As String) As String()
        Try
            Dim StrArray() As String = Split(Value, Splitter)
            Return StrArray
        Catch ex As Exception
            Throw
        End Try
    End Function

    Private Function FnCtlSpecTasks(ByVal CtlID As String)
        Try

            Select Case CtlID
                
               
            End Select
        Catch ex As Exception
            Throw
        End Try
    End Function

    '***********CODE ADDED FOR OM ENDS *****************************
    'To check whether the same record is modified / not.
    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False)
        ' Keeps the dynamic-toolbar marker, whose first #-separated part is the toolbar action it
        ' belongs to. On a normal pass the marker is moved from the hidden field into ViewState
        ' when its action differs from ToolTxt. On the error pass it is moved back when the
        ' actions match.
        Try
            'Check whether the same record is modified / not.
            If Not IsFrmErrMsg Then
                If HdnDynTlBrChange.Value <> "" Then
                    Dim ToolArray() As String
                    'Adding a # to diffentiate page info with the modify flag, which is required during error condtion
                    ToolArray = Split(HdnDynTlBrChange.Value, "#")
                    ' For example, with HdnDynTlBrChange "M#info" and ToolTxt "Z", the value is
                    ' stored in ViewState("DynTlBar") and the hidden field is cleared. With
                    ' ToolTxt "M" the hidden field is kept.
                    If Not (ToolArray(0) = ToolTxt.Value) Then
                        ViewState("DynTlBar") = HdnDynTlBrChange.Value
                        HdnDynTlBrChange.Value = ""
                    End If
                End If
            Else
                If Me.ViewState("DynTlBar") <> "" Then
                    Dim StrPgInfo() As String
                    StrPgInfo = Split(CType(ViewState("DynTlBar"), String), "#")
                    ' Restoring it only when the action still matches puts the marker back into
                    ' the hidden field for the same action after an error message.
                    If StrPgInfo(0) = ToolTxt.Value Then
                        HdnDynTlBrChange.Value = CType(ViewState("DynTlBar"), String)
                        ViewState("DynTlBar") = ""
                    End If
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    'proc to return key fld val from page session
    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)
        ' KeyWords is split on StrSeperator. Part 3 is the user ID and part 2 is the caller's
        ' action. For example, parts "x","y","C","U01" set TXTUsrId to "U01" and ToolTxt to "C",
        ' and then run FnToolbarActions("M", True).
        Try
            Dim iCount As Integer
            Dim Count As Integer
            Dim KeyValArray() As String

            KeyValArray = Split(KeyWords, StrSeperator)

            Count = KeyValArray.Length - 1
            ' The loop only acts at index 3, so it matters only that a fourth part exists; any
            ' parts after it are ignored.
            For iCount = 3 To Count
                If iCount = 3 Then
                    TXTUsrId.Text = KeyValArray(3).ToString
                End If
            Next
            If KeyValArray.Length > 2 Then
                Dim strCallCaller As String
                strCallCaller = KeyValArray(2)
                ' Action "C" keeps "C" in ToolTxt but drives the toolbar as "M". An empty action
                ' becomes "Z", and any other action is used as it is.
                If strCallCaller = "C" Then
                    ToolTxt.Value = KeyValArray(2)
                    FnToolbarActions("M", True)
                ElseIf strCallCaller = "" Then
                    ToolTxt.Value = "Z"
                    FnToolbarActions("Z", True)
                Else
                    ToolTxt.Value = KeyValArray(2)
                    FnToolbarActions(ToolTxt.Value, True)
                End If
            Else
                ' With fewer than three parts the action falls back to "Z" without running
                ' FnToolbarActions.
                ToolTxt.Value = "Z"
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    'function to assign sessionvariable-ADDED FOR ChildPages
    Public Function FnAsgnSessionVar()
        ' Stores the first character of the current action in Session("ParentPgAction") for a
        ' child page to read. The ViewState("OprtnTagTemp") value is preferred over evOprtnTag,
        ' and an action starting with "G" is recorded as "N".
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
            Exit Function
        Catch ex As Exception
            Throw
        End Try
    End Function

    'function to return sessionvariable-ADDED FOR ChildPages
    Public Function FnRetSessionVar()
        ' Reverses FnAsgnSessionVar. The stored parent action becomes both ToolTxt and evOprtnTag,
        ' and the dataset is then refreshed from the page through FnAssignToDataset.
        Try
            ToolTxt.Value = Session("ParentPgAction")
            FnChangeColValues("evOprtnTag", ToolTxt.Value, False)
            FnAssignToDataset()
            Exit Function
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Save round trip. The page is copied into dsFlds, evDateTime is stamped, the DataSet is
    ''' serialised, FnSetToDB is called and its reply is parsed back into dsFlds. The method returns
    ''' element 0 of the reply, and element 1 is the returned XML.
    ''' </summary>
    Public Function FnSaveValues()
        Try
            FnAssignToDataset()
            ' The stamp is the date in Global_asax.DateFormat, then two spaces, then the time of
            ' day. It is set before serialisation so that it goes out with the request.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strMsgString() As String
            strMsgString = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            ' The reply is parsed into the same dsFlds and ColnEntVar before FnExecuteTask runs,
            ' so the task step sees the server's values and not the ones that were sent.
            objXmlMsg.FuncGetXMLString(strMsgString(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnSaveValues = strMsgString(0)
            FnExecuteTask(False)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Fetch round trip that follows the same steps as FnSaveValues but calls FnFetchFrmDB. What
    ''' comes back depends on the values already in the dataset, such as evOprtnTag, and not on
    ''' anything in this method.
    ''' </summary>
    Public Function FnRetValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strMsgString() As String
            strMsgString = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strMsgString(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnRetValues = strMsgString(0)
            FnExecuteTask(False)
        Catch ex As Exception
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Identical to FnRetValues, including the call to FnFetchFrmDB; only the method name differs.
    ''' </summary>
    Public Function FnGetUnauthorised() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strMsgString() As String
            strMsgString = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strMsgString(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetUnauthorised = strMsgString(0)
            FnExecuteTask(False)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Identical to FnRetValues, including the call to FnFetchFrmDB; only the method name differs.
    ''' </summary>
    Public Function FnGetHistoryValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strMsgString() As String
            strMsgString = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strMsgString(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetHistoryValues = strMsgString(0)
            FnExecuteTask(False)
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Identical to FnRetValues, including the call to FnFetchFrmDB; only the method name differs.
    ''' </summary>
    Public Function FnGetDraftValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strMsgString() As String
            strMsgString = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strMsgString(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetDraftValues = strMsgString(0)
            FnExecuteTask(False)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Delete round trip using FnDeleteFrmDB, with the same stamping, parsing and task steps as the
    ''' save path.
    ''' </summary>
    Public Function FnDeleteValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strMsgString() As String
            strMsgString = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strMsgString(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnDeleteValues = strMsgString(0)
            FnExecuteTask(False)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Replaces dsFlds with a new DataSet named DETAIL. Each of the six tables gets exactly one
    ''' row, which is added before its columns, so every field in that row starts as DBNull until it
    ''' is assigned.
    ''' </summary>
    Public Function FnInitDataset()
        Try
            dsFlds = New DataSet
            dsFlds.DataSetName = "DETAIL"

            Dim dr As Data.DataRow
            Dim dcol As Data.DataColumnCollection

            ' Table Schema for Head table - SAM_tUsrTimeRstrct_h
            dsFlds.Tables.Add("SAM_tUsrTimeRstrct_h")
            ' Head row for the user, with the user ID fields and the holiday-access flag.
            dr = dsFlds.Tables("SAM_tUsrTimeRstrct_h").NewRow
            dsFlds.Tables("SAM_tUsrTimeRstrct_h").Rows.Add(dr)
            dcol = dsFlds.Tables("SAM_tUsrTimeRstrct_h").Columns
            With dcol
                .Add("DUsrId", Type.GetType("System.String"))
                .Add("UsrId", Type.GetType("System.String"))
                .Add("AllowHolidayAccess", Type.GetType("System.String"))
            End With

            ' Table Schema for Address - Address
            dsFlds.Tables.Add("tAddress")
            dr = dsFlds.Tables("tAddress").NewRow
            dsFlds.Tables("tAddress").Rows.Add(dr)
            dcol = dsFlds.Tables("tAddress").Columns
            With dcol
                .Add("ADDRESS_GrdXml", Type.GetType("System.String"))
                .Add("ADDRESS_TotXml", Type.GetType("System.String"))
                .Add("ADDRESS_DelRows", Type.GetType("System.String"))
                .Add("ADDRESS_GridRecCnt", Type.GetType("System.Int32"))
            End With

            ' Table Schema for the Detail table - SAM_tUsrTimeRstrct_d
            dsFlds.Tables.Add("SAM_tUsrTimeRstrct_d")
            dr = dsFlds.Tables("SAM_tUsrTimeRstrct_d").NewRow
            dsFlds.Tables("SAM_tUsrTimeRstrct_d").Rows.Add(dr)
            dcol = dsFlds.Tables("SAM_tUsrTimeRstrct_d").Columns
            With dcol
                .Add("SundayStartTime", Type.GetType("System.String"))
                .Add("SundayEndTime", Type.GetType("System.String"))
                .Add("MondayStartTime", Type.GetType("System.String"))
                .Add("MondayEndTime", Type.GetType("System.String"))
                .Add("TuesdayStartTime", Type.GetType("System.String"))
                .Add("TuesdayEndTime", Type.GetType("System.String"))
                .Add("WednesdayStartTime", Type.GetType("System.String"))
                .Add("WednesdayEndTime", Type.GetType("System.String"))
                .Add("ThursdayStartTime", Type.GetType("System.String"))
                .Add("ThursdayEndTime", Type.GetType("System.String"))
                .Add("FridayStartTime", Type.GetType("System.String"))
                .Add("FridayEndTime", Type.GetType("System.String"))
                .Add("SaturdayStartTime", Type.GetType("System.String"))
                .Add("SaturdayEndTime", Type.GetType("System.String"))
            End With

            ' Single-row control tables hold hidden-field values, such as HdnOprBrId and
            ' DynTlBrChange, that travel with each request.
            dsFlds.Tables.Add("TBLCONTROL")
            dr = dsFlds.Tables("TBLCONTROL").NewRow
            dsFlds.Tables("TBLCONTROL").Rows.Add(dr)
            dcol = dsFlds.Tables("TBLCONTROL").Columns
            With dcol
                .Add("HdnOprBrId", Type.GetType("System.String"))
            End With

            dsFlds.Tables.Add("TBLCONTROLDEF")
            dr = dsFlds.Tables("TBLCONTROLDEF").NewRow
            dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dr)
            dcol = dsFlds.Tables("TBLCONTROLDEF").Columns
            With dcol
                .Add("HDU_PK_ID", Type.GetType("System.String"))
                .Add("URL", Type.GetType("System.String"))
                .Add("DynTlBrChange", Type.GetType("System.String"))
            End With

            ' TBLOMTASK starts with one row whose fields are all DBNull; FnOMTaskGroupsProp reads
            ' that row as an empty CTLID and produces no script until a reply fills the table.
            dsFlds.Tables.Add("TBLOMTASK")
            dr = dsFlds.Tables("TBLOMTASK").NewRow
            dsFlds.Tables("TBLOMTASK").Rows.Add(dr)
            dcol = dsFlds.Tables("TBLOMTASK").Columns
            With dcol
                .Add("CTLID", Type.GetType("System.String"))
                .Add("ENABLE", Type.GetType("System.String"))
                .Add("VISIBLE", Type.GetType("System.String"))
                .Add("READONLY", Type.GetType("System.String"))
                .Add("ROWHIDE", Type.GetType("System.String"))
                .Add("CLEARCTL", Type.GetType("System.String"))
                .Add("FOCUSTOCTRL", Type.GetType("System.String"))
            End With

        Catch ex As Exception
            Throw
        End Try
    End Function

End Class
End Namespace
