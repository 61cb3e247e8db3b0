' Holds the per-request state of an ASP.NET Web Forms page: helper objects created with each page
' instance, string, flag and dataset fields, and server-side references to the page's HTML and web
' controls. Field initializers run in declaration order when the page object is built, so
' initializers may use fields declared above them. Controls are declared WithEvents, so event
' handlers can bind to them with Handles clauses. InitializeComponent is empty, so construction
' does nothing beyond the field initializers.
Namespace WELNONO
Partial Public Class UL_ChrgBOLnk_Add
    Inherits System.Web.UI.Page
#Region "Class Global Declarations"
    ''' <summary>
    ''' This must stay declared before StrSeperator, because that field's initializer calls into
    ''' this object and would get Nothing if the order were swapped.
    ''' </summary>
    Dim objUIFunctions As New clsUIFunctions
    ''' <summary>
    ''' The delimiter is fetched by calling FnGetDelimiter with "GetIt" while the page is being
    ''' constructed. ASP.NET builds a new page instance for each request, so this call runs on every
    ''' request.
    ''' </summary>
    Dim StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
    Dim strlang As String
    Dim dsXML As New DataSet
    ''' <summary>
    ''' Starts as an empty ERRMSG element, so anything reading it before an error is recorded gets
    ''' well-formed XML with no message text.
    ''' </summary>
    Dim StrErrMsg As String = "<ERRMSG></ERRMSG>"
    ''' <summary>
    ''' Override is off until code explicitly sets it to True.
    ''' </summary>
    Dim blnAllowOverride As Boolean = False
    Dim StrRtnErrMsg As String
    Dim StrXmlCaption As String
    Dim StrDetXmlSchema As String
    Dim dsFlds As DataSet
    ''' <summary>
    ''' These helper objects are created with New for each page instance and are not shared between
    ''' requests.
    ''' </summary>
    Dim objAudTrl As New WELNONOFRW.FRW.TTAuditTrail.DAL_AuditTrial
    Dim objSecurity As New WELNONO.SAM.ClsSecurity
    Dim ObjWELNONO As New WELNONO.DAL_WELNONO.clsWELNONO
    Dim objXmlMsg As New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
    Dim ObjOmMgr As New OM_MainPage
    ''' <summary>
    ''' This is a declared but unsized array of Collection, so it is Nothing until assigned.
    ''' Indexing it before that throws a NullReferenceException.
    ''' </summary>
    Dim ColnEntVar() As Collection
    Dim StrScrType As String
    Dim objOMan As New OM_ChrgBOLnk
    ''' <summary>
    ''' Defaults to False like blnHasChildPage below. The only difference is that this one has no
    ''' explicit initializer.
    ''' </summary>
    Dim IsChildPage As Boolean
    Dim ActionTag As String
    Dim objErr As New WELNONOFRW.FRW.TTErrorHandler.ErrorHandler
    Dim objTdll As New WELNONOFRW.FRW.TTDeveloper.StrManip()
    Private blnHasChildPage As Boolean = False
    ''' <summary>
    ''' StrOpenPageName names the matching view page, and StrAddPageName names this page itself.
    ''' </summary>
    Dim StrOpenPageName As String = "UL_ChrgBOLnk_View.aspx"
    Dim StrAddPageName As String = "UL_ChrgBOLnk_Add.aspx"
#End Region


    ''' <summary>
    ''' When the page is parsed, ASP.NET assigns each control in the markup to the protected field
    ''' whose name matches its ID. A field with no matching ID stays Nothing.
    ''' </summary>
    Protected WithEvents btnChildMnu As System.Web.UI.HtmlControls.HtmlInputButton

    Protected WithEvents BtnParent As System.Web.UI.HtmlControls.HtmlInputButton

    Protected WithEvents BtnClose As System.Web.UI.HtmlControls.HtmlInputButton

    Protected WithEvents BtnHome As System.Web.UI.HtmlControls.HtmlInputButton

    Protected WithEvents BtnLogout As System.Web.UI.HtmlControls.HtmlInputButton

    Protected WithEvents BtnExit As System.Web.UI.HtmlControls.HtmlInputButton

    Protected WithEvents BtnHelp As System.Web.UI.HtmlControls.HtmlInputButton

    Protected WithEvents btnGetIt As System.Web.UI.HtmlControls.HtmlInputButton

    ''' <summary>
    ''' Xml1 and Xml2 are Xml web controls, which render XML content on the page.
    ''' </summary>
    Protected WithEvents Xml1 As System.Web.UI.WebControls.Xml

    Protected WithEvents Xml2 As System.Web.UI.WebControls.Xml

    Protected WithEvents msgvalue As System.Web.UI.WebControls.Label

    Protected WithEvents btnGHUHidden As System.Web.UI.HtmlControls.HtmlInputButton

    ''' <summary>
    ''' Hidden inputs carry values through the browser and back on each postback, so they hold
    ''' client-side state between requests.
    ''' </summary>
    Protected WithEvents HDNCommon As System.Web.UI.HtmlControls.HtmlInputHidden

    Protected WithEvents HdnPageQryStrVal As System.Web.UI.HtmlControls.HtmlInputHidden

    Protected WithEvents HdnScrType As System.Web.UI.HtmlControls.HtmlInputHidden

    Protected WithEvents HdnErrMsgvalue As System.Web.UI.HtmlControls.HtmlInputHidden

    Protected WithEvents btnHdnErrMsg As System.Web.UI.HtmlControls.HtmlInputButton

    Protected WithEvents txtGetIt As System.Web.UI.HtmlControls.HtmlInputText

    Protected WithEvents btnToolHidden As System.Web.UI.HtmlControls.HtmlInputButton

    Protected WithEvents ToolTxt As System.Web.UI.HtmlControls.HtmlInputHidden

    Protected WithEvents PrevToolTxt As System.Web.UI.HtmlControls.HtmlInputHidden

    Protected WithEvents HdnErrMsgTxt As System.Web.UI.HtmlControls.HtmlInputHidden

    Protected WithEvents HdnMenuID As System.Web.UI.HtmlControls.HtmlInputHidden

    Protected WithEvents HdnScreenID As System.Web.UI.HtmlControls.HtmlInputHidden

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

    Protected WithEvents HdnStrTag As System.Web.UI.HtmlControls.HtmlInputHidden

    Protected WithEvents hdnGrdRecStatus As System.Web.UI.HtmlControls.HtmlInputHidden

    Protected WithEvents LCHKAllowSingleTime As System.Web.UI.WebControls.Label

    Protected WithEvents LCHKIsAdjChrg As System.Web.UI.WebControls.Label

    ''' <summary>
    ''' The L-prefixed labels and the V-prefixed labels below are bound by ID like every other
    ''' control field.
    ''' </summary>
    Protected WithEvents LTXTAcctID As System.Web.UI.WebControls.Label

    Protected WithEvents LTXTAmtCalcSPName As System.Web.UI.WebControls.Label

    Protected WithEvents LTXTAppAcctSPName As System.Web.UI.WebControls.Label

    Protected WithEvents LTXTChargeId As System.Web.UI.WebControls.Label

    Protected WithEvents LTXTChrgBOID As System.Web.UI.WebControls.Label

    Protected WithEvents LTXTDaysCalcSPName As System.Web.UI.WebControls.Label

    Protected WithEvents LTXTMnsCalcSPName As System.Web.UI.WebControls.Label

    Protected WithEvents LTXTPrdChrgID As System.Web.UI.WebControls.Label

    Protected WithEvents LTXTPrdID As System.Web.UI.WebControls.Label

    Protected WithEvents LTXTYrsCalcSPName As System.Web.UI.WebControls.Label

    Protected WithEvents VGRDChrgDetls As System.Web.UI.WebControls.Label

    Protected WithEvents VTXTChargeId As System.Web.UI.WebControls.Label

    Protected WithEvents VTXTChrgBOID As System.Web.UI.WebControls.Label

    Protected WithEvents VTXTPrdChrgID As System.Web.UI.WebControls.Label

    Protected WithEvents VTXTPrdID As System.Web.UI.WebControls.Label

    Protected WithEvents LTXTPGCaption As System.Web.UI.WebControls.Label

    Protected WithEvents LTXTGN_ As System.Web.UI.WebControls.Label

    Protected WithEvents btnHidden As System.Web.UI.HtmlControls.HtmlInputButton

    ''' <summary>
    ''' divDet and divKeyF are generic HTML containers, so server code can show, hide or fill them
    ''' as one unit.
    ''' </summary>
    Protected WithEvents divDet As System.Web.UI.HtmlControls.HtmlGenericControl

    Protected WithEvents divKeyF As System.Web.UI.HtmlControls.HtmlGenericControl

#Region " Web Form Designer Generated Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

#End Region

End Class
End Namespace
