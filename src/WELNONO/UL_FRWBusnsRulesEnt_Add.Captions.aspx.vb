' Sets the caption text of every label on the business-rules entity add page. ProcAsgnValToCaptn
' first derives a caption prefix from the hidden query-string field. It then builds one resource
' key per label from that prefix, reads the key for the current language through objTdll, and
' passes it with the caption XML document and a literal caption to FnAsgnCaptn. FnAsgnCaptn's
' result becomes the label's Text. The labels do not depend on each other, but they are filled
' strictly in source order.
#Region "Directives"
Imports System
Imports System.Data
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl
Imports System.Web.UI.HtmlControls
#End Region

Namespace WELNONO
Partial Public Class UL_FRWBusnsRulesEnt_Add
    Inherits System.Web.UI.Page

    '-------------------------------------------------------------------------------------------------------------------------
    'Procedure Name      : ProcAsgnValToCaptn
    'Purpose             : Procedure to assign the value Captions & Image Info to Label controls(DataTable - ValList)
    'Arguments           : xmlDoc
    'Return Values       : N/A
    '-------------------------------------------------------------------------------------------------------------------------
    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As System.Xml.XmlDocument)
        ' The Try exists only to rethrow. If any lookup throws, the labels above it keep their new
        ' captions and the labels below it keep their previous text.
        Try
            Dim strCaptns As String
            ' The second argument selects which part of the hidden value to return. The result is
            ' the prefix shared by every resource key below, so a wrong or empty prefix makes all
            ' lookups use keys starting with "_".
            strCaptns = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)

            ' Each call takes the same shape: a literal caption, then a field key, then the
            ' resource read for prefix & "_" & key in strlang under "CAPTION". For example, with
            ' prefix "P" this line reads "P_PGCaption".
            LTXTPGCaption.Text = FnAsgnCaptn(xmlDoc, "Business Rules Entity", "PGCaption", objTdll.FNReadResource(strCaptns & "_PGCaption", strlang, "CAPTION"))
            LTXTBRuleId.Text = FnAsgnCaptn(xmlDoc, "BusinessRule ID", "BRuleId", objTdll.FNReadResource(strCaptns & "_BRuleId", strlang, "CAPTION"))
            LTXTDescription.Text = FnAsgnCaptn(xmlDoc, "Description", "Description", objTdll.FNReadResource(strCaptns & "_Description", strlang, "CAPTION"))
            LTXTSuccessMsgId.Text = FnAsgnCaptn(xmlDoc, "SuccessMsgId", "SuccessMsgId", objTdll.FNReadResource(strCaptns & "_SuccessMsgId", strlang, "CAPTION"))
            LTXTSuccessMsgFlds.Text = FnAsgnCaptn(xmlDoc, "SuccessMsgFlds", "SuccessMsgFlds", objTdll.FNReadResource(strCaptns & "_SuccessMsgFlds", strlang, "CAPTION"))
            LTXTFailureMsgId.Text = FnAsgnCaptn(xmlDoc, "FailureMsgId", "FailureMsgId", objTdll.FNReadResource(strCaptns & "_FailureMsgId", strlang, "CAPTION"))
            LTXTFailureMsgFlds.Text = FnAsgnCaptn(xmlDoc, "FailureMsgFlds", "FailureMsgFlds", objTdll.FNReadResource(strCaptns & "_FailureMsgFlds", strlang, "CAPTION"))
            LTXTSubRuleId.Text = FnAsgnCaptn(xmlDoc, "SubRuleId", "SubRuleId", objTdll.FNReadResource(strCaptns & "_SubRuleId", strlang, "CAPTION"))
            LTXTSPName.Text = FnAsgnCaptn(xmlDoc, "SPName", "SPName", objTdll.FNReadResource(strCaptns & "_SPName", strlang, "CAPTION"))

            ' For several labels the literal caption differs from the key, as "Operations" does
            ' for oprtr. A key that is renamed must change in both the key argument and the
            ' resource suffix, which match on every line here.
            LCBOoprtr.Text = FnAsgnCaptn(xmlDoc, "Operations", "oprtr", objTdll.FNReadResource(strCaptns & "_oprtr", strlang, "CAPTION"))
            LCBOLoprtndType.Text = FnAsgnCaptn(xmlDoc, "LeftoprndType", "LoprtndType", objTdll.FNReadResource(strCaptns & "_LoprtndType", strlang, "CAPTION"))
            LTXTLoprtndFldName.Text = FnAsgnCaptn(xmlDoc, "LeftoprndFldName", "LoprtndFldName", objTdll.FNReadResource(strCaptns & "_LoprtndFldName", strlang, "CAPTION"))
            LTXTLoprtndPath.Text = FnAsgnCaptn(xmlDoc, "LeftoprndPath", "LoprtndPath", objTdll.FNReadResource(strCaptns & "_LoprtndPath", strlang, "CAPTION"))
            LCBORoprtndType.Text = FnAsgnCaptn(xmlDoc, "RightoprndType", "RoprtndType", objTdll.FNReadResource(strCaptns & "_RoprtndType", strlang, "CAPTION"))
            LTXTRoprtndFldName.Text = FnAsgnCaptn(xmlDoc, "RightoprndFldName", "RoprtndFldName", objTdll.FNReadResource(strCaptns & "_RoprtndFldName", strlang, "CAPTION"))
            LTXTRoprtndPath.Text = FnAsgnCaptn(xmlDoc, "RightoprndPath", "RoprtndPath", objTdll.FNReadResource(strCaptns & "_RoprtndPath", strlang, "CAPTION"))
            ' This is the only label with the LTTN prefix. Its key is SeqOrder, while its literal
            ' caption is "SequenceOrder".
            LTTNSeqOrder.Text = FnAsgnCaptn(xmlDoc, "SequenceOrder", "SeqOrder", objTdll.FNReadResource(strCaptns & "_SeqOrder", strlang, "CAPTION"))
            LTXTDataType.Text = FnAsgnCaptn(xmlDoc, "DataType", "DataType", objTdll.FNReadResource(strCaptns & "_DataType", strlang, "CAPTION"))
            LTXTLKeyField.Text = FnAsgnCaptn(xmlDoc, "LeftKeyField", "LKeyField", objTdll.FNReadResource(strCaptns & "_LKeyField", strlang, "CAPTION"))
            LTXTLKeyFieldSchema.Text = FnAsgnCaptn(xmlDoc, "LeftKeyFieldSchema", "LKeyFieldSchema", objTdll.FNReadResource(strCaptns & "_LKeyFieldSchema", strlang, "CAPTION"))
            LTXTRKeyField.Text = FnAsgnCaptn(xmlDoc, "RightKeyField", "RKeyField", objTdll.FNReadResource(strCaptns & "_RKeyField", strlang, "CAPTION"))
            LTXTRKeyFieldSchema.Text = FnAsgnCaptn(xmlDoc, "RightKeyFieldSchema", "RKeyFieldSchema", objTdll.FNReadResource(strCaptns & "_RKeyFieldSchema", strlang, "CAPTION"))
            LTXTSuccessKeyField.Text = FnAsgnCaptn(xmlDoc, "SuccessKeyField", "SuccessKeyField", objTdll.FNReadResource(strCaptns & "_SuccessKeyField", strlang, "CAPTION"))
            LTXTNotOperator.Text = FnAsgnCaptn(xmlDoc, "NotOperator", "NotOperator", objTdll.FNReadResource(strCaptns & "_NotOperator", strlang, "CAPTION"))
            LTXTIsPrevWhere.Text = FnAsgnCaptn(xmlDoc, "IsPreviewWhere", "IsPrevWhere", objTdll.FNReadResource(strCaptns & "_IsPrevWhere", strlang, "CAPTION"))
            ' This is the last assignment, so an error in any earlier lookup leaves this label
            ' uncaptioned.
            LTXTGN_SubRuleDetails.Text = FnAsgnCaptn(xmlDoc, "SubRuleDetails", "SubRuleDetails", objTdll.FNReadResource(strCaptns & "_SubRuleDetails", strlang, "CAPTION"))

        Catch
            ' A bare Throw rethrows the original exception with its stack trace unchanged, leaving
            ' handling to the caller.
            Throw
        End Try
    End Sub 'ProcAsgnValToCaptn
End Class 'UL_FRWBusnsRulesEnt_Add 
End Namespace
