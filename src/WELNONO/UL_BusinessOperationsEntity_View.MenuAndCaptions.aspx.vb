' Builds this page's child menu, opens reports in a popup window and fills the page's labels with
' captions. ProcChildMenu fetches menu tables for the current user, page and job role. It chains
' the tables with nested relations so that GetXml yields a hierarchy, renames the numbered level
' elements to a common "items" tag, and binds the result to Xml2. ProcGenerateRpt emits a startup
' script that opens a report path. ProcAsgnValToCaptn passes each label's English default, key and
' resource lookup to FnAsgnCaptn.
Imports TTDLL
Namespace WELNONO
Partial Public Class UL_BusinessOperationsEntity_View
    Inherits System.Web.UI.Page

    Private Sub ProcChildMenu(ByVal StrToolTxt As String)
        Try
            Dim dsMnu As New DataSet
            Dim mRowsCount As Integer
            Dim mCtr As Integer
            Dim mPgId As String
            Dim strom As String
            Dim xmlDoc As New System.Xml.XmlDocument
            ' In VB a Nothing string compares equal to "", so a missing MID falls back to the
            ' first value of the hidden field, just as an empty one does.
            If Request.QueryString("MID") <> "" Then
                mPgId = Request.QueryString("MID")
            Else
                mPgId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            End If
            ' The first argument joins the user id, the hidden field's second value, today's
            ' formatted date, two spaces and the time of day.
            dsMnu = ObjOmMgr.FnGetChildMnuDetl(CStr(Session("evUsrId") + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Format(Now().Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString()), StrToolTxt, CStr(Session("evUsrId")), mPgId, CStr(Session("evJobRole")))
            ' DataSetName becomes the root element of GetXml, and the table names become the row
            ' element names.
            dsMnu.DataSetName = "menubars"
            If dsMnu.Tables.Count > 0 Then
                dsMnu.Tables(0).TableName = "menus"
                ' A first table whose first column is named "Exit" hides the menu and ends the
                ' method.
                If dsMnu.Tables(0).Columns(0).ColumnName = "Exit" Then
                    Xml2.Visible = False
                    Exit Sub
                End If
            End If
            If dsMnu.Tables.Count > 1 Then
                ' A second table with no rows also hides the menu and leaves it unbound.
                If dsMnu.Tables(1).Rows.Count = 0 Then
                    Xml2.Visible = False
                    Exit Sub
                Else
                    dsMnu.Tables(1).TableName = "items"
                    ' The relation is created with constraints, so duplicate values in the first
                    ' table's first column make Add throw. Nesting writes each item inside its
                    ' matching menu row.
                    Dim drr As New DataRelation("items", dsMnu.Tables(0).Columns(0), dsMnu.Tables(1).Columns(0), True)
                    dsMnu.Relations.Add(drr)
                    drr.Nested = True
                End If
            End If
            ' This loop renames table 1 from "items" to "items1". It links each table's second
            ' column to the next table's first column, so three tables nest as menus > items1 >
            ' items2.
            mRowsCount = dsMnu.Tables.Count - 1
            For mCtr = 1 To mRowsCount
                dsMnu.Tables(mCtr).TableName = "items" & mCtr
                ' The last table has no next table, so the loop creates no relation for it.
                If mCtr + 1 <= dsMnu.Tables.Count - 1 Then
                    Dim drr As New DataRelation("items" & mCtr, dsMnu.Tables(mCtr).Columns(1), dsMnu.Tables(mCtr + 1).Columns(0), True)
                    dsMnu.Relations.Add(drr)
                    drr.Nested = True
                End If
            Next
            ' The numbered names keep the tables and relations distinct. The XML text is then
            ' rewritten so that every level uses the same <items> tag.
            strom = dsMnu.GetXml()
            If dsMnu.Tables.Count > 1 Then
                mRowsCount = dsMnu.Tables.Count - 1
                For mCtr = 1 To mRowsCount
                    ' The closing ">" is part of the match, so "<items1>" does not also rewrite
                    ' "<items10>".
                    strom = Replace(strom, "<items" & mCtr & ">", "<items>")
                    strom = Replace(strom, "</items" & mCtr & ">", "</items>")
                Next
            End If
            ' With no tables, Xml2 keeps whatever document and visibility it had before.
            If dsMnu.Tables.Count > 0 Then
                xmlDoc.LoadXml(strom)
                Xml2.Document = xmlDoc
                Xml2.Visible = True
            End If
        Catch
            Throw
        End Try
    End Sub
    Private Sub ProcGenerateRpt(ByVal StrReportPath As String)
        Try
            ' Backslashes are doubled so the path survives inside the single-quoted JavaScript
            ' string. "Rpt\Q1" becomes "Rpt\\Q1", which the browser reads back as Rpt\Q1.
            StrReportPath = StrReportPath.Replace("\", "\\")
            Dim FileOpenScriptStmt As String = "<script language='javascript'>window.open('" + StrReportPath + "','OpenReport','width=450,height=400,menubar=yes,resizable=yes,status=no,location=no,titlebar=no,scrollbars=yes,modal=yes')</script>"
            ' A second registration under the key "OpenReport" in the same request is ignored, so
            ' only the first report opens.
            RegisterStartupScript("OpenReport", FileOpenScriptStmt)
        Catch ex As Exception
            Throw
        End Try
    End Sub
    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As System.Xml.XmlDocument)
        Try
            Dim strPgId As String
            ' The page id prefixes every resource key. Page id P1 and field OprtnId give the key
            ' "P1_OprtnId", looked up in the CAPTION section for strlang.
            strPgId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            LTXTPGCaption.Text = FnAsgnCaptn(xmlDoc, "Business Operations Entity", "PGCaption", objTdll.FNReadResource(strPgId & "_PGCaption", strlang, "CAPTION"))
            LTXTOprtnId.Text = FnAsgnCaptn(xmlDoc, "Operation ID", "OprtnId", objTdll.FNReadResource(strPgId & "_OprtnId", strlang, "CAPTION"))
            LVLBOprtnName.Text = FnAsgnCaptn(xmlDoc, "Operation Name", "OprtnName", objTdll.FNReadResource(strPgId & "_OprtnName", strlang, "CAPTION"))
            LVLBOprtnTypeID.Text = FnAsgnCaptn(xmlDoc, "Operation Type ID", "OprtnTypeID", objTdll.FNReadResource(strPgId & "_OprtnTypeID", strlang, "CAPTION"))
            LCHKOprtnType.Text = FnAsgnCaptn(xmlDoc, "Operation Type Name", "OprtnType", objTdll.FNReadResource(strPgId & "_OprtnType", strlang, "CAPTION"))
            LVLBOptnID.Text = FnAsgnCaptn(xmlDoc, "Option ID", "OptnID", objTdll.FNReadResource(strPgId & "_OptnID", strlang, "CAPTION"))
            LVLBGLHeadId.Text = FnAsgnCaptn(xmlDoc, "GL Head Id", "GLHeadId", objTdll.FNReadResource(strPgId & "_GLHeadId", strlang, "CAPTION"))
            LVLBGLHeadName.Text = FnAsgnCaptn(xmlDoc, "GL Head Name", "GLHeadName", objTdll.FNReadResource(strPgId & "_GLHeadName", strlang, "CAPTION"))
            LCBOGLHeadIdCD.Text = FnAsgnCaptn(xmlDoc, "GL Head Id C/D", "GLHeadIdCD", objTdll.FNReadResource(strPgId & "_GLHeadIdCD", strlang, "CAPTION"))
            LVLBSeqNo.Text = FnAsgnCaptn(xmlDoc, "Sequence No.", "SeqNo", objTdll.FNReadResource(strPgId & "_SeqNo", strlang, "CAPTION"))
            LVLBOptnTypeId.Text = FnAsgnCaptn(xmlDoc, "Option Type Id", "OptnTypeId", objTdll.FNReadResource(strPgId & "_OptnTypeId", strlang, "CAPTION"))
            LVLBOptnType.Text = FnAsgnCaptn(xmlDoc, "Option Type Name", "OptnType", objTdll.FNReadResource(strPgId & "_OptnType", strlang, "CAPTION"))
            LCHKWaiveAllowed.Text = FnAsgnCaptn(xmlDoc, "Waive Allowed", "WaiveAllowed", objTdll.FNReadResource(strPgId & "_WaiveAllowed", strlang, "CAPTION"))
            LCHKDefault.Text = FnAsgnCaptn(xmlDoc, "Default", "Default", objTdll.FNReadResource(strPgId & "_Default", strlang, "CAPTION"))
            ' For several fields, such as SetlmntId, SNo and VchType, the English default is the
            ' raw key itself.
            LVLBSetlmntId.Text = FnAsgnCaptn(xmlDoc, "SetlmntId", "SetlmntId", objTdll.FNReadResource(strPgId & "_SetlmntId", strlang, "CAPTION"))
            LVLBSetlmntName.Text = FnAsgnCaptn(xmlDoc, "SetlmntName", "SetlmntName", objTdll.FNReadResource(strPgId & "_SetlmntName", strlang, "CAPTION"))
            LVLBSNo.Text = FnAsgnCaptn(xmlDoc, "SNo", "SNo", objTdll.FNReadResource(strPgId & "_SNo", strlang, "CAPTION"))
            ' The _SAM_tBusnsSetlmntOptns suffix keeps the keys and resource names apart for
            ' fields that share a base name with earlier ones, such as GLHeadId, GLHeadIdCD,
            ' WaiveAllowed and Default.
            LVLBGLHeadId_SAM_tBusnsSetlmntOptns.Text = FnAsgnCaptn(xmlDoc, "GLHeadId", "GLHeadId_SAM_tBusnsSetlmntOptns", objTdll.FNReadResource(strPgId & "_GLHeadId_SAM_tBusnsSetlmntOptns", strlang, "CAPTION"))
            LVLBGLHeadIdCD_SAM_tBusnsSetlmntOptns.Text = FnAsgnCaptn(xmlDoc, "GLHeadIdCD", "GLHeadIdCD_SAM_tBusnsSetlmntOptns", objTdll.FNReadResource(strPgId & "_GLHeadIdCD_SAM_tBusnsSetlmntOptns", strlang, "CAPTION"))
            LVLBGLHeadGrp.Text = FnAsgnCaptn(xmlDoc, "GLHeadGrp", "GLHeadGrp", objTdll.FNReadResource(strPgId & "_GLHeadGrp", strlang, "CAPTION"))
            LVLBIDHId.Text = FnAsgnCaptn(xmlDoc, "IDHId", "IDHId", objTdll.FNReadResource(strPgId & "_IDHId", strlang, "CAPTION"))
            LVLBVchType.Text = FnAsgnCaptn(xmlDoc, "VchType", "VchType", objTdll.FNReadResource(strPgId & "_VchType", strlang, "CAPTION"))
            LCHKWaiveAllowed_SAM_tBusnsSetlmntOptns.Text = FnAsgnCaptn(xmlDoc, "Waive Allowed", "WaiveAllowed_SAM_tBusnsSetlmntOptns", objTdll.FNReadResource(strPgId & "_WaiveAllowed_SAM_tBusnsSetlmntOptns", strlang, "CAPTION"))
            LCHKDefault_SAM_tBusnsSetlmntOptns.Text = FnAsgnCaptn(xmlDoc, "Default", "Default_SAM_tBusnsSetlmntOptns", objTdll.FNReadResource(strPgId & "_Default_SAM_tBusnsSetlmntOptns", strlang, "CAPTION"))
            LCHKHOApprvYN.Text = FnAsgnCaptn(xmlDoc, "HO Apprv Y/N", "HOApprvYN", objTdll.FNReadResource(strPgId & "_HOApprvYN", strlang, "CAPTION"))
            LCHKMainHead.Text = FnAsgnCaptn(xmlDoc, "Main Head", "MainHead", objTdll.FNReadResource(strPgId & "_MainHead", strlang, "CAPTION"))
            LVLBPrdID.Text = FnAsgnCaptn(xmlDoc, "Product Id", "PrdID", objTdll.FNReadResource(strPgId & "_PrdID", strlang, "CAPTION"))
        Catch
            Throw
        End Try
    End Sub
End Class
End Namespace
