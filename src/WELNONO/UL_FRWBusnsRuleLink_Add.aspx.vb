' Declares the server-side controls and page-level helper objects for an ASP.NET page class
' derived from Page, and holds no logic of its own apart from an empty designer initialization
' routine. ASP.NET binds the protected WithEvents fields to the markup controls with matching IDs,
' so event handlers can attach to them with Handles clauses. The private fields below build one
' set of error, string, audit, security, data and message helpers for each page instance. Field
' initializers run in declaration order, so each helper exists before any later initializer uses
' it.
Imports TTtext.FRW
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.Mail.SmtpMail
Imports System.Web.Mail

Imports WELNONOFRW.FRW
Imports WELNONOFRW
Imports DAL_SysAdmin.SysAdmin
Imports OM_SysAdmin.OM.SysAdmin

Namespace WELNONO
Partial Public Class UL_FRWBusnsRuleLink_Add
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Each field must keep the exact ID of its markup control and stay Protected or wider, because
    ''' ASP.NET assigns the parsed control to the field by name; renaming either side leaves the
    ''' field Nothing at run time.
    ''' </summary>
    Protected WithEvents btnChildMnu As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnParent As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnClose As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnHome As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnLogout As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnExit As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnHelp As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Xml1 As System.Web.UI.WebControls.Xml
    Protected WithEvents Xml2 As System.Web.UI.WebControls.Xml
    Protected WithEvents msgvalue As System.Web.UI.WebControls.Label
    Protected WithEvents btnGHUHidden As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents HDNCommon As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnErrMsgvalue As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents btnHdnErrMsg As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btnToolHidden As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents PrevToolTxt As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnErrMsgTxt As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnMenuID As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnScreenID As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents Hdnxml As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdndt As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents LBLCmpName As System.Web.UI.WebControls.Label
    Protected WithEvents tdMenuPath As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents tdBankName As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents tdPrdDesc As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents tdBusDt As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbModifiedBy As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbModifiedDate As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbRecStatus As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbRecModifiedStatus As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbUsrPnl As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbDatePnl As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbOprTag As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbProcess As System.Web.UI.WebControls.Label
    Protected WithEvents HdnStrTag As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDN_HDU_PK_ID As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnDynTlBrChange As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDN_URL As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDNDisableAll As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnGrdRecStatus As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents btnAddToGRDGRDBRDetails As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents CBOCallerType As System.Web.UI.WebControls.DropDownList
    Protected WithEvents CBOOperation As System.Web.UI.WebControls.DropDownList
    Protected WithEvents DCBOCallerType As System.Web.UI.WebControls.TextBox
    Protected WithEvents DTXTBruleId As System.Web.UI.WebControls.TextBox
    Protected WithEvents DTXTCallerTypeId As System.Web.UI.WebControls.TextBox
    Protected WithEvents DTXTFailureAction As System.Web.UI.WebControls.TextBox
    Protected WithEvents DTXTSuccessAction As System.Web.UI.WebControls.TextBox
    Protected WithEvents GRDGRDBRDetails As Grid
    Protected WithEvents HDNOprBrID As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents LCBOCallerType As System.Web.UI.WebControls.Label
    Protected WithEvents LCBOOperation As System.Web.UI.WebControls.Label
    Protected WithEvents LTTNChkOrder As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTBruleId As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTCallerTypeId As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTFailureAction As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTSuccessAction As System.Web.UI.WebControls.Label
    Protected WithEvents TTFTXTBruleId As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTCallerTypeId As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTFailureAction As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTSuccessAction As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTNChkOrder As TTtext.FRW.TTtext
    Protected WithEvents TXTBruleId As TTtext.FRW.TTtext
    Protected WithEvents TXTCallerTypeId As TTtext.FRW.TTtext
    Protected WithEvents TXTFailureAction As TTtext.FRW.TTtext
    Protected WithEvents TXTSuccessAction As TTtext.FRW.TTtext
    Protected WithEvents VCBOCallerType As System.Web.UI.WebControls.Label
    Protected WithEvents VCBOOperation As System.Web.UI.WebControls.Label
    Protected WithEvents VGRDGRDBRDetails As System.Web.UI.WebControls.Label
    Protected WithEvents VTTNChkOrder As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTBruleId As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTCallerTypeId As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTFailureAction As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTSuccessAction As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTPGCaption As System.Web.UI.WebControls.Label
    Protected WithEvents btnHidden As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents divDet As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents divKeyF As System.Web.UI.HtmlControls.HtmlGenericControl

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

#End Region

    ''' <summary>
    ''' Starts as Nothing, not an empty string, until code assigns it; the VB = operator treats
    ''' Nothing as equal to an empty string, but calling String members on it throws.
    ''' </summary>
    Dim ActionTag As String
    ''' <summary>
    ''' Created once per page instance, and ASP.NET builds a new page object for each request, so
    ''' none of these helper fields carry state from one request to the next.
    ''' </summary>
    Dim objErr As New WELNONOFRW.FRW.TTErrorHandler.ErrorHandler

    Dim objTdll As New WELNONOFRW.FRW.TTDeveloper.StrManip
    Dim objUIFunctions As New clsUIFunctions()
    ''' <summary>
    ''' Depends on objUIFunctions on the previous line already existing: field initializers run top
    ''' to bottom when the instance is constructed, so moving this line above that declaration would
    ''' call the method on Nothing and throw a NullReferenceException during construction.
    ''' </summary>
    Dim StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
    ''' <summary>
    ''' Starts as an empty DataSet with no tables, while dsFlds below starts as Nothing, so only
    ''' this one can be used without first assigning it.
    ''' </summary>
    Dim dsXML As New DataSet()
    ''' <summary>
    ''' Initialized to an empty ERRMSG element rather than an empty string, so its starting value is
    ''' already a well-formed XML fragment holding no messages.
    ''' </summary>
    Dim StrErrMsg As String = "<ERRMSG></ERRMSG>"
    ''' <summary>
    ''' Explicitly False, which matches the Boolean default; it becomes True only if code sets it.
    ''' </summary>
    Dim blnAllowOverride As Boolean = False
    ''' <summary>
    ''' This string and StrDetXmlSchema below both start as Nothing until assigned.
    ''' </summary>
    Dim StrXmlCaption As String
    Dim StrDetXmlSchema As String
    Dim dsFlds As DataSet
    Dim objAudTrl As New WELNONOFRW.FRW.TTAuditTrail.DAL_AuditTrial

    Dim objSecurity As New WELNONO.SAM.ClsSecurity
    Dim ObjWELNONO As New WELNONO.DAL_WELNONO.clsWELNONO

    Dim objXmlMsg As New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage

    Dim ObjOmMgr As New OM_MainPage

    Dim objOMan As New WELNONO.SAM.OM.OM_FRWBusnsRuleLink_aspx
    ''' <summary>
    ''' Defaults to False; the two page-name fields below hold fixed .aspx file names that keep
    ''' their values unless code reassigns them, since they are fields and not constants.
    ''' </summary>
    Private blnHasChildPage As Boolean = False
    Private StrOpenPageName As String = "UL_FRWBusnsRuleLink_View.aspx"
    Private StrAddPageName As String = "UL_FRWBusnsRuleLink_Add.aspx"

End Class
End Namespace
