<%@ Page Inherits="WELNONO.UL_UserLeaveUnBlock_Add" %>
<%@ Register TagPrefix="TT" Namespace="TTtext.FRW" Assembly="App" %>
<%@ Register TagPrefix="TD" Namespace="TTDateWeb.TTControl" Assembly="App" %>
<%@ Register TagPrefix="GR" Namespace="WELNONO" Assembly="App" %>
<!DOCTYPE html>
<html>
<head>
    <title>User Leave UnBlock</title>
    <script type="text/javascript" src="/Includes/TTScript.js"></script>
</head>
<body>
<form id="frmUserLeaveUnBlock" runat="server">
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
                <td><asp:Label id="LTXTUsrID" runat="server" /><asp:Label id="VTXTUsrID" Text="*" ForeColor="Red" runat="server" /></td>
                <td><TT:TTtext id="TXTUsrID" runat="server" />
                    <input type="button" id="TTFTXTUsrID" value="..." class="find" style="display:none" runat="server" />
                    <asp:TextBox id="DTXTUsrID" ReadOnly="true" BorderStyle="None" runat="server" /></td>
            </tr>
        </table>
    </div>

    <div id="divDet" runat="server">
        <table>
            <tr>
                <td><asp:Label id="LTXTUsrName" runat="server" /><asp:Label id="VTXTUsrName" Text="*" ForeColor="Red" runat="server" /></td>
                <td><TT:TTtext id="TXTUsrName" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label id="LTXTEmpId" runat="server" /><asp:Label id="VTXTEmpId" Text="*" ForeColor="Red" runat="server" /></td>
                <td><TT:TTtext id="TXTEmpId" runat="server" />
                    <input type="button" id="TTFTXTEmpId" value="..." class="find" style="display:none" runat="server" />
                    <asp:TextBox id="DTXTEmpId" ReadOnly="true" BorderStyle="None" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label id="LTXTBrId" runat="server" /><asp:Label id="VTXTBrId" Text="*" ForeColor="Red" runat="server" /></td>
                <td><TT:TTtext id="TXTBrId" runat="server" />
                    <input type="button" id="TTFTXTBrId" value="..." class="find" style="display:none" runat="server" />
                    <asp:TextBox id="DTXTBrId" ReadOnly="true" BorderStyle="None" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label id="LTXTDefaultRoleId" runat="server" /><asp:Label id="VTXTDefaultRoleId" Text="*" ForeColor="Red" runat="server" /></td>
                <td><TT:TTtext id="TXTDefaultRoleId" runat="server" />
                    <input type="button" id="TTFTXTDefaultRoleId" value="..." class="find" style="display:none" runat="server" />
                    <asp:TextBox id="DTXTDefaultRoleId" ReadOnly="true" BorderStyle="None" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label id="LTTDFromDate_TEXT" runat="server" /><asp:Label id="VTTDFromDate_TEXT" Text="*" ForeColor="Red" runat="server" /></td>
                <td><TD:TTDateWeb id="TTDFromDate" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label id="LTTDToDate_TEXT" runat="server" /><asp:Label id="VTTDToDate_TEXT" Text="*" ForeColor="Red" runat="server" /></td>
                <td><TD:TTDateWeb id="TTDToDate" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label id="LCBOBlockStatus" runat="server" /></td>
                <td><asp:DropDownList id="CBOBlockStatus" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label id="LCHKBlocked" runat="server" /></td>
                <td><asp:CheckBox id="CHKBlocked" runat="server" /></td>
            </tr>
        </table>
        <GR:TTAssignValue id="TTAUsrRoleId" runat="server" />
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
    <input type="hidden" id="HDNOprBrID" runat="server" />
    <input type="hidden" id="HDNKeyFields" runat="server" />
    <div style="display:none">
        <input type="button" id="btnToolHidden" runat="server" />
        <input type="button" id="btnHidden" runat="server" />
        <input type="button" id="btnGHUHidden" runat="server" />
        <input type="button" id="btnHdnErrMsg" runat="server" />
    </div>
</form>
</body>
</html>
