' Declares the server-side state of an ASP.NET page through its fields: helper objects, working
' strings and datasets, flags, two page file names, and the HTML and Web controls bound from the
' markup. The page runs no logic of its own here, and InitializeComponent is empty. ASP.NET builds
' a new page instance for each request, so every field below starts again from its initializer or
' default value on each request and postback. Field initializers run in declaration order while
' the instance is constructed, before any page event.
Imports WELNONOFRW.FRW.TTXMLMessage
Imports WELNONOFRW.FRW.TTErrorHandler
Imports WELNONOFRW.FRW.TTAuditTrail

Namespace WELNONO
Partial Public Class UL_FRWBusnsRulesEnt_View
    Inherits System.Web.UI.Page

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Each New here runs at page construction, so these helper objects are created on every
    ''' request, including postbacks, whether or not they are used.
    ''' </summary>
    Dim objTdll As New WELNONOFRW.FRW.TTDeveloper.StrManip
    Dim objOMan As New WELNONO.SAM.OM.OM_FRWBusnsRulesEnt
    Dim objUIFunctions As New clsUIFunctions
    ''' <summary>
    ''' This line depends on objUIFunctions being initialized on the line above; if it were moved
    ''' above that declaration, the call would be made on Nothing and page construction would fail.
    ''' </summary>
    Dim StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
    Dim strlang As String
    Dim dsXML As New DataSet
    ''' <summary>
    ''' Starts as an empty ERRMSG XML element rather than an empty string.
    ''' </summary>
    Dim StrErrMsg As String = "<ERRMSG></ERRMSG>"
    Dim blnAllowOverride As Boolean = False
    Dim StrRtnErrMsg As String
    Dim StrXmlCaption As String
    Dim StrDetXmlSchema As String
    ''' <summary>
    ''' No New is used here, so this stays Nothing until some code assigns a DataSet; reading it
    ''' first would fail.
    ''' </summary>
    Dim dsFlds As DataSet
    Dim objAudTrl As New DAL_AuditTrial
    Dim objSecurity As New WELNONO.SAM.ClsSecurity
    Dim ObjWELNONO As New WELNONO.DAL_WELNONO.clsWELNONO
    Dim objXmlMsg As New clsXMLMessage
    Dim ObjOmMgr As New OM_MainPage
    ''' <summary>
    ''' Declared without bounds, so the array is Nothing until it is sized or assigned.
    ''' </summary>
    Dim ColnEntVar() As Collection
    Dim StrScrType As String
    Dim objErr As New ErrorHandler
    ''' <summary>
    ''' A Boolean field with no initializer defaults to False, the same as blnHasChildPage set
    ''' explicitly below.
    ''' </summary>
    Dim IsChildPage As Boolean
    ''' <summary>
    ''' ASP.NET assigns a markup control to a protected field whose name matches the control's ID,
    ''' so renaming any of these WithEvents fields without changing the markup leaves the field
    ''' Nothing.
    ''' </summary>
    Protected WithEvents btnChildMnu As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnParent As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnClose As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnHome As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnLogout As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnExit As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnHelp As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btnGetIt As System.Web.UI.HtmlControls.HtmlInputButton
    Dim blnHasChildPage As Boolean = False
    ''' <summary>
    ''' These file names are held as fields, so a renamed .aspx file must be matched here.
    ''' </summary>
    Dim StrOpenPageName As String = "UL_FRWBusnsRulesEnt_View.aspx"
    Dim StrAddPageName As String = "UL_FRWBusnsRulesEnt_Add.aspx"
    Protected WithEvents Xml1 As Global.System.Web.UI.WebControls.Xml
    Protected WithEvents Xml2 As Global.System.Web.UI.WebControls.Xml
    Protected WithEvents msgvalue As System.Web.UI.WebControls.Label
    Protected WithEvents btnGHUHidden As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents HDNCommon As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnPageQryStrVal As System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' The V-prefixed controls mix TextBox and Label types; each field's type must match the
    ''' control declared in the markup with the same ID, or page parsing fails.
    ''' </summary>
    Protected WithEvents VLBLoprtndType As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBNotOperator As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBoprtr As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBRKeyField As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBRKeyFieldSchema As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBRoprtndFldName As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBRoprtndPath As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBRoprtndType As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBSeqOrder As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBSPName As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBSubRuleId As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBSuccessKeyField As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBSuccessMsgFlds As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBSuccessMsgId As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VTXTBRuleId As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VVLBDataType As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VVLBDescription As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VVLBLoprtndFldName As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VVLBLoprtndType As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VVLBoprtr As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VVLBRoprtndFldName As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VVLBRoprtndType As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VVLBSeqOrder As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VVLBSPName As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VVLBSubRuleId As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VVLBSuccessMsgId As Global.System.Web.UI.WebControls.Label

    Protected WithEvents LTXTPGCaption As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTGN_SubRuleDetails As System.Web.UI.WebControls.Label
    Protected WithEvents btnHidden As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Both div fields bind to markup elements marked runat server, so their HtmlGenericControl
    ''' type matches any generic tag with that ID.
    ''' </summary>
    Protected WithEvents divDet As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents divKeyF As System.Web.UI.HtmlControls.HtmlGenericControl

End Class
End Namespace
