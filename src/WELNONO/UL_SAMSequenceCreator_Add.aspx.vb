' Declares the server-side controls and page-level helper objects for an ASP.NET page that adds
' entries to a sequence definition. The fields cover input text boxes with their caption and
' validation labels, a grid with its add button, status-bar cells, hidden inputs, and navigation
' buttons. Each declared name must match the ID of a control in the page markup so ASP.NET can
' bind it. The helper objects are built once per page instance, in declaration order, when the
' constructor runs. No request handling or data access takes place in this code.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports Microsoft.VisualBasic
Imports System.Math
Imports System.Convert
Imports System.Data
Imports System.Data.SqlClient

Namespace WELNONO
Partial Class UL_SAMSequenceCreator_Add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each control field is declared WithEvents so event handlers can attach to it with Handles
    ''' clauses. ASP.NET fills each field with the markup control whose ID is the same name, so
    ''' renaming a field without renaming the control in the markup leaves that field Nothing.
    ''' </summary>
    Protected WithEvents btnChildMnu As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnHome As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnLogout As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnExit As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnHelp As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Xml1 As Global.System.Web.UI.WebControls.Xml
    Protected WithEvents Xml2 As Global.System.Web.UI.WebControls.Xml
    Protected WithEvents msgvalue As Global.System.Web.UI.WebControls.Label
    Protected WithEvents btnGHUHidden As Global.System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Hidden inputs like this one carry values between the browser and the server across
    ''' postbacks, because the page object itself is rebuilt on every request.
    ''' </summary>
    Protected WithEvents HDNCommon As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents btnHdnErrMsg As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtGetIt As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents btnToolHidden As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents HdnErrMsgTxt As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnMenuID As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnScreenID As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents Hdnxml As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdndt As Global.System.Web.UI.HtmlControls.HtmlInputHidden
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
    Protected WithEvents HDN_URL As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDNDisableAll As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnGrdRecStatus As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents btnAddToGRDGRDItems As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents DTXTPurpose As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' This grid uses a control type declared in the WELNONO namespace rather than a standard
    ''' ASP.NET grid.
    ''' </summary>
    Protected WithEvents GRDGRDItems As Global.WELNONO.Grid
    Protected WithEvents HDNOprBrID As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents LTTNCurrentVal As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTTNFormatDigit As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTTNIncBy As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTTNInitialVal As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTTNMaximum As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTLocation As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTPrefix As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTPresentMonth As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTPresentYear As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTPurpose As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTSufix As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TTFTXTPurpose As Global.System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' The page's data-entry fields use the TTtext control type. Each has a matching L-prefixed
    ''' caption label, and some also have a V-prefixed label.
    ''' </summary>
    Protected WithEvents TTNCurrentVal As Global.TTtext.FRW.TTtext
    Protected WithEvents TTNFormatDigit As Global.TTtext.FRW.TTtext
    Protected WithEvents TTNIncBy As Global.TTtext.FRW.TTtext
    Protected WithEvents TTNInitialVal As Global.TTtext.FRW.TTtext
    Protected WithEvents TTNMaximum As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTLocation As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTPrefix As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTPresentMonth As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTPresentYear As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTPurpose As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTSufix As Global.TTtext.FRW.TTtext
    Protected WithEvents VGRDGRDItems As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTTNCurrentVal As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTTNIncBy As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTTNInitialVal As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTTNMaximum As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTPurpose As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTPGCaption As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTGN_SubRules As Global.System.Web.UI.WebControls.Label
    Protected WithEvents divDet As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents divKeyF As Global.System.Web.UI.HtmlControls.HtmlGenericControl

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

#End Region

#Region "Global Variables"
    ''' <summary>
    ''' ASP.NET creates a new Page instance for each request, so these initializers run again on
    ''' every request. Any state held in these objects is therefore lost between postbacks unless it
    ''' is stored elsewhere.
    ''' </summary>
    Dim objErr As New Global.WELNONOFRW.FRW.TTErrorHandler.ErrorHandler
    Dim objTdll As New Global.WELNONOFRW.FRW.TTDeveloper.StrManip
    Dim objUIFunctions As New clsUIFunctions
    ''' <summary>
    ''' This initializer calls into objUIFunctions. It depends on VB running field initializers in
    ''' the order they are written. If it moved above the objUIFunctions declaration, the call would
    ''' run on Nothing and fail while the page is being built.
    ''' </summary>
    Dim StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
    Dim dsXML As New DataSet
    ''' <summary>
    ''' The error buffer starts as an empty ERRMSG element rather than an empty string, so it is
    ''' well-formed XML from the first request onward.
    ''' </summary>
    Dim StrErrMsg As String = "<ERRMSG></ERRMSG>"
    ''' <summary>
    ''' Override permission starts off as False on each request.
    ''' </summary>
    Dim blnAllowOverride As Boolean = False
    Dim objAudTrl As New Global.WELNONOFRW.FRW.TTAuditTrail.DAL_AuditTrial
    Dim objSecurity As New SAM.ClsSecurity
    Dim ObjWELNONO As New DAL_WELNONO.clsWELNONO
    Dim objXmlMsg As New Global.WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
    Dim ObjOmMgr As New OM_MainPage
    Dim objOMan As New SAM.OM.OM_SAMSequenceCreator
    ''' <summary>
    ''' The flag starts as False on each request, so the page behaves as having no child page unless
    ''' code changes this value.
    ''' </summary>
    Private blnHasChildPage As Boolean = False
    ''' <summary>
    ''' These are bare file names, so they resolve relative to the page's own folder. The second one
    ''' names this page itself.
    ''' </summary>
    Private StrOpenPageName As String = "UL_SAMSequenceCreator_View.aspx"
    Private StrAddPageName As String = "UL_SAMSequenceCreator_Add.aspx"
#End Region

    ''' <summary>
    ''' In VB, the field initializers above run right after MyBase.New() returns and before the rest
    ''' of this constructor. Every helper object therefore exists before any page event fires.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

End Class
End Namespace
