' Declares the server-side controls and per-request helper objects for a page showing one sequence
' definition: its prefix, suffix, initial, current and maximum values, increment, digit format,
' present month and year, location and purpose, plus an item grid. The page class inherits
' System.Web.UI.Page and adds no event handlers, so its own work is field setup. The helper
' objects are created by field initializers in declaration order each time a page instance is
' built. One field's initializer calls a method on an earlier field, so the order of those fields
' matters.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Xml
Imports System.Data
Imports WELNONOFRW.FRW
Imports WELNONOFRW.FRW.TTAuditTrail
Imports WELNONOFRW.FRW.TTXMLMessage
Imports WELNONOFRW.FRW.TTErrorHandler
Imports System.Data.SqlClient
Imports System.Data.OleDb

Namespace WELNONO
Partial Public Class UL_SAMSequenceCreator_View
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' ASP.NET binds each protected field to the markup control with the same ID. WithEvents lets
    ''' Handles clauses in the partial class attach to that control's events, so renaming a field
    ''' without renaming its markup ID leaves it Nothing.
    ''' </summary>
    Protected WithEvents btnChildMnu As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnHome As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnLogout As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnExit As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnHelp As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Xml1 As System.Web.UI.WebControls.Xml
    Protected WithEvents Xml2 As System.Web.UI.WebControls.Xml
    Protected WithEvents msgvalue As System.Web.UI.WebControls.Label
    Protected WithEvents btnGHUHidden As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents HDNCommon As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents btnHdnErrMsg As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtGetIt As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents btnToolHidden As System.Web.UI.HtmlControls.HtmlInputButton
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
    Protected WithEvents HDN_URL As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDNDisableAll As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnGrdRecStatus As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents btnAddToGRDGRDItems As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents DTXTPurpose As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Grid, like TTtext below, is a control type from the imported framework namespaces rather
    ''' than a standard web control.
    ''' </summary>
    Protected WithEvents GRDGRDItems As Grid
    Protected WithEvents HDNOprBrID As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents LTXTCurrentVal As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTFormatDigit As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTIncBy As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTInitialVal As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTLocation As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTMaximum As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTPrefix As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTPresentMonth As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTPresentYear As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTPurpose As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTSufix As System.Web.UI.WebControls.Label
    Protected WithEvents TTFTXTPurpose As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' The TXT* inputs are paired by name with the LTXT* caption labels above them. The V* labels
    ''' further down pair with the grid, location and purpose fields.
    ''' </summary>
    Protected WithEvents TXTCurrentVal As TTtext.FRW.TTtext
    Protected WithEvents TXTFormatDigit As TTtext.FRW.TTtext
    Protected WithEvents TXTIncBy As TTtext.FRW.TTtext
    Protected WithEvents TXTInitialVal As TTtext.FRW.TTtext
    Protected WithEvents TXTLocation As TTtext.FRW.TTtext
    Protected WithEvents TXTMaximum As TTtext.FRW.TTtext
    Protected WithEvents TXTPrefix As TTtext.FRW.TTtext
    Protected WithEvents TXTPresentMonth As TTtext.FRW.TTtext
    Protected WithEvents TXTPresentYear As TTtext.FRW.TTtext
    Protected WithEvents TXTPurpose As TTtext.FRW.TTtext
    Protected WithEvents TXTSufix As TTtext.FRW.TTtext
    Protected WithEvents VGRDGRDItems As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTLocation As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTPurpose As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTPGCaption As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTGN_SubRules As System.Web.UI.WebControls.Label
    Protected WithEvents divDet As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents divKeyF As System.Web.UI.HtmlControls.HtmlGenericControl

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' These initializers run inside the constructor, after the base Page constructor and before
    ''' its body. ASP.NET builds a new page object per request, so each request gets fresh helpers
    ''' and defaults.
    ''' </summary>
    Private objTdll As New WELNONOFRW.FRW.TTDeveloper.StrManip
    Private objOMan As New WELNONO.SAM.OM.OM_SAMSequenceCreator
    Private objUIFunctions As New clsUIFunctions
    ''' <summary>
    ''' Relies on objUIFunctions already existing. VB runs field initializers in textual order, so
    ''' moving this line above the declaration of objUIFunctions would make the call throw
    ''' NullReferenceException. The delimiter is fetched once per page instance with the key
    ''' "GetIt".
    ''' </summary>
    Private StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
    Private dsXML As New DataSet
    ''' <summary>
    ''' Starts as an empty ERRMSG element, so any code reading it before an error is recorded gets
    ''' well-formed XML with no message.
    ''' </summary>
    Private StrErrMsg As String = "<ERRMSG></ERRMSG>"
    ''' <summary>
    ''' Defaults to False for every new page instance.
    ''' </summary>
    Private blnAllowOverride As Boolean = False

    Private objAudTrl As New DAL_AuditTrial
    Private objSecurity As New SAM.ClsSecurity
    Private ObjWELNONO As New DAL_WELNONO.clsWELNONO
    Private objXmlMsg As New clsXMLMessage
    Private ObjOmMgr As New OM_MainPage
    Private objErr As New ErrorHandler
    ''' <summary>
    ''' Defaults to False, the same as blnAllowOverride.
    ''' </summary>
    Private blnHasChildPage As Boolean = False
    ''' <summary>
    ''' Holds this page's own file name as a plain string, so renaming the .aspx file requires
    ''' updating it here. StrAddPageName names the matching add page in the same way.
    ''' </summary>
    Private StrOpenPageName As String = "UL_SAMSequenceCreator_View.aspx"
    Private StrAddPageName As String = "UL_SAMSequenceCreator_Add.aspx"

    ''' <summary>
    ''' The body is empty, but the compiler still places the field initializers above into this
    ''' constructor, so all helper objects exist once it returns.
    ''' </summary>
    Public Sub New()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

End Class
End Namespace
