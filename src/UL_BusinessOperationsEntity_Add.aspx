<%@ Page Inherits="WELNONO.UL_BusinessOperationsEntity_Add" %>
<%@ Register TagPrefix="TT" Namespace="TTtext.FRW" Assembly="App" %>
<%@ Register TagPrefix="GR" Namespace="WELNONO" Assembly="App" %>
<!DOCTYPE html>
<html>
<head>
    <title>Business Operations Entity</title>
    <script type="text/javascript" src="/Includes/TTScript.js"></script>
</head>
<body>
<form id="frmBusinessOperationsEntity" runat="server">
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
                <td><asp:Label id="LTXTOprtnId" runat="server" /><asp:Label id="VTXTOprtnId" Text="*" ForeColor="Red" runat="server" /></td><td><TT:TTtext id="TXTOprtnId" runat="server" />
                    <input type="button" id="TTFTXTOprtnId" value="..." class="find" style="display:none" runat="server" /></td>
            </tr>
        </table>
    </div>

    <div id="divDet" runat="server">
        <table>
            <tr>
                <td><asp:Label id="LTXTPrdID" runat="server" /><asp:Label id="VTXTPrdID" Text="*" ForeColor="Red" runat="server" /></td><td><TT:TTtext id="TXTPrdID" runat="server" />
                    <input type="button" id="TTFTXTPrdID" value="..." class="find" style="display:none" runat="server" />
                    <asp:TextBox id="DTXTPrdID" ReadOnly="true" BorderStyle="None" runat="server" /></td>
                <td><asp:Label id="LTXTOprtnName" runat="server" /><asp:Label id="VTXTOprtnName" Text="*" ForeColor="Red" runat="server" /></td><td><TT:TTtext id="TXTOprtnName" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label id="LTXTOprtnTypeID" runat="server" /><asp:Label id="VTXTOprtnTypeID" Text="*" ForeColor="Red" runat="server" /></td><td><TT:TTtext id="TXTOprtnTypeID" runat="server" />
                    <input type="button" id="TTFTXTOprtnTypeID" value="..." class="find" style="display:none" runat="server" />
                    <asp:TextBox id="DTXTOprtnTypeID" ReadOnly="true" BorderStyle="None" runat="server" /></td>
                <td></td><td><asp:CheckBox id="CHKOprtnType" runat="server" /> <asp:Label id="LCHKOprtnType" runat="server" /></td>
            </tr>
        </table>
        <h4>Operation details</h4>
        <table>
            <tr>
                <td><asp:Label id="LTXTOptnID" runat="server" /></td><td><TT:TTtext id="TXTOptnID" runat="server" /></td>
                <td><asp:Label id="LTXTGLHeadId" runat="server" /><asp:Label id="VTXTGLHeadId" Text="*" ForeColor="Red" runat="server" /></td><td><TT:TTtext id="TXTGLHeadId" runat="server" />
                    <input type="button" id="TTFTXTGLHeadId" value="..." class="find" style="display:none" runat="server" /></td>
                <td><asp:Label id="LTXTGLHeadName" runat="server" /><asp:Label id="VTXTGLHeadName" Text="*" ForeColor="Red" runat="server" /></td><td><TT:TTtext id="TXTGLHeadName" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label id="LCBOGLHeadIdCD" runat="server" /><asp:Label id="VCBOGLHeadIdCD" Text="*" ForeColor="Red" runat="server" /></td><td><asp:DropDownList id="CBOGLHeadIdCD" runat="server" /></td>
                <td><asp:Label id="LTXTSeqNo" runat="server" /><asp:Label id="VTXTSeqNo" Text="*" ForeColor="Red" runat="server" /></td><td><TT:TTtext id="TXTSeqNo" runat="server" /></td>
                <td><asp:Label id="LTXTOptnTypeId" runat="server" /><asp:Label id="VTXTOptnTypeId" Text="*" ForeColor="Red" runat="server" /></td><td><TT:TTtext id="TXTOptnTypeId" runat="server" />
                    <input type="button" id="TTFTXTOptnTypeId" value="..." class="find" style="display:none" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label id="LTXTOptnType" runat="server" /><asp:Label id="VTXTOptnType" Text="*" ForeColor="Red" runat="server" /></td><td><TT:TTtext id="TXTOptnType" runat="server" /></td>
            </tr>
            <tr>
                <td></td><td><asp:CheckBox id="CHKWaiveAllowed" runat="server" /> <asp:Label id="LCHKWaiveAllowed" runat="server" /></td>
                <td></td><td><asp:CheckBox id="CHKDefault" runat="server" /> <asp:Label id="LCHKDefault" runat="server" /></td>
                <td></td><td><asp:CheckBox id="CHKMainHead" runat="server" /> <asp:Label id="LCHKMainHead" runat="server" /></td>
            </tr>
        </table>
        <p><asp:Label id="VGRDOperationDetails" runat="server" /></p>
        <GR:Grid id="GRDOperationDetails" Columns="OptnID,GLHeadId,GLHeadName,GLHeadIdCD,SeqNo,OptnTypeId,OptnType,WaiveAllowed,Default,MainHead" runat="server" />
        <input type="button" id="btnAddToGRDOperationDetails" value="Add" onclick="WGrdAdd('GRDOperationDetails')" runat="server" />
        <h4>Settlement details</h4>
        <table>
            <tr>
                <td><asp:Label id="LTXTSetlmntId" runat="server" /><asp:Label id="VTXTSetlmntId" Text="*" ForeColor="Red" runat="server" /></td><td><TT:TTtext id="TXTSetlmntId" runat="server" />
                    <input type="button" id="TTFTXTSetlmntId" value="..." class="find" style="display:none" runat="server" /></td>
                <td><asp:Label id="LTXTSetlmntName" runat="server" /><asp:Label id="VTXTSetlmntName" Text="*" ForeColor="Red" runat="server" /></td><td><TT:TTtext id="TXTSetlmntName" runat="server" /></td>
                <td><asp:Label id="LTXTSNo" runat="server" /></td><td><TT:TTtext id="TXTSNo" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label id="LTXTGLHeadId_SAM_tBusnsSetlmntOptns" runat="server" /><asp:Label id="VTXTGLHeadId_SAM_tBusnsSetlmntOptns" Text="*" ForeColor="Red" runat="server" /></td><td><TT:TTtext id="TXTGLHeadId_SAM_tBusnsSetlmntOptns" runat="server" /></td>
                <td><asp:Label id="LTXTGLHeadIdCD_SAM_tBusnsSetlmntOptns" runat="server" /><asp:Label id="VTXTGLHeadIdCD_SAM_tBusnsSetlmntOptns" Text="*" ForeColor="Red" runat="server" /></td><td><TT:TTtext id="TXTGLHeadIdCD_SAM_tBusnsSetlmntOptns" runat="server" /></td>
                <td><asp:Label id="LTXTGLHeadGrp" runat="server" /><asp:Label id="VTXTGLHeadGrp" Text="*" ForeColor="Red" runat="server" /></td><td><TT:TTtext id="TXTGLHeadGrp" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label id="LTXTIDHId" runat="server" /></td><td><TT:TTtext id="TXTIDHId" runat="server" /></td>
                <td><asp:Label id="LTXTVchType" runat="server" /></td><td><TT:TTtext id="TXTVchType" runat="server" /></td>
            </tr>
            <tr>
                <td></td><td><asp:CheckBox id="CHKWaiveAllowed_SAM_tBusnsSetlmntOptns" runat="server" /> <asp:Label id="LCHKWaiveAllowed_SAM_tBusnsSetlmntOptns" runat="server" /></td>
                <td></td><td><asp:CheckBox id="CHKDefault_SAM_tBusnsSetlmntOptns" runat="server" /> <asp:Label id="LCHKDefault_SAM_tBusnsSetlmntOptns" runat="server" /></td>
                <td></td><td><asp:CheckBox id="CHKHOApprvYN" runat="server" /> <asp:Label id="LCHKHOApprvYN" runat="server" /></td>
            </tr>
        </table>
        <p><asp:Label id="VGRDSettlementDetails" runat="server" /></p>
        <GR:Grid id="GRDSettlementDetails" Columns="SetlmntId,SetlmntName,SNo,GLHeadId_SAM_tBusnsSetlmntOptns,GLHeadIdCD_SAM_tBusnsSetlmntOptns,GLHeadGrp,IDHId,VchType,WaiveAllowed_SAM_tBusnsSetlmntOptns,Default_SAM_tBusnsSetlmntOptns,HOApprvYN" runat="server" />
        <input type="button" id="btnAddToGRDSettlementDetails" value="Add" onclick="WGrdAdd('GRDSettlementDetails')" runat="server" />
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
    <input type="hidden" id="HdnDynTlBrChange" runat="server" />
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
    <input type="hidden" id="hdnGrdRecStatus" runat="server" />
    <input type="hidden" id="HDNBrId" runat="server" />
    <input type="hidden" id="HDNOptnID" runat="server" />
    <input type="hidden" id="HDNSetlmntID" runat="server" />
    <div style="display:none">
        <input type="button" id="btnToolHidden" runat="server" />
        <input type="button" id="btnHidden" runat="server" />
        <input type="button" id="btnGHUHidden" runat="server" />
        <input type="button" id="btnHdnErrMsg" runat="server" />
    </div>
</form>
</body>
</html>
