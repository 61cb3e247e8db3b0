' Declares the server controls and page-level fields of an ASP.NET page. Its form holds a user ID
' and name, employee, branch and default role inputs, a blocked check box, a from/to date pair and
' a block status list. The controls are bound to the markup by ID. The fields create helper, data
' access and error handling objects while the page instance is built. ASP.NET builds a new page
' instance for every request, so each field starts from its initial value on every postback, and
' anything that must last between requests has to travel in the hidden inputs.
Imports System.Web
Imports System.Web.UI.Page
Imports System.Web.UI
Imports TTSelector
Imports System.Data.SqlClient.SqlException
Imports System
Imports System.Data
Imports System.Web.Mail
Imports System.Web.HttpContext
Imports System.Web.HttpServerUtility
Imports Microsoft.VisualBasic.Collection
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports WELNONOFRW.FRW
Imports WELNONOFRW.FRW.TTErrorHandler
Imports WELNONOFRW.FRW.TTDeveloper.StrManip
Imports WELNONOFRW.FRW.TTXMLMessage
Imports WELNONO.SAM.OM
Imports OM_SysAdmin
Imports System.Xml
Imports TTDateWeb.TTControl


Namespace WELNONO
Partial Public Class UL_UserLeaveBlock_Add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' WithEvents lets handlers attach to these controls through Handles clauses. Each field is
    ''' filled with the control whose ID matches its name in the page markup, and it stays Nothing
    ''' if the markup has no such control.
    ''' </summary>
    Protected WithEvents btnChildMnu As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnParent As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnClose As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnHome As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnLogout As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnExit As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnHelp As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btnGetIt As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Xml1 As Global.System.Web.UI.WebControls.Xml
    Protected WithEvents Xml2 As Global.System.Web.UI.WebControls.Xml
    Protected WithEvents msgvalue As Global.System.Web.UI.WebControls.Label
    Protected WithEvents btnGHUHidden As Global.System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Hidden inputs post their values back with the form, so client-side script and the server can
    ''' use them to pass state between requests.
    ''' </summary>
    Protected WithEvents HDNCommon As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnDynTlBrChange As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnPageQryStrVal As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnScrType As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnErrMsgvalue As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents btnHdnErrMsg As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtGetIt As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents btnToolHidden As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents ToolTxt As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents PrevToolTxt As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnErrMsgTxt As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnMenuID As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnScreenID As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents Hdnxml As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdndt As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDNOprBrID As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents LBLCmpName As Global.System.Web.UI.WebControls.Label
    Protected WithEvents tdMenuPath As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents tdBankName As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents tdPrdDesc As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents tdBusDt As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbModifiedBy As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbModifiedDate As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbRecStatus As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbRecModifiedStatus As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbUsrPnl As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbDatePnl As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbOprTag As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbProcess As Global.System.Web.UI.WebControls.Label
    Protected WithEvents HdnStrTag As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDN_HDU_PK_ID As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents TTFTXTBrId As Global.System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' TXTUsrID, TXTEmpId, TXTBrId and TXTDefaultRoleId each have an L and a V label, a TextBox
    ''' prefixed D and a button prefixed TTF, all with the same suffix. TXTUsrName has only the two
    ''' labels. Renaming one of these inputs means renaming its whole group in the markup too.
    ''' </summary>
    Protected WithEvents TXTDefaultRoleId As Global.TTtext.FRW.TTtext
    Protected WithEvents TTFTXTUsrID As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents CHKBlocked As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents VTXTEmpId As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTBrId As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTDefaultRoleId As Global.System.Web.UI.WebControls.Label
    Protected WithEvents DTXTDefaultRoleId As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TXTEmpId As Global.TTtext.FRW.TTtext
    Protected WithEvents DTXTUsrID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents LTXTUsrID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TXTBrId As Global.TTtext.FRW.TTtext
    Protected WithEvents LTXTBrId As Global.System.Web.UI.WebControls.Label
    Protected WithEvents DTXTEmpId As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TTFTXTEmpId As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents LCHKBlocked As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TXTUsrName As Global.TTtext.FRW.TTtext
    Protected WithEvents LTXTEmpId As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTUsrName As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TTAUsrRoleId As TTAssignValue
    Protected WithEvents LTXTDefaultRoleId As Global.System.Web.UI.WebControls.Label
    Protected WithEvents DTXTBrId As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents LTTDFromDate_TEXT As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTTDToDate_TEXT As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Each date control is paired with an L label and a V label that carry the same name plus a
    ''' _TEXT suffix.
    ''' </summary>
    Protected WithEvents TTDFromDate As Global.TTDateWeb.TTControl.TTDateWeb
    Protected WithEvents TTDToDate As Global.TTDateWeb.TTControl.TTDateWeb
    Protected WithEvents VTTDFromDate_TEXT As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTTDToDate_TEXT As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' CBOBlockStatus and CHKBlocked each have just one L-prefixed label.
    ''' </summary>
    Protected WithEvents CBOBlockStatus As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents LCBOBlockStatus As Global.System.Web.UI.WebControls.Label
    Protected WithEvents HDNKeyFields As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents TTFTXTDefaultRoleId As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TXTUsrID As Global.TTtext.FRW.TTtext
    Protected WithEvents VTXTUsrID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTUsrName As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTPGCaption As Global.System.Web.UI.WebControls.Label
    Protected WithEvents btnHidden As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents divDet As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents divKeyF As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    Dim designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Field initializers run in declaration order, before the constructor body. objUIFunctions
    ''' must stay above StrSeperator, whose initializer calls it. If it were moved below, it would
    ''' still be Nothing at that point, and building the page would throw a NullReferenceException.
    ''' </summary>
    Dim objUIFunctions As New clsUIFunctions
    ''' <summary>
    ''' The delimiter is fetched in a field initializer, so the call runs again each time a page
    ''' instance is built, which means once per request.
    ''' </summary>
    Dim StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
    Dim strlang As String
    Dim dsXML As New DataSet
    ''' <summary>
    ''' Starts as an empty ERRMSG element, so the error text is already wrapped in well-formed XML
    ''' even when no message has been collected.
    ''' </summary>
    Dim StrErrMsg As String = "<ERRMSG></ERRMSG>"
    ''' <summary>
    ''' Starts False, so nothing counts as overridable until code sets it to True.
    ''' </summary>
    Dim blnAllowOverride As Boolean = False
    Dim StrRtnErrMsg As String
    Dim StrXmlCaption As String
    Dim StrDetXmlSchema As String
    ''' <summary>
    ''' Declared without New, so it is Nothing until assigned, and any member access before then
    ''' throws.
    ''' </summary>
    Dim dsFlds As DataSet
    ''' <summary>
    ''' These objects are all created with New during construction, so a failing constructor here
    ''' stops the page from being built before any event handler runs.
    ''' </summary>
    Dim objAudTrl As New TTAuditTrail.DAL_AuditTrial
    Dim objSecurity As New SAM.ClsSecurity
    Dim ObjWELNONO As New DAL_WELNONO.clsWELNONO
    Dim objXmlMsg As New clsXMLMessage
    Dim ObjOmMgr As New OM_MainPage
    ''' <summary>
    ''' Declared without bounds, so the array is Nothing until it is assigned or given a size with
    ''' ReDim.
    ''' </summary>
    Dim ColnEntVar() As Collection
    Dim objOMan As New WELNONO.SAM.OM.OM_UserLeaveBlock
    Dim IsChildPage As Boolean
    Dim ActionTag As String
    Dim objErr As New WELNONOFRW.FRW.TTErrorHandler.ErrorHandler
    Dim objTdll As New WELNONOFRW.FRW.TTDeveloper.StrManip
    Dim blnHasChildPage As Boolean = False
    ''' <summary>
    ''' Both names hold the same value, which is this page's own file name.
    ''' </summary>
    Dim StrOpenPageName As String = "UL_UserLeaveBlock_Add.aspx"
    Dim StrAddPageName As String = "UL_UserLeaveBlock_Add.aspx"

    ''' <summary>
    ''' The constructor body is empty, but the field initializers above still run before it whenever
    ''' the page is created.
    ''' </summary>
    Public Sub New()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

End Class
End Namespace
