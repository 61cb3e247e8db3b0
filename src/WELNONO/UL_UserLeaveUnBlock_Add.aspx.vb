' Holds the server-side state of an ASP.NET page: helper and data-access objects, typed references
' to the page's server controls, and a few flags and page-name strings. Field initializers run in
' declaration order each time ASP.NET builds a new page instance for a request, so these helpers
' are recreated per request rather than shared between requests. The runtime binds each control
' field to the control with the same ID in the page markup, so renaming a field means renaming
' that control too.
Imports System.Xml
Imports WELNONOFRW.FRW
Imports WELNONOFRW.FRW.TTAuditTrail
Imports WELNONOFRW.FRW.TTXMLMessage
Imports WELNONO.SAM.OM
Imports WELNONO.SAM
Namespace WELNONO
Partial Public Class UL_UserLeaveUnBlock_Add : Inherits System.Web.UI.Page
    Dim objUIFunctions As New clsUIFunctions
    ''' <summary>
    ''' Initializers run top to bottom, so this depends on objUIFunctions being declared above it.
    ''' If the two lines are swapped, the call runs on Nothing and page construction fails with a
    ''' NullReferenceException.
    ''' </summary>
    Dim StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
    Dim strlang As String
    Dim dsXML As New DataSet
    ''' <summary>
    ''' Starts as an empty ERRMSG element rather than Nothing, so code reading it before any error
    ''' is recorded still gets well-formed XML.
    ''' </summary>
    Dim StrErrMsg As String = "<ERRMSG></ERRMSG>"
    ''' <summary>
    ''' Defaults to False until code on the page sets it.
    ''' </summary>
    Dim blnAllowOverride As Boolean = False
    Dim StrRtnErrMsg As String
    Dim StrXmlCaption As String
    Dim StrDetXmlSchema As String
    ''' <summary>
    ''' Unlike dsXML, this is not instantiated, so it stays Nothing until a DataSet is assigned.
    ''' Using it before that throws.
    ''' </summary>
    Dim dsFlds As DataSet
    ''' <summary>
    ''' Like the other New fields, this object is created per page instance and is gone after the
    ''' request that created it.
    ''' </summary>
    Dim objAudTrl As New DAL_AuditTrial
    Dim objSecurity As New ClsSecurity

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    ''' <summary>
    ''' These fields are Protected so the page class generated from the markup can assign them.
    ''' WithEvents lets handlers attach to them through Handles clauses.
    ''' </summary>
    Protected WithEvents btnChildMnu As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnParent As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnClose As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnHome As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnLogout As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnExit As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnHelp As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btnGetIt As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Xml1 As System.Web.UI.WebControls.Xml
    Protected WithEvents Xml2 As System.Web.UI.WebControls.Xml
    Protected WithEvents msgvalue As System.Web.UI.WebControls.Label
    Protected WithEvents btnGHUHidden As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' HtmlInputHidden values travel in the posted form, so these fields carry values between
    ''' client script and server code across postbacks.
    ''' </summary>
    Protected WithEvents HDNCommon As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnDynTlBrChange As System.Web.UI.HtmlControls.HtmlInputHidden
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
    Protected WithEvents HDNOprBrID As System.Web.UI.HtmlControls.HtmlInputHidden
    'STARTCODE---For Display Company Branch and User in Header---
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
    'ENDCODE-Added for Brnach Code and Branch Name Selection
    Protected WithEvents TTFTXTBrId As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' TXTBrId, TXTEmpId, TXTUsrID and TXTDefaultRoleId each have a matching L and V Label, a D
    ''' TextBox and a TTF button among these fields. TXTUsrName has only L and V labels, with no D
    ''' TextBox or TTF button.
    ''' </summary>
    Protected WithEvents TXTDefaultRoleId As TTtext.FRW.TTtext
    Protected WithEvents TTFTXTUsrID As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents CHKBlocked As System.Web.UI.WebControls.CheckBox
    Protected WithEvents VTXTEmpId As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTBrId As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTDefaultRoleId As System.Web.UI.WebControls.Label
    Protected WithEvents DTXTDefaultRoleId As System.Web.UI.WebControls.TextBox
    Protected WithEvents TXTEmpId As TTtext.FRW.TTtext
    Protected WithEvents DTXTUsrID As System.Web.UI.WebControls.TextBox
    Protected WithEvents LTXTUsrID As System.Web.UI.WebControls.Label
    Protected WithEvents TXTBrId As TTtext.FRW.TTtext
    Protected WithEvents LTXTBrId As System.Web.UI.WebControls.Label
    Protected WithEvents DTXTEmpId As System.Web.UI.WebControls.TextBox
    Protected WithEvents TTFTXTEmpId As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents LCHKBlocked As System.Web.UI.WebControls.Label
    Protected WithEvents TXTUsrName As TTtext.FRW.TTtext
    Protected WithEvents LTXTEmpId As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTUsrName As System.Web.UI.WebControls.Label
    Protected WithEvents TTAUsrRoleId As TTAssignValue
    Protected WithEvents LTXTDefaultRoleId As System.Web.UI.WebControls.Label
    Protected WithEvents DTXTBrId As System.Web.UI.WebControls.TextBox
    Protected WithEvents LTTDFromDate_TEXT As System.Web.UI.WebControls.Label
    Protected WithEvents LTTDToDate_TEXT As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Each date control has an L label and a V label declared alongside it with a _TEXT suffix.
    ''' </summary>
    Protected WithEvents TTDFromDate As TTDateWeb.TTControl.TTDateWeb
    Protected WithEvents TTDToDate As TTDateWeb.TTControl.TTDateWeb
    Protected WithEvents VTTDFromDate_TEXT As System.Web.UI.WebControls.Label
    Protected WithEvents VTTDToDate_TEXT As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Paired with the LCBOBlockStatus label, just as CHKBlocked is paired with LCHKBlocked.
    ''' </summary>
    Protected WithEvents CBOBlockStatus As System.Web.UI.WebControls.DropDownList
    Protected WithEvents LCBOBlockStatus As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' A hidden input like the others, so its value round-trips with each postback.
    ''' </summary>
    Protected WithEvents HDNKeyFields As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents TTFTXTDefaultRoleId As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TXTUsrID As TTtext.FRW.TTtext
    Protected WithEvents VTXTUsrID As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTUsrName As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTPGCaption As System.Web.UI.WebControls.Label
    Protected WithEvents btnHidden As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents divDet As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents divKeyF As System.Web.UI.HtmlControls.HtmlGenericControl
    Private designerPlaceholderDeclaration As System.Object
#End Region
#Region "Common Variable Declaration"
    Dim ObjWELNONO As New DAL_WELNONO.clsWELNONO
    Dim objXmlMsg As New clsXMLMessage

    Dim ObjOmMgr As New OM_MainPage
    ''' <summary>
    ''' An array declared without a size, so it is Nothing until ReDim or an assignment gives it
    ''' elements. Indexing it earlier throws.
    ''' </summary>
    Dim ColnEntVar() As Collection

    Dim objOMan As New OM_UserLeaveUnBlock
    ''' <summary>
    ''' Both IsChildPage and ActionTag start at their defaults, False and Nothing, until code on the
    ''' page sets them.
    ''' </summary>
    Dim IsChildPage As Boolean
    Dim ActionTag As String
    Dim objErr As New TTErrorHandler.ErrorHandler
    Dim objTdll As New TTDeveloper.StrManip
    ''' <summary>
    ''' Defaults to False until code on the page sets it.
    ''' </summary>
    Dim blnHasChildPage As Boolean = False
    ''' <summary>
    ''' StrOpenPageName and StrAddPageName both hold this page's own file name. If the .aspx file is
    ''' renamed, both strings must change with it.
    ''' </summary>
    Dim StrOpenPageName As String = "UL_UserLeaveUnBlock_Add.aspx"
    Dim StrAddPageName As String = "UL_UserLeaveUnBlock_Add.aspx"
#End Region

End Class
End Namespace
