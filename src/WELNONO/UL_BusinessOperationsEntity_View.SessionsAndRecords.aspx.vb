' Partial page class holding helper routines for a view page: it rebuilds a pipe-delimited hidden
' field from query string values, converts checkbox state to and from "Y"/"N", cleans data values,
' turns per-control property rows into a client startup script, refills dropdowns, and runs server
' round trips for save, fetch and delete. Each round trip follows the same order:
' FnAssignToDataset runs, evDateTime is stamped, ColnEntVar and dsFlds are serialised by objXmlMsg
' and sent to objOMan, the reply's element 1 is parsed back into ColnEntVar and dsFlds, element 0
' is returned, then FnExecuteTask(False) runs. Session keys carry toolbar actions between parent
' and child pages, and ViewState keeps focus, script and toolbar values across postbacks.
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Xml
Imports System.Data
Imports System.Data.SqlClient
Imports System
Imports System.Web
Imports Microsoft.VisualBasic
Namespace WELNONO
Partial Public Class UL_BusinessOperationsEntity_View
    Inherits System.Web.UI.Page

#Region "Global variable declaration"


#End Region


#Region "Form Level Procedures"

    ''' <summary>
    ''' Rebuilds HdnPageQryStrVal as four pipe-separated fields in the order MID, SCR, MPT, ACR.
    ''' Each field takes its query string value when one is present; otherwise it takes
    ''' FnRetPageHdnVal of the previous hidden value at positions 1 to 4, the same order the fields
    ''' are written. This lets values survive postbacks that carry no query string.
    ''' </summary>
    Private Function FnInitScrSessions()
        Try
            ' The old value is captured first because HdnPageQryStrVal is overwritten piece by
            ' piece below, while every fallback still has to read the value from before this call.
            Dim StrTempPageHdnValue As String
            StrTempPageHdnValue = HdnPageQryStrVal.Value
            If Not (Request.QueryString.Item("MID") = "") Then
                HdnPageQryStrVal.Value = Request.QueryString.Item("MID") & "|"
            Else
                HdnPageQryStrVal.Value = FnRetPageHdnVal(StrTempPageHdnValue, 1) & "|"
            End If

            If Not (Request.QueryString.Item("SCR") = "") Then
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & Request.QueryString.Item("SCR") & "|"
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & FnRetPageHdnVal(StrTempPageHdnValue, 2) & "|"
            End If

            If Not (Request.QueryString.Item("MPT") = "") Then
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & Request.QueryString.Item("MPT") & "|"
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & FnRetPageHdnVal(StrTempPageHdnValue, 3) & "|"
            End If

            ' The last field gets no trailing pipe, so four fields are joined by three separators.
            If Not (Request.QueryString.Item("ACR") = "") Then
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & Request.QueryString.Item("ACR")
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & FnRetPageHdnVal(StrTempPageHdnValue, 4)
            End If

            ' HdnStrTag is only overwritten when the fourth field is non-empty, so an empty ACR
            ' keeps whatever tag was set before.
            If Not (FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) = "") Then
                Me.HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Ctrl is late-bound, so any object exposing Checked works. An object without it raises at run
    ''' time, and the Catch rethrows that error.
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
    ''' Only the exact string "Y" checks the control; "y", "" and Nothing all leave it unchecked.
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
    ''' DBNull becomes "" when the trimmed, case-insensitive type name is String, and 0 when it is
    ''' Int16, Int32, Int64 or Double. Line breaks are then removed and the result trimmed, so " ab"
    ''' &amp; vbCrLf &amp; "cd " comes back as "abcd", and a null Int32 comes back as "0".
    ''' </summary>
    Public Function FnChkDBNull(ByVal strValue, ByVal StrType)
        Try
            Select Case UCase(Trim(StrType))
                Case UCase("String")
                    If IsDBNull(strValue) Then strValue = ""
                Case UCase("Int16"), UCase("Int32"), UCase("Int64"), UCase("Double")
                    If IsDBNull(strValue) Then strValue = 0
            End Select

            ' The CR+LF pair is stripped before lone CR and lone LF, so each kind of line break is
            ' removed.
            strValue = Replace(strValue, Chr(13) & Chr(10), "")
            strValue = Replace(strValue, Chr(13), "")
            strValue = Replace(strValue, Chr(10), "")
            Return Trim(strValue)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' CHILD absent gives False and the exact values "YES" and "NO" give True and False; any other
    ''' value leaves IsChildPage as it was. The result is stored in ViewState so later postbacks can
    ''' read it.
    ''' </summary>
    Private Function FnVerifyChildPage()
        Try
            If Request.QueryString.Item("CHILD") Is Nothing Then
                IsChildPage = False
            Else
                If Request.QueryString.Item("CHILD") = "YES" Then
                    IsChildPage = True
                ElseIf Request.QueryString.Item("CHILD") = "NO" Then
                    IsChildPage = False
                End If
            End If
            ViewState("IsChildPage") = IsChildPage
        Catch
            Throw
        End Try
    End Function

    ' This function gets any action set by a immmediate parent page and performs that action
    Private Function FnGetItAction()
        Try
            Dim strPrntPgMapName As String
            ' Field 2 of HdnPageQryStrVal is the SCR value, so FnInitScrSessions must have run
            ' first. That value is the prefix for the parent page's session keys.
            strPrntPgMapName = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            ' Both "<name>PrntTlBarAXN" and "<name>CALLED" must exist. The parent's action goes
            ' into evOprtnTag before ProcRetKeyFldValFrmSes parses the CALLED string, which may
            ' then fire a toolbar action.
            If Session((strPrntPgMapName & "PrntTlBarAXN")) Is Nothing = False Then
                If Session((strPrntPgMapName & "CALLED")) Is Nothing = False Then
                    FnChangeColValues("evOprtnTag", Session((strPrntPgMapName & "PrntTlBarAXN")), False)
                    ProcRetKeyFldValFrmSes(Session((strPrntPgMapName & "CALLED")))
                End If
            End If
        Catch
            Throw
        End Try
    End Function


    'This function forms the javascript to be registered to fire to the begining of the page load action
    ' This will disable all controls which need to be disabled
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String
        Try
            Dim StrJavaScriptOMTask As String
            Dim I As Integer

            ' Each TBLOMTASK row with a non-empty CTLID adds one FnTaskGroupsProp call line. The
            ' flag columns are lower-cased, while CTLID and FOCUSTOCTRL keep their case; for
            ' example CTLID "TXTA" with ENABLE "N" gives FnTaskGroupsProp('TXTA','n','','','','').
            ' With no rows the string stays Nothing, which VB treats as equal to "".
            For I = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                Dim DrOMD As DataRow
                DrOMD = dsFlds.Tables("TBLOMTASK").Rows(I)

                Dim StrCtlIDVal, StrEnableVal, StrVisibleVal, StrReadOnlyVal, StrRowHideVal, StrClearCtlVal, StrFocusToCtrl As String
                StrCtlIDVal = ""

                StrCtlIDVal = Trim(FnChkDBNull(DrOMD("CTLID"), "String"))
                StrEnableVal = LCase(Trim(FnChkDBNull(DrOMD("ENABLE"), "String")))
                StrVisibleVal = LCase(Trim(FnChkDBNull(DrOMD("VISIBLE"), "String")))
                StrReadOnlyVal = LCase(Trim(FnChkDBNull(DrOMD("READONLY"), "String")))
                StrRowHideVal = LCase(Trim(FnChkDBNull(DrOMD("ROWHIDE"), "String")))
                StrClearCtlVal = LCase(Trim(FnChkDBNull(DrOMD("CLEARCTL"), "String")))
                StrFocusToCtrl = Trim(FnChkDBNull(DrOMD("FOCUSTOCTRL"), "String"))

                If Not (StrCtlIDVal = "") Then
                    StrJavaScriptOMTask = StrJavaScriptOMTask & "FnTaskGroupsProp('" & StrCtlIDVal & "','" & StrEnableVal & "','" & StrVisibleVal & "','" & StrReadOnlyVal & "','" & StrRowHideVal & "','" & StrClearCtlVal & "')" & vbCrLf

                    ' Each row that names a focus control calls SetFocus and overwrites
                    ' ViewState("FocusToCtrl"), so the last such row wins.
                    If Not (StrFocusToCtrl = "") Then
                        ViewState("FocusToCtrl") = StrFocusToCtrl
                        SetFocus(StrFocusToCtrl)
                    End If
                End If
                DrOMD = Nothing
            Next

            Return StrJavaScriptOMTask
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The script is stored in ViewState("OMTaskGroup") in both branches; the second argument tells
    ''' ProcRegStartOMTask whether an "OMTask" startup script is already registered. An empty script
    ''' leaves the earlier ViewState value untouched.
    ''' </summary>
    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet)
        Try
            Dim StrOMTaskGroup As String
            StrOMTaskGroup = FnOMTaskGroupsProp(dsFlds)
            If Not (StrOMTaskGroup = "") Then
                If IsStartupScriptRegistered("OMTask") = False Then
                    ViewState("OMTaskGroup") = StrOMTaskGroup
                    ProcRegStartOMTask(StrOMTaskGroup, False)
                Else
                    ViewState("OMTaskGroup") = StrOMTaskGroup
                    ProcRegStartOMTask(StrOMTaskGroup, True)
                End If

            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Looks for the DETAIL/Table element whose PageCtlName equals StrName and writes ResValue into
    ''' its first PageCtlCaption. It returns ResValue only when that write happened and strCaptn
    ''' otherwise. Because VB treats "" as equal to vbNullString, an empty ResValue also skips the
    ''' write.
    ''' </summary>
    Private Function FnAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String
        Try
            Dim blnValueAsgn As Boolean
            blnValueAsgn = False
            If Not (ResValue = vbNullString) Then
                Dim strName1 As String
                ' StrName is placed inside single quotes in the XPath, so a name containing an
                ' apostrophe changes the expression.
                strName1 = "DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName"
                Dim xmlNd As XmlNode
                xmlNd = xmlDoc.SelectSingleNode(strName1)
                If Not (IsNothing(xmlNd)) Then
                    Dim nlist As XmlNodeList
                    nlist = xmlNd.ParentNode.SelectNodes("PageCtlCaption")
                    If nlist.Count > 0 Then
                        nlist.Item(0).InnerText = ResValue
                        blnValueAsgn = True
                    End If
                End If
            End If

            If blnValueAsgn = True Then
                Return ResValue
            Else
                Return strCaptn
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' evOMSessionValue holds comma-separated key|value pairs, so "A|1,B|2" sets Session("A")="1"
    ''' and Session("B")="2". Empty entries and entries with an empty key are skipped, and text
    ''' after a second pipe is ignored.
    ''' </summary>
    Private Function FnAssgnSessValFrmOM()
        Try
            Dim I As Integer
            If Not (FnRtnColValue("evOMSessionValue") = "") Then
                Dim tmpArray() As String
                Dim intLen As Integer
                tmpArray = FnSplit(FnRtnColValue("evOMSessionValue"), ",")
                intLen = tmpArray.Length - 1
                For I = 0 To intLen
                    If Not (tmpArray(I) = "") Then
                        Dim tmpArray1(2) As String
                        ' The two-slot array declared above is replaced by Split's result, so its
                        ' length is set by how many pipes the entry contains.
                        tmpArray1 = FnSplit(tmpArray(I), "|")
                        If Not (tmpArray1(0) = "") Then
                            Session(tmpArray1(0)) = tmpArray1(1)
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

    ''' <summary>
    ''' Only CBOGLHeadIdCD has a task, which refills it with list purpose "SAM"; any other ID does
    ''' nothing.
    ''' </summary>
    Private Function FnCtlSpecTasks(ByVal CtlID As String)
        Try
            Select Case CtlID
                Case "CBOGLHeadIdCD"
                    FnFillcombo(CBOGLHeadIdCD, "SAM")
            End Select
        Catch
            Throw
        End Try
    End Function

#End Region


#Region "Tool Bar Action Related"

    ''' <summary>
    ''' Moves a pending dynamic toolbar value, whose first "#" field is a mode, between
    ''' HdnDynTlBrChange and ViewState("DynTlBar"). On a normal call, a value whose mode differs
    ''' from ToolTxt is parked in ViewState and the hidden field is cleared. On an error-message
    ''' call, the parked value returns to the hidden field once ToolTxt matches its mode; for
    ''' example "M#x" parked while ToolTxt is "S" comes back when ToolTxt is "M".
    ''' </summary>
    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False)
        Try
            If IsFrmErrMsg = False Then
                If Not (Me.HdnDynTlBrChange.Value = "") Then
                    Dim tmpArray() As String
                    tmpArray = Split(Me.HdnDynTlBrChange.Value, "#")
                    If Not (tmpArray(0) = Me.ToolTxt.Value) Then
                        Me.ViewState("DynTlBar") = Me.HdnDynTlBrChange.Value
                        Me.HdnDynTlBrChange.Value = ""
                    End If
                End If
            Else
                ' A missing ViewState entry compares as "" here, so the restore branch is skipped.
                If Me.ViewState("DynTlBar") <> "" Then
                    Dim tmpArray() As String
                    tmpArray = Split(Me.ViewState("DynTlBar"), "#")
                    If tmpArray(0) = Me.ToolTxt.Value Then
                        Me.HdnDynTlBrChange.Value = Me.ViewState("DynTlBar")
                        Me.ViewState("DynTlBar") = ""
                    End If
                End If
            End If

        Catch
            Throw
        End Try
    End Function


#End Region


#Region "Combo and ListBox related"

    ''' <summary>
    ''' Stamps evDateTime, sends the serialised entity state with strPurpose to
    ''' objOMan.FnRtnListItem, and converts the XML reply to a DataSet. The list is then rebuilt
    ''' with a leading "&lt;Select&gt;" item whose value is "".
    ''' </summary>
    Private Function FnFillcombo(ByVal ctrlName As DropDownList, ByVal strPurpose As String)
        Try
            Dim StrSelText As String = "<Select>"
            Dim StrSelVal As String = ""
            Dim dsCombo As DataSet
            Dim DtCombo As DataTable
            Dim intrCtr, IntLenCtr As Integer

            ' The stamp is the date in Global_asax.DateFormat, then two spaces, then the time of
            ' day.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            dsCombo = objTdll.FnXMLToDS(objOMan.FnRtnListItem(strPurpose, objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg)), "")
            If Not IsNothing(ctrlName.SelectedItem) Then
                StrSelText = ctrlName.SelectedItem.Text
                StrSelVal = ctrlName.SelectedItem.Value
            End If

            ctrlName.Items.Clear()
            ctrlName.Items.Add(New ListItem("<Select>", ""))

            If dsCombo.Tables.Count > 0 Then
                DtCombo = dsCombo.Tables(0)
                If DtCombo.Rows.Count > 0 Then
                    IntLenCtr = DtCombo.Rows.Count - 1
                    For intrCtr = 0 To IntLenCtr
                        ' A reply with two or more columns uses column 0 as text and column 1 as
                        ' value; a single-column reply uses column 0 for both.
                        If DtCombo.Columns.Count > 1 Then
                            ctrlName.Items.Add(New ListItem(DtCombo.Rows(intrCtr)(0), DtCombo.Rows(intrCtr)(1)))
                        Else
                            ctrlName.Items.Add(New ListItem(DtCombo.Rows(intrCtr)(0), DtCombo.Rows(intrCtr)(0)))
                        End If
                    Next
                End If
                DtCombo = Nothing
            End If
            ' The earlier selection is restored by value only if that value is still in the new
            ' list; otherwise "<Select>" stays first and unselected.
            Dim liSelItem As ListItem = ctrlName.Items.FindByValue(FnChkDBNull(StrSelVal, "String"))
            If Not IsNothing(liSelItem) Then liSelItem.Selected = True
        Catch
            Throw
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Splits KeyWords on StrSeperator, treating index 3 as the operation id and index 2 as the
    ''' mode. For example, a&lt;sep&gt;b&lt;sep&gt;E&lt;sep&gt;101 sets TXTOprtnId to "101", ToolTxt
    ''' to "E" and calls FnToolbarActions("E", True). The loop only acts at index 3, so TXTOprtnId
    ''' changes only when there are at least four fields.
    ''' </summary>
    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)
        Try
            Dim arrKeywds() As String
            Dim intloop, IntLenSes As Integer
            arrKeywds = Split(KeyWords, StrSeperator)

            IntLenSes = arrKeywds.Length - 1

            For intloop = 3 To IntLenSes
                Select Case intloop
                    Case 3
                        TXTOprtnId.Text = arrKeywds(3).ToString
                End Select
            Next

            If arrKeywds.Length > 2 Then
                Select Case arrKeywds(2)
                    Case "C"
                        ' Mode "C" is kept in ToolTxt, but the toolbar action actually run is "M".
                        Me.ToolTxt.Value = arrKeywds(2)
                        FnToolbarActions("M", True)

                    Case ""
                        Me.ToolTxt.Value = "Z"
                        FnToolbarActions("Z", True)
                    Case Else
                        Me.ToolTxt.Value = arrKeywds(2)
                        FnToolbarActions(Me.ToolTxt.Value, True)
                End Select
            Else
                ' With fewer than three fields, the mode becomes "Z" and no toolbar action runs.
                Me.ToolTxt.Value = "Z"
            End If
        Catch
            Throw
        End Try
    End Function

#Region "Control Events"
    ''' <summary>
    ''' Stores the first letter of the current operation tag as ParentPgAction, with "G" mapped to
    ''' "N"; for example "GX" stores "N" and "M1" stores "M". ViewState("OprtnTagTemp") takes
    ''' priority, and evOprtnTag is used only when that entry is missing or empty.
    ''' </summary>
    Public Function FnAsgnSessionVar()
        Try
            If Me.ViewState("OprtnTagTemp") <> Nothing Then
                If Left(Me.ViewState("OprtnTagTemp"), 1) = "G" Then
                    Session("ParentPgAction") = "N"
                Else
                    Session("ParentPgAction") = Left(Me.ViewState("OprtnTagTemp"), 1)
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
    ''' Restores the mode that FnAsgnSessionVar saved, except on screens whose StrScrType is "V",
    ''' which are always forced to "V". The mode is written to evOprtnTag before FnAssignToDataset
    ''' runs.
    ''' </summary>
    Public Function FnRetSessionVar()
        Try
            If StrScrType = "V" Then
                Me.ToolTxt.Value = "V"
            Else
                Me.ToolTxt.Value = Session("ParentPgAction")
            End If
            FnChangeColValues("evOprtnTag", Me.ToolTxt.Value, False)
            FnAssignToDataset()
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Sends the state to FnSetToDB together with blnAllowOverride. FnExecuteTask runs only after
    ''' the reply has been parsed back, so it sees the state returned by the server.
    ''' </summary>
    Public Function FnSaveValues()
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strFetchValues() As String
            strFetchValues = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strFetchValues(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnSaveValues = strFetchValues(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same round trip as FnSaveValues but through FnFetchFrmDB, without the override flag.
    ''' </summary>
    Public Function FnRetValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strFetchValues() As String
            strFetchValues = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(strFetchValues(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnRetValues = strFetchValues(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The body matches FnRetValues line for line, so anything that sets it apart must already be
    ''' present in the entity state when it is called.
    ''' </summary>
    Public Function FnGetUnauthorised() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", (Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString), False)
            Dim strFetchValues() As String
            strFetchValues = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(strFetchValues(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetUnauthorised = strFetchValues(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Also identical to FnRetValues; it relies on the entity state set beforehand.
    ''' </summary>
    Public Function FnGetHistoryValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", (Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString), False)
            Dim strFetchValues() As String
            strFetchValues = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(strFetchValues(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetHistoryValues = strFetchValues(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Also identical to FnRetValues; it relies on the entity state set beforehand.
    ''' </summary>
    Public Function FnGetDraftValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", (Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString), False)
            Dim strFetchValues() As String
            strFetchValues = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(strFetchValues(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetDraftValues = strFetchValues(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same round trip through FnDeleteFrmDB, and the parsed reply replaces the page's entity state
    ''' just as a fetch does.
    ''' </summary>
    Public Function FnDeleteValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", (Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString), False)
            Dim strFetchValues() As String
            strFetchValues = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(strFetchValues(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnDeleteValues = strFetchValues(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

#End Region

End Class
End Namespace
