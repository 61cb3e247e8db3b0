<%@ Page Inherits="WELNONO.UL_SAM_sScreenTimeRstrct_Add" %>
<%@ Register TagPrefix="TT" Namespace="TTtext.FRW" Assembly="App" %>
<%@ Register TagPrefix="GR" Namespace="WELNONO" Assembly="App" %>
<!DOCTYPE html>
<html>
<head>
    <title>Screen Time Restriction</title>
    <script type="text/javascript" src="/Includes/TTScript.js"></script>
</head>
<body>
<form id="frmSAMScreenTimeRstrct" runat="server">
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
                <td><asp:Label id="LTXTMenu_Id" runat="server" /><asp:Label id="VTXTMenu_Id" Text="*" ForeColor="Red" runat="server" /></td><td><TT:TTtext id="TXTMenu_Id" runat="server" />
                    <input type="button" id="TTFTXTMenu_Id" value="..." class="find" style="display:none" runat="server" />
                    <asp:TextBox id="DTXTMenu_Id" ReadOnly="true" BorderStyle="None" runat="server" /></td>
            </tr>
        </table>
    </div>

    <div id="divDet" runat="server">
        <table>
            <tr>
                <td><asp:Label id="LTIMSundayStartTime" runat="server" /><asp:Label id="VTIMSundayStartTime" Text="*" ForeColor="Red" runat="server" /></td><td><TT:TTtext id="TIMSundayStartTime" runat="server" /></td>
                <td><asp:Label id="LTIMSundayEndTime" runat="server" /><asp:Label id="VTIMSundayEndTime" Text="*" ForeColor="Red" runat="server" /></td><td><TT:TTtext id="TIMSundayEndTime" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label id="LTIMMondayStartTime" runat="server" /><asp:Label id="VTIMMondayStartTime" Text="*" ForeColor="Red" runat="server" /></td><td><TT:TTtext id="TIMMondayStartTime" runat="server" /></td>
                <td><asp:Label id="LTIMMondayEndTime" runat="server" /><asp:Label id="VTIMMondayEndTime" Text="*" ForeColor="Red" runat="server" /></td><td><TT:TTtext id="TIMMondayEndTime" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label id="LTIMTuesdayStartTime" runat="server" /><asp:Label id="VTIMTuesdayStartTime" Text="*" ForeColor="Red" runat="server" /></td><td><TT:TTtext id="TIMTuesdayStartTime" runat="server" /></td>
                <td><asp:Label id="LTIMTuesdayEndTime" runat="server" /><asp:Label id="VTIMTuesdayEndTime" Text="*" ForeColor="Red" runat="server" /></td><td><TT:TTtext id="TIMTuesdayEndTime" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label id="LTIMWednesdayStartTime" runat="server" /><asp:Label id="VTIMWednesdayStartTime" Text="*" ForeColor="Red" runat="server" /></td><td><TT:TTtext id="TIMWednesdayStartTime" runat="server" /></td>
                <td><asp:Label id="LTIMWednesdayEndTime" runat="server" /><asp:Label id="VTIMWednesdayEndTime" Text="*" ForeColor="Red" runat="server" /></td><td><TT:TTtext id="TIMWednesdayEndTime" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label id="LTIMThursdayStartTime" runat="server" /><asp:Label id="VTIMThursdayStartTime" Text="*" ForeColor="Red" runat="server" /></td><td><TT:TTtext id="TIMThursdayStartTime" runat="server" /></td>
                <td><asp:Label id="LTIMThursdayEndTime" runat="server" /><asp:Label id="VTIMThursdayEndTime" Text="*" ForeColor="Red" runat="server" /></td><td><TT:TTtext id="TIMThursdayEndTime" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label id="LTIMFridayStartTime" runat="server" /><asp:Label id="VTIMFridayStartTime" Text="*" ForeColor="Red" runat="server" /></td><td><TT:TTtext id="TIMFridayStartTime" runat="server" /></td>
                <td><asp:Label id="LTIMFridayEndTime" runat="server" /><asp:Label id="VTIMFridayEndTime" Text="*" ForeColor="Red" runat="server" /></td><td><TT:TTtext id="TIMFridayEndTime" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label id="LTIMSaturdayStartTime" runat="server" /><asp:Label id="VTIMSaturdayStartTime" Text="*" ForeColor="Red" runat="server" /></td><td><TT:TTtext id="TIMSaturdayStartTime" runat="server" /></td>
                <td><asp:Label id="LTIMSaturdayEndTime" runat="server" /><asp:Label id="VTIMSaturdayEndTime" Text="*" ForeColor="Red" runat="server" /></td><td><TT:TTtext id="TIMSaturdayEndTime" runat="server" /></td>
            </tr>
        </table>
        <p><b>Address</b><asp:Label id="VGRDAddress" runat="server" /></p>
        <GR:Grid id="GRDAddress" Columns="SundayStartTime,SundayEndTime,MondayStartTime,MondayEndTime,TuesdayStartTime,TuesdayEndTime,WednesdayStartTime,WednesdayEndTime,ThursdayStartTime,ThursdayEndTime,FridayStartTime,FridayEndTime,SaturdayStartTime,SaturdayEndTime" runat="server" />
        <input type="button" id="btnAddToGRDAddress" value="Add" onclick="WGrdAdd('GRDAddress')" runat="server" />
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
    <input type="hidden" id="hdnGrdRecStatus" runat="server" />
    <input type="hidden" id="HDNHdnOprBrId" runat="server" />
    <div style="display:none">
        <input type="button" id="btnToolHidden" runat="server" />
        <input type="button" id="btnHidden" runat="server" />
        <input type="button" id="btnGHUHidden" runat="server" />
        <input type="button" id="btnHdnErrMsg" runat="server" />
    </div>
</form>
</body>
</html>
