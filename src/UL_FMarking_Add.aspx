<%@ Page Inherits="WELNONO.UL_FMarking_Add" %>
<%@ Register TagPrefix="TT" Namespace="TTtext.FRW" Assembly="App" %>
<%@ Register TagPrefix="TD" Namespace="TTDateWeb.TTControl" Assembly="App" %>
<!DOCTYPE html>
<html>
<head>
    <title>Receipt No Modification</title>
    <script type="text/javascript" src="/Includes/TTScript.js"></script>
</head>
<body>
<form id="frmFMarking" runat="server">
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

    <h3><asp:Label id="LTXTPGCaption" Text="Receipt No Modification" runat="server" /></h3>

    <div id="divKeyF" runat="server">
        <table>
            <tr>
                <td><asp:Label id="LTXTBrID" Text="Branch" runat="server" /><asp:Label id="VTXTBrID" Text="*" ForeColor="Red" runat="server" /></td><td><TT:TTtext id="TXTBrID" runat="server" />
                    <input type="button" id="TTFTXTBrID" value="..." class="find" style="display:none" runat="server" />
                    <asp:TextBox id="DTXTBrID" ReadOnly="true" BorderStyle="None" runat="server" /></td>
                <td><asp:Label id="LTXTPrdID" Text="Product" runat="server" /><asp:Label id="VTXTPrdID" Text="*" ForeColor="Red" runat="server" /></td><td><TT:TTtext id="TXTPrdID" runat="server" />
                    <input type="button" id="TTFTXTPrdID" value="..." class="find" style="display:none" runat="server" />
                    <asp:TextBox id="DTXTPrdID" ReadOnly="true" BorderStyle="None" runat="server" /></td>
                <td><asp:Label id="LTXTAcctID" Text="Account" runat="server" /><asp:Label id="VTXTAcctID" Text="*" ForeColor="Red" runat="server" /></td><td><TT:TTtext id="TXTAcctID" runat="server" />
                    <input type="button" id="TTFTXTAcctID" value="..." class="find" style="display:none" runat="server" />
                    <asp:TextBox id="DTXTAcctID" ReadOnly="true" BorderStyle="None" runat="server" /></td>
            </tr>
        </table>
    </div>

    <div id="divDet" runat="server">
        <table>
            <tr>
                <td><asp:Label id="LTXTCertType" Text="Certificate Type" runat="server" /></td><td><TT:TTtext id="TXTCertType" runat="server" /></td>
                <td><asp:Label id="LCBOCertType" Text="Certificate Form" runat="server" /><asp:Label id="VCBOCertType" Text="*" ForeColor="Red" runat="server" /></td><td><asp:DropDownList id="CBOCertType" runat="server" /></td>
                <td><asp:Label id="LCBOTaxReason" Text="Exemption Type" runat="server" /><asp:Label id="VCBOTaxReason" Text="*" ForeColor="Red" runat="server" /></td><td><asp:DropDownList id="CBOTaxReason" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label id="LTTDCertIssDt_TEXT" Text="Certificate Issue Date" runat="server" /><asp:Label id="VTTDCertIssDt_TEXT" Text="*" ForeColor="Red" runat="server" /></td><td><TD:TTDateWeb id="TTDCertIssDt" runat="server" /></td>
                <td><asp:Label id="LTTDEndDt_TEXT" Text="End Date" runat="server" /><asp:Label id="VTTDEndDt_TEXT" Text="*" ForeColor="Red" runat="server" /></td><td><TD:TTDateWeb id="TTDEndDt" runat="server" /></td>
                <td><asp:Label id="LCBOAutoMaturity" Text="Auto Maturity Form" runat="server" /><asp:Label id="VCBOAutoMaturity" Text="*" ForeColor="Red" runat="server" /></td><td><asp:DropDownList id="CBOAutoMaturity" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label id="LAutoreneval" Text="Auto Renewal" runat="server" /><asp:Label id="VAutoreneval" Text="*" ForeColor="Red" runat="server" /></td><td><asp:DropDownList id="Autoreneval" runat="server"><asp:ListItem Value="" Text="&lt;Select&gt;" /><asp:ListItem Value="Y" Text="Yes" /><asp:ListItem Value="N" Text="No" /></asp:DropDownList></td>
                <td><asp:Label id="LRenevaltype" Text="Renewal Type" runat="server" /><asp:Label id="VRenevaltype" Text="*" ForeColor="Red" runat="server" /></td><td><asp:DropDownList id="Renevaltype" runat="server"><asp:ListItem Value="" Text="&lt;Select&gt;" /><asp:ListItem Value="P" Text="Principal" /><asp:ListItem Value="PI" Text="Principal and interest" /></asp:DropDownList></td>
                <td><asp:Label id="LTXTPAYTO" Text="Pay To" runat="server" /><asp:Label id="VTXTPAYTO" Text="*" ForeColor="Red" runat="server" /></td><td><TT:TTtext id="TXTPAYTO" runat="server" />
                    <input type="button" id="TTFTXTPAYTO" value="..." class="find" style="display:none" runat="server" />
                    <asp:TextBox id="DTXTPAYTO" ReadOnly="true" BorderStyle="None" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label id="Lleanmarking" Text="Lien Marking" runat="server" /><asp:Label id="Vleanmarking" Text="*" ForeColor="Red" runat="server" /></td><td><asp:DropDownList id="leanmarking" runat="server"><asp:ListItem Value="" Text="&lt;Select&gt;" /><asp:ListItem Value="Y" Text="Yes" /><asp:ListItem Value="N" Text="No" /></asp:DropDownList></td>
                <td><asp:Label id="Lleanmarktype" Text="Lien Mark Type" runat="server" /><asp:Label id="Vleanmarktype" Text="*" ForeColor="Red" runat="server" /></td><td><asp:DropDownList id="leanmarktype" runat="server"><asp:ListItem Value="" Text="&lt;Select&gt;" /><asp:ListItem Value="L" Text="Loan" /><asp:ListItem Value="O" Text="Overdraft" /></asp:DropDownList></td>
            </tr>
        </table>
        <h4>Slabs</h4>
        <table>
            <tr>
                <td>Slab 1 Amount From</td><td><TT:TTtext id="SLABAMOUNTFRM" runat="server" /></td>
                <td>Slab 1 Amount To</td><td><TT:TTtext id="SLABAMOUNTTO" runat="server" /></td>
                <td>Slab 1 Percentage</td><td><TT:TTtext id="SLABPERCENTAGE" runat="server" /></td>
            </tr>
            <tr>
                <td>Slab 2 Amount From</td><td><TT:TTtext id="AMOUNTFRM" runat="server" /></td>
                <td>Slab 2 Amount To</td><td><TT:TTtext id="AMOUNTTO" runat="server" /></td>
                <td>Slab 2 Percentage</td><td><TT:TTtext id="PERCENTAGE" runat="server" /></td>
            </tr>
        </table>
        <h4>Bank</h4>
        <table>
            <tr>
                <td><asp:Label id="LTXTOLD_IFICCODE" Text="Old ReceiptNo" runat="server" /></td><td><TT:TTtext id="TXTOLD_IFICCODE" runat="server" /></td>
                <td><asp:Label id="LTXTOLD_BANKNAME" Text="Old Bank Name" runat="server" /></td><td><TT:TTtext id="TXTOLD_BANKNAME" runat="server" /></td>
                <td><asp:Label id="LTXTOLD_BRNAME" Text="Old Branch Name" runat="server" /></td><td><TT:TTtext id="TXTOLD_BRNAME" runat="server" /></td>
                <td><asp:Label id="LTXTOLD_IFSCACCTID" Text="Old IFSC Account" runat="server" /></td><td><TT:TTtext id="TXTOLD_IFSCACCTID" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label id="LTXTIFSC" Text="IFSC Code" runat="server" /></td><td><TT:TTtext id="TXTIFSC" runat="server" />
                    <input type="button" id="TTFTXTIFIC_CODE" value="..." class="find" style="display:none" runat="server" /></td>
                <td><asp:Label id="LTXTBankName" Text="Bank Name" runat="server" /></td><td><TT:TTtext id="TXTBankName" runat="server" /></td>
                <td><asp:Label id="LTXTBrName" Text="Branch Name" runat="server" /></td><td><TT:TTtext id="TXTBrName" runat="server" /></td>
                <td><asp:Label id="LTXTIFSCAcctID" Text="IFSC Account" runat="server" /></td><td><TT:TTtext id="TXTIFSCAcctID" runat="server" /></td>
            </tr>
        </table>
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
    <input type="hidden" id="HDNOprBrID" runat="server" />
    <input type="hidden" id="HDNCommon" runat="server" />
    <input type="hidden" id="HdnPageQryStrVal" runat="server" />
    <input type="hidden" id="HdnScrType" runat="server" />
    <div style="display:none">
        <input type="button" id="btnToolHidden" runat="server" />
        <input type="button" id="btnHidden" runat="server" />
        <input type="button" id="btnGHUHidden" runat="server" />
        <input type="button" id="btnHdnErrMsg" runat="server" />
    </div>
</form>
</body>
</html>
