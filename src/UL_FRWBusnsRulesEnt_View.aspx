<%@ Page Inherits="WELNONO.UL_FRWBusnsRulesEnt_View" %>
<%@ Register TagPrefix="TT" Namespace="TTtext.FRW" Assembly="App" %>
<%@ Register TagPrefix="GR" Namespace="WELNONO" Assembly="App" %>
<!DOCTYPE html>
<html>
<head>
    <title>Business Rules Entity - View</title>
    <script type="text/javascript" src="/Includes/TTScript.js"></script>
</head>
<body>
<form id="frmFRWBusnsRulesEntView" runat="server">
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
                <td><asp:Label id="LVLBDescription" runat="server" /><asp:Label id="VVLBDescription" Text="*" ForeColor="Red" runat="server" /></td><td><asp:TextBox id="VLBDescription" runat="server" /></td>
                <td><asp:Label id="LVLBSuccessMsgId" runat="server" /><asp:Label id="VVLBSuccessMsgId" Text="*" ForeColor="Red" runat="server" /></td><td><asp:TextBox id="VLBSuccessMsgId" runat="server" /><asp:TextBox id="DVLBSuccessMsgId" ReadOnly="true" BorderStyle="None" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label id="LVLBSuccessMsgFlds" runat="server" /></td><td><asp:TextBox id="VLBSuccessMsgFlds" runat="server" /></td>
                <td><asp:Label id="LVLBFailureMsgId" runat="server" /></td><td><asp:TextBox id="VLBFailureMsgId" runat="server" /><asp:TextBox id="DVLBFailureMsgId" ReadOnly="true" BorderStyle="None" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label id="LVLBFailureMsgFlds" runat="server" /></td><td><asp:TextBox id="VLBFailureMsgFlds" runat="server" /></td>
            </tr>
        </table>
        <p><b><asp:Label id="LTXTGN_SubRuleDetails" runat="server" /></b><asp:Label id="VGRDGRDSubRules" runat="server" /></p>
        <table>
            <tr>
                <td><asp:Label id="LVLBSubRuleId" runat="server" /><asp:Label id="VVLBSubRuleId" Text="*" ForeColor="Red" runat="server" /></td><td><asp:TextBox id="VLBSubRuleId" runat="server" /><asp:TextBox id="DVLBSubRuleId" ReadOnly="true" BorderStyle="None" runat="server" /></td>
                <td><asp:Label id="LVLBSPName" runat="server" /><asp:Label id="VVLBSPName" Text="*" ForeColor="Red" runat="server" /></td><td><asp:TextBox id="VLBSPName" runat="server" /></td>
                <td><asp:Label id="LVLBoprtr" runat="server" /><asp:Label id="VVLBoprtr" Text="*" ForeColor="Red" runat="server" /></td><td><asp:TextBox id="VLBoprtr" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label id="LVLBLoprtndType" runat="server" /><asp:Label id="VVLBLoprtndType" Text="*" ForeColor="Red" runat="server" /></td><td><asp:TextBox id="VLBLoprtndType" runat="server" /></td>
                <td><asp:Label id="LVLBLoprtndFldName" runat="server" /><asp:Label id="VVLBLoprtndFldName" Text="*" ForeColor="Red" runat="server" /></td><td><asp:TextBox id="VLBLoprtndFldName" runat="server" /></td>
                <td><asp:Label id="LVLBLoprtndPath" runat="server" /></td><td><asp:TextBox id="VLBLoprtndPath" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label id="LVLBRoprtndType" runat="server" /><asp:Label id="VVLBRoprtndType" Text="*" ForeColor="Red" runat="server" /></td><td><asp:TextBox id="VLBRoprtndType" runat="server" /></td>
                <td><asp:Label id="LVLBRoprtndFldName" runat="server" /><asp:Label id="VVLBRoprtndFldName" Text="*" ForeColor="Red" runat="server" /></td><td><asp:TextBox id="VLBRoprtndFldName" runat="server" /></td>
                <td><asp:Label id="LVLBRoprtndPath" runat="server" /></td><td><asp:TextBox id="VLBRoprtndPath" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label id="LVLBSeqOrder" runat="server" /><asp:Label id="VVLBSeqOrder" Text="*" ForeColor="Red" runat="server" /></td><td><asp:TextBox id="VLBSeqOrder" runat="server" /></td>
                <td><asp:Label id="LVLBDataType" runat="server" /><asp:Label id="VVLBDataType" Text="*" ForeColor="Red" runat="server" /></td><td><asp:TextBox id="VLBDataType" runat="server" /></td>
                <td><asp:Label id="LVLBLKeyField" runat="server" /></td><td><asp:TextBox id="VLBLKeyField" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label id="LVLBLKeyFieldSchema" runat="server" /></td><td><asp:TextBox id="VLBLKeyFieldSchema" runat="server" /></td>
                <td><asp:Label id="LVLBRKeyField" runat="server" /></td><td><asp:TextBox id="VLBRKeyField" runat="server" /></td>
                <td><asp:Label id="LVLBRKeyFieldSchema" runat="server" /></td><td><asp:TextBox id="VLBRKeyFieldSchema" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label id="LVLBSuccessKeyField" runat="server" /></td><td><asp:TextBox id="VLBSuccessKeyField" runat="server" /></td>
                <td><asp:Label id="LVLBNotOperator" runat="server" /></td><td><asp:TextBox id="VLBNotOperator" runat="server" /></td>
                <td><asp:Label id="LVLBIsPrevWhere" runat="server" /></td><td><asp:TextBox id="VLBIsPrevWhere" runat="server" /></td>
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
