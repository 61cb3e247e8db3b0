' Code-behind helpers for a product-charge page that keep page state across postbacks and run the
' page's record operations. FnInitScrSessions packs query-string values into a pipe-separated
' hidden field, and later steps such as FnGetItAction read the second field of it back as a
' session-key prefix. Session and view-state entries carry the parent page's toolbar action and
' key fields into this page's controls and toolbar mode. Task rows in a dataset are turned into
' client script lines, which are kept in view state and registered at startup. Each dataset
' function copies the controls into dsFlds, stamps evDateTime, sends the XML to objOMan, loads the
' reply back into dsFlds and then runs FnExecuteTask.
Imports System.Math
Imports System.Xml
Imports System.Web.UI
Imports System.Web.UI.Page

Namespace WELNONO
Partial Public Class UL_ChrgBOLnk_Add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Rebuilds HdnPageQryStrVal as four pipe-separated fields in the order MID, SCR, MPT, ACR.
    ''' Each field is taken from the query string when it is present, or else from FnRetPageHdnVal
    ''' on the previous hidden value at positions 1 to 4, so the values survive postbacks that lack
    ''' the query string.
    ''' </summary>
    Private Function FnInitScrSessions()
        Try
            ' The previous value is captured first because the hidden field is overwritten below,
            ' while the fallbacks still need to read the old contents.
            Dim StrPageHdnVal As String
            StrPageHdnVal = HdnPageQryStrVal.Value
            ' A missing key returns Nothing, and VB string comparison treats Nothing as equal to
            ' "", so an absent key falls back just like an empty one.
            If Request.QueryString("MID") <> "" Then
                HdnPageQryStrVal.Value = Request.QueryString("MID") & "|"
            Else
                HdnPageQryStrVal.Value = FnRetPageHdnVal(StrPageHdnVal, 1) & "|"
            End If
            If Request.QueryString("SCR") <> "" Then
                HdnPageQryStrVal.Value += Request.QueryString("SCR") & "|"
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(StrPageHdnVal, 2) & "|"
            End If
            If Request.QueryString("MPT") <> "" Then
                HdnPageQryStrVal.Value += Request.QueryString("MPT") & "|"
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(StrPageHdnVal, 3) & "|"
            End If
            If Request.QueryString("ACR") <> "" Then
                ' The last field gets no trailing pipe, so the result looks like "5|X|P|T".
                HdnPageQryStrVal.Value += Request.QueryString("ACR")
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(StrPageHdnVal, 4)
            End If
            ' HdnStrTag changes only when the fourth field is non-empty, so an empty ACR keeps the
            ' tag from an earlier request.
            If FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) <> "" Then
                HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Ctrl is late-bound, so any control with a Checked property works. The method returns "Y"
    ''' when it is checked and "N" otherwise, and an object without Checked raises an exception that
    ''' is rethrown.
    ''' </summary>
    Private Function FnRtnBlnValue(ByVal Ctrl) As String
        Try
            If Ctrl.Checked = True Then
                FnRtnBlnValue = "Y"
            Else
                FnRtnBlnValue = "N"
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' This is the reverse of FnRtnBlnValue. Only an exact "Y" checks the control, while "y", "" or
    ''' Nothing leave it unchecked.
    ''' </summary>
    Private Function FnSetBlnValue(ByRef Ctrl As Object, ByVal CtrlValue As String)
        Try
            If CtrlValue = "Y" Then
                Ctrl.Checked() = True
            Else
                Ctrl.Checked() = False
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The type name is trimmed and matched without regard to case. DBNull becomes "" for String
    ''' and 0 for the numeric names, and other type names leave the value as it is. Line-break
    ''' characters are then removed with no space put in their place, and the result is trimmed, so
    ''' " A" &amp; vbCrLf &amp; "B " becomes "AB" and a DBNull Int32 becomes "0".
    ''' </summary>
    Function FnChkDBNull(ByVal strValue, ByVal StrType)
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
            FnChkDBNull = Trim(strValue)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' A missing CHILD value gives False, "YES" gives True and "NO" gives False. The match is
    ''' case-sensitive, so any other value keeps the current IsChildPage. The result goes into
    ''' ViewState so later postbacks can read it.
    ''' </summary>
    Private Function FnVerifyChildPage()
        Try
            If Request.QueryString("CHILD") Is Nothing = True Then
                IsChildPage = False
            ElseIf Request.QueryString("CHILD") = "YES" Then
                IsChildPage = True
            ElseIf Request.QueryString("CHILD") = "NO" Then
                IsChildPage = False
            End If
            Me.ViewState("IsChildPage") = IsChildPage
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The SCR field of the hidden value serves as the prefix for session keys. The method acts
    ''' only when both prefix &amp; "PrntTlBarAXN" and prefix &amp; "CALLED" exist: it copies the
    ''' parent's toolbar action into evOprtnTag, then lets ProcRetKeyFldValFrmSes restore the key
    ''' fields and toolbar mode from the CALLED string.
    ''' </summary>
    Private Function FnGetItAction()
        Try
            Dim StrHdnValue As String
            StrHdnValue = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(StrHdnValue & "PrntTlBarAXN") IsNot Nothing Then
                If Session(StrHdnValue & "CALLED") IsNot Nothing Then
                    FnChangeColValues("evOprtnTag", Session(StrHdnValue & "PrntTlBarAXN"), False)
                    ProcRetKeyFldValFrmSes(Session(StrHdnValue & "CALLED"))
                End If
            End If
        Catch
            Throw
        End Try
    End Function

#Region "OM Task Traversal Groups "

    ''' <summary>
    ''' This method traverses the dataset containing task properites of controls on the page 
    ''' and generates the javascript array of OM Task objects 
    ''' </summary>
    ''' <param name="dsFlds">Dataset containing task properites of controls on the screen</param>
    ''' <returns>String containing array of object TaskGroup Property</returns>
    ''' <remarks></remarks>
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String
        Dim IntLoop As Integer
        ' The script text starts as Nothing. If no row adds a line, Nothing is returned, and
        ' FnGetOMTaskGroup's comparison with "" treats it as empty, so nothing is registered.
        Dim StrTaskGroupProp As String
        Dim StrCtlID As String
        Dim StrEnable As String
        Dim StrVisible As String
        Dim StrEditable As String
        Dim StrHidden As String
        Dim StrClear As String
        Dim StrFocus As String

        Try
            ' Each row of TBLOMTASK describes one control on the page.
            For IntLoop = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                Dim dRow As Data.DataRow

                dRow = dsFlds.Tables("TBLOMTASK").Rows(IntLoop)
                StrCtlID = ""
                StrCtlID = Trim(FnChkDBNull(dRow("CTLID"), "String"))
                ' The flag columns are lowercased, while the control id and the focus target keep
                ' their original case.
                StrEnable = LCase(Trim(FnChkDBNull(dRow("ENABLE"), "String")))
                StrVisible = LCase(Trim(FnChkDBNull(dRow("VISIBLE"), "String")))
                StrEditable = LCase(Trim(FnChkDBNull(dRow("READONLY"), "String")))
                StrHidden = LCase(Trim(FnChkDBNull(dRow("ROWHIDE"), "String")))
                StrClear = LCase(Trim(FnChkDBNull(dRow("CLEARCTL"), "String")))
                StrFocus = Trim(FnChkDBNull(dRow("FOCUSTOCTRL"), "String"))

                ' A row without a CTLID is skipped entirely, including its FOCUSTOCTRL value.
                If StrCtlID <> "" Then
                    ' Each row becomes one script line. For example, CTLID "TXTPrdID" with ENABLE
                    ' "Y" and VISIBLE "N", and the other columns empty, yields
                    ' FnTaskGroupsProp('TXTPrdID','y','n','','','') followed by a CRLF. The
                    ' READONLY column fills the third flag and ROWHIDE the fourth.
                    StrTaskGroupProp += "FnTaskGroupsProp('" & StrCtlID & _
                                        "','" & StrEnable & "','" & StrVisible & _
                                        "','" & StrEditable & "','" & _
                                        StrHidden & "','" & StrClear & "')" & vbCrLf
                    ' Both ViewState and SetFocus are overwritten on each matching row, so when
                    ' several rows name a focus control, the last one wins.
                    If StrFocus <> "" Then
                        ViewState("FocusToCtrl") = StrFocus
                        SetFocus(StrFocus)
                    End If
                End If
                dRow = Nothing
            Next
            Return StrTaskGroupProp
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Builds the OM task group script from the dataset and registers it
    ''' </summary>
    ''' <returns>nothing</returns>
    ''' <remarks></remarks>
    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet)
        Dim StrTaskGroupsArray As String
        Try
            ' The script is stored in ViewState("OMTaskGroup") in both branches. The only
            ' difference is the flag passed to ProcRegStartOMTask, which tells it whether the
            ' "OMTask" startup script is already registered in this request.
            StrTaskGroupsArray = FnOMTaskGroupsProp(dsFlds)
            If StrTaskGroupsArray <> "" Then
                If IsStartupScriptRegistered("OMTask") = False Then
                    ViewState("OMTaskGroup") = StrTaskGroupsArray
                    ProcRegStartOMTask(StrTaskGroupsArray, False)
                Else
                    ViewState("OMTaskGroup") = StrTaskGroupsArray
                    ProcRegStartOMTask(StrTaskGroupsArray, True)
                End If
            End If
        Catch
            Throw
        End Try
        Return Nothing
    End Function

#End Region

    ''' <summary>
    ''' Finds the DETAIL/Table element whose PageCtlName equals StrName and writes ResValue into its
    ''' first PageCtlCaption child, changing xmlDoc in place. The method returns ResValue only when
    ''' that write happens and strCaptn otherwise. ResValue &lt;&gt; Nothing is False for both
    ''' Nothing and "", so an empty resource value never replaces a caption.
    ''' </summary>
    Private Function FnAsgnCaptn(ByRef xmlDoc As Xml.XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String
        Dim strXPath As String
        Dim xmlCapNode As Xml.XmlNode
        Dim xmlCapNodeCol As Xml.XmlNodeList
        Dim blnCaptsAsgnd As Boolean
        Try
            blnCaptsAsgnd = False
            If ResValue <> Nothing Then
                strXPath = "DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName"
                xmlCapNode = xmlDoc.SelectSingleNode(strXPath)
                If IsNothing(xmlCapNode) = False Then
                    xmlCapNodeCol = xmlCapNode.ParentNode.SelectNodes("PageCtlCaption")
                    If xmlCapNodeCol.Count > 0 Then
                        xmlCapNodeCol.Item(0).InnerText = ResValue
                        blnCaptsAsgnd = True
                    End If
                End If
            End If
            If blnCaptsAsgnd = True Then
                FnAsgnCaptn = ResValue
            Else
                FnAsgnCaptn = strCaptn
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' evOMSessionValue holds comma-separated name|value pairs. For example, "CUST|42,REG|N" sets
    ''' Session("CUST") to "42" and Session("REG") to "N". Empty items and items with an empty name
    ''' are skipped, and an item without a pipe has no second element, so the resulting exception is
    ''' rethrown.
    ''' </summary>
    Private Function FnAssgnSessValFrmOM()
        Dim StrSesVarArray() As String
        Dim IntSesVar As Integer
        Dim StrSesVar() As String

        Try
            If FnRtnColValue("evOMSessionValue") <> "" Then
                StrSesVarArray = FnSplit(FnRtnColValue("evOMSessionValue"), ",")
                For IntSesVar = 0 To StrSesVarArray.Length - 1
                    If StrSesVarArray(IntSesVar) <> "" Then
                        ReDim StrSesVar(2)
                        StrSesVar = FnSplit(StrSesVarArray(IntSesVar), "|")
                        If StrSesVar(0) <> "" Then
                            Session(StrSesVar(0)) = StrSesVar(1)
                        End If
                    End If
                Next
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' This is a thin wrapper over the VB Split function. An empty Value gives a one-element array
    ''' holding "".
    ''' </summary>
    Private Function FnSplit(ByVal Value As String, ByVal Splitter As String) As String()
        Dim StrSplit() As String
        Try
            StrSplit = Split(Value, Splitter)

            Return StrSplit
        Catch
            Throw
        End Try
    End Function

    Private Function FnCtlSpecTasks(ByVal CtlID As String)
        Try
            Select Case CtlID

            End Select
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Moves the pending dynamic-toolbar value, "mode#...", between HdnDynTlBrChange and
    ''' ViewState("DynTlBar"). Normally the value is parked in ViewState and the hidden field
    ''' cleared when its mode differs from ToolTxt. On the error-message path it is put back and the
    ''' ViewState entry cleared when its mode equals ToolTxt. For example, "E#..." is parked while
    ''' ToolTxt is "M" and restored once ToolTxt is "E".
    ''' </summary>
    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False)
        Dim StrDynTlBrChange() As String
        Dim StrDynTlBrChange1() As String
        Try
            If IsFrmErrMsg = False Then
                If HdnDynTlBrChange.Value <> "" Then
                    StrDynTlBrChange = Split(HdnDynTlBrChange.Value, "#")
                    If StrDynTlBrChange(0) <> ToolTxt.Value Then
                        ViewState("DynTlBar") = HdnDynTlBrChange.Value
                        HdnDynTlBrChange.Value = ""
                    End If
                End If
            Else
                If ViewState("DynTlBar") <> "" Then
                    StrDynTlBrChange1 = Split(ViewState("DynTlBar"), "#")
                    If StrDynTlBrChange1(0) = ToolTxt.Value Then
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
    ''' KeyWords is split on StrSeperator. Part 3 fills TXTPrdID, part 4 fills TXTPrdChrgID, and
    ''' parts 0, 1 and any beyond 4 are ignored here. Part 2 chooses the toolbar mode: "C" keeps
    ''' ToolTxt at "C" but runs the toolbar actions as "M", an empty part runs "Z", and any other
    ''' part runs as itself. For example, parts {a, b, E, P1, C9} give TXTPrdID "P1", TXTPrdChrgID
    ''' "C9" and FnToolbarActions("E", True).
    ''' </summary>
    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)
        Dim arrKeyWords() As String
        Dim IntKcnt As Integer

        Try
            arrKeyWords = Split(KeyWords, StrSeperator)
            For IntKcnt = 3 To arrKeyWords.Length - 1
                Select Case IntKcnt
                    Case 3
                        TXTPrdID.Text = arrKeyWords(3).ToString
                    Case 4
                        TXTPrdChrgID.Text = arrKeyWords(4).ToString
                End Select
            Next
            If arrKeyWords.Length > 2 Then
                Select Case arrKeyWords(2)
                    Case "C"
                        ToolTxt.Value = arrKeyWords(2)
                        FnToolbarActions("M", True)
                    Case ""
                        ToolTxt.Value = "Z"
                        FnToolbarActions("Z", True)
                    Case Else
                        ToolTxt.Value = arrKeyWords(2)
                        FnToolbarActions(ToolTxt.Value, True)
                End Select
            Else
                ' With fewer than three parts, ToolTxt becomes "Z" but FnToolbarActions is not
                ' called.
                ToolTxt.Value = "Z"
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Stores the first letter of the operation tag in Session("ParentPgAction"), for
    ''' FnRetSessionVar to read back. ViewState("OprtnTagTemp") is preferred over the evOprtnTag
    ''' column when it is set, and "G" is mapped to "N", so "GX" stores "N" and "M1" stores "M".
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
    ''' Screens of type "V" always use "V". Other screens restore the parent's action from the
    ''' session, and the mode is then written to evOprtnTag and pushed into the dataset through
    ''' FnAssignToDataset.
    ''' </summary>
    Public Function FnRetSessionVar()
        Try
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

#Region "Dataset Functions"

    ''' <summary>
    ''' FnAssignToDataset runs first so that dsFlds reflects the controls before it is serialized.
    ''' objOMan.FnSetToDB returns an array whose element 1 is the reply XML, which is loaded back
    ''' into dsFlds, and whose element 0 is the return value. FnExecuteTask runs after the reload so
    ''' that it sees the returned data.
    ''' </summary>
    Function FnSaveValues()
        Dim strVarValue() As String
        Try
            FnAssignToDataset()

            ' The stamp is the date in Global_asax.DateFormat, then two spaces, then TimeSpan text
            ' such as "14:05:09.1234567".
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            strVarValue = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strVarValue(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnSaveValues = strVarValue(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' This uses the same sequence as FnSaveValues, but through FnFetchFrmDB.
    ''' </summary>
    Function FnRetValues() As String
        Dim strVarValue() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            strVarValue = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strVarValue(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnRetValues = strVarValue(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The steps match FnRetValues exactly. What gets fetched depends only on what dsFlds holds
    ''' when the method is called.
    ''' </summary>
    Function FnGetUnauthorised() As String
        Dim strVarValue() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            strVarValue = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strVarValue(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetUnauthorised = strVarValue(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' This is the same fetch sequence as FnRetValues, so any difference in the result again comes
    ''' from what dsFlds holds at the time.
    ''' </summary>
    Function FnGetHistoryValues() As String
        Dim strVarValue() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            strVarValue = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strVarValue(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetHistoryValues = strVarValue(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' This is the same fetch sequence as FnRetValues, with the return value taken from element 0
    ''' of the reply.
    ''' </summary>
    Function FnGetDraftValues() As String
        Dim strVarValue() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            strVarValue = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strVarValue(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetDraftValues = strVarValue(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' This is the same sequence as FnSaveValues, but through FnDeleteFrmDB. The reply is still
    ''' loaded back into dsFlds before the tasks run.
    ''' </summary>
    Function FnDeleteValues() As String
        Dim strVarValue() As String
        Try
            FnAssignToDataset()

            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            strVarValue = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strVarValue(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnDeleteValues = strVarValue(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

#End Region
End Class
End Namespace
