' Declares the server-side state of an ASP.NET page that inherits System.Web.UI.Page. This state
' includes references to its HTML input buttons, labels, generic containers and TTtext inputs,
' plus page-level helper objects and settings. Field initializers run in declaration order before
' the constructor body, so each page instance gets its own fresh helper objects and default
' values. The only two methods, InitializeComponent and the constructor, have empty bodies.
Imports System
Imports System.Web
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Data
Imports System.Xml
Imports TTDataAccess.DAL
Imports TTDataAccess.DAL.SqlMethods
Imports WELNONOFRW
Imports WELNONOFRW.Utility
Imports WELNONO.BSValidator
Imports WELNONO
Imports TTtext.FRW
Imports OM_SysAdmin
Imports DAL_SysAdmin

Namespace WELNONO
Partial Public Class UL_BusinessOperationsEntity_Add
    Inherits System.Web.UI.Page
#Region " Web Form Designer Generated Code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub
    ''' <summary>
    ''' Declared WithEvents so that handlers in the partial class can attach with Handles clauses.
    ''' ASP.NET fills each field from the markup control whose ID matches the field name.
    ''' </summary>
    Protected WithEvents btnChildMnu As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnParent As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnClose As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnHome As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnLogout As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnExit As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnHelp As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btnGetIt As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents LTXTPrdID As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTSeqNo As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTSetlmntId As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTSetlmntName As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTSNo As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTVchType As System.Web.UI.WebControls.Label
    Protected WithEvents TTFTXTGLHeadId As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTOprtnId As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTOprtnTypeID As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTOptnTypeId As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTPrdID As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTSetlmntId As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TXTGLHeadGrp As TTtext.FRW.TTtext
    Protected WithEvents TXTGLHeadId As TTtext.FRW.TTtext
    Protected WithEvents TXTGLHeadId_SAM_tBusnsSetlmntOptns As TTtext.FRW.TTtext
    Protected WithEvents TXTGLHeadIdCD_SAM_tBusnsSetlmntOptns As TTtext.FRW.TTtext
    Protected WithEvents TXTGLHeadName As TTtext.FRW.TTtext
    Protected WithEvents TXTIDHId As TTtext.FRW.TTtext
    Protected WithEvents TXTOprtnId As TTtext.FRW.TTtext
    Protected WithEvents TXTOprtnName As TTtext.FRW.TTtext
    Protected WithEvents TXTOprtnTypeID As TTtext.FRW.TTtext
    Protected WithEvents TXTOptnID As TTtext.FRW.TTtext
    Protected WithEvents TXTOptnType As TTtext.FRW.TTtext
    Protected WithEvents TXTOptnTypeId As TTtext.FRW.TTtext
    Protected WithEvents TXTPrdID As TTtext.FRW.TTtext
    Protected WithEvents TXTSeqNo As TTtext.FRW.TTtext
    Protected WithEvents TXTSetlmntId As TTtext.FRW.TTtext
    Protected WithEvents TXTSetlmntName As TTtext.FRW.TTtext
    Protected WithEvents TXTSNo As TTtext.FRW.TTtext
    Protected WithEvents TXTVchType As TTtext.FRW.TTtext
    Protected WithEvents VCBOGLHeadIdCD As System.Web.UI.WebControls.Label
    Protected WithEvents VGRDOperationDetails As System.Web.UI.WebControls.Label
    Protected WithEvents VGRDSettlementDetails As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTGLHeadGrp As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTGLHeadId As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTGLHeadId_SAM_tBusnsSetlmntOptns As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTGLHeadIdCD_SAM_tBusnsSetlmntOptns As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTGLHeadName As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTOprtnId As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTOprtnName As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTOprtnTypeID As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTOptnType As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTOptnTypeId As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTPrdID As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTSeqNo As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTSetlmntId As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTSetlmntName As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTPGCaption As System.Web.UI.WebControls.Label
    Protected WithEvents btnHidden As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents divDet As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents divKeyF As System.Web.UI.HtmlControls.HtmlGenericControl
    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object
#End Region
    ''' <summary>
    ''' objUIFunctions must stay above StrSeperator. Initializers run top to bottom, so moving it
    ''' below would leave it Nothing when FnGetDelimiter is called, and construction of the page
    ''' would fail with a NullReferenceException.
    ''' </summary>
    Dim objUIFunctions As New clsUIFunctions
    Dim StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
    Dim strlang As String
    ''' <summary>
    ''' This DataSet is created empty here, but dsFlds below is only declared. dsFlds stays Nothing
    ''' until something assigns it, so it must be checked or created before use.
    ''' </summary>
    Dim dsXML As DataSet = New DataSet
    ''' <summary>
    ''' Starts as an empty ERRMSG element rather than an empty string, so the value is already
    ''' well-formed XML before any message text is added.
    ''' </summary>
    Dim StrErrMsg As String = "<ERRMSG></ERRMSG>"
    Dim blnAllowOverride As Boolean = False
    Dim StrRtnErrMsg As String
    Dim StrXmlCaption As String
    Dim StrDetXmlSchema As String
    Dim dsFlds As DataSet
    ''' <summary>
    ''' Each New in these declarations builds a separate helper object for every page instance. If
    ''' any of these constructors throws, creating the page fails before its constructor body runs.
    ''' </summary>
    Dim objAudTrl As New FRW.TTAuditTrail.DAL_AuditTrial
    Dim objSecurity As New SAM.ClsSecurity
    Dim ObjWELNONO As New WELNONO.DAL_WELNONO.clsWELNONO
    Dim objXmlMsg As New FRW.TTXMLMessage.clsXMLMessage
    Dim ObjOmMgr As New OM_MainPage
    ''' <summary>
    ''' Declared as an array without bounds, so it is Nothing until an array is assigned, and
    ''' indexing it before then throws.
    ''' </summary>
    Dim ColnEntVar() As Collection
    ''' <summary>
    ''' Private here has the same access as the Dim fields around it, since Dim at class level is
    ''' also private.
    ''' </summary>
    Private objOMan As New SAM.OM.OM_BusinessOperationsMaster
    ''' <summary>
    ''' Defaults to False because it has no initializer, the same value blnHasChildPage is given
    ''' explicitly below.
    ''' </summary>
    Private IsChildPage As Boolean
    Dim ActionTag As String
    Dim objErr As New FRW.TTErrorHandler.ErrorHandler
    Dim objTdll As New FRW.TTDeveloper.StrManip
    Dim blnHasChildPage As Boolean = False
    ''' <summary>
    ''' Both page names are plain relative file names, and StrAddPageName matches this page's own
    ''' file name.
    ''' </summary>
    Dim StrOpenPageName As String = "UL_BusinessOperationsEntity_View.aspx"
    Dim StrAddPageName As String = "UL_BusinessOperationsEntity_Add.aspx"

    ''' <summary>
    ''' The body is empty, so all setup comes from the field initializers above, which Visual Basic
    ''' runs before this body.
    ''' </summary>
    Public Sub New()
    End Sub

End Class
End Namespace
