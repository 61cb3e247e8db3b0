' Code-behind for a business-rule entry page. It keeps page context across requests, turns
' field-property rows into client script, and runs toolbar-driven data calls. FnInitScrSessions
' packs four query-string values into the pipe-delimited HdnPageQryStrVal. FnGetItAction later
' uses the second of those values as a prefix for session keys, and feeds the stored key string to
' ProcRetKeyFldValFrmSes, which fills the rule ID and sets the toolbar mode. Each data call
' follows the same order: copy form values into the dataset, stamp evDateTime, serialise
' ColnEntVar and dsFlds through objXmlMsg, call objOMan, load the XML reply back into the same
' objects, then run FnExecuteTask(False).
Imports System.Xml
Imports WELNONOFRW.FRW
Imports WELNONO.SAM.OM
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace WELNONO
Partial Public Class UL_FRWBusnsRulesEnt_Add
    Inherits System.Web.UI.Page

#Region " Windows Form Designer generated code "

#End Region

    ''' <summary>
    ''' Rebuilds HdnPageQryStrVal as MID|SCR|MPT|ACR. Each part comes from the query string when
    ''' present; otherwise it comes from FnRetPageHdnVal at the same position of the previous value,
    ''' so the context survives postbacks that carry no query string. Example: a previous value of
    ''' "7|R1|P|A" and a postback with no query string rebuild the same four parts.
    ''' </summary>
    Private Function FnInitScrSessions()
        Try
            Dim StrPageQry As String

            ' The old value is captured before the field is overwritten, because every fallback
            ' below reads from this copy rather than from the half-built new value.
            StrPageQry = HdnPageQryStrVal.Value
            If Not Request.QueryString("MID") = "" Then
                HdnPageQryStrVal.Value = Request.QueryString("MID") & "|"
            Else
                HdnPageQryStrVal.Value = FnRetPageHdnVal(StrPageQry, 1) & "|"
            End If

            If Not Request.QueryString("SCR") = "" Then
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & Request.QueryString("SCR") & "|"
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & FnRetPageHdnVal(StrPageQry, 2) & "|"
            End If

            If Not Request.QueryString("MPT") = "" Then
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & Request.QueryString("MPT") & "|"
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & FnRetPageHdnVal(StrPageQry, 3) & "|"
            End If

            If Not Request.QueryString("ACR") = "" Then
                ' The last part gets no trailing separator, so the value always holds exactly
                ' three pipes.
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & Request.QueryString("ACR")
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & FnRetPageHdnVal(StrPageQry, 4)
            End If

            ' HdnStrTag changes only when the fourth part is non-empty; otherwise it keeps
            ' whatever it held before.
            If Not FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) = "" Then
                HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            End If
        Catch
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Ctrl is late-bound, so any object with a Checked property works; the result is "Y" only when
    ''' Checked is True, and "N" otherwise.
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
    ''' Inverse of FnRtnBlnValue. Only the exact, case-sensitive "Y" checks the control, so "y", ""
    ''' or "N" all uncheck it.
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
    ''' DBNull becomes "" for the type name String, or 0 for the numeric names, whichever case or
    ''' padding StrType has. Line breaks are then removed and the result trimmed. Example: " A"
    ''' &amp; vbCrLf &amp; "B " becomes "AB", with the pieces joined without a space.
    ''' </summary>
    Public Function FnChkDBNull(ByVal strValue, ByVal StrType)
        Try
            Select Case UCase(Trim(StrType))
                Case UCase("String")
                    If IsDBNull(strValue) Then
                        strValue = ""

                    End If
                Case UCase("Int16"), UCase("Int32"), UCase("Int64"), _
                                        UCase("Double")
                    If IsDBNull(strValue) Then
                        strValue = 0

                    End If
            End Select
            ' CRLF pairs are removed first, then any lone CR or LF, so every kind of line break is
            ' gone before the trim.
            strValue = Replace(strValue, vbCrLf, "")
            strValue = Replace(strValue, vbCr, "")
            strValue = Replace(strValue, vbLf, "")
            Return Trim(strValue)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' A missing CHILD parameter means False, and only the exact values "YES" and "NO" change the
    ''' flag. Any other value leaves IsChildPage as it was, and the flag is saved to ViewState in
    ''' every case.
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
            'Save store the IsChildPage value in viastate.
            ViewState("IsChildPage") = IsChildPage


        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The SCR part of HdnPageQryStrVal is the prefix for both session keys. Work happens only when
    ''' both PrntTlBarAXN and CALLED exist for that prefix. evOprtnTag is set to the parent's action
    ''' before the key string is replayed, because ProcRetKeyFldValFrmSes may itself run toolbar
    ''' actions.
    ''' </summary>
    Private Function FnGetItAction()
        Try
            Dim PageAction As String
            Dim StrPgMdQStr As String
            StrPgMdQStr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not Session(StrPgMdQStr & "PrntTlBarAXN") Is Nothing Then
                If Not Session(StrPgMdQStr & "CALLED") Is Nothing Then
                    PageAction = Session(StrPgMdQStr & "PrntTlBarAXN")
                    FnChangeColValues("evOprtnTag", PageAction, False)

                    ProcRetKeyFldValFrmSes(CStr(Session(StrPgMdQStr & "CALLED")))
                    'Purpose:To call this routine and retrieve the
                    'values and refresh the form.

                End If
            End If

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Turns each TBLOMTASK row into one script line,
    ''' FnTaskGroupsProp('id','enable','visible','readonly','rowhide','clear'). The flags are
    ''' lower-cased and the control ID keeps its case. Example: CTLID=TXTA, ENABLE=Y, VISIBLE=N with
    ''' other columns null gives FnTaskGroupsProp('TXTA','y','n','','',''). Rows with an empty CTLID
    ''' produce nothing.
    ''' </summary>
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String
        Try
            Dim drFlds As DataRow, StrCappnID As String, StrClearCtl As String, _
            StrSetFocus As String, StrReadOnly As String, StrEnable As String, StrVisible As String, StrRowHide As String, strValue As String
            Dim IntStartInd As Integer

            strValue = ""
            For IntStartInd = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                drFlds = dsFlds.Tables("TBLOMTASK").Rows(IntStartInd)
                StrCappnID = ""

                StrCappnID = Trim(FnChkDBNull(drFlds.Item("CTLID"), "String"))

                StrEnable = LCase(Trim(FnChkDBNull(drFlds.Item("ENABLE"), "String")))

                StrVisible = LCase(Trim(FnChkDBNull(drFlds.Item("VISIBLE"), "String")))

                StrReadOnly = LCase(Trim(FnChkDBNull(drFlds.Item("READONLY"), "String")))

                StrRowHide = LCase(Trim(FnChkDBNull(drFlds.Item("ROWHIDE"), "String")))

                StrClearCtl = LCase(Trim(FnChkDBNull(drFlds.Item("CLEARCTL"), "String")))

                StrSetFocus = Trim(FnChkDBNull(drFlds.Item("FOCUSTOCTRL"), "String"))

                If StrCappnID <> "" Then
                    strValue = strValue & "FnTaskGroupsProp('" & StrCappnID & "','" & StrEnable & "','" & StrVisible & _
                                      "','" & StrReadOnly & "','" & StrRowHide & "','" & StrClearCtl & "')" & vbCrLf

                    ' When several rows name a focus control, the last one wins. If no row names
                    ' one, FocusToCtrl keeps any value from an earlier request.
                    If Not StrSetFocus = "" Then
                        ViewState("FocusToCtrl") = StrSetFocus
                    End If
                End If

                drFlds = Nothing
            Next

            Return strValue
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Builds the task script and stores it in ViewState. ProcRegStartOMTask gets True as its
    ''' second argument when a startup script keyed "OMTask" is already registered, and False
    ''' otherwise. An empty script skips both the registration and the focus step.
    ''' </summary>
    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet)
        Try
            Dim strOMTaskGroupsProp As String


            'Grabs the OM field properties
            strOMTaskGroupsProp = FnOMTaskGroupsProp(dsFlds)

            'Loads the OM field properties below
            If Not strOMTaskGroupsProp = "" Then
                'load only once else disply problem on screen
                If Not IsStartupScriptRegistered("OMTask") Then
                    ViewState("OMTaskGroup") = strOMTaskGroupsProp
                    ProcRegStartOMTask(strOMTaskGroupsProp, False)
                Else
                    ViewState("OMTaskGroup") = strOMTaskGroupsProp
                    ProcRegStartOMTask(strOMTaskGroupsProp, True)
                End If
                ' A missing entry and an empty string both compare equal to Nothing here, so
                ' either one skips SetFocus.
                If ViewState("FocusToCtrl") <> Nothing Then
                    SetFocus(CType(ViewState("FocusToCtrl"), String))
                End If
            End If

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Finds the DETAIL/Table row whose PageCtlName equals StrName and overwrites its first
    ''' PageCtlCaption in xmlDoc in place, then returns ResValue. An empty ResValue counts as
    ''' Nothing, and so does a missing row or caption node; in those cases the XML is untouched and
    ''' strCaptn is returned.
    ''' </summary>
    Private Function FnAsgnCaptn(ByRef xmlDoc As System.Xml.XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String
        'Name:FnAsgnCaptn()
        'Inputs:xmlDoc,Control Caption,Control Name,ResValue
        'Library:WELNONOFRW.dll
        Try
            Dim BlnSetValue As Boolean, CaptnList As XmlNodeList, Cnode As XmlNode
            Dim StrCapXPathQry As String

            BlnSetValue = False

            If Not ResValue = Nothing Then
                StrCapXPathQry = "DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName"
                Cnode = xmlDoc.SelectSingleNode(StrCapXPathQry)

                If Not IsNothing(Cnode) Then
                    CaptnList = Cnode.ParentNode.SelectNodes("PageCtlCaption")
                    If CaptnList.Count > 0 Then
                        CaptnList.Item(0).InnerText = ResValue
                        BlnSetValue = True
                    End If
                End If
            End If
            If BlnSetValue = True Then
                Return ResValue
            Else
                Return strCaptn
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' evOMSessionValue holds comma-separated key|value pairs, and each pair is written into
    ''' Session. Example: "A|1,,B|2" sets Session("A")="1" and Session("B")="2"; the empty entry
    ''' between the commas is skipped, as is any pair whose key is empty.
    ''' </summary>
    Private Function FnAssgnSessValFrmOM()
        Try
            Dim arrOMTaskGroup() As String, IntEndInd As Integer, ArrOMTaskGrp() As String, StartInd As Integer

            'AUTOMATIC SESSION MANAGEMENT
            If Not FnRtnColValue("evOMSessionValue") = "" Then
                arrOMTaskGroup = FnSplit(FnRtnColValue("evOMSessionValue"), ",")
                IntEndInd = arrOMTaskGroup.Length - 1
                For StartInd = 0 To IntEndInd
                    If Not arrOMTaskGroup(StartInd) = "" Then
                        ReDim ArrOMTaskGrp(2)
                        ArrOMTaskGrp = FnSplit(arrOMTaskGroup(StartInd), "|")
                        If Not ArrOMTaskGrp(0) = "" Then
                            Session(ArrOMTaskGrp(0)) = ArrOMTaskGrp(1)
                        End If
                    End If
                Next
            End If
        Catch
            Throw
        End Try
    End Function

#Region "Private Functions which are based on toolbar action to be overriden in the parent page"


    ''' <summary>
    ''' Plain wrapper over Split; an empty Value yields a one-element array holding "".
    ''' </summary>
    Private Function FnSplit(ByVal Value As String, ByVal Splitter As String) As String()
        Try
            Return Split(Value, Splitter)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Maps control IDs to list purposes: the operator combo uses "OPR", and both operand-type
    ''' combos share "LT". Any other ID does nothing.
    ''' </summary>
    Private Function FnCtlSpecTasks(ByVal CtlID As String)
        Try
            Select Case CtlID
                Case "CBOoprtr"
                    Me.FnFillcombo(Me.CBOoprtr, "OPR")
                Case "CBOLoprtndType"
                    Me.FnFillcombo(Me.CBOLoprtndType, "LT")
                Case "CBORoprtndType"
                    Me.FnFillcombo(Me.CBORoprtndType, "LT")
            End Select
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Two modes share one parked value. Normally, a pending HdnDynTlBrChange ("mode#...") whose
    ''' mode differs from ToolTxt is parked in ViewState and the hidden field is cleared. In error
    ''' mode, the parked value goes back to the hidden field only if its mode now matches ToolTxt.
    ''' Example: hidden "M#x" with ToolTxt "A" is parked; a later error with ToolTxt "M" restores
    ''' "M#x".
    ''' </summary>
    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False)
        Try
            Dim arrDynItem() As String, DynItem() As String
            If IsFrmErrMsg = False Then
                If Not Me.HdnDynTlBrChange.Value = "" Then
                    arrDynItem = Split(Me.HdnDynTlBrChange.Value, "#")
                    If Not arrDynItem(0) = ToolTxt.Value Then
                        ViewState("DynTlBar") = Me.HdnDynTlBrChange.Value
                        Me.HdnDynTlBrChange.Value = ""
                    End If
                End If

            Else
                If ViewState("DynTlBar") <> "" Then
                    DynItem = Split(ViewState("DynTlBar"), "#")
                    If DynItem(0) = ToolTxt.Value Then
                        Me.HdnDynTlBrChange.Value = ViewState("DynTlBar")
                        ViewState("DynTlBar") = ""

                    End If
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Asks objOMan for the items of strPurpose and rebuilds the list with "&lt;Select&gt;" first.
    ''' The previous selection is restored by value, but only if that value is still in the new
    ''' list.
    ''' </summary>
    Private Function FnFillcombo(ByVal ctrlName As DropDownList, ByVal strPurpose As String)
        Try

            Dim strItemName As String = "<Select>"
            Dim strItemCode As String = ""

            ' The time is stamped before serialising, so the request carries the current date and
            ' time.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim dsTemp As DataSet
            dsTemp = objTdll.FnXMLToDS(objOMan.FnRtnListItem(strPurpose, objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg)), "")
            Dim dtTemp As DataTable, Strtind As Integer, EndInd As Integer

            'gets the selected Item
            If Not IsNothing(ctrlName.SelectedItem) Then
                strItemName = ctrlName.SelectedItem.Text
                strItemCode = ctrlName.SelectedItem.Value
            End If

            ctrlName.Items.Clear()
            ctrlName.Items.Add(New System.Web.UI.WebControls.ListItem("<Select>", ""))

            If dsTemp.Tables.Count > 0 Then
                dtTemp = dsTemp.Tables(0)
                If dtTemp.Rows.Count > 0 Then
                    EndInd = dtTemp.Rows.Count - 1
                    For Strtind = 0 To EndInd
                        ' With two or more columns, column 0 is the text and column 1 the value; a
                        ' single column serves as both.
                        If dtTemp.Columns.Count > 1 Then
                            ctrlName.Items.Add(New ListItem(dtTemp.Rows(Strtind)(0), dtTemp.Rows(Strtind)(1)))
                        Else
                            ctrlName.Items.Add(New ListItem(dtTemp.Rows(Strtind)(0), dtTemp.Rows(Strtind)(0)))
                        End If
                    Next
                End If
                dtTemp = Nothing
            End If

            'maintains the selected item after postback
            Dim liSelItem As ListItem = ctrlName.Items.FindByValue(FnChkDBNull(strItemCode, "String"))
            If Not IsNothing(liSelItem) Then liSelItem.Selected = True

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Parts are split on StrSeperator. Part 2 is the mode and part 3 the rule ID, and any later
    ''' parts are ignored. With fewer than four parts, TXTBRuleId is left unchanged. Example:
    ''' a&lt;sep&gt;b&lt;sep&gt;C&lt;sep&gt;R10 sets TXTBRuleId to "R10" and ToolTxt to "C", but
    ''' runs the toolbar actions as "M".
    ''' </summary>
    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)
        'Purpose:To Split the Key Values from the seesion and get the concatenate key value
        'Scenario:In some scrbeen we get key value from session.
        'Inputs:All the Key Fields and the mode sent from parent screen.
        'Returns:A string which is concatenated with the key values.

        Try
            Dim ssign As String, arrKey() As String, endind As Integer, strtind As Integer
            arrKey = Split(KeyWords, StrSeperator)

            endind = arrKey.Length - 1
            For strtind = 3 To endind
                Select Case strtind
                    Case 3
                        CType(Me.TXTBRuleId, TextBox).Text = arrKey(3).ToString
                End Select
            Next

            If arrKey.Length > 2 Then
                ssign = arrKey(2)
                Select Case ssign
                    Case "C"
                        ToolTxt.Value = arrKey(2)
                        'Purpose:Change it to MODIFY when called from Approval OR from TODO LIST
                        FnToolbarActions("M", True)
                    ' An empty mode falls back to "Z", the same value used when the key string has
                    ' two parts or fewer.
                    Case ""
                        ToolTxt.Value = "Z"
                        FnToolbarActions("Z", True)
                    Case Else
                        ToolTxt.Value = arrKey(2)
                        FnToolbarActions(ToolTxt.Value, True)
                End Select
            Else
                ' Unlike the empty-mode case, no toolbar action runs on this path; only ToolTxt
                ' changes.
                ToolTxt.Value = "Z"
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Takes the first letter of OprtnTagTemp, or of evOprtnTag when OprtnTagTemp is missing or
    ''' empty, and stores it as ParentPgAction. A tag starting with "G" is stored as "N", and any
    ''' other first letter is stored as-is.
    ''' </summary>
    Public Function FnAsgnSessionVar()
        'Description:This function Assigns the session value for Operation Tag and Value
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
    ''' Counterpart of FnAsgnSessionVar. Screen type "V" forces ToolTxt to "V" and ignores the
    ''' session. The chosen mode is written to evOprtnTag before FnAssignToDataset runs.
    ''' </summary>
    Public Function FnRetSessionVar()
        'Description:This function retunrs the session variable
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

    ''' <summary>
    ''' FnAssignToDataset runs first so that form values are in dsFlds before serialisation.
    ''' FnSetToDB returns an array: element 0 is this function's result, and element 1 is XML that
    ''' FuncGetXMLString loads back into ColnEntVar and dsFlds before FnExecuteTask runs.
    ''' </summary>
    Public Function FnSaveValues()
        'Description: This function calls the To Database
        Dim strResult() As String
        Try

            FnAssignToDataset()

            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            strResult = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strResult(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnSaveValues = strResult(0)
            FnExecuteTask(False)

        Catch
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Same sequence as FnSaveValues, but through FnFetchFrmDB, so the reply refreshes ColnEntVar
    ''' and dsFlds with the fetched record.
    ''' </summary>
    Public Function FnRetValues() As String
        'Description: This function calls the To Database
        Dim strResult() As String
        Try
            FnAssignToDataset()

            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)

            strResult = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strResult(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnRetValues = strResult(0)
            FnExecuteTask(False)

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The calls are identical to FnRetValues, so what comes back depends only on the values
    ''' already in ColnEntVar and dsFlds when it is called.
    ''' </summary>
    Public Function FnGetUnauthorised() As String
        Dim strResult() As String
        Try
            FnAssignToDataset()

            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            strResult = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strResult(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetUnauthorised = strResult(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try

    End Function


    ''' <summary>
    ''' Same fetch sequence as FnRetValues; only the state set before the call distinguishes a
    ''' history request.
    ''' </summary>
    Public Function FnGetHistoryValues() As String
        'Description: This function calls the To Database
        Dim strResult() As String
        Try
            FnAssignToDataset()

            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)

            strResult = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strResult(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetHistoryValues = strResult(0)
            FnExecuteTask(False)

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same fetch sequence again; like the other fetch calls, it returns element 0 and reloads
    ''' element 1 into the shared objects.
    ''' </summary>
    Public Function FnGetDraftValues() As String
        'Description: This function calls the To Database
        Dim strResult() As String
        Try
            FnAssignToDataset()

            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)

            strResult = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strResult(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetDraftValues = strResult(0)
            FnExecuteTask(False)

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Uses FnDeleteFrmDB. The reply in element 1 is still loaded back into ColnEntVar and dsFlds
    ''' before FnExecuteTask runs, as in the other calls.
    ''' </summary>
    Public Function FnDeleteValues() As String

        Dim strResult() As String
        Try
            FnAssignToDataset()

            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            strResult = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strResult(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnDeleteValues = strResult(0)
            FnExecuteTask(False)

        Catch
            Throw
        End Try
    End Function

#End Region



End Class
End Namespace
