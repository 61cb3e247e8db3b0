' Keeps the page's context (module id, child screen id, parent page id, operation type) across
' postbacks in one pipe-separated hidden field, read back by position through FnRetPageHdnVal.
' Session keys prefixed with the screen id carry a parent toolbar action and key-field values into
' this screen, where they are turned into toolbar state. A TBLOMTASK table is turned into client
' FnTaskGroupsProp calls that are registered as a startup script. The save, fetch and delete
' wrappers all follow one sequence: FnAssignToDataset, stamp evDateTime, serialize with objXmlMsg,
' call objOMan, parse the reply back into dsFlds, then FnExecuteTask.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Xml
REM Server Side code Behind Prog Start



Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace WELNONO
Partial Public Class UL_FRWBusnsRulesEnt_View
    Inherits System.Web.UI.Page


    'Retains the child page state across page loads

    Private Function FnInitScrSessions() '''Session Variables to be retained on Post backs

        ' The field is rebuilt as four parts, MID|SCR|MPT|ACR, and each part is taken from the
        ' query string when present, otherwise from the previous hidden value. Example:
        ' MID=M1&SCR=S2&MPT=P3&ACR=A gives "M1|S2|P3|A", and a later postback without a query
        ' string keeps that same value.
        Try
            Dim StrColnHdnVal As String
            Dim HdnCtrl As HtmlControls.HtmlInputHidden

            ' The old value is copied first because the first assignment below overwrites the
            ' field, and later parts must be read from this copy, not from the half-built new
            ' value.
            StrColnHdnVal = HdnPageQryStrVal.Value

            'Storing the Module Id In Page Query String HiddenField
            If Request.QueryString("MID") <> "" Then
                HdnPageQryStrVal.Value = Request.QueryString("MID") & "|"
            Else
                HdnPageQryStrVal.Value = FnRetPageHdnVal(StrColnHdnVal, 1) & "|"
            End If

            'Storing the Child Screen Id In Page Query String HiddenField
            If Request.QueryString("SCR") <> "" Then
                HdnCtrl = HdnPageQryStrVal
                HdnCtrl.Value = HdnCtrl.Value & Request.QueryString("SCR") & "|"
            Else
                HdnCtrl = HdnPageQryStrVal
                HdnCtrl.Value = HdnCtrl.Value & FnRetPageHdnVal(StrColnHdnVal, 2) & "|"
            End If

            'Storing the Parent Page Id In Page Query String HiddenField-
            If Request.QueryString("MPT") <> "" Then
                HdnCtrl = HdnPageQryStrVal
                HdnCtrl.Value = HdnCtrl.Value & Request.QueryString("MPT") & "|"
            Else
                HdnCtrl = HdnPageQryStrVal
                HdnCtrl.Value = HdnCtrl.Value & FnRetPageHdnVal(StrColnHdnVal, 3) & "|"
            End If

            'Storing the Opertion Type In Page Query String HiddenField-
            If Request.QueryString("ACR") <> "" Then
                HdnCtrl = HdnPageQryStrVal
                ' No trailing pipe is added here, so the value ends after the fourth part.
                HdnCtrl.Value = HdnCtrl.Value & Request.QueryString("ACR")
            Else
                HdnCtrl = HdnPageQryStrVal
                HdnCtrl.Value = HdnCtrl.Value & FnRetPageHdnVal(StrColnHdnVal, 4)
            End If


            ' The rebuilt operation type is mirrored into HdnStrTag only when non-empty; an empty
            ' one leaves HdnStrTag as it was.
            If (FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)) <> "" Then
                HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            End If

        Catch
            Throw
        End Try

    End Function


    ''' <summary>
    ''' Ctrl is late bound, so any object with a Checked property works; one without it fails at run
    ''' time and the exception is rethrown.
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
    ''' Only an exact "Y" checks the control; "N", "" and lowercase "y" all uncheck it.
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
    ''' The type name is matched case-insensitively after trimming. DBNull becomes "" for "String"
    ''' and 0 for the numeric types, then all CR and LF characters are removed and the result
    ''' trimmed, so "  AB" &amp; vbCrLf &amp; "C " yields "ABC" and a null Int32 yields "0".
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
    ''' An absent CHILD parameter or "NO" gives False, "YES" gives True, and any other value leaves
    ''' IsChildPage unchanged; the result is saved to ViewState on every call.
    ''' </summary>
    Private Function FnVerifyChildPage()

        Try
            If (Request.QueryString("CHILD") Is Nothing) Then
                IsChildPage = False
            ElseIf (Request.QueryString("CHILD") = "YES") Then
                IsChildPage = True
            ElseIf (Request.QueryString("CHILD") = "NO") Then
                IsChildPage = False
            End If

            Me.ViewState("IsChildPage") = IsChildPage

        Catch
            Throw
        End Try
    End Function

    Private Function FnGetItAction()

        Try
            Dim StrColnEntId As String
            ' The screen id (second part of the hidden value) prefixes the session keys, so each
            ' child screen reads only its own entries.
            StrColnEntId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(StrColnEntId + "PrntTlBarAXN") IsNot Nothing Then
                ' Both entries must exist: the parent's toolbar action becomes evOprtnTag before
                ' ProcRetKeyFldValFrmSes sets ToolTxt and the key field from the CALLED string.
                If Session(StrColnEntId + "CALLED") IsNot Nothing Then
                    FnChangeColValues("evOprtnTag", Session(StrColnEntId + "PrntTlBarAXN"), False)

                    ProcRetKeyFldValFrmSes(Session(StrColnEntId + "CALLED"))
                End If
            End If

        Catch
            Throw

        End Try
    End Function

    ''' <summary>
    ''' Emits one FnTaskGroupsProp line per TBLOMTASK row with a non-empty CTLID, with flags
    ''' lowercased and the control id kept as is. Example: CTLID=TXTA, ENABLE=Y, VISIBLE=N, others
    ''' null gives FnTaskGroupsProp('TXTA','y','n','','',''). Rows without CTLID are skipped,
    ''' including their focus target, and the last non-empty FOCUSTOCTRL wins. With no usable rows
    ''' StrScript stays Nothing, which the caller's &lt;&gt; "" test treats as empty.
    ''' </summary>
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String
        Try
            Dim I As Integer
            Dim StrScript As String
            Dim objrow As DataRow
            Dim StrCtlId, StrEnable, strVisible, StrClearCtl, StrFocusToCtrl, StrReadOnly, StrRowHide As String

            For I = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                objrow = dsFlds.Tables("TBLOMTASK").Rows(I)
                StrCtlId = ""

                StrCtlId = Trim(FnChkDBNull(objrow.Item("CTLID"), "String"))
                StrEnable = LCase(Trim(FnChkDBNull(objrow.Item("ENABLE"), "String")))
                strVisible = LCase(Trim(FnChkDBNull(objrow.Item("VISIBLE"), "String")))
                StrReadOnly = LCase(Trim(FnChkDBNull(objrow.Item("READONLY"), "String")))
                StrRowHide = LCase(Trim(FnChkDBNull(objrow.Item("ROWHIDE"), "String")))
                StrClearCtl = LCase(Trim(FnChkDBNull(objrow.Item("CLEARCTL"), "String")))
                StrFocusToCtrl = Trim(FnChkDBNull(objrow.Item("FOCUSTOCTRL"), "String"))


                If StrCtlId <> "" Then
                    StrScript = StrScript & "FnTaskGroupsProp('" & StrCtlId & "','" & StrEnable & "','" & strVisible & "','" & StrReadOnly & "','" & StrRowHide & "','" & StrClearCtl & "')" & vbCrLf

                    If StrFocusToCtrl <> "" Then
                        Me.ViewState("FocusToCtrl") = StrFocusToCtrl
                    End If

                End If
                objrow = Nothing

            Next

            Return StrScript
        Catch
            Throw
        End Try
    End Function


    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet)

        Try
            Dim StrTrigGrp As String
            StrTrigGrp = FnOMTaskGroupsProp(dsFlds)

            If StrTrigGrp <> "" Then
                ' The flag passed to ProcRegStartOMTask tells it whether an "OMTask" startup
                ' script is already registered on this request; the script is kept in ViewState
                ' either way.
                If IsStartupScriptRegistered("OMTask") = False Then
                    Me.ViewState("OMTaskGroup") = StrTrigGrp
                    ProcRegStartOMTask(StrTrigGrp, False)
                Else
                    Me.ViewState("OMTaskGroup") = StrTrigGrp
                    ProcRegStartOMTask(StrTrigGrp, True)
                End If

                ' FocusToCtrl lives in ViewState, so a focus target saved by an earlier call is
                ' still applied when the current table names none.
                If Me.ViewState("FocusToCtrl") <> Nothing Then
                    SetFocus(CStr(Me.ViewState("FocusToCtrl")))

                End If
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Finds the DETAIL/Table whose PageCtlName equals StrName and overwrites its first
    ''' PageCtlCaption in the passed document, returning ResValue. When ResValue is Nothing or ""
    ''' (equal to Nothing in VB string comparison), no table matches, or it has no caption node,
    ''' strCaptn is returned and the document is untouched.
    ''' </summary>
    Private Function FnAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String

        Try
            Dim NodeList As XmlNodeList
            Dim StrCptn As Boolean = False
            Dim XmlTmpNod As XmlNode

            If ResValue <> Nothing Then

                Dim StrXpath As String = "DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName"
                XmlTmpNod = xmlDoc.SelectSingleNode(StrXpath)

                If Not IsNothing(XmlTmpNod) Then

                    NodeList = XmlTmpNod.ParentNode.SelectNodes("PageCtlCaption")

                    If NodeList.Count > 0 Then
                        NodeList.Item(0).InnerText = ResValue
                        StrCptn = True
                    End If

                End If

            End If

            If StrCptn Then
                Return ResValue
            Else
                Return strCaptn
            End If
        Catch
            Throw
        End Try
    End Function


    Private Function FnAssgnSessValFrmOM()

        Try
            If FnRtnColValue("evOMSessionValue") <> "" Then
                ' evOMSessionValue holds comma-separated key|value pairs; "A|1,B|2" sets
                ' Session("A")="1" and Session("B")="2".
                Dim StrVar() As String = FnSplit(FnRtnColValue("evOMSessionValue"), ",")
                Dim i As Integer
                Dim intup As Integer = StrVar.Length - 1

                For i = 0 To intup
                    ' Empty entries and entries with an empty key are skipped, so stray commas do
                    ' no harm.
                    If StrVar(i) <> "" Then
                        Dim StrSesValAry(2) As String
                        StrSesValAry = FnSplit(StrVar(i), "|")
                        If StrSesValAry(0) <> "" Then
                            Session(StrSesValAry(0)) = StrSesValAry(1)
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

    Private Function FnCtlSpecTasks(ByVal CtlID As String)
        Try
            Dim StrCtlId As String = CtlID
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Runs in two directions. Normally, a pending HdnDynTlBrChange value whose first '#' part
    ''' differs from ToolTxt is parked in ViewState and the field cleared. On the error-message
    ''' path, the parked value is put back only when its first part matches the current ToolTxt,
    ''' e.g. "E#..." parked while ToolTxt was "N" returns once ToolTxt is "E".
    ''' </summary>
    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False)

        Try
            If Not IsFrmErrMsg Then
                If HdnDynTlBrChange.Value <> "" Then
                    Dim StrAryBrUpDate() As String
                    StrAryBrUpDate = Split(HdnDynTlBrChange.Value, "#")
                    If StrAryBrUpDate(0) <> ToolTxt.Value Then
                        ViewState("DynTlBar") = HdnDynTlBrChange.Value
                        HdnDynTlBrChange.Value = ""
                    End If
                End If
            Else
                If ViewState("DynTlBar") <> "" Then
                    Dim StrAryBrUpDate() As String
                    StrAryBrUpDate = Split(ViewState("DynTlBar"), "#")
                    If StrAryBrUpDate(0) = ToolTxt.Value Then
                        HdnDynTlBrChange.Value = ViewState("DynTlBar")
                        ViewState("DynTlBar") = ""
                    End If
                End If
            End If
        Catch
            Throw
        End Try
    End Function


    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)
        Try
            Dim StrToolTxt As String
            Dim i As Integer
            Dim Split() As String

            ' After splitting by StrSeperator, part 2 is the toolbar action and part 3 the rule
            ' id; the loop acts only at index 3, so extra parts are ignored.
            Split = Microsoft.VisualBasic.Split(KeyWords, StrSeperator)
            Dim intUp As Integer = Split.Length - 1

            For i = 3 To intUp
                Select Case i
                    Case 3 : TXTBRuleId.Text = Split(3).ToString
                End Select
            Next
            If Split.Length > 2 Then
                StrToolTxt = Split(2)
                ' "C" keeps "C" in ToolTxt but runs toolbar action "M"; an empty action becomes
                ' "Z"; anything else is passed through unchanged.
                Select Case StrToolTxt
                    Case "C"
                        ToolTxt.Value = Split(2)
                        FnToolbarActions("M", True)
                    Case ""
                        ToolTxt.Value = "Z"
                        FnToolbarActions("Z", True)
                    Case Else
                        ToolTxt.Value = Split(2)
                        FnToolbarActions(ToolTxt.Value, True)
                End Select
            Else
                ' With fewer than three parts ToolTxt is set to "Z" without calling
                ' FnToolbarActions.
                ToolTxt.Value = "Z"
            End If

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Stores the first letter of the operation tag as ParentPgAction, preferring ViewState
    ''' OprtnTagTemp over evOprtnTag and mapping "G" to "N"; "GX" gives "N", "M1" gives "M".
    ''' </summary>
    Public Function FnAsgnSessionVar()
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
    ''' <summary>
    ''' Reads back what FnAsgnSessionVar stored, except screen type "V", which always forces "V";
    ''' the value is then written to evOprtnTag and the dataset refreshed.
    ''' </summary>
    Public Function FnRetSessionVar()
        Try
            If StrScrType <> "V" Then
                ToolTxt.Value = Session("ParentPgAction")
            Else
                ToolTxt.Value = "V"
            End If

            FnChangeColValues("evOprtnTag", ToolTxt.Value, False)
            FnAssignToDataset()
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The stamp is the date in Global_asax.DateFormat, two spaces, then the time of day. Element 1
    ''' of the reply is parsed back into dsFlds and StrRtnErrMsg; element 0 is returned.
    ''' FnExecuteTask runs only after the reply has been parsed.
    ''' </summary>
    Public Function FnSaveValues()

        Try

            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now().TimeOfDay.ToString, False)
            Dim StrXMLData() As String = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)

            objXmlMsg.FuncGetXMLString(StrXMLData(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            FnSaveValues = StrXMLData(0)

            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same sequence as FnSaveValues, but through FnFetchFrmDB.
    ''' </summary>
    Public Function FnRetValues() As String

        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now().TimeOfDay.ToString, False)
            Dim StrXMLData() As String = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)

            objXmlMsg.FuncGetXMLString(StrXMLData(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            FnRetValues = StrXMLData(0)

            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The body matches FnRetValues exactly, so the request differs only by the dataset contents at
    ''' call time.
    ''' </summary>
    Public Function FnGetUnauthorised() As String

        Try

            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now().TimeOfDay.ToString, False)
            Dim StrXMLData() As String = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)

            objXmlMsg.FuncGetXMLString(StrXMLData(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            FnGetUnauthorised = StrXMLData(0)

            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same fetch sequence as FnRetValues; only the dataset contents at call time set it apart.
    ''' </summary>
    Public Function FnGetHistoryValues() As String

        Try

            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now().TimeOfDay.ToString, False)
            Dim StrXMLData() As String = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)

            objXmlMsg.FuncGetXMLString(StrXMLData(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            FnGetHistoryValues = StrXMLData(0)

            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same fetch sequence as FnRetValues; only the dataset contents at call time set it apart.
    ''' </summary>
    Public Function FnGetDraftValues() As String

        Try

            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now().TimeOfDay.ToString, False)
            Dim StrXMLData() As String = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)

            objXmlMsg.FuncGetXMLString(StrXMLData(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            FnGetDraftValues = StrXMLData(0)

            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same sequence as FnSaveValues, but through FnDeleteFrmDB; dsFlds is reloaded from the delete
    ''' reply.
    ''' </summary>
    Public Function FnDeleteValues() As String

        Try

            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now().TimeOfDay.ToString, False)
            Dim StrXMLData() As String = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)

            objXmlMsg.FuncGetXMLString(StrXMLData(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            FnDeleteValues = StrXMLData(0)

            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

End Class
End Namespace
REM Server Side code behind Program Ends
