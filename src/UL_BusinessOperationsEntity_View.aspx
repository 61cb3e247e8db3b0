<%@ Page Inherits="WELNONO.UL_BusinessOperationsEntity_View" %>
<%@ Register TagPrefix="TT" Namespace="TTtext.FRW" Assembly="App" %>
<%@ Register TagPrefix="GR" Namespace="WELNONO" Assembly="App" %>
<!DOCTYPE html>
<html>
<head>
    <title>Business Operations Entity - View</title>
    <script type="text/javascript" src="/Includes/TTScript.js"></script>
</head>
<body>
<form id="frmBusinessOperationsEntityView" runat="server">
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
                <td><asp:Label id="LVLBPrdID" runat="server" /><asp:Label id="VVLBPrdID" Text="*" ForeColor="Red" runat="server" /></td><td><asp:TextBox id="VLBPrdID" runat="server" />
                    <asp:TextBox id="DVLBPrdID" ReadOnly="true" BorderStyle="None" runat="server" /></td>
                <td><asp:Label id="LVLBOprtnName" runat="server" /></td><td><asp:TextBox id="VLBOprtnName" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label id="LVLBOprtnTypeID" runat="server" /><asp:Label id="VVLBOprtnTypeID" Text="*" ForeColor="Red" runat="server" /></td><td><asp:TextBox id="VLBOprtnTypeID" runat="server" />
                    <asp:TextBox id="DVLBOprtnTypeID" ReadOnly="true" BorderStyle="None" runat="server" /></td>
                <td></td><td><asp:CheckBox id="CHKOprtnType" runat="server" /> <asp:Label id="LCHKOprtnType" runat="server" /></td>
            </tr>
        </table>
        <h4>Operation details</h4>
        <table>
            <tr>
                <td><asp:Label id="LVLBOptnID" runat="server" /></td><td><asp:TextBox id="VLBOptnID" runat="server" /></td>
                <td><asp:Label id="LVLBGLHeadId" runat="server" /><asp:Label id="VVLBGLHeadId" Text="*" ForeColor="Red" runat="server" /></td><td><asp:TextBox id="VLBGLHeadId" runat="server" /></td>
                <td><asp:Label id="LVLBGLHeadName" runat="server" /><asp:Label id="VVLBGLHeadName" Text="*" ForeColor="Red" runat="server" /></td><td><asp:TextBox id="VLBGLHeadName" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label id="LCBOGLHeadIdCD" runat="server" /><asp:Label id="VCBOGLHeadIdCD" Text="*" ForeColor="Red" runat="server" /></td><td><asp:DropDownList id="CBOGLHeadIdCD" runat="server" /></td>
                <td><asp:Label id="LVLBSeqNo" runat="server" /><asp:Label id="VVLBSeqNo" Text="*" ForeColor="Red" runat="server" /></td><td><asp:TextBox id="VLBSeqNo" runat="server" /></td>
                <td><asp:Label id="LVLBOptnTypeId" runat="server" /><asp:Label id="VVLBOptnTypeId" Text="*" ForeColor="Red" runat="server" /></td><td><asp:TextBox id="VLBOptnTypeId" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label id="LVLBOptnType" runat="server" /><asp:Label id="VVLBOptnType" Text="*" ForeColor="Red" runat="server" /></td><td><asp:TextBox id="VLBOptnType" runat="server" /></td>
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
                <td><asp:Label id="LVLBSetlmntId" runat="server" /><asp:Label id="VVLBSetlmntId" Text="*" ForeColor="Red" runat="server" /></td><td><asp:TextBox id="VLBSetlmntId" runat="server" /></td>
                <td><asp:Label id="LVLBSetlmntName" runat="server" /><asp:Label id="VVLBSetlmntName" Text="*" ForeColor="Red" runat="server" /></td><td><asp:TextBox id="VLBSetlmntName" runat="server" /></td>
                <td><asp:Label id="LVLBSNo" runat="server" /></td><td><asp:TextBox id="VLBSNo" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label id="LVLBGLHeadId_SAM_tBusnsSetlmntOptns" runat="server" /><asp:Label id="VVLBGLHeadId_SAM_tBusnsSetlmntOptns" Text="*" ForeColor="Red" runat="server" /></td><td><asp:TextBox id="VLBGLHeadId_SAM_tBusnsSetlmntOptns" runat="server" /></td>
                <td><asp:Label id="LVLBGLHeadIdCD_SAM_tBusnsSetlmntOptns" runat="server" /><asp:Label id="VVLBGLHeadIdCD_SAM_tBusnsSetlmntOptns" Text="*" ForeColor="Red" runat="server" /></td><td><asp:TextBox id="VLBGLHeadIdCD_SAM_tBusnsSetlmntOptns" runat="server" /></td>
                <td><asp:Label id="LVLBGLHeadGrp" runat="server" /><asp:Label id="VVLBGLHeadGrp" Text="*" ForeColor="Red" runat="server" /></td><td><asp:TextBox id="VLBGLHeadGrp" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label id="LVLBIDHId" runat="server" /></td><td><asp:TextBox id="VLBIDHId" runat="server" /></td>
                <td><asp:Label id="LVLBVchType" runat="server" /></td><td><asp:TextBox id="VLBVchType" runat="server" /></td>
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
