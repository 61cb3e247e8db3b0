' Declares an ASP.NET page class holding HTML buttons, hidden fields, a label, an XML control and
' page-level helper objects and state. A new page instance is built for each request, so every
' field starts fresh from its initializer each time. Field initializers run in declaration order
' when the instance is built, so a field's initializer may use only fields declared above it.
Imports System.Xml
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data.SqlClient
Imports WELNONO.Message
Imports WELNONO.ColumnCollection
Imports System.Xml.XPath
Imports WELNONO.ColumnCollection.Column
Imports WELNONO.GridAddress
Imports WELNONO.ErrorHandler
Imports WELNONO.DatabaseLayer
Imports WELNONOFRW.FRW.TTSelector
Imports WELNONOFRW.FRW.TTText
Imports WELNONOFRW.FRW.TTServerFunctions
Imports WELNONOFRW.FRW.TTError
Imports WELNONOFRW.FRW.TTErrorHandler
Imports WELNONOFRW.FRW.TTDeveloper
Imports WELNONO.SAM
Imports WELNONO.SAM.OM


Namespace WELNONO
Partial Public Class UL_SAM_sScreenTimeRstrct_Add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' WithEvents lets handlers attach to these controls through Handles clauses, and ASP.NET fills
    ''' each field with the markup control whose ID matches the field name.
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
    Protected WithEvents msgvalue As Global.System.Web.UI.WebControls.Label
    Protected WithEvents btnGHUHidden As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents HDNCommon As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnErrMsgvalue As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents btnHdnErrMsg As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btnToolHidden As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents PrevToolTxt As Global.System.Web.UI.HtmlControls.HtmlInputHidden

#Region "Page Level Variable"

    ''' <summary>
    ''' This must stay above StrSeperator, whose initializer calls FnGetDelimiter on this object; if
    ''' it were declared below, that call would meet Nothing and construction would fail.
    ''' </summary>
    Dim objUIFunctions As New clsUIFunctions
    'Inital Declarations
    Dim StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
    Dim dsXML As New DataSet
    Dim StrErrMsg As String = "<ERRMSG></ERRMSG>"
    Dim blnAllowOverride As Boolean = False
    Dim StrRtnErrMsg As String
    Dim StrXmlCaption As String
    Dim StrDetXmlSchema As String
    Dim objAudTrl As New WELNONOFRW.FRW.TTAuditTrail.DAL_AuditTrial
    Dim objSecurity As New WELNONO.SAM.ClsSecurity
    Dim ObjWELNONO As New WELNONO.DAL_WELNONO.clsWELNONO()
    Dim objXmlMsg As New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
    Dim ObjOmMgr As New OM_MainPage
    Dim ColnEntVar() As Collection
    Dim objOMan As New OM_STRestriction
    Dim ActionTag As String
    Dim objErr As New WELNONOFRW.FRW.TTErrorHandler.ErrorHandler
    Dim objTdll As New WELNONOFRW.FRW.TTDeveloper.StrManip
    Dim blnHasChildPage As Boolean = False
    Dim StrOpenPageName As String = "UL_SAM_sScreenTimeRstrct_View.aspx"
    Dim StrAddPageName As String = "UL_SAM_sScreenTimeRstrct_Add.aspx"
#End Region
    ''' <summary>
    ''' These are declared outside the region but are bound in the same way as the controls above,
    ''' by matching ID.
    ''' </summary>
    Protected WithEvents btnHidden As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents divDet As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents divKeyF As System.Web.UI.HtmlControls.HtmlGenericControl

#Region " Web Form Designer Generated Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

#End Region

    ''' <summary>
    ''' The constructor body is empty, but the field initializers still run after the base Page
    ''' constructor and before this body, so every helper object above exists once construction
    ''' ends.
    ''' </summary>
    Public Sub New()
    End Sub

End Class
End Namespace
