' Declares the per-request state of an ASP.NET page: helper and data-access objects, message and
' flag fields, and fields for the server controls in the page markup. A new page object is built
' for each request, so these objects are created fresh every time and are not shared between
' requests. Field initializers run in declaration order right after the base Page constructor. The
' one initializer that does real work is the delimiter lookup, and it depends on the helper object
' declared just before it.
#Region "NameSpace"
Imports System.Data
Imports System.Reflection
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Imports WELNONO.DAL_WELNONO
Imports WELNONO.SELECTOR
Imports WELNONOFRW.FRW.TTAuditTrail
Imports WELNONOFRW.FRW.TTErrorHandler
Imports WELNONOFRW.FRW.WebTools
Imports WELNONOFRW.FRW.TTDeveloper
Imports WELNONOFRW.FRW.TTXMLMessage
Imports WELNONOFRW.FRW.lookupFRW
Imports WELNONO.FRW.Utility
Imports CO.TTExceptionManager
Imports WELNONO.SAM
Imports WELNONO.SAM.OM
#End Region
#Region "Document Information"
'----------------------------------------------------------------------------
'CLASS NAME         	: UL_UIMapping_Add
'PROGRAM NAME       	: UIMapping
'MODULE             	: SysAdmin
'envelope VERSION	    : 2.0.0.0
'----------------------------------------------------------------------------
#End Region
Namespace WELNONO
Partial Public Class UL_UIMapping_Add : Inherits System.Web.UI.Page

#Region "Global Members"
#Region "Variable delares"
    ''' <summary>
    ''' Must stay above the delimiter field, because that field's initializer calls this object. If
    ''' the order were swapped, this field would still be Nothing when the call runs and page
    ''' construction would throw.
    ''' </summary>
    Dim objUIFunctions As New clsUIFunctions
    ''' <summary>
    ''' Runs while the page object is being built, so any exception from FnGetDelimiter happens
    ''' before the first page event fires.
    ''' </summary>
    Dim StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
    Dim dsXML As New Data.DataSet
    ''' <summary>
    ''' Starts as an empty ERRMSG element rather than an empty string, so the value is well-formed
    ''' XML from the start.
    ''' </summary>
    Dim StrErrMsg As String = "<ERRMSG></ERRMSG>"
    Dim blnAllowOverride As Boolean = False
    Dim StrXmlCaption As String

    ''' <summary>
    ''' Declared with no initializer, so it stays Nothing until code assigns it.
    ''' </summary>
    Dim StrDetXmlSchema As String
    Dim objAudTrl As New DAL_AuditTrial
    Dim objSecurity As New SAM.ClsSecurity
    Dim ObjWELNONO As New WELNONO.DAL_WELNONO.clsWELNONO
    Dim objXmlMsg As New clsXMLMessage
    Dim ObjOmMgr As New OM_MainPage
    Dim objOMan As New SAM.OM.OM_UIMapping
    '***it is TRUE if the page is childpage
    Dim ActionTag As String
    Dim objErr As New WELNONOFRW.FRW.TTErrorHandler.ErrorHandler
    Dim objTdll As New StrManip
    ''' <summary>
    ''' Defaults to False for each new page object, because initializers run again on every request.
    ''' </summary>
    Dim blnHasChildPage As Boolean = False
    ''' <summary>
    ''' Both page names are bare file names with no folder part. The second one matches the file
    ''' this class belongs to.
    ''' </summary>
    Dim StrOpenPageName As String = "UL_UIMapping_View.aspx"
    Dim StrAddPageName As String = "UL_UIMapping_Add.aspx"
#End Region
#End Region


#Region "Controls..."

    'HTML Server Controls
    Protected WithEvents btnChildMnu As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Protected WithEvents fields let Handles clauses attach event handlers. The page framework
    ''' fills each field with the markup control whose ID matches the field name. If a field is
    ''' renamed without renaming its markup ID, the field stays Nothing at run time.
    ''' </summary>
    Protected WithEvents BtnParent As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnClose As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnHome As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnLogout As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnExit As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnHelp As System.Web.UI.HtmlControls.HtmlInputButton

    'Common Controls added in every screen

    Protected WithEvents Xml1 As System.Web.UI.WebControls.Xml
    ''' <summary>
    ''' These fields are bound by the same ID matching as the buttons above. The hidden inputs carry
    ''' values between the browser and the server across postbacks.
    ''' </summary>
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
    Protected WithEvents sbUsrPnl As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbDatePnl As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbOprTag As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbProcess As System.Web.UI.WebControls.Label
    Protected WithEvents HDN_HDU_PK_ID As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnGrdRecStatus As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents btnAddToGRDDetails As System.Web.UI.HtmlControls.HtmlInputButton

    'Screen Controls
    Protected WithEvents CHKAutoCr As System.Web.UI.WebControls.CheckBox
    Protected WithEvents CHKChlnPrnt As System.Web.UI.WebControls.CheckBox
    Protected WithEvents CHKShowApprop As System.Web.UI.WebControls.CheckBox
    Protected WithEvents CHKWOAcct As System.Web.UI.WebControls.CheckBox
    Protected WithEvents DTXTScrId As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' The field type has to match the type of the control declared in the markup with this ID, or
    ''' the binding fails.
    ''' </summary>
    Protected WithEvents GRDDetails As Grid
    Protected WithEvents HDNOpBrId As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDNPk_Id As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents TTFTXTOprtnId As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTOptnID As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTScrId As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTSetlmntId As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' These fields use a custom text control type. The markup must register and declare that same
    ''' type under these IDs for the fields to bind.
    ''' </summary>
    Protected WithEvents TXTGLHeadName As TTtext.FRW.TTtext
    Protected WithEvents TXTOprtnId As TTtext.FRW.TTtext
    Protected WithEvents TXTOprtnName As TTtext.FRW.TTtext
    Protected WithEvents TXTOptnID As TTtext.FRW.TTtext
    Protected WithEvents TXTSetlmntGlHeadName As TTtext.FRW.TTtext
    Protected WithEvents TXTSetlmntId As TTtext.FRW.TTtext
    Protected WithEvents VGRDDetails As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTScrId As System.Web.UI.WebControls.Label
    Protected WithEvents btnHidden As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents divDet As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents divKeyF As System.Web.UI.HtmlControls.HtmlGenericControl

#End Region

#Region " Web Form Designer Generated Code "

    ''' <summary>
    ''' Only calls the base constructor. The compiler runs all the field initializers above right
    ''' after MyBase.New(), so every helper object exists before any page lifecycle event.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'The following placeholder declaration is required by the Web Form Designer.
    Private designerPlaceholderDeclaration As System.Object

#End Region
End Class
End Namespace
