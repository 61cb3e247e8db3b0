' Fills the page's caption and label controls with display text, one control per statement. The
' text for each control comes from FnAsgnCaptn, which receives the XML document passed in, two
' keys and the string that objTdll.FNReadResource returns for a resource key, the language in
' strlang and the category "CAPTION". Every resource key shares one prefix, which is read once
' from the page's hidden query-string field before any control is set. Any exception is passed on
' to the caller.
Imports System.Xml


Namespace WELNONO
Partial Class UL_FRWBusnsRulesEnt_View
	Inherits System.Web.UI.Page

#Region "Page Asign Values"

	''' <summary>
	''' This procedure assigns text values to captions and labels through the Resource File.
	''' </summary>

	Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As XmlDocument)

		' The assignments run in order, so if a lookup throws, the controls before it keep their
		' new text and the ones after it keep whatever text they had.
		Try
			Dim strPrefix As String
			' The prefix is taken from the hidden field's value with index 1, and each resource
			' key is this prefix, an underscore and a suffix. For a prefix P, the first key below
			' is P_PGCaption.
			strPrefix = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
			' The page caption is the only call whose first two keys differ; every other call
			' passes its suffix as both keys.
			LTXTPGCaption.Text = FnAsgnCaptn(xmlDoc, "Business Rules Entity", "PGCaption", objTdll.FNReadResource(strPrefix & "_PGCaption", strlang, "CAPTION"))
			LVLBNotOperator.Text = FnAsgnCaptn(xmlDoc, "NotOperator", "NotOperator", objTdll.FNReadResource(strPrefix & "_NotOperator", strlang, "CAPTION"))
			LVLBIsPrevWhere.Text = FnAsgnCaptn(xmlDoc, "IsPrevWhere", "IsPrevWhere", objTdll.FNReadResource(strPrefix & "_IsPrevWhere", strlang, "CAPTION"))
			LVLBRKeyField.Text = FnAsgnCaptn(xmlDoc, "RKeyField", "RKeyField", objTdll.FNReadResource(strPrefix & "_RKeyField", strlang, "CAPTION"))
			LVLBRKeyFieldSchema.Text = FnAsgnCaptn(xmlDoc, "RKeyFieldSchema", "RKeyFieldSchema", objTdll.FNReadResource(strPrefix & "_RKeyFieldSchema", strlang, "CAPTION"))
			LVLBSuccessKeyField.Text = FnAsgnCaptn(xmlDoc, "SuccessKeyField", "SuccessKeyField", objTdll.FNReadResource(strPrefix & "_SuccessKeyField", strlang, "CAPTION"))
			LVLBRoprtndPath.Text = FnAsgnCaptn(xmlDoc, "RoprtndPath", "RoprtndPath", objTdll.FNReadResource(strPrefix & "_RoprtndPath", strlang, "CAPTION"))
			LVLBLKeyField.Text = FnAsgnCaptn(xmlDoc, "LKeyField", "LKeyField", objTdll.FNReadResource(strPrefix & "_LKeyField", strlang, "CAPTION"))
			LVLBLKeyFieldSchema.Text = FnAsgnCaptn(xmlDoc, "LKeyFieldSchema", "LKeyFieldSchema", objTdll.FNReadResource(strPrefix & "_LKeyFieldSchema", strlang, "CAPTION"))
			LVLBSuccessMsgFlds.Text = FnAsgnCaptn(xmlDoc, "SuccessMsgFlds", "SuccessMsgFlds", objTdll.FNReadResource(strPrefix & "_SuccessMsgFlds", strlang, "CAPTION"))
			LVLBFailureMsgFlds.Text = FnAsgnCaptn(xmlDoc, "FailureMsgFlds", "FailureMsgFlds", objTdll.FNReadResource(strPrefix & "_FailureMsgFlds", strlang, "CAPTION"))
			LVLBLoprtndPath.Text = FnAsgnCaptn(xmlDoc, "LoprtndPath", "LoprtndPath", objTdll.FNReadResource(strPrefix & "_LoprtndPath", strlang, "CAPTION"))
			LVLBDataType.Text = FnAsgnCaptn(xmlDoc, "DataType", "DataType", objTdll.FNReadResource(strPrefix & "_DataType", strlang, "CAPTION"))
			LVLBRoprtndType.Text = FnAsgnCaptn(xmlDoc, "RoprtndType", "RoprtndType", objTdll.FNReadResource(strPrefix & "_RoprtndType", strlang, "CAPTION"))
			LVLBRoprtndFldName.Text = FnAsgnCaptn(xmlDoc, "RoprtndFldName", "RoprtndFldName", objTdll.FNReadResource(strPrefix & "_RoprtndFldName", strlang, "CAPTION"))
			LVLBSeqOrder.Text = FnAsgnCaptn(xmlDoc, "SeqOrder", "SeqOrder", objTdll.FNReadResource(strPrefix & "_SeqOrder", strlang, "CAPTION"))
			LVLBoprtr.Text = FnAsgnCaptn(xmlDoc, "oprtr", "oprtr", objTdll.FNReadResource(strPrefix & "_oprtr", strlang, "CAPTION"))
			LVLBLoprtndType.Text = FnAsgnCaptn(xmlDoc, "LoprtndType", "LoprtndType", objTdll.FNReadResource(strPrefix & "_LoprtndType", strlang, "CAPTION"))
			LVLBLoprtndFldName.Text = FnAsgnCaptn(xmlDoc, "LoprtndFldName", "LoprtndFldName", objTdll.FNReadResource(strPrefix & "_LoprtndFldName", strlang, "CAPTION"))
			LVLBFailureMsgId.Text = FnAsgnCaptn(xmlDoc, "FailureMsgId", "FailureMsgId", objTdll.FNReadResource(strPrefix & "_FailureMsgId", strlang, "CAPTION"))
			LVLBSubRuleId.Text = FnAsgnCaptn(xmlDoc, "SubRuleId", "SubRuleId", objTdll.FNReadResource(strPrefix & "_SubRuleId", strlang, "CAPTION"))
			LVLBSPName.Text = FnAsgnCaptn(xmlDoc, "SPName", "SPName", objTdll.FNReadResource(strPrefix & "_SPName", strlang, "CAPTION"))
			LTXTBRuleId.Text = FnAsgnCaptn(xmlDoc, "BRuleId", "BRuleId", objTdll.FNReadResource(strPrefix & "_BRuleId", strlang, "CAPTION"))
			LVLBDescription.Text = FnAsgnCaptn(xmlDoc, "Description", "Description", objTdll.FNReadResource(strPrefix & "_Description", strlang, "CAPTION"))
			LVLBSuccessMsgId.Text = FnAsgnCaptn(xmlDoc, "SuccessMsgId", "SuccessMsgId", objTdll.FNReadResource(strPrefix & "_SuccessMsgId", strlang, "CAPTION"))
			' To add a caption, add a line in the same pattern, using one suffix for both keys and
			' the resource key.
			LTXTGN_SubRuleDetails.Text = FnAsgnCaptn(xmlDoc, "SubRuleDetails", "SubRuleDetails", objTdll.FNReadResource(strPrefix & "_SubRuleDetails", strlang, "CAPTION"))
		Catch
			' A bare Throw re-raises the original exception with its stack trace intact, so the
			' caller sees the failing lookup rather than this method.
			Throw
		End Try
	End Sub
#End Region

End Class
End Namespace
