' Declares the server controls of a Web Forms page, along with the helper objects and state fields
' that the rest of its partial class works with. ASP.NET fills the Protected WithEvents fields
' from markup controls whose IDs match the field names. WithEvents lets Handles clauses in other
' parts of the class attach to those controls' events. The private fields are instance fields set
' up when the page object is built, so each request starts with fresh helpers and default state.
' Their initializers run top to bottom, and the delimiter lookup depends on that order.
Option Explicit On
Imports System
Imports System.Xml
Imports System.Data
Imports WELNONOFRW
Imports WELNONOFRW.FRW
Imports WELNONO.DAL_WELNONO.clsWELNONO
Imports WELNONO.SAM
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports WELNONO.SAM.OM
Namespace WELNONO
Partial Public Class UL_UIMapping_View
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' These input buttons raise ServerClick on the server, and handlers elsewhere in the class can
    ''' bind to them by name through WithEvents.
    ''' </summary>
    Protected WithEvents btnChildMnu As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnParent As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnClose As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnHome As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnLogout As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnExit As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnHelp As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btnGetIt As Global.System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Xml controls render an XML document, optionally through a transform, directly into the page
    ''' output.
    ''' </summary>
    Protected WithEvents Xml1 As Global.System.Web.UI.WebControls.Xml
    Protected WithEvents Xml2 As Global.System.Web.UI.WebControls.Xml
    Protected WithEvents msgvalue As Global.System.Web.UI.WebControls.Label
    Protected WithEvents btnGHUHidden As Global.System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' The hidden inputs carry values between browser script and server code. Each Value is posted
    ''' back with the form, so whatever the client writes before submitting is what the server
    ''' reads.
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
    Protected WithEvents LBLCmpName As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Table cells declared as HtmlTableCell let server code set their inner content or attributes
    ''' before rendering.
    ''' </summary>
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
    Protected WithEvents hdnGrdRecStatus As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents btnAddToGRDDetails As Global.System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' The check boxes and the labels prefixed with L that follow pair each input with a caption
    ''' control.
    ''' </summary>
    Protected WithEvents CHKAutoCr As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents CHKChlnPrnt As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents CHKShowApprop As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents CHKWOAcct As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents DTXTScrId As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' This uses the application's own Grid type rather than a stock WebControls grid.
    ''' </summary>
    Protected WithEvents GRDDetails As Global.WELNONO.Grid
    Protected WithEvents HDNPk_Id As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents LCHKAutoCr As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LCHKChlnPrnt As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LCHKShowApprop As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LCHKWOAcct As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTScrId As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LVLBGLHeadName As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LVLBOprtnId As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LVLBOprtnName As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LVLBOptnID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LVLBSetlmntGlHeadName As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LVLBSetlmntId As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TTFTXTScrId As Global.System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' This text input uses the TTtext type from the TTtext.FRW namespace instead of a standard
    ''' TextBox.
    ''' </summary>
    Protected WithEvents TXTScrId As Global.TTtext.FRW.TTtext
    Protected WithEvents VGRDDetails As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VLBGLHeadName As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBOprtnId As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBOprtnName As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBOptnID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBSetlmntGlHeadName As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBSetlmntId As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents LTXTPGCaption As Global.System.Web.UI.WebControls.Label
    Protected WithEvents btnHidden As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents divDet As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents divKeyF As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' This field is held only for the Web Forms designer, and nothing in this class reads it.
    ''' </summary>
    Private designerPlaceholderDeclaration As System.Object

#Region "Variable declaration"
    ''' <summary>
    ''' This must stay above StrSeperator. Instance field initializers run in declaration order, so
    ''' moving it below would leave it Nothing when FnGetDelimiter is called, and page construction
    ''' would throw a NullReferenceException.
    ''' </summary>
    Dim objUIFunctions As New clsUIFunctions
    ''' <summary>
    ''' The delimiter is fetched once per page instance using the key GetIt. Its actual value comes
    ''' from clsUIFunctions and is not fixed here.
    ''' </summary>
    Dim StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
    Dim strlang As String
    ''' <summary>
    ''' An empty DataSet is created up front, so dsXML is never Nothing before it is loaded. By
    ''' contrast, dsFlds stays Nothing until something assigns it.
    ''' </summary>
    Dim dsXML As New DataSet()
    ''' <summary>
    ''' This starts as an empty ERRMSG element, an XML error message with no entries until content
    ''' is added.
    ''' </summary>
    Dim StrErrMsg As String = "<ERRMSG></ERRMSG>"
    ''' <summary>
    ''' This defaults to False, so overriding stays off unless later code sets it.
    ''' </summary>
    Dim blnAllowOverride As Boolean = False
    ''' <summary>
    ''' Strings without an initializer start as Nothing, not as an empty string.
    ''' </summary>
    Dim StrRtnErrMsg As String
    Dim StrXmlCaption As String
    Dim StrDetXmlSchema As String
    Dim dsFlds As DataSet
    ''' <summary>
    ''' Each helper below is created with New during construction, even on requests that never use
    ''' it, and lives only as long as this page instance.
    ''' </summary>
    Dim objAudTrl As New FRW.TTAuditTrail.DAL_AuditTrial
    Dim objSecurity As New SAM.ClsSecurity
    Dim ObjWELNONO As New DAL_WELNONO.clsWELNONO
    Dim objXmlMsg As New FRW.TTXMLMessage.clsXMLMessage
    Dim ObjOmMgr As New OM_MainPage
    ''' <summary>
    ''' This Collection array is declared without a size, so it is Nothing until assigned and
    ''' indexing it earlier throws.
    ''' </summary>
    Dim ColnEntVar() As Collection
    Dim objErr As New FRW.TTErrorHandler.ErrorHandler
    ''' <summary>
    ''' This Boolean has no initializer and so starts as False.
    ''' </summary>
    Dim IsChildPage As Boolean
    Dim objTdll As New FRW.TTDeveloper.StrManip
    Dim objOMan As New OM_UIMapping

    ''' <summary>
    ''' This is explicitly False until code marks that the page has a child page.
    ''' </summary>
    Dim blnHasChildPage As Boolean = False
    ''' <summary>
    ''' These are file names without a folder, naming this view page and its add page.
    ''' </summary>
    Dim StrOpenPageName As String = "UL_UIMapping_View.aspx"
    Dim StrAddPageName As String = "UL_UIMapping_Add.aspx"
#End Region
End Class
End Namespace
