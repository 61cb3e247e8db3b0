' Handles the page's dataset, control states and server round-trips. FnClearDataset makes sure
' each work table in dsFlds has a first row and blanks its fields. FnShowNonKeyFlds switches
' between the key-entry fields and the detail fields. FnExecuteValues, FnPrintValues,
' FnUIEventRtnFuncs and FnPageInitFuncs all follow one sequence: stamp evDateTime, turn dsFlds
' into XML, send it through objOMan, pass the second reply element back with dsFlds, and return
' the first. Each then calls FnExecuteTask, which reads evTaskName, keeps it in
' ViewState("ScrTaskName"), emits one client-side call per "|"-separated task name, and then runs
' the same names on the server.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports Microsoft.VisualBasic

Imports WELNONOFRW.FRW
Imports WELNONOFRW.FRW.BaseClass
Imports DataAccess.FRW

Namespace WELNONO
Partial Public Class UL_FMarking_Add
    Inherits System.Web.UI.Page

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Insert Additional Declarations Here ( for Each Function variables declarations)

    ' End Declarations '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''



    Public Function FnEnableSubKeyCtls(ByVal Enabled As Boolean)
        Try
            ' Disabled is set on all three lookup inputs together, so the branch, product and
            ' account keys are always locked or unlocked as a group.
            TTFTXTBrID.Disabled = Not Enabled
            TTFTXTPrdID.Disabled = Not Enabled
            TTFTXTAcctID.Disabled = Not Enabled
            ' The class attribute is removed before it is added, so each input ends with a single
            ' class value: "find" when enabled, "finddisabled" when not.
            TTFTXTBrID.Attributes.Remove("Class")
            TTFTXTPrdID.Attributes.Remove("Class")
            TTFTXTAcctID.Attributes.Remove("Class")
            If Enabled = True Then
                TTFTXTBrID.Attributes.Add("Class", "find")
                TTFTXTPrdID.Attributes.Add("Class", "find")
                TTFTXTAcctID.Attributes.Add("Class", "find")
            Else
                TTFTXTBrID.Attributes.Add("Class", "finddisabled")
                TTFTXTPrdID.Attributes.Add("Class", "finddisabled")
                TTFTXTAcctID.Attributes.Add("Class", "finddisabled")
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function FnEnableParentFrmSubCtls(ByVal Enabled As Boolean)
        Try
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function FnEnableSubCtls(ByVal Enabled As Boolean)
        Try
        Catch ex As Exception
            Throw
        End Try
    End Function
    Public Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean)
        Try
            ' Only the True case does anything. It copies one column of row 0 into the hidden
            ' field Hdnxml. A table with no rows raises an error here, which is rethrown.
            If SetXml = True Then
                Me.Hdnxml.Value = dsFlds.Tables(TableName).Rows(0).Item(CtlName)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    Function FnClearDataset()
        Dim mdRow As DataRow
        Dim ctlRow As DataRow
        Dim cntrowDEF As DataRow
        Dim krow As DataRow
        Try
            'Procedure for Clearing the values in Ds

            If dsFlds.Tables("DEP_tDupCertDetl").Rows.Count <= 0 Then
                mdRow = dsFlds.Tables("DEP_tDupCertDetl").NewRow
                dsFlds.Tables("DEP_tDupCertDetl").Rows.Add(mdRow)
            End If
            With dsFlds.Tables("DEP_tDupCertDetl").Rows(0)
                ' Every field is set to an empty string rather than DBNull, so later code that
                ' reads these columns as strings gets "" for a cleared value.
                .Item("DBrID") = ""
                .Item("BrID") = ""
                .Item("DPrdID") = ""
                .Item("PrdID") = ""
                .Item("DAcctID") = ""
                .Item("AcctID") = ""
                .Item("CertType") = ""
                .Item("SubmissionDate") = ""
                .Item("EndDate") = ""
                .Item("ReceiptNo") = ""
                .Item("SLAB1AMTFRM") = ""
                .Item("SLAB1AMTTO") = ""
                .Item("SLAB2AMTFRM") = ""
                .Item("SLAB2AMTTO") = ""
                .Item("SLAB1PERCENT") = ""
                .Item("SLAB2PERCENT") = ""
                .Item("CBOCertType") = ""
                .Item("CBOTaxReason") = ""
                .Item("CBOAutoMaturity") = ""
                .Item("Autoreneval") = ""
                .Item("Renevaltype") = ""
                .Item("leanmarking") = ""
                .Item("leanmarktype") = ""
                .Item("TXTPAYTO") = ""
                .Item("TXTCertType") = ""
                .Item("TXTOLD_IFICCODE") = ""
                .Item("TXTOLD_BANKNAME") = ""
                .Item("TXTOLD_BRNAME") = ""
                .Item("TXTOLD_IFSCACCTID") = ""
                .Item("TXTIFSC") = ""
                .Item("TXTBankName") = ""
                .Item("TXTBrName") = ""
                .Item("TXTIFSCAcctID") = ""
                .Item("ReceiptNo") = ""
                .Item("ReceiptNo") = ""
                .Item("ReceiptNo") = ""
                .Item("ReceiptNo") = ""


            End With

            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                ctlRow = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(ctlRow)
            End If

            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("NewReceiptNo") = ""
                .Item("OprBrID") = ""
            End With

            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                cntrowDEF = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(cntrowDEF)
            End If

            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = ""
                .Item("URL") = ""
                .Item("DynTlBrChange") = ""
                .Item("DisableAll") = ""
            End With

            ' Only a blank row is added to TBLOMTASK here. Clearing its values is left to
            ' ProcClearOMTaskDS, which receives the whole dataset.
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                krow = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(krow)
            End If
            ProcClearOMTaskDS(dsFlds) ''Procedure for clearing OMTask values in Enterable columns

        Catch ex As Exception
            Throw
        End Try

    End Function

    Public Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True)
        Try
            ' On a child page every parent-form control group is disabled, whatever the argument
            ' is. Otherwise the parent follows the same split as this page: the non-key groups get
            ' ShwNonKeyflds and the key groups get its opposite.
            If IsChildPage = True Then
                Call FnEnableParentFrmCtls(False)
                Call FnEnableParentFrmSubCtls(False)
                Call FnEnableParentFrmKeyCtls(False)
                Call FnEnableParentFrmSubKeyCtls(False)
                ''''For Parentage Disabling
            Else
                Call FnEnableParentFrmCtls(ShwNonKeyflds)
                Call FnEnableParentFrmSubCtls(ShwNonKeyflds)
                Call FnEnableParentFrmKeyCtls(Not ShwNonKeyflds)
                Call FnEnableParentFrmSubKeyCtls(Not ShwNonKeyflds)
            End If
            ' Key and non-key groups are always set to opposite states. For example, True enables
            ' the detail fields, locks the branch, product and account keys, and moves focus to
            ' the first detail control.
            Call FnEnableCtls(ShwNonKeyflds)
            Call FnEnableSubCtls(ShwNonKeyflds)
            Call FnEnableKeyCtls(Not ShwNonKeyflds)
            Call FnEnableSubKeyCtls(Not ShwNonKeyflds)
            ' Passing IsSetFocus as False changes control states without moving the cursor.
            If IsSetFocus Then
                If ShwNonKeyflds Then
                    Call FnFocusToFirstCtl()
                Else
                    Call FnFocusToFirstKCtl()
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function FnFocusToFirstKCtl()
        Try

            If IsChildPage = True Then
                ' Focus goes to TXTBrID only while it is enabled, on child and standalone pages
                ' alike.
                If TXTBrID.Enabled = True Then SetFocus("TXTBrID")
            Else
                If TXTBrID.Enabled = True Then SetFocus("TXTBrID")
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function


    Public Function FnExecuteValues()
        'Procedure for saving values to Database into 4 tables
        Try
            ' The page's control values are copied into dsFlds first, so the XML sent to the
            ' server reflects what the user entered.
            FnAssignToDataset()

            ''Begin TTErrorHandleCode
            ''Set All "Arg" object and "Enum Module_Type"  to correct values While Copyng template 

            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)

            Dim result() As String

            ' The reply array must have at least two elements. Element 0 becomes the return value,
            ' and element 1 goes back to FuncGetXMLString together with dsFlds.
            result = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(result(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            ''End TTerrorhandleCode
            FnExecuteValues = result(0)
            ' Runs only after the reply has been handed back with dsFlds, so the task name it
            ' reads comes after the round-trip.
            Call FnExecuteTask()
        Catch ex As Exception
            Throw

        End Try
    End Function

    Public Function FnPrintValues()
        'Procedure for saving values to Database into 4 tables
        Try
            ' Follows the same steps as FnExecuteValues, including the FnSetToDB call and the task
            ' run afterwards.
            FnAssignToDataset()

            ''Begin TTErrorHandleCode
            ''Set All "Arg" object and "Enum Module_Type"  to correct values While Copyng template 

            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)

            Dim result() As String

            result = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(result(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            ''End TTerrorhandleCode
            FnPrintValues = result(0)
            Call FnExecuteTask()
        Catch ex As Exception
            Throw

        End Try
    End Function

    Public Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        Try
            FnAssignToDataset()

            ''Begin TTErrorHandleCode
            ''Set All "Arg" object and "Enum Module_Type"  to correct values While Copyng template 

            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)

            Dim result() As String

            ' Same round-trip as the save path, but it goes through FnCallFrmUIEvent. That call
            ' also receives the name of the control and the event that triggered it.
            result = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName, blnAllowOverride)
            objXmlMsg.FuncGetXMLString(result(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            ''End TTerrorhandleCode
            FnUIEventRtnFuncs = result(0)
            Call FnExecuteTask()
        Catch ex As Exception
            Throw

        End Try
    End Function

    Public Function FnPageInitFuncs() As String
        Try

            ''Begin TTErrorHandleCode
            ''Set All "Arg" object and "Enum Module_Type"  to correct values While Copyng template 

            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)

            Dim result() As String

            result = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(result(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            ''End TTerrorhandleCode
            FnPageInitFuncs = result(0)
            Call FnExecuteTask()
        Catch ex As Exception
            Throw

        End Try
    End Function

    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        Dim retstrValue As String
        Try
            Dim arySplitTask() As String
            Dim intaryLength As Integer
            Dim intLoopAry As Integer
            ' Value is a "|"-separated list of task names. For "A|B" with FnName "FnExecuteTasks",
            ' the result is "FnExecuteTasks('A');FnExecuteTasks('B');".
            arySplitTask = Split(Value, "|")
            intaryLength = arySplitTask.Length - 1
            For intLoopAry = 0 To intaryLength
                ' With an empty FnName, each name is passed to FnExeCuteServerTasks instead of
                ' being added to the string, so nothing is built and retstrValue is returned
                ' unassigned.
                If Not FnName = "" Then
                    retstrValue = retstrValue & FnName & "('" & arySplitTask(intLoopAry) & "');"
                Else
                    Call FnExeCuteServerTasks(arySplitTask(intLoopAry))
                End If
            Next
            Return retstrValue
        Catch ex As Exception
            Throw
        End Try
    End Function
    Public Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Try
            'Observe The ViewState this is important when CB from Server Return BackTo the present Page 
            ViewState("ScrTaskName") = FnRtnColValue("evTaskName")
            ' A missing ViewState entry compares equal to "" in Visual Basic, so in that case no
            ' script is registered and no server tasks run.
            If ViewState("ScrTaskName") <> "" Then
                Dim scrText As String = "<SCRIPT language='javascript'>" & FnSplitTaskGrp(ViewState("ScrTaskName"), "FnExecuteTasks") & "</SCRIPT>"
                ' The two keys let a postback-driven run and a normal run each register their own
                ' startup script. ASP.NET ignores a second registration under the same key within
                ' one response.
                If IsFromPB = False Then
                    RegisterStartupScript("ExecuteTask", scrText)
                Else
                    RegisterStartupScript("DefaultExecuteTask", scrText)
                End If
                ' The same list is split again with an empty function name, which sends each task
                ' to the server-side handler. This happens after the client script has been
                ' registered.
                FnSplitTaskGrp(ViewState("ScrTaskName"), "")
                ''Assigning Col Enterable values in Dataset to Storage
                AsgnEntColintoStorage()
            End If

        Catch ex As Exception
            Throw
        End Try


    End Function

    Public Function FnXMLforCaption() As String
        Try
            ' Fixed XML that pairs each page control name with its display caption. Most captions
            ' repeat the control name; PGCaption gives the page title and ReceiptNo is shown as
            ' "Old ReceiptNo".
            Return "<DETAIL>  <Table>    <PageCtlName>AcctID</PageCtlName>    <PageCtlCaption>AcctID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>BrID</PageCtlName>    <PageCtlCaption>BrID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>CertIssDt</PageCtlName>    <PageCtlCaption>CertIssDt</PageCtlCaption>  </Table>  <Table>    <PageCtlName>CertType</PageCtlName>    <PageCtlCaption>CertType</PageCtlCaption>  </Table>  <Table>    <PageCtlName>NewReceiptNo</PageCtlName>    <PageCtlCaption>NewReceiptNo</PageCtlCaption>  </Table>  <Table>    <PageCtlName>OprBrID</PageCtlName>    <PageCtlCaption>OprBrID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>PGCaption</PageCtlName>    <PageCtlCaption>Receipt No Modification</PageCtlCaption>  </Table>  <Table>    <PageCtlName>PrdID</PageCtlName>    <PageCtlCaption>PrdID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>ReceiptNo</PageCtlName>    <PageCtlCaption>Old ReceiptNo</PageCtlCaption>  </Table></DETAIL>"

        Catch ex As Exception
            Throw
        End Try
    End Function
    Private Function FnExeCuteServerTasks(ByVal TaskName As String)
        'This will Contain list of Functions which has to be executed Before Submission of page
    End Function

End Class
End Namespace
