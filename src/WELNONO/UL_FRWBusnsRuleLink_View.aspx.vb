Imports System.Xml
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TTSelector.TTSelector
Imports WELNONOFRW
Imports TTDateWeb.TTDate
Imports OM_SysAdmin
Imports DAL_SysAdmin
Imports WELNONOFRW.FRW
Imports System.Web
Imports TTtext
Imports TTDataAccess
Imports WELNONOFRW.FRW.TTSelectorQuery


Namespace WELNONO
Partial Public Class UL_FRWBusnsRuleLink_View
    Inherits System.Web.UI.Page

#Region "Controls"

    '''<summary>
    '''btnChildMnu control.
    '''</summary>
    Protected WithEvents btnChildMnu As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''BtnParent control.
    '''</summary>
    Protected WithEvents BtnParent As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''BtnClose control.
    '''</summary>
    Protected WithEvents BtnClose As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''BtnHome control.
    '''</summary>
    Protected WithEvents BtnHome As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''BtnLogout control.
    '''</summary>
    Protected WithEvents BtnLogout As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''BtnExit control.
    '''</summary>
    Protected WithEvents BtnExit As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''BtnHelp control.
    '''</summary>
    Protected WithEvents BtnHelp As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''btnGetIt control.
    '''</summary>
    Protected WithEvents btnGetIt As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''Xml1 control.
    '''</summary>
    Protected WithEvents Xml1 As Global.System.Web.UI.WebControls.Xml

    '''<summary>
    '''Xml2 control.
    '''</summary>
    Protected WithEvents Xml2 As Global.System.Web.UI.WebControls.Xml

    '''<summary>
    '''msgvalue control.
    '''</summary>
    Protected WithEvents msgvalue As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''btnGHUHidden control.
    '''</summary>
    Protected WithEvents btnGHUHidden As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''HDNCommon control.
    '''</summary>
    Protected WithEvents HDNCommon As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''HdnPageQryStrVal control.
    '''</summary>
    Protected WithEvents HdnPageQryStrVal As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''HdnScrType control.
    '''</summary>
    Protected WithEvents HdnScrType As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''HdnErrMsgvalue control.
    '''</summary>
    Protected WithEvents HdnErrMsgvalue As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''btnHdnErrMsg control.
    '''</summary>
    Protected WithEvents btnHdnErrMsg As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''txtGetIt control.
    '''</summary>
    Protected WithEvents txtGetIt As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''btnToolHidden control.
    '''</summary>
    Protected WithEvents btnToolHidden As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''ToolTxt control.
    '''</summary>
    Protected WithEvents ToolTxt As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''PrevToolTxt control.
    '''</summary>
    Protected WithEvents PrevToolTxt As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''HdnErrMsgTxt control.
    '''</summary>
    Protected WithEvents HdnErrMsgTxt As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''HdnMenuID control.
    '''</summary>
    Protected WithEvents HdnMenuID As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''HdnScreenID control.
    '''</summary>
    Protected WithEvents HdnScreenID As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Hdnxml control.
    '''</summary>
    Protected WithEvents Hdnxml As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdndt control.
    '''</summary>
    Protected WithEvents hdndt As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''LBLCmpName control.
    '''</summary>
    Protected WithEvents LBLCmpName As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''tdMenuPath control.
    '''</summary>
    Protected WithEvents tdMenuPath As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''tdBankName control.
    '''</summary>
    Protected WithEvents tdBankName As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''tdPrdDesc control.
    '''</summary>
    Protected WithEvents tdPrdDesc As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''tdBusDt control.
    '''</summary>
    Protected WithEvents tdBusDt As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''sbModifiedBy control.
    '''</summary>
    Protected WithEvents sbModifiedBy As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''sbModifiedDate control.
    '''</summary>
    Protected WithEvents sbModifiedDate As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''sbRecStatus control.
    '''</summary>
    Protected WithEvents sbRecStatus As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''sbRecModifiedStatus control.
    '''</summary>
    Protected WithEvents sbRecModifiedStatus As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''sbUsrPnl control.
    '''</summary>
    Protected WithEvents sbUsrPnl As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''sbDatePnl control.
    '''</summary>
    Protected WithEvents sbDatePnl As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''sbOprTag control.
    '''</summary>
    Protected WithEvents sbOprTag As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''sbProcess control.
    '''</summary>
    Protected WithEvents sbProcess As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''HdnStrTag control.
    '''</summary>
    Protected WithEvents HdnStrTag As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''HDN_HDU_PK_ID control.
    '''</summary>
    Protected WithEvents HDN_HDU_PK_ID As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''HdnDynTlBrChange control.
    '''</summary>
    Protected WithEvents HdnDynTlBrChange As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''HDN_URL control.
    '''</summary>
    Protected WithEvents HDN_URL As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''HDNDisableAll control.
    '''</summary>
    Protected WithEvents HDNDisableAll As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnGrdRecStatus control.
    '''</summary>
    Protected WithEvents hdnGrdRecStatus As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''btnAddToGRDGRDBRDetails control.
    '''</summary>
    Protected WithEvents btnAddToGRDGRDBRDetails As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''CBOCallerType control.
    '''</summary>
    Protected WithEvents CBOCallerType As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''DTXTBruleId control.
    '''</summary>
    Protected WithEvents DTXTBruleId As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''DTXTCallerTypeId control.
    '''</summary>
    Protected WithEvents DTXTCallerTypeId As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''DTXTFailureAction control.
    '''</summary>
    Protected WithEvents DTXTFailureAction As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''DTXTSuccessAction control.
    '''</summary>
    Protected WithEvents DTXTSuccessAction As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''GRDGRDBRDetails control.
    '''</summary>
    Protected WithEvents GRDGRDBRDetails As Global.WELNONO.Grid

    '''<summary>
    '''HDNOprBrID control.
    '''</summary>
    Protected WithEvents HDNOprBrID As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''LCBOCallerType control.
    '''</summary>
    Protected WithEvents LCBOCallerType As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LTXTBruleId control.
    '''</summary>
    Protected WithEvents LTXTBruleId As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LTXTCallerTypeId control.
    '''</summary>
    Protected WithEvents LTXTCallerTypeId As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LTXTChkOrder control.
    '''</summary>
    Protected WithEvents LTXTChkOrder As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LTXTFailureAction control.
    '''</summary>
    Protected WithEvents LTXTFailureAction As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LTXTOperation control.
    '''</summary>
    Protected WithEvents LTXTOperation As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LTXTSuccessAction control.
    '''</summary>
    Protected WithEvents LTXTSuccessAction As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''TTFTXTCallerTypeId control.
    '''</summary>
    Protected WithEvents TTFTXTCallerTypeId As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''TXTBruleId control.
    '''</summary>
    Protected WithEvents TXTBruleId As Global.TTtext.FRW.TTtext

    '''<summary>
    '''TXTCallerTypeId control.
    '''</summary>
    Protected WithEvents TXTCallerTypeId As Global.TTtext.FRW.TTtext

    '''<summary>
    '''TXTChkOrder control.
    '''</summary>
    Protected WithEvents TXTChkOrder As Global.TTtext.FRW.TTtext

    '''<summary>
    '''TXTFailureAction control.
    '''</summary>
    Protected WithEvents TXTFailureAction As Global.TTtext.FRW.TTtext

    '''<summary>
    '''TXTOperation control.
    '''</summary>
    Protected WithEvents TXTOperation As Global.TTtext.FRW.TTtext

    '''<summary>
    '''TXTSuccessAction control.
    '''</summary>
    Protected WithEvents TXTSuccessAction As Global.TTtext.FRW.TTtext

    '''<summary>
    '''VCBOCallerType control.
    '''</summary>
    Protected WithEvents VCBOCallerType As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''VGRDGRDBRDetails control.
    '''</summary>
    Protected WithEvents VGRDGRDBRDetails As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''VTXTBruleId control.
    '''</summary>
    Protected WithEvents VTXTBruleId As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''VTXTCallerTypeId control.
    '''</summary>
    Protected WithEvents VTXTCallerTypeId As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''VTXTChkOrder control.
    '''</summary>
    Protected WithEvents VTXTChkOrder As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''VTXTFailureAction control.
    '''</summary>
    Protected WithEvents VTXTFailureAction As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''VTXTOperation control.
    '''</summary>
    Protected WithEvents VTXTOperation As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''VTXTSuccessAction control.
    '''</summary>
    Protected WithEvents VTXTSuccessAction As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LTXTPGCaption control.
    '''</summary>
    Protected WithEvents LTXTPGCaption As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''btnHidden control.
    '''</summary>
    Protected WithEvents btnHidden As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''divDet control.
    '''</summary>
    Protected WithEvents divDet As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''divKeyF control.
    '''</summary>
    Protected WithEvents divKeyF As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''Control object editor.
    '''</summary>
    Private designerPlaceholderDeclaration As Global.System.Object

#End Region

#Region "Declare Variables"

    ''' <summary>
    ''' If any of these constructors throws, the page cannot be created and no page event or handler
    ''' runs for that request.
    ''' </summary>
    Dim objTdll As New WELNONOFRW.FRW.TTDeveloper.StrManip
    Dim objOMan As New WELNONO.SAM.OM.OM_FRWBusnsRuleLink_aspx
    Dim objUIFunctions As New clsUIFunctions

    ''' <summary>
    ''' This initializer calls objUIFunctions, so it must stay below the line that creates
    ''' objUIFunctions. VB runs field initializers in the order they are written. If this line moved
    ''' above that one, the call would see Nothing and the page would fail while it is being
    ''' constructed.
    ''' </summary>
    Dim StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
    Dim strlang As String
    ''' <summary>
    ''' This DataSet is created empty for each request. Unlike dsFlds, it is never Nothing.
    ''' </summary>
    Dim dsXML As New DataSet
    ''' <summary>
    ''' This holds an XML fragment. It starts as an empty ERRMSG element rather than Nothing or an
    ''' empty string.
    ''' </summary>
    Dim StrErrMsg As String = "<ERRMSG></ERRMSG>"
    ''' <summary>
    ''' The default is False, and a new page instance gets it on every request. Any True value set
    ''' during one request never carries over to the next.
    ''' </summary>
    Dim blnAllowOverride As Boolean = False
    Dim StrRtnErrMsg As String 'use this variable only when the function has to allow overriding for a subset of error codes

    ''' <summary>
    ''' This and the next string start as Nothing, not as an empty string, until code assigns them.
    ''' </summary>
    Dim StrXmlCaption As String
    Dim StrDetXmlSchema As String
    ''' <summary>
    ''' Unlike dsXML, this field has no New. It stays Nothing until code assigns it, so reading it
    ''' before that raises a NullReferenceException.
    ''' </summary>
    Dim dsFlds As DataSet

    ''' <summary>
    ''' These helpers are created per request in the same way as the objects above. Any setup work
    ''' in their constructors is repeated for every request to this screen.
    ''' </summary>
    Dim objAudTrl As New WELNONOFRW.FRW.TTAuditTrail.DAL_AuditTrial
    Dim objSecurity As New WELNONO.SAM.ClsSecurity

    Dim ObjWELNONO As New WELNONO.DAL_WELNONO.clsWELNONO
    Dim objXmlMsg As New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
    Dim ObjOmMgr As New OM_MainPage

    ''' <summary>
    ''' The array itself is Nothing until it is dimensioned or assigned. Its elements are also
    ''' Nothing until each Collection is created.
    ''' </summary>
    Dim ColnEntVar() As Collection
    Dim StrScrType As String
    Dim objErr As New WELNONOFRW.FRW.TTErrorHandler.ErrorHandler
    ''' <summary>
    ''' IsChildPage has no initializer, so it takes the Boolean default of False. blnHasChildPage
    ''' below states the same default explicitly.
    ''' </summary>
    Dim IsChildPage As Boolean
    Dim blnHasChildPage As Boolean = False
    ''' <summary>
    ''' This value equals this page's own .aspx file name. If the page is renamed, this string has
    ''' to be changed to match.
    ''' </summary>
    Dim StrOpenPageName As String = "UL_FRWBusnsRuleLink_View.aspx"
    ''' <summary>
    ''' Like the line above, this is a bare file name with no folder part.
    ''' </summary>
    Dim StrAddPageName As String = "UL_FRWBusnsRuleLink_Add.aspx"

#End Region

    ''' <summary>
    ''' The compiler puts every field initializer in this class after the base Page constructor call
    ''' and before this empty body. All the New objects declared above are therefore built each time
    ''' ASP.NET creates the page for a request, and none of them is shared between requests.
    ''' </summary>
    Public Sub New()
    End Sub

#Region "Private sub initalise components"

    '************* Function Header ******************************
    '**  Description : This function initialises the 
    '                  components.
    '**  Parameters  : 
    '**  Return type : 
    '************* End Function Header **************************
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()

    End Sub

#End Region

End Class
End Namespace
