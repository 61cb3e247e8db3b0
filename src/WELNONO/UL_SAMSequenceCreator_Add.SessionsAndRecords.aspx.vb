' Code-behind for a sequence setup screen that collects a purpose, location, initial and current
' value, prefix, suffix, increment, maximum, year, month and digit format into one DataSet
' (dsFlds), built by FnInitDataset. The save, fetch, draft, history, unauthorised and delete
' functions all follow one path: sync the page into dsFlds, stamp evDateTime, serialise it with
' objXmlMsg, hand the XML to objOMan, read the reply back into dsFlds, then run FnExecuteTask.
' Screen identity (MID, SCR, MPT, ACR) is kept pipe-joined in HdnPageQryStrVal across postbacks.
' Session keys prefixed with the SCR value, plus Session("ParentPgAction"), carry the toolbar
' action between parent and child pages. Rows of TBLOMTASK become client-side FnTaskGroupsProp
' calls that are registered as a startup script.
Imports System.Web.UI
Imports DAL_SysAdmin.SAM
Imports WELNONO.SAM.OM
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Xsl
Imports System.Net.Mail
Imports System.IO.StringReader
Imports System.Web.HttpServerUtility
Imports System.Web.UI.Page
Imports System.Web.SessionState
Imports System.Web.UI.HtmlTextWriter


Imports WELNONOFRW.FRW.TTXMLMessage
Imports WELNONOFRW.TTApplication
Imports WELNONOFRW.FRW.TTLOVUtility
Imports System.ComponentModel
Imports WELNONOFRW.FRW.TTSecurity
Imports WELNONOFRW.FRW.TTDataAccess
Imports WELNONO.Global_asax
Imports System.Web.UI.WebControls.WebControl
Imports System.Drawing
Imports DAL_SysAdmin
Imports WELNONO.FWL.Transaction

Namespace WELNONO
Partial Public Class UL_SAMSequenceCreator_Add
    Inherits System.Web.UI.Page


#Region "Page Variables"
#End Region

#Region "Page Controls"
#End Region

#Region "Page Specific Functions"
#Region "FnInitScrSessions() - IDFwCodeTmr "

    ''' <summary>
    ''' Rebuilds HdnPageQryStrVal as "MID|SCR|MPT|ACR". Each part comes from the query string when
    ''' it is present, otherwise from the same position of the previous hidden value, so the keys
    ''' survive postbacks that lack a query string. Example: the old value "5|X|P|A" and a request
    ''' carrying only SCR=Y give "5|Y|P|A".
    ''' </summary>
    Private Function FnInitScrSessions()
        Try
            '----------------------------------------------------------------------- 
            'HdnPageQryStrVal.Value = MID/SCR/MPT/ACR
            '-----------------------------------------------------------------------           
            Dim StrCode As String
            ' The old value is kept here because the next statements overwrite HdnPageQryStrVal
            ' while the fallbacks still need to read from it.
            StrCode = HdnPageQryStrVal.Value

            ' A missing key makes QueryString return Nothing, and in VB Nothing compares equal to
            ' "", so a missing key and an empty key both take the fallback.
            If Request.QueryString("MID") <> "" Then                        'MID
                ' Plain assignment starts the string afresh; the later parts append with +=.
                HdnPageQryStrVal.Value = Request.QueryString("MID") & "|"        '|(Pipe) is a Seperator between Key Values
            Else
                HdnPageQryStrVal.Value = FnRetPageHdnVal(StrCode, 1) & "|"
            End If

            If Request.QueryString("SCR") <> "" Then                        'SCR
                HdnPageQryStrVal.Value += Request.QueryString("SCR") & "|"          '|(Pipe) is a Seperator between Key Values
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(StrCode, 2) & "|" '|(Pipe) is a Seperator between Key Values
            End If

            If Request.QueryString("MPT") <> "" Then                        'MPT
                HdnPageQryStrVal.Value += Request.QueryString("MPT") & "|"      '|(Pipe) is a Seperator between Key Values
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(StrCode, 3) & "|"
            End If

            If Request.QueryString("ACR") <> "" Then                        'ACR
                ' ACR is the last part, so no pipe follows it: four values joined by three
                ' separators.
                HdnPageQryStrVal.Value += Request.QueryString("ACR")
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(StrCode, 4)
            End If

            ' HdnStrTag changes only when ACR is non-empty; otherwise it keeps its previous value.
            If FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) <> "" Then    'Acr
                HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            End If
            
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "FnRtnBlnValue(ByVal Ctrl As Object) As String - "

    ''' <summary>
    ''' Late-bound: Ctrl must expose a Checked property, or the call fails at run time. Converts the
    ''' check state into the "Y"/"N" flag strings used for storage.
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

#End Region

#Region "FnSetBlnValue(ByRef Ctrl As Object,ByVal CtrlValue As String) - "

    ''' <summary>
    ''' Inverse of FnRtnBlnValue. Only an exact "Y" checks the control; "y", "" or any other value
    ''' clears it.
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

#Region "FnChkDbNull() - "
    ''' <summary>
    ''' Normalises a field value. DBNull becomes "" for "String" and 0 for the four numeric type
    ''' names, with the type name matched after trimming and regardless of case; other type names
    ''' leave DBNull as it is. Line breaks are then removed and the text is trimmed, so the result
    ''' is text even for numbers. Example: " ab" &amp; vbCrLf &amp; "cd " becomes "abcd".
    ''' </summary>
    Function FnChkDBNull(ByVal strValue, ByVal StrType)
        Try
            Select Case UCase(Trim(CStr(StrType)))
                Case UCase("String")
                    If IsDBNull(strValue) = True Then
                        strValue = ""
                    End If
                Case UCase("Int16"), UCase("Int32"), UCase("Int64"), UCase("Double")
                    If IsDBNull(strValue) = True Then
                        strValue = 0
                    End If
            End Select

            ' CRLF pairs go first, then lone CR and LF. Any line break joins the surrounding text
            ' with no space in between.
            strValue = Replace(strValue, Chr(13) & Chr(10), "")
            strValue = Replace(strValue, Chr(13), "")
            strValue = Replace(strValue, Chr(10), "")

            Return Trim(strValue)
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "FnVerifyChildPage() - IDFwLoadFn"

    ''' <summary>
    ''' CHILD=YES marks a child page; a missing CHILD or CHILD=NO does not. Any other value leaves
    ''' IsChildPage unchanged. The result is copied to ViewState so later postbacks can read it.
    ''' </summary>
    Private Function FnVerifyChildPage()
        Try
            If Request.QueryString("CHILD") Is Nothing Then
                IsChildPage = False
            ElseIf (Request.QueryString("CHILD") = "YES") Then
                IsChildPage = True
            ElseIf (Request.QueryString("CHILD") = "NO") Then
                IsChildPage = False
            End If

            ViewState("IsChildPage") = IsChildPage

        Catch
            Throw
        End Try
    End Function

#End Region

#Region "FnGetItAction() - IDFwLoadFn"

    ''' <summary>
    ''' Session keys are prefixed with the SCR value (position 2 of the hidden value) so that
    ''' separate screens do not share entries. The parent's toolbar action goes into evOprtnTag only
    ''' when both PrntTlBarAXN and CALLED exist, and then the CALLED string is parsed for key
    ''' fields.
    ''' </summary>
    Private Function FnGetItAction()
        Try
            Dim StrCode As String
            StrCode = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

            If Session(StrCode & "PrntTlBarAXN") IsNot Nothing Then
                If Session(StrCode & "CALLED") IsNot Nothing Then
                    FnChangeColValues("evOprtnTag", CStr(Session(StrCode & "PrntTlBarAXN")), False)
                    ProcRetKeyFldValFrmSes(CStr(Session(StrCode & "CALLED")))
                End If
            End If
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "Dyn Script Business Logic Functions"

#Region "FnOMTaskGroupsProp() and related - IDFwLoadPost"
    ''' <summary>
    ''' Turns each TBLOMTASK row that has a non-empty CTLID into one line of script ending in CRLF.
    ''' The flag values are lower-cased and the control id keeps its case. Example: CTLID
    ''' "TXTPurpose" with ENABLE "Y" and all other columns null gives
    ''' FnTaskGroupsProp('TXTPurpose','y','','','',''). Rows with an empty CTLID are skipped
    ''' together with their focus value. When several rows name a focus control, the last one stays
    ''' in ViewState. If no line is produced, the result is Nothing.
    ''' </summary>
    Private Function FnOMTaskGroupsProp(ByVal FnOMTaskGroupsProp_dsFlds As DataSet) As String
        Try
            '-------------------------------------------------------------------------------
            'It adds TaskgroupsProp functions in the TaskGroup script variable
            'SyntaxNote : FnTaskGroupsProp('CtlId','Enable','Visible','ReadOnly','RowHide','ClearCtl')
            'where Focus to control will be used at page load time after all other processing has been over
            '-------------------------------------------------------------------------------
            Dim TaskGroupScript As String                       '--To declare the variable consisting Task Group script
            Dim inti As Integer                                 '--For loop variable
            Dim ftdFlds As DataRow                              '--To declare variable for DataRow
            Dim StrCtlId As String                              '--To declare variable for control id
            Dim StrFocusToCtlId As String                       '--To declare variable for focus to control id
            Dim StrEnable, StrVisible, StrReadOnly, StrRowHide, StrClearCtl As String    '--To declare the enable visible, readonly, rowhide and clear variables used in Taskgroup

            ' FnInitDataset seeds this table with one blank row. Its CTLID is DBNull, which
            ' becomes "", so that row is skipped.
            For inti = 0 To FnOMTaskGroupsProp_dsFlds.Tables("TBLOMTASK").Rows.Count() - 1
                ftdFlds = FnOMTaskGroupsProp_dsFlds.Tables("TBLOMTASK").Rows(inti)
                StrCtlId = ""
                StrCtlId = Trim(CStr(FnChkDBNull(ftdFlds("CTLID"), "String")))
                StrEnable = LCase(Trim(CStr(FnChkDBNull(ftdFlds("ENABLE"), "String"))))
                StrVisible = LCase(Trim(CStr(FnChkDBNull(ftdFlds("VISIBLE"), "String"))))
                StrReadOnly = LCase(Trim(CStr(FnChkDBNull(ftdFlds("READONLY"), "String"))))
                StrRowHide = LCase(Trim(CStr(FnChkDBNull(ftdFlds("ROWHIDE"), "String"))))
                StrClearCtl = LCase(Trim(CStr(FnChkDBNull(ftdFlds("CLEARCTL"), "String"))))
                StrFocusToCtlId = Trim(CStr(FnChkDBNull(ftdFlds("FOCUSTOCTRL"), "String")))
                If StrCtlId <> "" Then
                    TaskGroupScript += "FnTaskGroupsProp('" & StrCtlId & "','" & StrEnable & "','" & StrVisible & "','" & StrReadOnly & "','" & StrRowHide & "','" & StrClearCtl & "')" & vbCrLf
                    If StrFocusToCtlId <> "" Then '--If Focus control is provided
                        ViewState("FocusToCtrl") = StrFocusToCtlId
                    End If
                End If
                ftdFlds = Nothing
            Next

            Return TaskGroupScript
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Both branches store the script in ViewState. They differ only in the flag passed to
    ''' ProcRegStartOMTask, which says whether an "OMTask" startup script is already registered.
    ''' Focus is set only when some script was produced, and it may use a FocusToCtrl left in
    ''' ViewState by an earlier request.
    ''' </summary>
    Private Function FnGetOMTaskGroup(ByVal FnGetOMTaskGroup_dsFlds As DataSet)
        Try
            Dim Taskgroupscript As String
            '--Retrieve the OMTaskGroupScript which contains all TaskGroupprop calls
            '--along with Focus to ctrl name (where specified)
            Taskgroupscript = FnOMTaskGroupsProp(FnGetOMTaskGroup_dsFlds)
            If Taskgroupscript <> "" Then
                If IsStartupScriptRegistered("OMTask") = False Then
                    ViewState("OMTaskGroup") = Taskgroupscript
                    ProcRegStartOMTask(Taskgroupscript, False)
                Else
                    ViewState("OMTaskGroup") = Taskgroupscript
                    ProcRegStartOMTask(Taskgroupscript, True)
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
    ''' Finds the DETAIL/Table row whose PageCtlName equals StrName and overwrites its first
    ''' PageCtlCaption with ResValue. In that case it returns ResValue; otherwise it returns
    ''' strCaptn unchanged. StrName goes inside a single-quoted XPath literal.
    ''' </summary>
    Private Function FnAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String

        ''---To Read and Replace Captions
        Dim nodeList As XmlNodeList
        Dim StrQry As String
        Dim xmlNodeSrch As XmlNode
        Dim blnRes As Boolean
        Try
            blnRes = False
            ' In VB, "" = Nothing is True, so an empty ResValue counts as no value and leaves the
            ' caption alone.
            If Not ResValue = Nothing Then
                StrQry = "DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName"
                xmlNodeSrch = xmlDoc.SelectSingleNode(StrQry)
                If Not IsNothing(xmlNodeSrch) Then
                    nodeList = xmlNodeSrch.ParentNode.SelectNodes("PageCtlCaption")
                    If nodeList.Count > 0 Then
                        nodeList.Item(0).InnerText = ResValue
                        blnRes = True
                    End If
                End If
            End If
            If blnRes Then
                FnAsgnCaptn = ResValue
            Else
                FnAsgnCaptn = strCaptn
            End If

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Reads evOMSessionValue as comma-separated "key|value" pairs and copies each one into
    ''' Session. Example: "A|1,B|2" sets Session("A")="1" and Session("B")="2". Empty entries, such
    ''' as one left by a trailing comma, and pairs with an empty key are skipped.
    ''' </summary>
    Private Function FnAssgnSessValFrmOM()
        Try
            'Assign OMSession value from OM to this page session
            Dim StrArrOMSessionVals() As String
            Dim StrArrAvlblOMSessionVals() As String
            Dim lngCtr As Integer

            If FnRtnColValue("evOMSessionValue") <> "" Then
                StrArrOMSessionVals = FnSplit(FnRtnColValue("evOMSessionValue"), ",")

                For lngCtr = 0 To StrArrOMSessionVals.Length - 1
                    If StrArrOMSessionVals(lngCtr) <> "" Then
                        ReDim StrArrAvlblOMSessionVals(2)
                        ' The array returned by the split replaces the one created by the ReDim
                        ' above.
                        StrArrAvlblOMSessionVals = FnSplit(StrArrOMSessionVals(lngCtr), "|")

                        If StrArrAvlblOMSessionVals(0) <> "" Then
                            Session(StrArrAvlblOMSessionVals(0)) = StrArrAvlblOMSessionVals(1)
                        End If
                    End If
                Next
            End If

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Thin wrapper over the VB Split function. An exception is re-thrown unchanged.
    ''' </summary>
    Private Function FnSplit(ByVal Value As String, ByVal Splitter As String) As String()
        Try
            Return Split(Value, Splitter)

        Catch
            Throw
        End Try
    End Function
#End Region

#Region "FnCtlSpecTasks() and related - IDFwLoadPost"
    'Implement this function in each page on requirement basis
    'If a View page Calls this page to perform Some action - Insert,Delete,Modify, etc
    
    Private Function FnCtlSpecTasks(ByVal CtlID As String)
        ' No cases are present, so this does nothing for any CtlID.
        Try
            Select Case CtlID
                '----Specific Action Script calls to be called Here
            End Select
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Record Modification Status Function"

    ''' <summary>
    ''' HdnDynTlBrChange holds "#"-separated data whose first field is compared with the current
    ''' toolbar mode in ToolTxt. On the normal path, a value whose mode differs from ToolTxt is
    ''' moved into ViewState and the hidden field is cleared. On the error path, it is restored only
    ''' when its mode matches ToolTxt, and ViewState is then cleared. Example: "M#..." while ToolTxt
    ''' is "Z" is set aside; a later error-path call while ToolTxt is "M" brings it back.
    ''' </summary>
    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False)
        Try
            '-----------------------------------------------------------------------
            'IsFrmErrMsg variable is required to specify, whether the function is called
            'from Error Message Block or not
            '------------------------------------------------------------------------

            If IsFrmErrMsg = False Then
                '--When Function is called from other than Error Message Block
                If HdnDynTlBrChange.Value <> "" Then
                    Dim StrArrDynTlBr() As String
                    StrArrDynTlBr = Split(HdnDynTlBrChange.Value, "#")
                    If StrArrDynTlBr(0) <> ToolTxt.Value Then
                        ViewState("DynTlBar") = HdnDynTlBrChange.Value
                        HdnDynTlBrChange.Value = ""
                    End If
                End If
            Else
                '--When Function is called from Error Message Block
                If ViewState("DynTlBar") <> "" Then
                    Dim StrArrDynTlBar() As String
                    StrArrDynTlBar = Split(CType(ViewState("DynTlBar"), String), "#")
                    If StrArrDynTlBar(0) = ToolTxt.Value Then
                        HdnDynTlBrChange.Value = CType(ViewState("DynTlBar"), String)
                        ViewState("DynTlBar") = ""
                    End If
                End If
            End If
        Catch
            Throw
        End Try
    End Function

#End Region

#End Region

#Region "IDFwKeyVals() - To Fill TL Related and Tab Related and Sub Grouped Fields Start Here"


    ''' <summary>
    ''' Splits KeyWords on StrSeperator. Part 3 fills TXTPurpose and part 2 is the action code. Code
    ''' "C" sets ToolTxt to "C" but runs the toolbar actions as "M"; an empty code means a new
    ''' record, mode "Z"; any other code is used as it is. With fewer than three parts, ToolTxt
    ''' becomes "Z" and FnToolbarActions is not called.
    ''' </summary>
    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)
        Try

            'Pass Keywords in PageName, and Key Field Names to Assign in one string seperated by # - To get the values from Parent Page
            Dim StrKVal() As String
            Dim intCtr As Integer
            StrKVal = Split(KeyWords, StrSeperator)
            ' The loop acts only at index 3, so extra parts beyond it are ignored.
            For intCtr = 3 To (StrKVal.Length - 1)
                Select Case intCtr
                    Case 3
                        '--- Assign values to key fields seperated by Splitter "#"
                        TXTPurpose.Text = StrKVal(3).ToString
                End Select
            Next intCtr
            If StrKVal.Length > 2 Then  'Key Fields Exist 
                'While Editing Data or Coming from Views to Edit
                Select Case StrKVal(2)
                    Case "C" 'CHK
                        ToolTxt.Value = StrKVal(2)
                        FnToolbarActions("M", True)
                    Case "" 'Newly Insertng
                        ToolTxt.Value = "Z"
                        FnToolbarActions("Z", True)
                    Case Else
                        ToolTxt.Value = StrKVal(2)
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

#Region "Session Related Functions"

#Region "FnAsgnSessionVar() - "
    ''' <summary>
    ''' Takes the first letter of ViewState OprtnTagTemp when it is set, otherwise of evOprtnTag,
    ''' and stores it as Session("ParentPgAction"), with "G" mapped to "N". Example: "GET" gives "N"
    ''' and "MOD" gives "M".
    ''' </summary>
    Public Function FnAsgnSessionVar()
        Try
            If ViewState("OprtnTagTemp") <> Nothing Then
                If Left(CStr(ViewState("OprtnTagTemp")), 1) = "G" Then
                    Session("ParentPgAction") = "N"
                Else
                    Session("ParentPgAction") = Left(CStr(ViewState("OprtnTagTemp")), 1)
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
#End Region

#Region "FnRetSessionVar() - "
    ''' <summary>
    ''' A screen of type "V" always opens in view mode. Otherwise the mode comes from
    ''' Session("ParentPgAction"); CStr of a missing entry gives "". The mode is then written to
    ''' evOprtnTag and pushed into the dataset.
    ''' </summary>
    Public Function FnRetSessionVar()
        Try
            If StrScrType = "V" Then
                ToolTxt.Value = "V"
            Else
                ToolTxt.Value = CStr(Session("ParentPgAction"))

            End If

            FnChangeColValues("evOprtnTag", ToolTxt.Value, False)
            FnAssignToDataset()

        Catch
            Throw
        End Try
    End Function
#End Region

#End Region

#Region "FnSave()  and Related Functions"

#Region "FnSaveValues() - "

    ''' <summary>
    ''' Sync the page into dsFlds, stamp the time, send the XML to FnSetToDB, and load element 1 of
    ''' the reply back into dsFlds with the schema. Element 0 is returned. FnExecuteTask runs only
    ''' after dsFlds holds the reply.
    ''' </summary>
    Public Function FnSaveValues()
        Try

            FnAssignToDataset()
            ' Date in Global_asax.DateFormat, two spaces, then the TimeSpan text of the time of
            ' day, for example "14:05:09.1234567".
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)


            Dim StrFnRes(1) As String
            ' The two-element declaration is replaced by whatever array FnSetToDB returns;
            ' elements 0 and 1 are read below.
            StrFnRes = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrFnRes(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            FnSaveValues = StrFnRes(0)
            FnExecuteTask(False)  '--Executes functions,subroutines, etc in other tasks in Server

        Catch
            Throw
        End Try
    End Function

#End Region

#End Region

#Region "FnRetrieve() and Related Functions"

#Region "FnRetValues() - "

    ''' <summary>
    ''' Same sequence as FnSaveValues, but the XML goes to FnFetchFrmDB, and the reply refills
    ''' dsFlds so the page can show the fetched record.
    ''' </summary>
    Public Function FnRetValues() As String
        Try

            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)


            Dim StrFnRes(1) As String
            StrFnRes = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrFnRes(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnRetValues = StrFnRes(0)

            FnExecuteTask(False)  '--Executes functions,subroutines, etc in other tasks in Server
        Catch
            Throw
        End Try
    End Function

#End Region

#End Region

#Region "Additional Tool Bar Functions and Related Functions"

#Region "FnGetUnauthorised() - "

    ''' <summary>
    ''' The calls are identical to FnRetValues. Anything that sets this request apart has to travel
    ''' in dsFlds or ColnEntVar, for example evOprtnTag.
    ''' </summary>
    Public Function FnGetUnauthorised() As String
        Try

            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)


            Dim StrFnRes(1) As String
            '--- this function is not to be bound at page level but row level from the grid.
            StrFnRes = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride) 'Call the function that searches the record in the database based on the Extracted Key Fields
            objXmlMsg.FuncGetXMLString(StrFnRes(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetUnauthorised = StrFnRes(0)

            FnExecuteTask(False)  '--Executes functions,subroutines, etc in other tasks in Server
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "FnGetHistoryValues() - "

    ''' <summary>
    ''' Same fetch sequence as FnRetValues. Element 0 of the reply is returned and element 1 is
    ''' loaded into dsFlds.
    ''' </summary>
    Public Function FnGetHistoryValues() As String
        Try

            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)


            Dim StrFnRes(1) As String
            StrFnRes = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrFnRes(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetHistoryValues = StrFnRes(0)

            FnExecuteTask(False)  '--Executes functions,subroutines, etc in other tasks in Server
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "FnGetDraftValues() - "

    ''' <summary>
    ''' Same fetch sequence again. The draft or record choice is carried by the dataset contents
    ''' sent, not by a separate call.
    ''' </summary>
    Public Function FnGetDraftValues() As String
        Try

            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)

            Dim StrFnRes(1) As String
            StrFnRes = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrFnRes(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetDraftValues = StrFnRes(0)

            FnExecuteTask(False)  '--Executes functions,subroutines, etc in other tasks in Server
        Catch
            Throw
        End Try
    End Function

#End Region


#Region "FnDeleteValues() - "

    ''' <summary>
    ''' Same sequence, but through FnDeleteFrmDB. The reply is still parsed into dsFlds before
    ''' FnExecuteTask runs.
    ''' </summary>
    Public Function FnDeleteValues() As String
        Try

            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)


            Dim StrFnRes(1) As String
            StrFnRes = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrFnRes(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnDeleteValues = StrFnRes(0)

            FnExecuteTask(False)  '--Executes functions,subroutines, etc in other tasks in Server
        Catch
            Throw
        End Try
    End Function

#End Region

#End Region

#Region "FnInitDataset() - "

    ''' <summary>
    ''' Builds dsFlds, named DETAIL, with four tables, each holding exactly one row that the rest of
    ''' the page reads and fills. The toolbar functions pass this dataset to objXmlMsg, so it is set
    ''' up before any of them runs.
    ''' </summary>
    Public Function FnInitDataset()
        Try
            dsFlds = New DataSet
            dsFlds.DataSetName = "DETAIL"

            dsFlds.Tables.Add("SAM_tSeqInitial")
            ' The row is added before the columns exist. Columns added afterwards give that row
            ' DBNull in every field, which FnChkDBNull turns into "" or 0.
            Dim dtrTemp As DataRow = dsFlds.Tables("SAM_tSeqInitial").NewRow
            dsFlds.Tables("SAM_tSeqInitial").Rows.Add(dtrTemp)
            With dsFlds.Tables("SAM_tSeqInitial").Columns
                .Add("DPurpose", Type.GetType("System.String"))
                .Add("Purpose", Type.GetType("System.String"))
                .Add("Location", Type.GetType("System.String"))
                ' Numeric sequence fields are Double, so values such as the increment or maximum
                ' are not limited to whole numbers by the schema.
                .Add("InitialVal", Type.GetType("System.Double"))
                .Add("CurrentVal", Type.GetType("System.Double"))
                .Add("Prefix", Type.GetType("System.String"))
                .Add("Sufix", Type.GetType("System.String"))
                .Add("IncBy", Type.GetType("System.Double"))
                .Add("Maximum", Type.GetType("System.Double"))
                .Add("PresentYear", Type.GetType("System.String"))
                .Add("PresentMonth", Type.GetType("System.String"))
                .Add("FormatDigit", Type.GetType("System.Double"))
            End With

            ' Holds grid state: the grid XML, the totals XML, the deleted rows and the record
            ' count.
            dsFlds.Tables.Add("TBLCONTROL")
            dtrTemp = dsFlds.Tables("TBLCONTROL").NewRow
            dsFlds.Tables("TBLCONTROL").Rows.Add(dtrTemp)
            With dsFlds.Tables("TBLCONTROL").Columns
                .Add("OprBrID", Type.GetType("System.String"))
                .Add("GRDItems_GrdXml", Type.GetType("System.String"))
                .Add("GRDItems_TotXml", Type.GetType("System.String"))
                .Add("GRDItems_DelRows", Type.GetType("System.String"))
                .Add("GRDItems_GridRecCnt", Type.GetType("System.Int32"))
            End With

            ' Holds page-level values: a key, the URL, the pending toolbar change that
            ' FnRecModifyStatus handles, and a disable flag.
            dsFlds.Tables.Add("TBLCONTROLDEF")
            dtrTemp = dsFlds.Tables("TBLCONTROLDEF").NewRow
            dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dtrTemp)
            With dsFlds.Tables("TBLCONTROLDEF").Columns
                .Add("HDU_PK_ID", Type.GetType("System.String"))
                .Add("URL", Type.GetType("System.String"))
                .Add("DynTlBrChange", Type.GetType("System.String"))
                .Add("DisableAll", Type.GetType("System.String"))
            End With

            ' These column names must match those read in FnOMTaskGroupsProp; renaming one here
            ' without the other makes that lookup fail.
            dsFlds.Tables.Add("TBLOMTASK")
            dtrTemp = dsFlds.Tables("TBLOMTASK").NewRow
            dsFlds.Tables("TBLOMTASK").Rows.Add(dtrTemp)
            With dsFlds.Tables("TBLOMTASK").Columns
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

#End Region

#End Region

End Class
End Namespace
