<%@ Page Inherits="WELNONO.UL_FRWBusnsRulesEnt_Add" %>
<%@ Register TagPrefix="TT" Namespace="TTtext.FRW" Assembly="App" %>
<%@ Register TagPrefix="GR" Namespace="WELNONO" Assembly="App" %>
<!DOCTYPE html>
<html>
<head>
    <title>Business Rules Entity</title>
    <script type="text/javascript" src="/Includes/TTScript.js"></script>
</head>
<body>
<form id="frmFRWBusnsRulesEnt" runat="server">
    <table width="100%" border="0" cellspacing="0" style="background:#dde">
        <tr>
            <td><b><asp:Label id="LBLCmpName" runat="server" /></b></td>
            <td id="tdBankName" runat="server"></td>
            <td id="tdPrdDesc" runat="server"></td>
            <td align="right">Business date:</td>
            <td id="tdBusDt" runat="server"></td>
            <td align="right">
                <input type="button" id="btnChildMnu" value="Menu" onclick="var d=document.getElementById('divChildMnu');d.style.display=d.style.display=='none'?'':'none';" runat="server" />
                <input type="button" id="BtnHome" value="Home" onclick="FnLinkUp('/UI_login.aspx')" runat="server" />
                <input type="button" id="BtnLogout" value="Log out" onclick="FnLinkUp('/UI_login.aspx?LOGOUT=Y')" runat="server" />
                <input type="button" id="BtnExit" value="Exit" onclick="FnLinkUp('/UI_login.aspx')" runat="server" />
                <input type="button" id="BtnHelp" value="Help" style="display:none" runat="server" />
            </td>
        </tr>
        <tr><td id="tdMenuPath" colspan="6" runat="server"></td></tr>
    </table>
    <div id="divChildMnu" style="display:none"><asp:Xml id="Xml1" runat="server" /><asp:Xml id="Xml2" runat="server" /></div>

    <table width="100%" border="0" style="background:#eef">
        <tr>
            <td><div id="TTToolBar"></div></td>
            <td align="right">
                Get It <input type="text" id="txtGetIt" size="8" runat="server" />
                <input type="button" id="btnGetIt" value="Go" runat="server" />
                <input type="button" id="BtnParent" value="Up" runat="server" />
                <input type="button" id="BtnClose" value="Close" runat="server" />
            </td>
        </tr>
    </table>

    <h3><asp:Label id="LTXTPGCaption" runat="server" /></h3>

    <div id="divKeyF" runat="server">
        <table>
            <tr>
                <td><asp:Label id="LTXTBRuleId" runat="server" /><asp:Label id="VTXTBRuleId" Text="*" ForeColor="Red" runat="server" /></td><td><TT:TTtext id="TXTBRuleId" runat="server" />
                    <input type="button" id="TTFTXTBRuleId" value="..." class="find" style="display:none" runat="server" />
                    <asp:TextBox id="DTXTBRuleId" ReadOnly="true" BorderStyle="None" runat="server" /></td>
            </tr>
        </table>
    </div>

    <div id="divDet" runat="server">
        <table>
            <tr>
                <td><asp:Label id="LTXTDescription" runat="server" /><asp:Label id="VTXTDescription" Text="*" ForeColor="Red" runat="server" /></td><td><TT:TTtext id="TXTDescription" runat="server" /></td>
                <td><asp:Label id="LTXTSuccessMsgId" runat="server" /><asp:Label id="VTXTSuccessMsgId" Text="*" ForeColor="Red" runat="server" /></td><td><TT:TTtext id="TXTSuccessMsgId" runat="server" /><input type="button" id="TTFTXTSuccessMsgId" value="..." class="find" style="display:none" runat="server" /><asp:TextBox id="DTXTSuccessMsgId" ReadOnly="true" BorderStyle="None" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label id="LTXTSuccessMsgFlds" runat="server" /></td><td><TT:TTtext id="TXTSuccessMsgFlds" runat="server" /></td>
                <td><asp:Label id="LTXTFailureMsgId" runat="server" /><asp:Label id="VTXTFailureMsgId" Text="*" ForeColor="Red" runat="server" /></td><td><TT:TTtext id="TXTFailureMsgId" runat="server" /><input type="button" id="TTFTXTFailureMsgId" value="..." class="find" style="display:none" runat="server" /><asp:TextBox id="DTXTFailureMsgId" ReadOnly="true" BorderStyle="None" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label id="LTXTFailureMsgFlds" runat="server" /></td><td><TT:TTtext id="TXTFailureMsgFlds" runat="server" /></td>
            </tr>
        </table>
        <p><b><asp:Label id="LTXTGN_SubRuleDetails" runat="server" /></b><asp:Label id="VGRDGRDSubRules" runat="server" /></p>
        <table>
            <tr>
                <td><asp:Label id="LTXTSubRuleId" runat="server" /></td><td><TT:TTtext id="TXTSubRuleId" runat="server" /><asp:TextBox id="DTXTSubRuleId" ReadOnly="true" BorderStyle="None" runat="server" /></td>
                <td><asp:Label id="LTXTSPName" runat="server" /><asp:Label id="VTXTSPName" Text="*" ForeColor="Red" runat="server" /></td><td><TT:TTtext id="TXTSPName" runat="server" /></td>
                <td><asp:Label id="LCBOoprtr" runat="server" /><asp:Label id="VCBOoprtr" Text="*" ForeColor="Red" runat="server" /></td><td><asp:DropDownList id="CBOoprtr" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label id="LCBOLoprtndType" runat="server" /><asp:Label id="VCBOLoprtndType" Text="*" ForeColor="Red" runat="server" /></td><td><asp:DropDownList id="CBOLoprtndType" runat="server" /></td>
                <td><asp:Label id="LTXTLoprtndFldName" runat="server" /><asp:Label id="VTXTLoprtndFldName" Text="*" ForeColor="Red" runat="server" /></td><td><TT:TTtext id="TXTLoprtndFldName" runat="server" /></td>
                <td><asp:Label id="LTXTLoprtndPath" runat="server" /></td><td><TT:TTtext id="TXTLoprtndPath" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label id="LCBORoprtndType" runat="server" /><asp:Label id="VCBORoprtndType" Text="*" ForeColor="Red" runat="server" /></td><td><asp:DropDownList id="CBORoprtndType" runat="server" /></td>
                <td><asp:Label id="LTXTRoprtndFldName" runat="server" /><asp:Label id="VTXTRoprtndFldName" Text="*" ForeColor="Red" runat="server" /></td><td><TT:TTtext id="TXTRoprtndFldName" runat="server" /></td>
                <td><asp:Label id="LTXTRoprtndPath" runat="server" /></td><td><TT:TTtext id="TXTRoprtndPath" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label id="LTTNSeqOrder" runat="server" /><asp:Label id="VTTNSeqOrder" Text="*" ForeColor="Red" runat="server" /></td><td><TT:TTtext id="TTNSeqOrder" runat="server" /></td>
                <td><asp:Label id="LTXTDataType" runat="server" /><asp:Label id="VTXTDataType" Text="*" ForeColor="Red" runat="server" /></td><td><TT:TTtext id="TXTDataType" runat="server" /></td>
                <td><asp:Label id="LTXTLKeyField" runat="server" /></td><td><TT:TTtext id="TXTLKeyField" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label id="LTXTLKeyFieldSchema" runat="server" /></td><td><TT:TTtext id="TXTLKeyFieldSchema" runat="server" /></td>
                <td><asp:Label id="LTXTRKeyField" runat="server" /></td><td><TT:TTtext id="TXTRKeyField" runat="server" /></td>
                <td><asp:Label id="LTXTRKeyFieldSchema" runat="server" /></td><td><TT:TTtext id="TXTRKeyFieldSchema" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label id="LTXTSuccessKeyField" runat="server" /></td><td><TT:TTtext id="TXTSuccessKeyField" runat="server" /></td>
                <td><asp:Label id="LTXTNotOperator" runat="server" /></td><td><TT:TTtext id="TXTNotOperator" runat="server" /></td>
                <td><asp:Label id="LTXTIsPrevWhere" runat="server" /></td><td><TT:TTtext id="TXTIsPrevWhere" runat="server" /></td>
            </tr>
        </table>
        <GR:Grid id="GRDGRDSubRules" Columns="SubRuleId,SPName,oprtr,LoprtndType,LoprtndFldName,LoprtndPath,RoprtndType,RoprtndFldName,RoprtndPath,SeqOrder,DataType,LKeyField,LKeyFieldSchema,RKeyField,RKeyFieldSchema,SuccessKeyField,NotOperator,IsPrevWhere,DSubRuleId" runat="server" />
        <input type="button" id="btnAddToGRDGRDSubRules" value="Add" onclick="WGrdAdd('GRDGRDSubRules')" runat="server" />
    </div>

    <table width="100%" border="1" cellspacing="0" style="margin-top:12px;font-size:small">
        <tr>
            <td id="sbUsrPnl" runat="server"></td>
            <td id="sbDatePnl" runat="server"></td>
            <td id="sbOprTag" runat="server"></td>
            <td id="sbRecStatus" runat="server"></td>
            <td id="sbRecModifiedStatus" runat="server"></td>
            <td id="sbModifiedBy" runat="server"></td>
            <td id="sbModifiedDate" runat="server"></td>
            <td><asp:Label id="sbProcess" runat="server" /> <asp:Label id="msgvalue" runat="server" /></td>
        </tr>
    </table>

    <input type="hidden" id="HDNCommon" runat="server" />
    <input type="hidden" id="HdnPageQryStrVal" runat="server" />
    <input type="hidden" id="HdnScrType" runat="server" />
    <input type="hidden" id="HdnErrMsgvalue" runat="server" />
    <input type="hidden" id="ToolTxt" runat="server" />
    <input type="hidden" id="PrevToolTxt" runat="server" />
    <input type="hidden" id="HdnErrMsgTxt" runat="server" />
    <input type="hidden" id="HdnMenuID" runat="server" />
    <input type="hidden" id="HdnScreenID" runat="server" />
    <input type="hidden" id="Hdnxml" runat="server" />
    <input type="hidden" id="hdndt" runat="server" />
    <input type="hidden" id="HdnStrTag" runat="server" />
    <input type="hidden" id="HDN_HDU_PK_ID" runat="server" />
    <input type="hidden" id="HdnDynTlBrChange" runat="server" />
    <input type="hidden" id="HDN_URL" runat="server" />
    <input type="hidden" id="HDNDisableAll" runat="server" />
    <input type="hidden" id="hdnGrdRecStatus" runat="server" />
    <input type="hidden" id="HDNOprBrID" runat="server" />
    <div style="display:none">
        <input type="button" id="btnToolHidden" runat="server" />
        <input type="button" id="btnHidden" runat="server" />
        <input type="button" id="btnGHUHidden" runat="server" />
        <input type="button" id="btnHdnErrMsg" runat="server" />
    </div>
</form>
</body>
</html>
