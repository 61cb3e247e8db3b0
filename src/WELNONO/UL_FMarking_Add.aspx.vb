' Declares the server controls and page-level state for an ASP.NET Web Forms page, with no event
' handlers of its own. The controls fall into groups: navigation buttons, XML display controls,
' hidden inputs, dropdowns paired with labels, and text fields. The fields after the controls hold
' helper objects and settings. A new page instance is constructed for each request, so their
' initializers run again on every request.
Option Strict On
Option Explicit On
Imports System
Imports TTSelector.clsFRWCaller
Imports OM_SysAdmin
Imports DAL_SysAdmin.DAL_SysAdmin
Imports WELNONOFRW.FRW
Imports WELNONO.SAM.DAL_SecAccess
Imports System.xml
Imports System.Data
Imports System.DBNull
Imports WELNONOFRW.FRW.TTErrorHandler
Imports WELNONOFRW.FRW.TTDeveloper
Namespace WELNONO
Partial Public Class UL_FMarking_Add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' These fields are Protected WithEvents so that the page compiled from the markup can bind
    ''' controls whose IDs match these names, and so that handlers can attach to their events with
    ''' Handles.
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
    ''' The Xml web controls render an XML document into the page output, optionally through an XSLT
    ''' transform.
    ''' </summary>
    Protected WithEvents Xml1 As Global.System.Web.UI.WebControls.Xml
    Protected WithEvents Xml2 As Global.System.Web.UI.WebControls.Xml
    Protected WithEvents msgvalue As Global.System.Web.UI.WebControls.Label
    Protected WithEvents btnGHUHidden As Global.System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Hidden inputs carry their values across postbacks in the posted form, unlike the ordinary
    ''' fields of this class, which are rebuilt on each request.
    ''' </summary>
    Protected WithEvents HDNCommon As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnPageQryStrVal As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnScrType As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' Each dropdown here is paired with two labels whose names add a V or an L prefix to the
    ''' dropdown's name.
    ''' </summary>
    Protected WithEvents Renevaltype As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents VRenevaltype As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LRenevaltype As Global.System.Web.UI.WebControls.Label
    Protected WithEvents leanmarking As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents Vleanmarking As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Lleanmarking As Global.System.Web.UI.WebControls.Label
    Protected WithEvents leanmarktype As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents Vleanmarktype As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Lleanmarktype As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTPAYTO As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' TXTPAYTO is grouped with a button, a plain TextBox and a label that reuse its name with TTF,
    ''' D and V prefixes.
    ''' </summary>
    Protected WithEvents TXTPAYTO As Global.TTtext.FRW.TTtext
    Protected WithEvents TTFTXTPAYTO As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents DTXTPAYTO As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VTXTPAYTO As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The OLD_ fields mirror the bank name, branch name and account id fields declared after them.
    ''' </summary>
    Protected WithEvents LTXTOLD_IFICCODE As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTOLD_BRNAME As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TXTOLD_BRNAME As Global.TTtext.FRW.TTtext
    Protected WithEvents LTXTOLD_IFSCACCTID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TXTOLD_IFSCACCTID As Global.TTtext.FRW.TTtext
    Protected WithEvents LTXTOLD_BANKNAME As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TXTOLD_BANKNAME As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTOLD_IFICCODE As Global.TTtext.FRW.TTtext
    Protected WithEvents LTXTIFSC As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TXTIFSC As Global.TTtext.FRW.TTtext
    Protected WithEvents TTFTXTIFIC_CODE As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents LTXTBankName As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TXTBankName As Global.TTtext.FRW.TTtext
    Protected WithEvents LTXTBrName As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TXTBrName As Global.TTtext.FRW.TTtext
    Protected WithEvents LTXTIFSCAcctID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TXTIFSCAcctID As Global.TTtext.FRW.TTtext

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

#End Region

    ''' <summary>
    ''' Field initializers run in declaration order, so this object must stay declared above
    ''' StrSeperator, whose initializer calls it. Moved below, it would still be Nothing at that
    ''' call.
    ''' </summary>
    Dim objUIFunctions As New clsUIFunctions
    Dim StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
    Dim strlang As String
    Dim dsXML As New DataSet
    Dim StrErrMsg As String = "<ERRMSG></ERRMSG>"
    Dim blnAllowOverride As Boolean = False
    Dim StrRtnErrMsg As String
    Dim StrXmlCaption As String
    Dim StrDetXmlSchema As String
    Dim dsFlds As DataSet
    Dim objAudTrl As New WELNONOFRW.FRW.TTAuditTrail.DAL_AuditTrial
    Dim objSecurity As New WELNONO.SAM.ClsSecurity
    Dim ObjWELNONO As New WELNONO.DAL_WELNONO.clsWELNONO
    Dim objXmlMsg As New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
    Dim ObjOmMgr As New OM_MainPage
    ''' <summary>
    ''' This array of Collection is declared without a size, so it is Nothing until something
    ''' assigns it.
    ''' </summary>
    Dim ColnEntVar() As Collection
    Dim StrScrType As String
    Private objOMan As New OM_FMarking
    Dim IsChildPage As Boolean
    Dim ActionTag As String
    Dim objErr As New ErrorHandler
    Dim objTdll As New StrManip
    Private blnHasChildPage As Boolean = False
    ''' <summary>
    ''' Both page-name fields hold this page's own file name.
    ''' </summary>
    Dim StrOpenPageName As String = "UL_FMarking_Add.aspx"
    Dim StrAddPageName As String = "UL_FMarking_Add.aspx"

End Class
End Namespace
