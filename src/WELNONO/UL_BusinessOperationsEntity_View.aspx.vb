' Code-behind for a view page: it declares the page's server controls and the helper objects each
' page instance uses. Fields with WithEvents let event handlers attach to these controls through
' Handles clauses. Field initializers run in declaration order when the page is constructed.
' Because ASP.NET builds a new page instance for each request, every field below starts fresh on
' every request. The order matters wherever one initializer depends on another.
Imports Core.Data
Imports System.Web.UI


Namespace WELNONO
Partial Public Class UL_BusinessOperationsEntity_View
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each HtmlInputButton is declared WithEvents, so a handler can be bound to its ServerClick
    ''' event.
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
    ''' <summary>
    ''' Most fields form groups that share one suffix, for example the text box VLBPrdID and the
    ''' labels LVLBPrdID and VVLBPrdID.
    ''' </summary>
    Protected WithEvents LVLBPrdID As System.Web.UI.WebControls.Label
    Protected WithEvents LVLBSeqNo As System.Web.UI.WebControls.Label
    Protected WithEvents LVLBSetlmntId As System.Web.UI.WebControls.Label
    Protected WithEvents LVLBSetlmntName As System.Web.UI.WebControls.Label
    Protected WithEvents LVLBSNo As System.Web.UI.WebControls.Label
    Protected WithEvents LVLBVchType As System.Web.UI.WebControls.Label
    Protected WithEvents TTFTXTOprtnId As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Unlike the other inputs, this field uses a custom text control type instead of a standard
    ''' TextBox.
    ''' </summary>
    Protected WithEvents TXTOprtnId As TTtext.FRW.TTtext
    Protected WithEvents VCBOGLHeadIdCD As System.Web.UI.WebControls.Label
    Protected WithEvents VGRDOperationDetails As System.Web.UI.WebControls.Label
    Protected WithEvents VGRDSettlementDetails As System.Web.UI.WebControls.Label
    Protected WithEvents VLBGLHeadGrp As System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBGLHeadId As System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBGLHeadId_SAM_tBusnsSetlmntOptns As System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBGLHeadIdCD_SAM_tBusnsSetlmntOptns As System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBGLHeadName As System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBIDHId As System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBOprtnName As System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBOprtnTypeID As System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBOptnID As System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBOptnType As System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBOptnTypeId As System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBPrdID As System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBSeqNo As System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBSetlmntId As System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBSetlmntName As System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBSNo As System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBVchType As System.Web.UI.WebControls.TextBox
    Protected WithEvents VTXTOprtnId As System.Web.UI.WebControls.Label
    Protected WithEvents VVLBGLHeadGrp As System.Web.UI.WebControls.Label
    Protected WithEvents VVLBGLHeadId As System.Web.UI.WebControls.Label
    Protected WithEvents VVLBGLHeadId_SAM_tBusnsSetlmntOptns As System.Web.UI.WebControls.Label
    Protected WithEvents VVLBGLHeadIdCD_SAM_tBusnsSetlmntOptns As System.Web.UI.WebControls.Label
    Protected WithEvents VVLBGLHeadName As System.Web.UI.WebControls.Label
    Protected WithEvents VVLBOprtnTypeID As System.Web.UI.WebControls.Label
    Protected WithEvents VVLBOptnType As System.Web.UI.WebControls.Label
    Protected WithEvents VVLBOptnTypeId As System.Web.UI.WebControls.Label
    Protected WithEvents VVLBPrdID As System.Web.UI.WebControls.Label
    Protected WithEvents VVLBSeqNo As System.Web.UI.WebControls.Label
    Protected WithEvents VVLBSetlmntId As System.Web.UI.WebControls.Label
    Protected WithEvents VVLBSetlmntName As System.Web.UI.WebControls.Label

    Protected WithEvents LTXTPGCaption As System.Web.UI.WebControls.Label
    Protected WithEvents btnHidden As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents divDet As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents divKeyF As System.Web.UI.HtmlControls.HtmlGenericControl


    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' This line must stay above StrSeperator. That initializer calls FnGetDelimiter on
    ''' objUIFunctions, and if the two were swapped, the call would run on Nothing and fail while
    ''' the page is being constructed.
    ''' </summary>
    Dim objUIFunctions As New clsUIFunctions
    Dim StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
    Dim strlang As String
    Dim dsXML As New DataSet
    ''' <summary>
    ''' The error message starts as an empty ERRMSG XML element instead of an empty string.
    ''' </summary>
    Dim StrErrMsg As String = "<ERRMSG></ERRMSG>"
    ''' <summary>
    ''' Overriding starts disabled for each request and turns on only if later code sets it.
    ''' </summary>
    Dim blnAllowOverride As Boolean = False
    Dim StrRtnErrMsg As String
    Dim StrXmlCaption As String
    Dim StrDetXmlSchema As String
    ''' <summary>
    ''' Unlike dsXML, this DataSet is not created here and stays Nothing until something assigns it.
    ''' </summary>
    Dim dsFlds As DataSet

    ''' <summary>
    ''' Audit, security, data-access and XML-message helpers are created once per page instance.
    ''' They are not shared across requests.
    ''' </summary>
    Dim objAudTrl As New WELNONOFRW.FRW.TTAuditTrail.DAL_AuditTrial
    Dim objSecurity As New WELNONO.SAM.ClsSecurity
    Dim ObjWELNONO As New WELNONO.DAL_WELNONO.clsWELNONO
    Dim objXmlMsg As New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
    Private ObjOmMgr As New OM_MainPage
    ''' <summary>
    ''' This is an array of Collection with no size given, so it holds nothing until it is allocated
    ''' with ReDim.
    ''' </summary>
    Private ColnEntVar() As Collection
    Dim StrScrType As String
    Dim objErr As New WELNONOFRW.FRW.TTErrorHandler.ErrorHandler
    Dim IsChildPage As Boolean

    Dim objTdll As New WELNONOFRW.FRW.TTDeveloper.StrManip
    Dim objOMan As New WELNONO.SAM.OM.OM_BusinessOperationsMaster
    Dim blnHasChildPage As Boolean = False
    ''' <summary>
    ''' These file names are plain string literals, so renaming either .aspx file means changing the
    ''' matching value here.
    ''' </summary>
    Dim StrOpenPageName As String = "UL_BusinessOperationsEntity_View.aspx"
    Dim StrAddPageName As String = "UL_BusinessOperationsEntity_Add.aspx"

    ''' <summary>
    ''' In Visual Basic the field initializers above run right after this MyBase.New call, before
    ''' the rest of the constructor body.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

End Class
End Namespace
