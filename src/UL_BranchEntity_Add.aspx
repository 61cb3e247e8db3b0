<%@ Page Inherits="WELNONO.UL_BranchEntity_Add" %>
<%@ Register TagPrefix="TT" Namespace="TTtext.FRW" Assembly="App" %>
<%@ Register TagPrefix="TD" Namespace="TTDateWeb.TTControl" Assembly="App" %>
<!DOCTYPE html>
<html>
<head>
    <title>Branch Entity</title>
    <script type="text/javascript" src="/Includes/TTScript.js"></script>
</head>
<body>
<form id="frmBranchEntity" runat="server">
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
                <td><asp:Label id="LTXTBrId" runat="server" /><asp:Label id="VTXTBrId" Text="*" ForeColor="Red" runat="server" /></td><td><TT:TTtext id="TXTBrId" runat="server" />
                    <input type="button" id="TTFTXTBrId" value="..." class="find" style="display:none" runat="server" />
                    <asp:TextBox id="DTXTBrId" ReadOnly="true" BorderStyle="None" runat="server" /></td>
            </tr>
        </table>
    </div>

    <div id="divDet" runat="server">
        <table>
            <tr>
                <td><asp:Label id="LTXTBrName" runat="server" /><asp:Label id="VTXTBrName" Text="*" ForeColor="Red" runat="server" /></td><td><TT:TTtext id="TXTBrName" runat="server" />
                    <input type="button" id="TTFTXTBrName" value="..." class="find" style="display:none" runat="server" /></td>
                <td><asp:Label id="LTXTAlterBrId" runat="server" /></td><td><TT:TTtext id="TXTAlterBrId" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label id="LCBOBrType" runat="server" /><asp:Label id="VCBOBrType" Text="*" ForeColor="Red" runat="server" /></td><td><asp:DropDownList id="CBOBrType" runat="server" /></td>
                <td><asp:Label id="LCBOCategory" runat="server" /><asp:Label id="VCBOCategory" Text="*" ForeColor="Red" runat="server" /></td><td><asp:DropDownList id="CBOCategory" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label id="LCBOGrade" runat="server" /><asp:Label id="VCBOGrade" Text="*" ForeColor="Red" runat="server" /></td><td><asp:DropDownList id="CBOGrade" runat="server" /></td>
                <td><asp:Label id="LCBOTBAType" runat="server" /><asp:Label id="VCBOTBAType" Text="*" ForeColor="Red" runat="server" /></td><td><asp:DropDownList id="CBOTBAType" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label id="LCBOIsParent" runat="server" /><asp:Label id="VCBOIsParent" Text="*" ForeColor="Red" runat="server" /></td><td><asp:DropDownList id="CBOIsParent" runat="server" /></td>
                <td><asp:Label id="LTXTHLevel" runat="server" /><asp:Label id="VTXTHLevel" Text="*" ForeColor="Red" runat="server" /></td><td><TT:TTtext id="TXTHLevel" runat="server" />
                    <input type="button" id="TTFTXTHLevel" value="..." class="find" style="display:none" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label id="LCBOLowLevel" runat="server" /><asp:Label id="VCBOLowLevel" Text="*" ForeColor="Red" runat="server" /></td><td><asp:DropDownList id="CBOLowLevel" runat="server" /></td>
                <td><asp:Label id="LTXTBrRefCode" runat="server" /></td><td><TT:TTtext id="TXTBrRefCode" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label id="LTXTBrLimit" runat="server" /></td><td><TT:TTtext id="TXTBrLimit" runat="server" /></td>
                <td><asp:Label id="LCBOBrLCy" runat="server" /></td><td><asp:DropDownList id="CBOBrLCy" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label id="LTXTBrMICR" runat="server" /></td><td><TT:TTtext id="TXTBrMICR" runat="server" /></td>
                <td><asp:Label id="LTXTStatutoryId" runat="server" /></td><td><TT:TTtext id="TXTStatutoryId" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label id="LTXTBrManager" runat="server" /><asp:Label id="VTXTBrManager" Text="*" ForeColor="Red" runat="server" /></td><td><TT:TTtext id="TXTBrManager" runat="server" />
                    <input type="button" id="TTFTXTBrManager" value="..." class="find" style="display:none" runat="server" /></td>
                <td><asp:Label id="LTXTDesignation" runat="server" /><asp:Label id="VTXTDesignation" Text="*" ForeColor="Red" runat="server" /></td><td><TT:TTtext id="TXTDesignation" runat="server" />
                    <input type="button" id="TTFTXTDesignation" value="..." class="find" style="display:none" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label id="LTTDDtofBegin_TEXT" runat="server" /><asp:Label id="VTTDDtofBegin_TEXT" Text="*" ForeColor="Red" runat="server" /></td><td><TD:TTDateWeb id="TTDDtofBegin" runat="server" /></td>
                <td><asp:Label id="LCBOStatFlg" runat="server" /><asp:Label id="VCBOStatFlg" Text="*" ForeColor="Red" runat="server" /></td><td><asp:DropDownList id="CBOStatFlg" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label id="LTxtGlhead" runat="server" /><asp:Label id="VTxtGlhead" Text="*" ForeColor="Red" runat="server" /></td><td><TT:TTtext id="TxtGlhead" runat="server" /></td>
                <td><asp:Label id="LADDADDRESS" runat="server" /><asp:Label id="VADDADDRESS" Text="*" ForeColor="Red" runat="server" /></td><td><input type="button" id="ADDADDRESS" value="Address..." onclick="var a=prompt(&#x27;Address&#x27;,FnHdnValue(&#x27;Hdnxml&#x27;));if(a!==null)FnHdnValue(&#x27;Hdnxml&#x27;,a);" runat="server" /></td>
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
    <input type="hidden" id="HDNIsAddControl" runat="server" />
    <input type="hidden" id="HDNIsReadOnly" runat="server" />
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
