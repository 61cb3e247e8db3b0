' Declares the server-side controls and per-request helper objects for a page that extends
' System.Web.UI.Page. The WithEvents buttons, Xml controls, label and hidden inputs connect the
' class to its markup. The private fields hold the helper objects, text values and flags that the
' page's handlers share. Field initializers run in declaration order whenever a page instance is
' built.
Imports WELNONOFRW
Imports System.Web
Imports System.Web.HttpUtility
Imports System.Web.UI
Imports System.Web.UI.Page
Namespace WELNONO
Partial Public Class UL_FRWBusnsRulesEnt_Add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' WithEvents lets handlers attach to these inputs through Handles clauses, and each name must
    ''' match a control ID in the markup for it to be bound.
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
    ''' The Xml controls render XML content directly into the page output.
    ''' </summary>
    Protected WithEvents Xml1 As Global.System.Web.UI.WebControls.Xml
    Protected WithEvents Xml2 As Global.System.Web.UI.WebControls.Xml
    Protected WithEvents msgvalue As Global.System.Web.UI.WebControls.Label
    Protected WithEvents btnGHUHidden As Global.System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Hidden inputs post their values back with the form, so data placed in them survives round
    ''' trips.
    ''' </summary>
    Protected WithEvents HDNCommon As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnPageQryStrVal As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' This must stay above StrSeperator, whose initializer calls it; moved below, objUIFunctions
    ''' would still be Nothing and construction would throw.
    ''' </summary>
    Private objUIFunctions As New clsUIFunctions
    Private StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
    Private strlang As String
    Private dsXML As New DataSet
    ''' <summary>
    ''' Starts as an empty ERRMSG element.
    ''' </summary>
    Private StrErrMsg As String = "<ERRMSG></ERRMSG>"
    Private blnAllowOverride As Boolean = False
    Private StrRtnErrMsg As String
    Private StrXmlCaption As String
    Private StrDetXmlSchema As String
    Private dsFlds As DataSet
    Private objAudTrl As New FRW.TTAuditTrail.DAL_AuditTrial
    Private objSecurity As New SAM.ClsSecurity
    Private ObjWELNONO As New WELNONO.DAL_WELNONO.clsWELNONO
    Private objXmlMsg As New FRW.TTXMLMessage.clsXMLMessage
    Private ObjOmMgr As New OM_MainPage
    ''' <summary>
    ''' Declared without a size, so the array is Nothing until it is dimensioned.
    ''' </summary>
    Private ColnEntVar() As Collection
    Private StrScrType As String
    Private objOMan As New SAM.OM.OM_FRWBusnsRulesEnt
    Private IsChildPage As Boolean
    Private ActionTag As String
    Private objErr As New FRW.TTErrorHandler.ErrorHandler
    Private objTdll As New FRW.TTDeveloper.StrManip
    Private blnHasChildPage As Boolean = False
    Private StrOpenPageName As String = "UL_FRWBusnsRulesEnt_View.aspx"
    ''' <summary>
    ''' Names this page itself, alongside the view page above.
    ''' </summary>
    Private StrAddPageName As String = "UL_FRWBusnsRulesEnt_Add.aspx"

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
End Class
End Namespace
