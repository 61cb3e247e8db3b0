' Page code that loads and saves one caller-type record (the combo CBOCallerType and the text box
' TXTCallerTypeId) through objOMan, and shapes the page from server data. Page context is kept in
' HdnPageQryStrVal as four pipe-joined parts, rebuilt on each init from the query string or the
' previous value. Every DB action runs the same steps: FnAssignToDataset, stamp evDateTime,
' serialize ColnEntVar and dsFlds to XML, call objOMan, parse the reply back into the same
' objects, then FnExecuteTask. Session keys carry the operation and key values between parent and
' child pages, and ViewState keeps the task script, focus target and pending toolbar change across
' postbacks.
Imports System.Xml
Imports System.Web.UI
Imports System.Web.UI.Page
Imports System.Web.UI.WebControls
Imports System.Math
Imports System.Data
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports Commonfunctions
Imports System.Drawing
Imports System.Web.HttpContext
Imports WELNONOFRW.FRW.TTDeveloper
Imports WELNONOFRW.FRW.TTXMLMessage
Imports WELNONOFRW.FRW.TTFixedVal
Imports WELNONO.SAM
Imports WELNONO
Imports System.Web


Namespace WELNONO
Partial Public Class UL_FRWBusnsRuleLink_View
    Inherits System.Web.UI.Page


#Region "TO DECLARE"

#End Region

#Region "GENERIC REGION - ALL PAGE SPECIFIC"
    ''' <summary>
    ''' Rebuilds HdnPageQryStrVal as "MID|SCR|MPT|ACR". Each part comes from the query string, or
    ''' else from FnRetPageHdnVal on the previous hidden value with the same index. A missing key
    ''' compares equal to "" in VB, so it also falls back. Example: a postback with no query string
    ''' and a previous "M1|SCR9|P|T" passes each of the four parts to FnRetPageHdnVal again.
    ''' </summary>
    Private Function FnInitScrSessions()
        Try


            ' Captured before the field is overwritten below, because each fallback reads from
            ' this old value.
            Dim strMasterPgNm As String = HdnPageQryStrVal.Value

            If Request.QueryString("MID") <> "" Then
                HdnPageQryStrVal.Value = Request.QueryString("MID") & "|"
            Else
                HdnPageQryStrVal.Value = FnRetPageHdnVal(strMasterPgNm, 1) & "|"
            End If

            If Request.QueryString("SCR") <> "" Then
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & Request.QueryString("SCR") & "|"
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & FnRetPageHdnVal(strMasterPgNm, 2) & "|"
            End If

            If Request.QueryString("MPT") <> "" Then
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & Request.QueryString("MPT") & "|"
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & FnRetPageHdnVal(strMasterPgNm, 3) & "|"
            End If

            If Request.QueryString("ACR") <> "" Then
                ' The last part gets no trailing pipe, so the value holds exactly three
                ' separators.
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & Request.QueryString("ACR")
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & FnRetPageHdnVal(strMasterPgNm, 4)
            End If

            ' HdnStrTag is only overwritten when the fourth part is non-empty; otherwise it keeps
            ' its posted value.
            If FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) <> "" Then
                HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            End If


        Catch ex As Exception
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Ctrl is late-bound, so any object with a Checked property works; the result is the "Y"/"N"
    ''' flag stored in the data.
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
    ''' Inverse of FnRtnBlnValue: only the exact string "Y" checks the control; "N", "" or any other
    ''' text unchecks it.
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
    ''' Maps DBNull to "" for "String" and to 0 for the listed numeric type names (matched
    ''' case-insensitively after trimming). It then strips CR and LF characters and trims. Example:
    ''' "Ab" &amp; vbCrLf &amp; " " returns "Ab", and a DBNull Int32 returns "0" as text.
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
            ' CR+LF pairs are removed first, then any lone CR or LF, so no line break survives.
            strValue = Replace(strValue, Chr(13) + Chr(10), "")
            strValue = Replace(strValue, Chr(13), "")
            strValue = Replace(strValue, Chr(10), "")
            Return Trim(strValue)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' A missing CHILD key gives False, "YES" gives True and "NO" gives False. Any other value
    ''' leaves IsChildPage unchanged. The result is stored in ViewState so later postbacks can read
    ''' it.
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
            Me.ViewState("IsChildPage") = IsChildPage
        Catch ex As Exception
            Throw
        End Try
    End Function


    Private Function FnGetItAction() '' For Getting the GBTASK and PLIST Action
        Try
            Dim StrPageName As String
            ' The second part of the page context (the SCR value) prefixes the session keys
            ' written for this screen.
            StrPageName = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

            If Session(StrPageName & "PrntTlBarAXN") IsNot Nothing Then   ''''''Procedure Captuere the MODify Action that has come as Child....on isChildPage
                ' Both session entries must exist: PrntTlBarAXN supplies the operation and CALLED
                ' supplies the key string parsed by ProcRetKeyFldValFrmSes.
                If Session(StrPageName & "CALLED") IsNot Nothing Then
                    FnChangeColValues("evOprtnTag", Session(StrPageName & "PrntTlBarAXN"), False)   ''Captuere the MODify Action that have come as Child 
                    ProcRetKeyFldValFrmSes(Session(StrPageName & "CALLED"))                  ''To Populate Controls on the basis of Primary Key
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Builds client script from the TBLOMTASK table, one FnTaskGroupsProp call per row with a
    ''' non-empty CTLID. The enable, visible, readonly, rowhide and clearctl flags are lowercased,
    ''' so "True" is emitted as 'true'. The result accumulates in the function name; if no row
    ''' qualifies it stays Nothing, which compares equal to "" in the caller.
    ''' </summary>
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String
        Try
            Dim i As Integer
            Dim clob_OMTask As Data.DataTable
            Dim StrCtlID As String = ""
            Dim clob_VISIBLE As String
            Dim clob_ENABLE As String
            Dim clob_READONLY As String
            Dim clob_ROWHIDE As String
            Dim clob_CLEARCTL As String
            Dim clob_FOCUSTOCTRL As String


            For i = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1

                clob_OMTask = dsFlds.Tables("TBLOMTASK")

                StrCtlID = ""

                StrCtlID = Trim(FnChkDBNull(clob_OMTask.Rows(i)("CTLID"), "String"))
                clob_ENABLE = LCase(Trim(FnChkDBNull(clob_OMTask.Rows(i)("ENABLE"), "String")))
                clob_VISIBLE = LCase(Trim(FnChkDBNull(clob_OMTask.Rows(i)("VISIBLE"), "String")))
                clob_READONLY = LCase(Trim(FnChkDBNull(clob_OMTask.Rows(i)("READONLY"), "String")))
                clob_ROWHIDE = LCase(Trim(FnChkDBNull(clob_OMTask.Rows(i)("ROWHIDE"), "String")))
                clob_CLEARCTL = LCase(Trim(FnChkDBNull(clob_OMTask.Rows(i)("CLEARCTL"), "String")))
                clob_FOCUSTOCTRL = Trim(FnChkDBNull(clob_OMTask.Rows(i)("FOCUSTOCTRL"), "String"))

                If StrCtlID <> "" Then
                    ' Each call ends with vbCrLf, so rows become separate script statements in
                    ' table order.
                    FnOMTaskGroupsProp = FnOMTaskGroupsProp & "FnTaskGroupsProp('" & StrCtlID & "','" & clob_ENABLE & "','" & clob_VISIBLE & "','" & clob_READONLY & "','" & clob_ROWHIDE & "','" & clob_CLEARCTL & "')" & vbCrLf

                    ' When several rows name a focus control, the last non-empty one wins.
                    If clob_FOCUSTOCTRL <> "" Then
                        ViewState("FocusToCtrl") = clob_FOCUSTOCTRL
                    End If
                End If

            Next

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Stores the generated script in ViewState("OMTaskGroup") and registers it. The second
    ''' argument tells ProcRegStartOMTask whether a startup script keyed "OMTask" is already
    ''' registered for this response.
    ''' </summary>
    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet)
        Try
            Dim StrOMTScript As String
            StrOMTScript = ""

            StrOMTScript = FnOMTaskGroupsProp(dsFlds)

            If StrOMTScript <> "" Then
                If Not IsStartupScriptRegistered("OMTask") Then
                    Me.ViewState("OMTaskGroup") = StrOMTScript
                    ProcRegStartOMTask(StrOMTScript, False)
                Else
                    Me.ViewState("OMTaskGroup") = StrOMTScript
                    ProcRegStartOMTask(StrOMTScript, True)
                End If

                ' FocusToCtrl is not cleared here, so a value saved on an earlier postback still
                ' sets focus even when the current table names none.
                If Me.ViewState("FocusToCtrl") <> Nothing Then
                    SetFocus(CStr(Me.ViewState("FocusToCtrl")))
                End If
            End If

        Catch ex As Exception
            Throw
        End Try
    End Function


    '' '++++++++++ For Double Language Caption '''''''''''''
    Private Function FnAsgnCaptn(ByRef xmlDoc As System.Xml.XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String
        Try
            Dim Node_Captn As XmlNodeList
            Dim node_Name As XmlNode
            Dim flag As Boolean = False

            ' An empty ResValue equals Nothing in VB, so it skips the update and the original
            ' caption is returned. Otherwise the first PageCtlCaption sibling of the matching
            ' PageCtlName node is overwritten in the caller's XML document, and ResValue is
            ' returned.
            If ResValue <> Nothing Then
                node_Name = xmlDoc.SelectSingleNode("DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName") ''''Capturing the CTLNode on the basis of Name
                If Not IsNothing(node_Name) Then
                    Node_Captn = node_Name.ParentNode.SelectNodes("PageCtlCaption")

                    If Node_Captn.Count > 0 Then
                        Node_Captn.Item(0).InnerText = ResValue
                        flag = True
                    End If
                End If
            End If

            If flag = True Then
                Return ResValue
            Else
                Return strCaptn
            End If

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Copies pairs from evOMSessionValue into Session. For example "A|1,B|2" sets Session("A")="1"
    ''' and Session("B")="2". Empty entries and entries with an empty name are skipped. Each entry
    ''' must contain a "|", because its second element is read directly.
    ''' </summary>
    Private Function FnAssgnSessValFrmOM()
        Try
            If FnRtnColValue("evOMSessionValue") <> "" Then
                Dim arrSessVals() As String
                arrSessVals = FnSplit(FnRtnColValue("evOMSessionValue"), ",")

                For i As Integer = 0 To arrSessVals.Length - 1
                    If arrSessVals(i) <> "" Then
                        Dim arrSessPair As String() = New String(2) {}
                        arrSessPair = FnSplit(arrSessVals(i), "|")
                        If arrSessPair(0) <> "" Then
                            Session(arrSessPair(0)) = arrSessPair(1)
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Thin wrapper over VB Split; the separator is a whole string, not a character set.
    ''' </summary>
    Private Function FnSplit(ByVal Value As String, ByVal Splitter As String) As String()
        Try
            Dim retvalueArray() As String
            retvalueArray = Split(Value, Splitter)
            Return retvalueArray
        Catch ex As Exception
            Throw
        End Try
    End Function

#End Region

#Region "PAGE SPECIFIC CODE STARTS HERE"


    ''' <summary>
    ''' Only CBOCallerType has a task: it is refilled with the "CT" list. Any other control ID does
    ''' nothing.
    ''' </summary>
    Private Function FnCtlSpecTasks(ByVal CtlID As String)
        Try

            Select Case CtlID
                Case "CBOCallerType"
                    FnFillcombo(CBOCallerType, "CT")
            End Select

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' HdnDynTlBrChange holds "action#...". On a normal pass, a value whose action differs from
    ''' ToolTxt is moved into ViewState and the hidden field is cleared. On an error pass, the saved
    ''' value is moved back only if its action now equals ToolTxt. Example: hidden "M#x" with
    ''' ToolTxt "Z" is saved; a later error pass with ToolTxt "M" restores "M#x".
    ''' </summary>
    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False)
        Try
            Dim StrData() As String
            Dim strTempData() As String
            If IsFrmErrMsg = False Then
                If HdnDynTlBrChange.Value <> "" Then
                    StrData = Split(HdnDynTlBrChange.Value, "#")
                    If StrData(0) <> ToolTxt.Value Then
                        ViewState("DynTlBar") = HdnDynTlBrChange.Value
                        HdnDynTlBrChange.Value = ""
                    End If
                End If
            Else
                ' A missing ViewState entry compares equal to "" here, so nothing is restored.
                If ViewState("DynTlBar") <> "" Then
                    strTempData = Split(ViewState("DynTlBar"), "#")
                    If strTempData(0) = ToolTxt.Value Then
                        HdnDynTlBrChange.Value = ViewState("DynTlBar")
                        ViewState("DynTlBar") = ""
                    End If
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Fetches list rows from objOMan for strPurpose, sending the current data as XML. It rebuilds
    ''' the items and keeps the user's selection if its value is still present.
    ''' </summary>
    Private Function FnFillcombo(ByVal ctrlName As DropDownList, ByVal strPurpose As String)
        Try
            Dim SubCodeDetails As DataSet
            Dim intloop1 As Integer
            Dim SubCodeRows As DataTable
            Dim strComboname As String = "<Select>"

            Dim strselectedvalue As String = "" 'strSelectedValue:If combo is  with value, like code-desc, this will have the code part

            FnChangeColValues("evDateTime", Format(System.DateTime.Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            SubCodeDetails = objTdll.FnXMLToDS(objOMan.FnRtnListItem(strPurpose, objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg)), "")
            ' The selection is read before Items.Clear, which would lose it.
            If Not IsNothing(ctrlName.SelectedItem) Then
                strComboname = ctrlName.SelectedItem.Text
                strselectedvalue = ctrlName.SelectedItem.Value
            End If

            ctrlName.Items.Clear()
            ' The placeholder has value "", so an earlier empty selection reselects it below.
            ctrlName.Items.Add(New ListItem("<Select>", ""))

            If SubCodeDetails.Tables.Count > 0 Then
                SubCodeRows = SubCodeDetails.Tables(0)
                If SubCodeRows.Rows.Count > 0 Then
                    For intloop1 = 0 To SubCodeRows.Rows.Count - 1
                        ' With two or more columns, column 0 is the text and column 1 the value; a
                        ' single column serves as both.
                        If SubCodeRows.Columns.Count > 1 Then
                            ctrlName.Items.Add(New ListItem(SubCodeRows.Rows(intloop1).Item(0), SubCodeRows.Rows(intloop1).Item(1)))
                        Else
                            ctrlName.Items.Add(New ListItem(SubCodeRows.Rows(intloop1).Item(0), SubCodeRows.Rows(intloop1).Item(0)))
                        End If
                    Next
                End If
                SubCodeRows = Nothing
            End If

            Dim selItem As ListItem = ctrlName.Items.FindByValue(FnChkDBNull(strselectedvalue, "String"))
            If Not IsNothing(selItem) Then
                selItem.Selected = True
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

#End Region

    ''' <summary>
    ''' KeyWords is split on StrSeperator. Part 2 is the click action, part 3 the caller type and
    ''' part 4 the caller type id; parts 0 and 1 are not read, nor are any parts after 4.
    ''' </summary>
    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)
        Try
            Dim StrData() As String
            StrData = Split(KeyWords, StrSeperator)
            For i As Integer = 3 To StrData.Length - 1
                Select Case i
                    Case 3
                        ' FindByValue returns Nothing when the value is absent, so part 3 must
                        ' already be one of the combo's items, which FnFillcombo loads.
                        CBOCallerType.ClearSelection() : CBOCallerType.Items.FindByValue(StrData(3).ToString()).Selected = True
                    Case 4
                        TXTCallerTypeId.Text = StrData(4).ToString()
                End Select
            Next

            ' Example: parts ".., .., C, X, 7" select X, set the text to 7, keep ToolTxt "C" but
            ' run toolbar action "M". Exactly two parts run "Z". A single part sets "Z" without
            ' calling FnToolbarActions.
            If StrData.Length > 1 Then
                Dim clickAction As String = If(StrData.Length > 2, StrData(2), "")

                Select Case clickAction
                    Case "C"
                        ToolTxt.Value = StrData(2)
                        FnToolbarActions("M", True)
                    Case ""
                        ToolTxt.Value = "Z"
                        FnToolbarActions("Z", True)
                    Case Else
                        ToolTxt.Value = StrData(2)
                        FnToolbarActions(ToolTxt.Value, True)
                End Select
            Else
                ToolTxt.Value = "Z"
            End If

        Catch ex As Exception
            Throw
        End Try
    End Function

#Region "Generic Procedures"

    ''' <summary>
    ''' Publishes the first letter of the operation as ParentPgAction for the page that reads it
    ''' back (see FnRetSessionVar). The saved OprtnTagTemp takes priority over evOprtnTag, and "G"
    ''' is passed on as "N".
    ''' </summary>
    Public Function FnAsgnSessionVar()
        Try

            If ViewState("OprtnTagTemp") <> Nothing Then                                                ''''''''''Hiding MODIFY on dbkey condition on ncases where operation is Single row browse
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
    ''' Counterpart of FnAsgnSessionVar. A "V" screen type always forces view mode. Otherwise the
    ''' stored ParentPgAction becomes the toolbar value and evOprtnTag before the dataset is
    ''' refreshed.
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


#Region "DB Action Code"
    ''' <summary>
    ''' FnAssignToDataset runs first so the serialized XML carries the current control values.
    ''' Element 1 of the reply is parsed back into ColnEntVar and dsFlds, and element 0 is the
    ''' returned status. FnExecuteTask runs only after the reply has been loaded.
    ''' </summary>
    Public Function FnSaveValues()
        Try

            FnAssignToDataset()
            Dim StrActResult() As String


            FnChangeColValues("evDateTime", Format(System.DateTime.Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            StrActResult = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrActResult(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnSaveValues = StrActResult(0)

            FnExecuteTask(False)
        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' The four fetch functions run the same FnFetchFrmDB steps. The request they send is whatever
    ''' ColnEntVar and dsFlds hold when they are called, such as evOprtnTag.
    ''' </summary>
    Public Function FnRetValues() As String
        Try
            FnAssignToDataset()
            Dim StrActResult() As String

            FnChangeColValues("evDateTime", Format(System.DateTime.Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            StrActResult = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrActResult(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnRetValues = StrActResult(0)

            FnExecuteTask(False)
        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Same fetch sequence as FnRetValues; the result comes from the current column values, not
    ''' from this function.
    ''' </summary>
    Public Function FnGetUnauthorised() As String
        Try
            FnAssignToDataset()
            Dim StrActResult() As String

            FnChangeColValues("evDateTime", Format(System.DateTime.Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            StrActResult = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrActResult(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetUnauthorised = StrActResult(0)

            FnExecuteTask(False)
        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Same fetch sequence; element 0 of the reply is returned and element 1 replaces the page's
    ''' data.
    ''' </summary>
    Public Function FnGetHistoryValues() As String
        Try
            FnAssignToDataset()
            Dim StrActResult() As String

            FnChangeColValues("evDateTime", Format(System.DateTime.Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            StrActResult = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrActResult(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetHistoryValues = StrActResult(0)

            FnExecuteTask(False)
        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Same fetch sequence; evDateTime is restamped just before serialization, so each request
    ''' carries its own time.
    ''' </summary>
    Public Function FnGetDraftValues() As String
        Try
            FnAssignToDataset()
            Dim StrActResult() As String

            FnChangeColValues("evDateTime", Format(System.DateTime.Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            StrActResult = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrActResult(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetDraftValues = StrActResult(0)

            FnExecuteTask(False)
        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Uses FnDeleteFrmDB but otherwise matches the save and fetch steps, including loading the
    ''' reply back into dsFlds before FnExecuteTask.
    ''' </summary>
    Public Function FnDeleteValues() As String
        Try
            FnAssignToDataset()
            Dim StrActResult() As String

            FnChangeColValues("evDateTime", Format(System.DateTime.Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            StrActResult = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrActResult(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnDeleteValues = StrActResult(0)

            FnExecuteTask(False)
        Catch ex As Exception
            ' The bare Throw rethrows with the original stack, so the caller sees the error from
            ' objOMan or objXmlMsg unchanged.
            Throw
        End Try

    End Function

#End Region


End Class
End Namespace
