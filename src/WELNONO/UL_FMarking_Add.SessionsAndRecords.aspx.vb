' Keeps per-request screen state for a page whose data travels as XML through `objOMan`.
' `FnInitScrSessions` rebuilds a four-part, pipe-delimited hidden value from the query string, and
' the other methods read its parts back. The helpers convert checkbox state, database nulls and
' delimited strings. They also build a client startup script from the `TBLOMTASK` rows, copy
' values into `Session` and `ViewState`, and track toolbar action strings. Each database method
' runs the same order: `FnAssignToDataset`, stamp `evDateTime`, send the entity XML, parse the
' reply back into `dsFlds`, return the first reply element, then call `FnExecuteTask(False)`.
#Region "Imports"
Imports System
Imports System.Data
Imports System.Reflection
Imports System.Xml
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports TTSelector.CustCtrl
Imports TTDateWeb.DateWeb
Imports TTtext.FRW
Imports WELNONOFRW.FRW
Imports OM_SysAdmin

#End Region
Namespace WELNONO
Partial Public Class UL_FMarking_Add
    Inherits System.Web.UI.Page

#Region "Global Variablesn"

    ' Collection array used to store the column names and it values only

#End Region

    ''' <summary>
    ''' Rebuilds `HdnPageQryStrVal` as MID|SCR|MPT|ACR. Each part comes from the query string when
    ''' that key is non-empty; otherwise it comes from the same position of the previous hidden
    ''' value. For example, a previous value of "A|B|C|D" with `?MID=X&amp;SCR=Y` becomes "X|Y|C|D".
    ''' The last part gets no trailing pipe, so the value always has four parts.
    ''' </summary>
    Private Function FnInitScrSessions()
        Try

            ' The old value must be captured before the hidden field is overwritten, because every
            ' fallback below reads positions from it.
            Dim StrPrevPageVal As String

            StrPrevPageVal = HdnPageQryStrVal.Value ' to retrieve the previous page values

            If Not Request.QueryString("MID") = "" Then ' Mnemonic id
                HdnPageQryStrVal.Value = Request.QueryString("MID") + "|"
            Else
                HdnPageQryStrVal.Value = FnRetPageHdnVal(StrPrevPageVal, 1) + "|" ' to retrieve the previous page value
            End If

            If Not Request.QueryString("SCR") = "" Then ' screen code
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value + Request.QueryString("SCR") + "|"
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value + FnRetPageHdnVal(StrPrevPageVal, 2) + "|"
            End If

            If Not Request.QueryString("MPT") = "" Then ' Page Heading
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value + Request.QueryString("MPT") + "|"
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value + FnRetPageHdnVal(StrPrevPageVal, 3) + "|"
            End If

            If Not Request.QueryString("ACR") = "" Then ' account id heading
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value + Request.QueryString("ACR")
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value + FnRetPageHdnVal(StrPrevPageVal, 4)
            End If

            ' `HdnStrTag` is only overwritten when the fourth part is non-empty, so an empty
            ' account part leaves the earlier tag in place.
            If Not (FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) = "") Then
                HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            End If
        Catch ex As Exception
            Throw ' throwing the exception for centralised error handling
        End Try

    End Function

#Region "To Check Boolean,SetBoolean, ChkDbNull"
    ''' <summary>
    ''' Reads `Checked` through late binding, so any control exposing that property works. Returns
    ''' "Y" when it is checked and "N" otherwise.
    ''' </summary>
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
    ''' <summary>
    ''' Inverse of `FnRtnBlnValue`: only the exact string "Y" checks the control. Any other value,
    ''' including "y" or an empty string, unchecks it.
    ''' </summary>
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
    ''' The type name is trimmed and compared case-insensitively. A `DBNull` becomes "" for "String"
    ''' and 0 for the four numeric names. The value then has all CR and LF characters removed and is
    ''' trimmed, so a numeric 0 comes back as "0" and "  ab" &amp; vbCrLf &amp; "cd " becomes
    ''' "abcd".
    ''' </summary>
    Public Function FnChkDBNull(ByVal strValue, ByVal StrType)
        Try
            Select Case UCase(Trim(StrType))
                Case UCase("String")
                    If IsDBNull(strValue) Then strValue = ""
                Case UCase("Int16"), UCase("Int32"), UCase("Int64"), UCase("Double")
                    If IsDBNull(strValue) Then strValue = 0
            End Select
            strValue = Replace(strValue, vbCrLf, "")
            strValue = Replace(strValue, vbCr, "")
            strValue = Replace(strValue, vbLf, "")
            Return Trim(strValue)
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region
#Region "checks if it is a child of loan module "
    ''' <summary>
    ''' A missing CHILD key gives False, and exactly "YES" or "NO" set True or False. Any other
    ''' value leaves `IsChildPage` as it was before it is copied into `ViewState` for later
    ''' postbacks.
    ''' </summary>
    Private Function FnVerifyChildPage()
        Try  'to verify if it is a child loan screen
            'For bullet proofing, Incase the query string is not passed at all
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
#Region "Get Action to be performed if called from self page"
    ''' <summary>
    ''' Uses the screen code (part 2 of the hidden value) as the prefix of the session keys. Both
    ''' the `PrntTlBarAXN` and `CALLED` entries must exist before the operation tag is set from the
    ''' stored action and the key fields are restored from the stored keywords.
    ''' </summary>
    Private Function FnGetItAction()
        Try 'to get the action to be performed if called from the same page,
            ' and set the return keywords to the correct fields
            Dim StrPreviousPageKey As String
            StrPreviousPageKey = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(StrPreviousPageKey & "PrntTlBarAXN") IsNot Nothing Then
                If Session(StrPreviousPageKey & "CALLED") IsNot Nothing Then

                    FnChangeColValues("evOprtnTag", Session(StrPreviousPageKey & "PrntTlBarAXN"), False)
                    ProcRetKeyFldValFrmSes(Session(StrPreviousPageKey & "CALLED"))
                End If
            End If
        Catch ex As Exception
            Throw
        End Try

    End Function
#End Region

#Region "Set Dynamic values -start"

    ''' <summary>
    ''' Builds one `FnTaskGroupsProp(...)` JavaScript call per `TBLOMTASK` row with a non-empty
    ''' `CTLID`, one call per line. Every argument except the control id is lowercased. If no row
    ''' qualifies, the result is Nothing, which the caller's `&lt;&gt; ""` test treats as empty. For
    ''' example, `CTLID` "txtA" with `ENABLE` "True" yields `FnTaskGroupsProp('txtA','true',...)`.
    ''' </summary>
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String
        Try
            Dim StrVal, StrToStart, StrEnable, StrVisible, StrReadonly, StrSwitchIsland As String
            Dim StrRowHide As String
            Dim FocusToCtrl As String
            For J As Integer = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                Dim drow As DataRow = dsFlds.Tables("TBLOMTASK").Rows(J)
                StrToStart = ""
                StrToStart = Trim(FnChkDBNull(drow("CTLID"), "String"))
                StrEnable = LCase(Trim(FnChkDBNull(drow("ENABLE"), "String")))
                StrVisible = LCase(Trim(FnChkDBNull(drow("VISIBLE"), "String")))
                StrReadonly = LCase(Trim(FnChkDBNull(drow("READONLY"), "String")))
                StrRowHide = LCase(Trim(FnChkDBNull(drow("ROWHIDE"), "String")))
                StrSwitchIsland = LCase(Trim(FnChkDBNull(drow("CLEARCTL"), "String")))
                FocusToCtrl = Trim(FnChkDBNull(drow("FOCUSTOCTRL"), "String"))
                If StrToStart <> "" Then
                    StrVal = StrVal + "FnTaskGroupsProp('" + StrToStart + "','" + StrEnable + "','" + StrVisible + "','" + StrReadonly + "','" + StrRowHide + "','" + StrSwitchIsland + "')" + vbCrLf
                    ' When several rows name a focus control, the last non-empty one wins, since
                    ' each overwrites the `ViewState` entry.
                    If FocusToCtrl <> "" Then
                        ViewState("FocusToCtrl") = FocusToCtrl
                    End If
                End If
            Next
            Return StrVal
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Stores the generated script in `ViewState` either way. The second argument to
    ''' `ProcRegStartOMTask` only tells it whether an "OMTask" startup script is already registered
    ''' on this page.
    ''' </summary>
    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet)
        Try
            Dim StrOnLoadFn As String
            StrOnLoadFn = FnOMTaskGroupsProp(dsFlds)
            If StrOnLoadFn <> "" Then

                If IsStartupScriptRegistered("OMTask") = False Then
                    ViewState("OMTaskGroup") = StrOnLoadFn
                    ProcRegStartOMTask(StrOnLoadFn, False)
                Else
                    ViewState("OMTaskGroup") = StrOnLoadFn
                    ProcRegStartOMTask(StrOnLoadFn, True)
                End If

                ' `ViewState("FocusToCtrl")` is not cleared here, so a focus target stored on an
                ' earlier request still applies when the current rows name none.
                If ViewState("FocusToCtrl") <> Nothing Then
                    SetFocus(CStr(ViewState("FocusToCtrl")))
                End If
            End If
        Catch ex As Exception
            Throw
        End Try

    End Function

#End Region

#Region "Get Caption"
    ''' <summary>
    ''' When `ResValue` is set, finds the `DETAIL/Table` row whose `PageCtlName` equals `StrName`
    ''' and overwrites the text of its first `PageCtlCaption`. This changes the caller's
    ''' `XmlDocument` in place, and the method then returns `ResValue`. Otherwise it returns
    ''' `strCaptn` unchanged.
    ''' </summary>
    Private Function FnAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String
        Try
            Dim fnd As Boolean = False

            ' In Visual Basic an empty string compares equal to Nothing, so an empty `ResValue` is
            ' treated as absent and no node is touched.
            If Not ResValue = Nothing Then
                Dim PageCtlCaptn As String = "DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName"
                Dim NodeGrp As XmlNode
                NodeGrp = xmlDoc.SelectSingleNode(PageCtlCaptn)
                If Not IsNothing(NodeGrp) Then
                    Dim MtchGrp As XmlNodeList
                    MtchGrp = NodeGrp.ParentNode.SelectNodes("PageCtlCaption")
                    If MtchGrp.Count > 0 Then
                        MtchGrp.Item(0).InnerText = ResValue
                        fnd = True
                    End If
                End If
            End If
            If fnd Then
                Return ResValue
            Else
                Return strCaptn
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

#End Region

#Region "Set Assign-start"
    ''' <summary>
    ''' `evOMSessionValue` holds comma-separated key|value pairs, and each pair sets `Session(key) =
    ''' value`. For example, "BrID|01,Prd|X" sets `Session("BrID")` to "01" and `Session("Prd")` to
    ''' "X". Empty pairs and pairs with an empty key are skipped.
    ''' </summary>
    Private Function FnAssgnSessValFrmOM()
        Try
            If Not FnRtnColValue("evOMSessionValue") = "" Then
                Dim collColumns() As String
                Dim count As Integer

                collColumns = FnSplit(FnRtnColValue("evOMSessionValue"), ",")

                For count = 0 To collColumns.Length - 1
                    If Not collColumns(count) = "" Then
                        ' The declared three-slot array is replaced by the array `FnSplit`
                        ' returns, so its size sets no limit.
                        Dim collvalues(2) As String

                        collvalues = FnSplit(collColumns(count), "|")

                        If Not collvalues(0) = "" Then
                            Session(collvalues(0)) = collvalues(1)
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Wraps the Visual Basic `Split` function. An empty `Value` yields a one-element array holding
    ''' "", which is why the callers test each part for "".
    ''' </summary>
    Private Function FnSplit(ByVal Value As String, ByVal Splitter As String) As String()
        Try
            Dim part() As String
            part = Split(Value, Splitter)
            Return part
        Catch ex As Exception
            Throw
        End Try
    End Function

#Region "control based Tasks"
    Private Function FnCtlSpecTasks(ByVal CtlID As String)
        Try

            Select Case CtlID
            End Select
        Catch ex As Exception
            Throw
        End Try

    End Function
#End Region

#Region "tooltab to display modify status-start"
    ''' <summary>
    ''' `HdnDynTlBrChange` holds a "#"-separated string whose first part is an action code. With
    ''' `IsFrmErrMsg` False, the value is moved into `ViewState` and the field cleared, but only
    ''' when that code differs from `ToolTxt`. With `IsFrmErrMsg` True, the stored value is restored
    ''' to the field when its code now matches `ToolTxt`. For example, "M#..." is stashed while
    ''' `ToolTxt` is "Z" and restored after an error once `ToolTxt` is "M".
    ''' </summary>
    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False)
        Try
            Dim StrToolArr(), strToolarr1() As String
            If IsFrmErrMsg = False Then 'IsFrmErrorMsg=false then on load
                If Not HdnDynTlBrChange.Value = "" Then
                    StrToolArr = Split(HdnDynTlBrChange.Value, "#")
                    If Not StrToolArr(0) = ToolTxt.Value Then
                        ViewState("DynTlBar") = HdnDynTlBrChange.Value
                        HdnDynTlBrChange.Value = ""
                    End If
                End If
            Else 'IsFrmErrorMsg=true then through error message
                If ViewState("DynTlBar") <> "" Then
                    strToolarr1 = Split(ViewState("DynTlBar"), "#")
                    If strToolarr1(0) = ToolTxt.Value Then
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

#Region "Return key field values from session"
    ''' <summary>
    ''' Splits the keywords on `StrSeperator`. Parts 3, 4 and 5 fill `TXTBrID`, `TXTPrdID` and
    ''' `TXTAcctID`, and part 2 chooses the toolbar action.
    ''' </summary>
    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)
        Try
            Dim StrKeyArr() As String
            StrKeyArr = Split(KeyWords, StrSeperator)
            ' Starting at index 3 means shorter arrays fill fewer fields without an index error.
            ' Parts beyond index 5 are ignored.
            For I As Integer = 3 To StrKeyArr.Length - 1
                Select Case I
                    Case 3
                        TXTBrID.Text = StrKeyArr(3).ToString()
                    Case 4
                        TXTPrdID.Text = StrKeyArr(4).ToString()
                    Case 5
                        TXTAcctID.Text = StrKeyArr(5).ToString()
                End Select
            Next
            If StrKeyArr.Length > 2 Then
                Select Case StrKeyArr(2)
                    ' An action of "C" is shown as "C" in `ToolTxt`, but the toolbar is driven as
                    ' "M".
                    Case "C"
                        ToolTxt.Value = StrKeyArr(2)
                        FnToolbarActions("M", True)
                    Case ""
                        ToolTxt.Value = "Z"
                        FnToolbarActions("Z", True)
                    Case Else
                        ToolTxt.Value = StrKeyArr(2)
                        FnToolbarActions(ToolTxt.Value, True)
                End Select
            Else
                ' With fewer than three parts there is no action, so "Z" is set without running
                ' toolbar actions.
                ToolTxt.Value = "Z"
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "Session variables for parent page action"
    ''' <summary>
    ''' Stores the first character of the pending operation tag as `Session("ParentPgAction")`,
    ''' preferring `ViewState("OprtnTagTemp")` over `evOprtnTag`. A tag starting with "G" is stored
    ''' as "N". For example, "GX" gives "N" and "M1" gives "M".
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
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Reverses `FnAsgnSessionVar`: screen type "V" forces "V", and other types take the stored
    ''' parent action. The result is written to `evOprtnTag` and pushed into the dataset.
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
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "Database operations"
    ''' <summary>
    ''' `FnAssignToDataset` must run first so the XML sent to `FnSetToDB` carries the current
    ''' control values. The reply in element 1 is parsed back into `ColnEntVar` and `dsFlds` before
    ''' `FnExecuteTask` runs, so that method sees the saved values. Element 0 is the result
    ''' returned.
    ''' </summary>
    Public Function FnSaveValues()
        Try
            Dim StrRetArr() As String
            FnAssignToDataset()
            ' The timestamp is the date in `Global_asax.DateFormat`, two spaces, then the time of
            ' day.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            StrRetArr = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrRetArr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnSaveValues = StrRetArr(0)
            FnExecuteTask(False)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same sequence as `FnSaveValues` but sends the request to `FnFetchFrmDB`, so the fields come
    ''' back filled from the reply.
    ''' </summary>
    Public Function FnRetValues() As String
        Try
            Dim StrRetArr() As String
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            StrRetArr = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrRetArr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnRetValues = StrRetArr(0)
            FnExecuteTask(False)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Built exactly like `FnRetValues`, so which records come back depends only on the entity
    ''' values set before the call, such as the operation tag.
    ''' </summary>
    Public Function FnGetUnauthorised() As String
        Try
            Dim StrRetArr() As String
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            StrRetArr = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrRetArr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetUnauthorised = StrRetArr(0)
            FnExecuteTask(False)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same request path as `FnRetValues`; the result depends on the entity values already set
    ''' before the call.
    ''' </summary>
    Public Function FnGetHistoryValues() As String
        Try
            Dim StrRetArr() As String
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            StrRetArr = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrRetArr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetHistoryValues = StrRetArr(0)
            FnExecuteTask(False)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same request path as `FnRetValues`; the returned string is element 0 of the reply.
    ''' </summary>
    Public Function FnGetDraftValues() As String
        Try
            Dim StrRetArr() As String
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            StrRetArr = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrRetArr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetDraftValues = StrRetArr(0)
            FnExecuteTask(False)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same sequence as `FnSaveValues` but sends the request to `FnDeleteFrmDB`. The reply is still
    ''' parsed into `dsFlds` before `FnExecuteTask` runs.
    ''' </summary>
    Public Function FnDeleteValues() As String
        Try
            Dim StrRetArr() As String
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            StrRetArr = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrRetArr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnDeleteValues = StrRetArr(0)
            FnExecuteTask(False)
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

End Class
End Namespace
'-------------------------End Of Source Page--------------------------------------------------------
