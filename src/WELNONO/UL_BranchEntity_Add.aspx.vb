' Holds the server-side state for a web page that adds a branch entity record. Helper objects and
' string settings are created as instance fields, so each request's page instance gets its own
' copies. The protected WithEvents fields are filled by ASP.NET with the markup controls whose IDs
' match. Instance field initializers run in declaration order during construction, after the base
' Page constructor and before the constructor body below, so any initializer that uses another
' field depends on that field being declared above it.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TTControl
Imports WELNONO.SAM_OM
Imports System.Web.UI.HtmlControls.HtmlInputButton
Imports WELNONOFRW.FRW.TTGlobal
Imports WELNONO.SAM_OM.OM_WorkflowProcess
Namespace WELNONO
Partial Public Class UL_BranchEntity_Add
    Inherits System.Web.UI.Page
#Region "General"

#Region "Private Implementation "
    ''' <summary>
    ''' Must stay declared above StrSeperator. VB runs instance initializers top to bottom, so if
    ''' this line moved below, FnGetDelimiter would be called on Nothing and page construction would
    ''' throw a NullReferenceException.
    ''' </summary>
    Dim objUIFunctions As New clsUIFunctions
    ''' <summary>
    ''' Computed once per page instance, at construction, by passing the literal "GetIt" to the
    ''' helper. Every later use in the same request sees this one value.
    ''' </summary>
    Dim StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
    Dim strlang As String
    ''' <summary>
    ''' Starts as a DataSet with no tables, so code reading it must not assume a table exists until
    ''' one is loaded.
    ''' </summary>
    Private dsXML As New DataSet
    ''' <summary>
    ''' Begins as an empty ERRMSG element, a well-formed XML fragment with no content, rather than
    ''' an empty string.
    ''' </summary>
    Dim StrErrMsg As String = "<ERRMSG></ERRMSG>"
    Dim StrRtnErrMsg As String
    Dim StrXmlCaption As String
    Dim StrDetXmlSchema As String
    ''' <summary>
    ''' Explicitly False. An unassigned Boolean field would hold the same default.
    ''' </summary>
    Dim blnAllowOverride As Boolean = False
    ''' <summary>
    ''' Has no initializer, so it is Nothing until assigned. Members such as Tables cannot be
    ''' reached before then.
    ''' </summary>
    Dim dsFlds As DataSet
    ''' <summary>
    ''' Like the other New-initialized helpers here, this object is constructed on every request,
    ''' including postbacks, whether or not it is used.
    ''' </summary>
    Private objAudTrl As New WELNONOFRW.FRW.TTAuditTrail.DAL_AuditTrial
    Private objSecurity As New WELNONO.SAM.ClsSecurity
    Private ObjWELNONO As New WELNONO.DAL_WELNONO.clsWELNONO
    Private objXmlMsg As New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
    Dim ObjOmMgr As New OM_MainPage
    ''' <summary>
    ''' Declared as an array of Collection with no bounds. It is Nothing until a ReDim or an
    ''' assignment gives it elements.
    ''' </summary>
    Dim ColnEntVar() As Collection
    Dim StrScrType As String
    Dim objOMan As New WELNONO.SAM_OM.OM_BranchEntity
    ''' <summary>
    ''' No initializer, so it starts False in each new page instance. Its value does not carry over
    ''' between requests unless restored from posted or stored data.
    ''' </summary>
    Dim IsChildPage As Boolean
    Dim ActionTag As String
    Dim objErr As New WELNONOFRW.FRW.TTErrorHandler.ErrorHandler
    Dim objTdll As New WELNONOFRW.FRW.TTDeveloper.StrManip
    ''' <summary>
    ''' Explicitly False, the same value IsChildPage gets by default.
    ''' </summary>
    Dim blnHasChildPage As Boolean = False
    ''' <summary>
    ''' Plain file names with no folder part, kept as instance strings rather than constants.
    ''' </summary>
    Private StrOpenPageName As String = "UL_BranchEntity_View.aspx"
    Private StrAddPageName As String = "UL_BranchEntity_Add.aspx"


#Region "Toolbar"
    ''' <summary>
    ''' WithEvents lets Handles clauses attach to these buttons' events. The fields are Protected so
    ''' that the class compiled from the markup, which derives from this one, can assign them. A
    ''' field whose ID is absent from the markup stays Nothing.
    ''' </summary>
    Protected WithEvents btnChildMnu As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnParent As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnClose As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnHome As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnLogout As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnExit As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnHelp As System.Web.UI.HtmlControls.HtmlInputButton

#End Region
#Region "Global Captions"


#End Region
#End Region
#Region "Toolbar"
    ''' <summary>
    ''' Fields in this group bind to markup controls by matching ID. A rename on either side leaves
    ''' the field Nothing at run time.
    ''' </summary>
    Protected WithEvents btnGetIt As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Xml1 As System.Web.UI.WebControls.Xml
    Protected WithEvents Xml2 As System.Web.UI.WebControls.Xml
    Protected WithEvents msgvalue As System.Web.UI.WebControls.Label
    Protected WithEvents btnGHUHidden As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' HtmlInputHidden values travel in the posted form, so their contents come back from the
    ''' browser on each postback rather than from server state.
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
    Protected WithEvents Hdnxml As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdndt As System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' Label and table-cell fields like these are set by markup binding. Their content is rendered
    ''' into the page on each request.
    ''' </summary>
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

#End Region

    ''' <summary>
    ''' Each control in this group follows the same binding rule: the field name must equal the
    ''' control ID in the markup.
    ''' </summary>
    Protected WithEvents ADDADDRESS As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' DropDownList fields keep their items across postbacks through view state when it is enabled.
    ''' The selected value comes from the posted form.
    ''' </summary>
    Protected WithEvents CBOBrLCy As System.Web.UI.WebControls.DropDownList
    Protected WithEvents CBOBrType As System.Web.UI.WebControls.DropDownList
    Protected WithEvents CBOCategory As System.Web.UI.WebControls.DropDownList
    Protected WithEvents CBOGrade As System.Web.UI.WebControls.DropDownList
    Protected WithEvents CBOIsParent As System.Web.UI.WebControls.DropDownList
    Protected WithEvents CBOLowLevel As System.Web.UI.WebControls.DropDownList
    Protected WithEvents CBOStatFlg As System.Web.UI.WebControls.DropDownList
    Protected WithEvents CBOTBAType As System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' Standard TextBox, unlike the TTtext fields below, which are a separate control type with
    ''' their own members.
    ''' </summary>
    Protected WithEvents DTXTBrId As System.Web.UI.WebControls.TextBox
    Protected WithEvents HDNIsAddControl As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDNIsReadOnly As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDNOprBrID As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents LADDADDRESS As System.Web.UI.WebControls.Label
    Protected WithEvents LCBOBrLCy As System.Web.UI.WebControls.Label
    Protected WithEvents LCBOBrType As System.Web.UI.WebControls.Label
    Protected WithEvents LCBOCategory As System.Web.UI.WebControls.Label
    Protected WithEvents LCBOGrade As System.Web.UI.WebControls.Label
    Protected WithEvents LCBOIsParent As System.Web.UI.WebControls.Label
    Protected WithEvents LCBOLowLevel As System.Web.UI.WebControls.Label
    Protected WithEvents LCBOStatFlg As System.Web.UI.WebControls.Label
    Protected WithEvents LCBOTBAType As System.Web.UI.WebControls.Label
    Protected WithEvents LTTDDtofBegin_TEXT As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTAlterBrId As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTBrId As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTBrLimit As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTBrManager As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTBrMICR As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTBrName As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTBrRefCode As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTDesignation As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTHLevel As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTStatutoryId As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The declared type must match the control's type in the markup, or the assignment fails when
    ''' the page is built.
    ''' </summary>
    Protected WithEvents TTDDtofBegin As TTDateWeb.TTControl.TTDateWeb
    Protected WithEvents TTFTXTBrId As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTBrManager As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTBrName As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTDesignation As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTHLevel As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TXTAlterBrId As TTtext.FRW.TTtext
    Protected WithEvents TXTBrId As TTtext.FRW.TTtext
    Protected WithEvents TXTBrLimit As TTtext.FRW.TTtext
    Protected WithEvents TXTBrManager As TTtext.FRW.TTtext
    Protected WithEvents TXTBrMICR As TTtext.FRW.TTtext
    Protected WithEvents TXTBrName As TTtext.FRW.TTtext
    Protected WithEvents TXTBrRefCode As TTtext.FRW.TTtext
    Protected WithEvents TXTDesignation As TTtext.FRW.TTtext
    Protected WithEvents TXTHLevel As TTtext.FRW.TTtext
    Protected WithEvents TXTStatutoryId As TTtext.FRW.TTtext
    Protected WithEvents VADDADDRESS As System.Web.UI.WebControls.Label
    Protected WithEvents VCBOBrType As System.Web.UI.WebControls.Label
    Protected WithEvents VCBOCategory As System.Web.UI.WebControls.Label
    Protected WithEvents VCBOGrade As System.Web.UI.WebControls.Label
    Protected WithEvents VCBOIsParent As System.Web.UI.WebControls.Label
    Protected WithEvents VCBOLowLevel As System.Web.UI.WebControls.Label
    Protected WithEvents VCBOStatFlg As System.Web.UI.WebControls.Label
    Protected WithEvents VCBOTBAType As System.Web.UI.WebControls.Label
    Protected WithEvents VTTDDtofBegin_TEXT As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTBrId As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTBrManager As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTBrName As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTDesignation As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTHLevel As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTPGCaption As System.Web.UI.WebControls.Label
    Protected WithEvents btnHidden As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents divDet As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents divKeyF As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents LTxtGlhead As System.Web.UI.WebControls.Label
    Protected WithEvents TxtGlhead As TTtext.FRW.TTtext
    Protected WithEvents VTxtGlhead As System.Web.UI.WebControls.Label

    ''' <summary>
    ''' Plain Object field with no initializer. It holds Nothing.
    ''' </summary>
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' The class compiled from the markup calls this parameterless constructor through its own. The
    ''' empty body still runs after all the field initializers above.
    ''' </summary>
    Public Sub New()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

#End Region
End Class
End Namespace
