' Declares the server controls and per-instance state behind a web form that captures a user ID, a
' start and end time for each day of the week, a holiday-access checkbox and a grid, plus hidden
' inputs and buttons that travel with each postback. ASP.NET creates a new page object for every
' request, so every field initializer below runs once per request when the page is constructed.
' Initializers run in the order they are written, and StrSeperator reads objUIFunctions, so these
' two declarations must keep their relative order. The constructor adds nothing beyond the base
' call.
Imports System.Xml
Imports System.Drawing
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports WELNONOFRW.FRW.TTErrorHandler
Imports WELNONOFRW.FRW
Imports WELNONOFRW.FRW.TTDeveloper
Imports System.Data.SqlClient
Imports System.Data

Namespace WELNONO
Partial Public Class UL_UserTimeRestriction_Add : Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    ''' <summary>
    ''' WithEvents lets a handler attach to any of these controls through a Handles clause, and
    ''' ASP.NET fills each Protected field from the markup control whose ID matches the field name
    ''' exactly. Renaming a field or a markup ID alone leaves that field Nothing at run time.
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
    ''' Hidden inputs keep their Value across postbacks because the browser posts them back with the
    ''' form, so state placed here survives between requests while ordinary fields do not.
    ''' </summary>
    Protected WithEvents HDNCommon As Global.System.Web.UI.HtmlControls.HtmlInputHidden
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
    Protected WithEvents HdnDynTlBrChange As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDN_URL As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnGrdRecStatus As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents btnAddToGRDADDRESS As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents CHKAllowHolidayAccess As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents DTXTUsrId As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Grid comes from one of the imported namespaces rather than System.Web.UI.WebControls, so its
    ''' members are those of that type.
    ''' </summary>
    Protected WithEvents GRDADDRESS As Grid
    Protected WithEvents HDNHdnOprBrId As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' The L-prefixed labels match the input fields by suffix, for example LTIMMondayStartTime with
    ''' TIMMondayStartTime and LTXTUsrId with TXTUsrId.
    ''' </summary>
    Protected WithEvents LCHKAllowHolidayAccess As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTIMFridayEndTime As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTIMFridayStartTime As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTIMMondayEndTime As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTIMMondayStartTime As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTIMSaturdayEndTime As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTIMSaturdayStartTime As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTIMSundayEndTime As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTIMSundayStartTime As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTIMThursdayEndTime As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTIMThursdayStartTime As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTIMTuesdayEndTime As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTIMTuesdayStartTime As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTIMWednesdayEndTime As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTIMWednesdayStartTime As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTUsrId As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Fourteen TTtext inputs, one start and one end box for each of the seven days, are declared
    ''' in alphabetical rather than weekday order.
    ''' </summary>
    Protected WithEvents TIMFridayEndTime As TTtext.FRW.TTtext
    Protected WithEvents TIMFridayStartTime As TTtext.FRW.TTtext
    Protected WithEvents TIMMondayEndTime As TTtext.FRW.TTtext
    Protected WithEvents TIMMondayStartTime As TTtext.FRW.TTtext
    Protected WithEvents TIMSaturdayEndTime As TTtext.FRW.TTtext
    Protected WithEvents TIMSaturdayStartTime As TTtext.FRW.TTtext
    Protected WithEvents TIMSundayEndTime As TTtext.FRW.TTtext
    Protected WithEvents TIMSundayStartTime As TTtext.FRW.TTtext
    Protected WithEvents TIMThursdayEndTime As TTtext.FRW.TTtext
    Protected WithEvents TIMThursdayStartTime As TTtext.FRW.TTtext
    Protected WithEvents TIMTuesdayEndTime As TTtext.FRW.TTtext
    Protected WithEvents TIMTuesdayStartTime As TTtext.FRW.TTtext
    Protected WithEvents TIMWednesdayEndTime As TTtext.FRW.TTtext
    Protected WithEvents TIMWednesdayStartTime As TTtext.FRW.TTtext
    Protected WithEvents TTFTXTUsrId As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TXTUsrId As TTtext.FRW.TTtext
    Protected WithEvents VGRDADDRESS As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The V-prefixed labels use the same suffixes as the inputs, covering TXTUsrId, GRDADDRESS and
    ''' all fourteen time boxes.
    ''' </summary>
    Protected WithEvents VTIMFridayEndTime As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTIMFridayStartTime As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTIMMondayEndTime As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTIMMondayStartTime As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTIMSaturdayEndTime As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTIMSaturdayStartTime As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTIMSundayEndTime As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTIMSundayStartTime As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTIMThursdayEndTime As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTIMThursdayStartTime As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTIMTuesdayEndTime As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTIMTuesdayStartTime As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTIMWednesdayEndTime As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTIMWednesdayStartTime As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTUsrId As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTPGCaption As Global.System.Web.UI.WebControls.Label
    Protected WithEvents btnHidden As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents divDet As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents divKeyF As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

#End Region

#Region "                Variable Declaration                "
    ''' <summary>
    ''' This must stay declared above StrSeperator. If the order were swapped, objUIFunctions would
    ''' still be Nothing when StrSeperator's initializer ran, and constructing the page would throw
    ''' a NullReferenceException.
    ''' </summary>
    Private objUIFunctions As New clsUIFunctions
    ''' <summary>
    ''' The delimiter is looked up once per page instance with the key "GetIt" and then kept for the
    ''' rest of the request.
    ''' </summary>
    Private StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
    Private strlang As String
    ''' <summary>
    ''' Dim at class level declares a Private field in Visual Basic. Unlike dsFlds, this DataSet is
    ''' created up front, so it is never Nothing when first read.
    ''' </summary>
    Dim dsXML As New DataSet
    ''' <summary>
    ''' Starts as an empty ERRMSG element rather than an empty string, so it is already well-formed
    ''' XML before any message is added.
    ''' </summary>
    Private StrErrMsg As String = "<ERRMSG></ERRMSG>"
    ''' <summary>
    ''' Defaults to False on every request because fields are not carried across postbacks.
    ''' </summary>
    Private blnAllowOverride As Boolean = False
    Private StrRtnErrMsg As String
    Private StrXmlCaption As String
    Private StrDetXmlSchema As String
    ''' <summary>
    ''' No initializer, so this stays Nothing until some code assigns it.
    ''' </summary>
    Private dsFlds As DataSet
    Private objAudTrl As New WELNONOFRW.FRW.TTAuditTrail.DAL_AuditTrial
    Private objSecurity As New WELNONO.SAM.ClsSecurity
    Private ObjWELNONO As New WELNONO.DAL_WELNONO.clsWELNONO
    Private objXmlMsg As New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
    Private ObjOmMgr As New OM_MainPage
    ''' <summary>
    ''' Declares an array of Collection without allocating it, so the array itself is Nothing until
    ''' assigned a size.
    ''' </summary>
    Private ColnEntVar() As Collection
    Private objOMan As New SAM.OM.OMUTRestriction
    Private IsChildPage As Boolean
    Private ActionTag As String
    Private objErr As New WELNONOFRW.FRW.TTErrorHandler.ErrorHandler
    Private objTdll As New WELNONOFRW.FRW.TTDeveloper.StrManip
    ''' <summary>
    ''' Defaults to False on each new request.
    ''' </summary>
    Private blnHasChildPage As Boolean = False
    ''' <summary>
    ''' Both page names are bare file names, so any redirect or link built from them resolves
    ''' relative to the current request's folder.
    ''' </summary>
    Private StrOpenPageName As String = "UL_UserTimeRestriction_View.aspx"
    Private StrAddPageName As String = "UL_UserTimeRestriction_Add.aspx"
#End Region

    ''' <summary>
    ''' Visual Basic runs the instance field initializers above right after MyBase.New returns, so
    ''' every helper object is created before any page event fires.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

End Class
End Namespace
