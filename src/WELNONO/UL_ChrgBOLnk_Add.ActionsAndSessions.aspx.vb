Imports System
Imports System.Web.UI.Page
Imports System.Convert
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Xml.XPath
Imports System.Xml.Xsl
Imports OM_SysAdmin

Namespace WELNONO
Partial Public Class UL_ChrgBOLnk_Add
  Inherits System.Web.UI.Page

#Region "VarDeclarations"
  
#End Region

#Region "Procedures"

#Region "ProcInitEntvar"

  ''' <summary>
  ''' Builds ColnEntVar as 24 two-item Collections, one per named value, with the value keyed
  ''' "INNERTEXT" and its name keyed "NAME". GetEntColFrmStorage calls this only when the session
  ''' holds no stored copy for the current screen. The values come from three places: the session,
  ''' fixed positions of HdnPageQryStrVal, and constants.
  ''' </summary>
  Private Sub procInitEntVar()
    Try

      ' ReDim to 23 gives 24 slots, indexed 0 to 23. Each slot below is filled exactly once, so a
      ' new entry needs a higher bound and its own index.
      ReDim ColnEntVar(23)

      ColnEntVar(0) = New Collection()
      ' The keys "INNERTEXT" and "NAME" must be unique within each Collection, because adding a
      ' duplicate key throws.
      ColnEntVar(0).Add(Session("evUsrId"), "INNERTEXT")
      ColnEntVar(0).Add("evUsrId", "NAME")

      ColnEntVar(1) = New Collection
      ColnEntVar(1).Add(Session("evJobRole"), "INNERTEXT")
      ColnEntVar(1).Add("evJobRole", "NAME")


      ColnEntVar(2) = New Collection
      ColnEntVar(2).Add(Session("evLogDt"), "INNERTEXT")
      ColnEntVar(2).Add("evLogDt", "NAME")

      ColnEntVar(3) = New Collection
      ColnEntVar(3).Add(Session("evLogTime"), "INNERTEXT")
      ColnEntVar(3).Add("evLogTime", "NAME")

      ColnEntVar(4) = New Collection
      ' HdnPageQryStrVal holds pipe-separated fields, in the form ProcBtnUp builds: menu id,
      ' screen id, menu path, access rights. Position 1 is read here, position 2 for evScrId and
      ' position 4 for evAccessRights.
      ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), "INNERTEXT")
      ColnEntVar(4).Add("evMnuId", "NAME")

      ColnEntVar(5) = New Collection
      ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), "INNERTEXT")
      ColnEntVar(5).Add("evScrId", "NAME")

      ColnEntVar(6) = New Collection
      ' evOprtnTag starts as the constant "Z". The entries left as "" start empty and hold no
      ' session value.
      ColnEntVar(6).Add("Z", "INNERTEXT")
      ColnEntVar(6).Add("evOprtnTag", "NAME")

      ColnEntVar(7) = New Collection
      ColnEntVar(7).Add("", "INNERTEXT")
      ColnEntVar(7).Add("evRecStatus", "NAME")

      ColnEntVar(8) = New Collection
      ColnEntVar(8).Add("", "INNERTEXT")
      ColnEntVar(8).Add("evTaskName", "NAME")

      ColnEntVar(9) = New Collection
      ColnEntVar(9).Add(Session("evBrId"), "INNERTEXT")
      ColnEntVar(9).Add("evBrId", "NAME")

      ColnEntVar(10) = New Collection
      ColnEntVar(10).Add(Session("evBrName"), "INNERTEXT")
      ColnEntVar(10).Add("evBrName", "NAME")

      ColnEntVar(11) = New Collection
      ColnEntVar(11).Add(Session("evBusnsDt"), "INNERTEXT")
      ColnEntVar(11).Add("evBusnsDt", "NAME")

      ColnEntVar(12) = New Collection
      ColnEntVar(12).Add(Session("evBrCyId"), "INNERTEXT")
      ColnEntVar(12).Add("evBrCyId", "NAME")

      ColnEntVar(13) = New Collection
      ColnEntVar(13).Add(Session("evBrDefLangId"), "INNERTEXT")
      ColnEntVar(13).Add("evBrDefLangId", "NAME")

      ColnEntVar(14) = New Collection
      ColnEntVar(14).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 4), "INNERTEXT")
      ColnEntVar(14).Add("evAccessRights", "NAME")

      ColnEntVar(15) = New Collection
      ColnEntVar(15).Add(Session("evDateTime"), "INNERTEXT")
      ColnEntVar(15).Add("evDateTime", "NAME")

      ColnEntVar(16) = New Collection
      ColnEntVar(16).Add(Session("evUsrBrwLang"), "INNERTEXT")
      ColnEntVar(16).Add("evUsrBrwLang", "NAME")

      ColnEntVar(17) = New Collection
      ' The ASP.NET session id is unique per browser session, so evGenUniqueID stays the same for
      ' every request in that session.
      ColnEntVar(17).Add(Session.SessionID, "INNERTEXT")
      ColnEntVar(17).Add("evGenUniqueID", "NAME")

      ColnEntVar(18) = New Collection
      ColnEntVar(18).Add("", "INNERTEXT")
      ColnEntVar(18).Add("evOMSplValue", "NAME")

      ColnEntVar(19) = New Collection
      ColnEntVar(19).Add("", "INNERTEXT")
      ColnEntVar(19).Add("evOMSessionValue", "NAME")

      ColnEntVar(20) = New Collection
      ColnEntVar(20).Add(Session("evCmpName"), "INNERTEXT")
      ColnEntVar(20).Add("evCmpName", "NAME")

      ColnEntVar(21) = New Collection
      ColnEntVar(21).Add("", "INNERTEXT")
      ColnEntVar(21).Add("evRecModifiedStatus", "NAME")

      ColnEntVar(22) = New Collection
      ColnEntVar(22).Add("", "INNERTEXT")
      ColnEntVar(22).Add("evModifiedBy", "NAME")

      ColnEntVar(23) = New Collection
      ColnEntVar(23).Add("", "INNERTEXT")
      ColnEntVar(23).Add("evModifiedDate", "NAME")


    Catch
      Throw
    End Try
  End Sub

#End Region

#Region "Btn Top and Btn Up"


#Region "BtnUpClick"

  ''' <summary>
  ''' Asks ObjOmMgr for the row of the menu one level up and turns it into a link. It then registers
  ''' a startup script that calls FnLinkUp with that link. The hidden query-string field is borrowed
  ''' during the build and restored before the method ends.
  ''' </summary>
  Private Sub ProcBtnUp()
    Dim ds As DataSet
    Dim strlnk As String
    Dim strquerystring As String
    Dim strmnutyp As String
    Dim strHtml As String
    Dim strprevqrystr As String
    Try
      ds = New DataSet
      ' The first argument joins screen id, user id and the current time of day, so it differs on
      ' every call. The remaining arguments are the menu id, user id and job role.
      ds = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
      ' Only the table count is checked. Its first table must therefore hold at least one row, or
      ' Rows(0) throws and the Catch passes the exception on.
      If ds.Tables.Count > 0 Then
        Dim dr As DataRow = ds.Tables(0).Rows(0)
        strprevqrystr = HdnPageQryStrVal.Value
        ' The fetched row is written into the hidden field in the same pipe order as the page's
        ' own value. This lets FnRetPageHdnVal read it back by position. For example,
        ' "M01|S02|Main > Charges|RW" gives position 1 = "M01" and position 4 = "RW".
        HdnPageQryStrVal.Value = FnChkDBNull(dr("MId"), "String").Trim() + "|"
        HdnPageQryStrVal.Value += FnChkDBNull(dr("ScrId"), "String").Trim() + "|"

        HdnPageQryStrVal.Value += FnChkDBNull(dr("MenuPath"), "String").Trim() + "|"
        HdnPageQryStrVal.Value += FnChkDBNull(dr("AccessRights"), "String").Trim()

        strlnk = FnChkDBNull(dr("link"), "String").Trim()
        strmnutyp = FnChkDBNull(dr("MnuType"), "String").Trim()

        ' A menu type of "M" uses the link as it stands. Any other type gets ACR, MID, SCR and MPT
        ' appended. With link "X.aspx" and the example above, the result is
        ' "X.aspx?ACR=RW&MID=M01&SCR=S02&MPT=Main+%3e+Charges". Only MPT is URL-encoded.
        If strmnutyp = "M" Then
          strquerystring = strlnk
        Else

          strquerystring = strlnk + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + _
         "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "&MPT=" + System.Web.HttpUtility.UrlEncode(FnRetPageHdnVal(HdnPageQryStrVal.Value, 3))

        End If
        ' The page's own value must come back here. Otherwise later reads such as
        ' AsgnEntColintoStorage would pick up the target menu's screen id and use the wrong
        ' session keys.
        HdnPageQryStrVal.Value = strprevqrystr
        dr = Nothing
        strHtml = "<SCRIPT language='javascript'>FnLinkUp('" + strquerystring + "')</SCRIPT>"
        ' A second registration under the key "UpMenu" in the same request is ignored, so the link
        ' is emitted once per request.
        RegisterStartupScript("UpMenu", strHtml)

      End If


    Catch ex As Exception
      Throw
    End Try
  End Sub

#End Region

#Region "BtnCloseClick"

  ''' <summary>
  ''' Works like ProcBtnUp but fetches the top menu through FnGetTopMenuDetl. Its script key,
  ''' "CloseMenu", differs from "UpMenu", so both scripts can be registered in one request.
  ''' </summary>
  Private Sub ProcBtnClose()
    Dim ds As DataSet
    Dim strlnk As String
    Dim strquerystring As String
    Dim strmnutyp As String
    Dim strHtml As String
    Dim strprevqrystr As String
    Try
      ds = New DataSet
      ds = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
      If ds.Tables.Count > 0 Then
        Dim dr As DataRow = ds.Tables(0).Rows(0)
        strprevqrystr = HdnPageQryStrVal.Value
        HdnPageQryStrVal.Value = FnChkDBNull(dr("MId"), "String").Trim() + "|"
        HdnPageQryStrVal.Value += FnChkDBNull(dr("ScrId"), "String").Trim() + "|"

        HdnPageQryStrVal.Value += FnChkDBNull(dr("MenuPath"), "String").Trim() + "|"
        HdnPageQryStrVal.Value += FnChkDBNull(dr("AccessRights"), "String").Trim()

        strlnk = FnChkDBNull(dr("link"), "String").Trim()
        strmnutyp = FnChkDBNull(dr("MnuType"), "String").Trim()

        If strmnutyp = "M" Then
          strquerystring = strlnk
        Else
          strquerystring = strlnk + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + _
         "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "&MPT=" + System.Web.HttpUtility.UrlEncode(FnRetPageHdnVal(HdnPageQryStrVal.Value, 3))

        End If
        HdnPageQryStrVal.Value = strprevqrystr
        dr = Nothing
        strHtml = "<SCRIPT language='javascript'>FnLinkUp('" + strquerystring + "')</SCRIPT>"
        RegisterStartupScript("CloseMenu", strHtml)

      End If


    Catch ex As Exception
      Throw
    End Try
  End Sub


#End Region


#End Region

#Region "AsgnEntColintoStorage"

  ''' <summary>
  ''' Stores ColnEntVar in the session under the screen id plus "EntColl"; screen "S02" gives
  ''' "S02EntColl". Keying by screen keeps screens in one session from overwriting each other. Both
  ''' branches leave the same array stored.
  ''' </summary>
  Private Sub AsgnEntColintoStorage()
    Try
      Dim strscrid As String
      strscrid = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
      If Session(strscrid & "EntColl") Is Nothing Then
        Session.Add(strscrid & "EntColl", ColnEntVar)
      Else
        Session(strscrid & "EntColl") = ColnEntVar
      End If

    Catch
      Throw
    End Try
  End Sub

#End Region

#Region "GetEntColFrmStorage"

  ''' <summary>
  ''' Reverse of AsgnEntColintoStorage. When nothing is stored for this screen, the collections are
  ''' built fresh by procInitEntVar. The cast throws if the stored object is not a Collection array.
  ''' </summary>
  Private Sub GetEntColFrmStorage()
    Try
      Dim strscrid As String
      strscrid = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
      If Session(strscrid & "EntColl") IsNot Nothing Then
        ColnEntVar = CType(Session(strscrid & "EntColl"), Collection())
      Else
        procInitEntVar()
      End If
    Catch
      Throw
    End Try
  End Sub

#End Region

#Region "AsgnDsfldsintoSession"

  ''' <summary>
  ''' Same keying scheme as AsgnEntColintoStorage, with the suffix "Dsflds", for the form's data
  ''' set.
  ''' </summary>
  Private Sub AsgnDsfldsintoSession()
    Try
      Dim strscrid As String
      strscrid = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
      If Session(strscrid & "Dsflds") Is Nothing Then
        Session.Add(strscrid & "Dsflds", dsFlds)
      Else
        Session(strscrid & "Dsflds") = dsFlds
      End If
    Catch
      Throw
    End Try
  End Sub

#End Region

#Region "GetDsfldsFrmSession"

  ''' <summary>
  ''' There is no fallback here. When no data set is stored under the screen's key, dsFlds is left
  ''' exactly as it was.
  ''' </summary>
  Private Sub GetDsfldsFrmSession()
    Try
      Dim strscrid As String
      strscrid = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
      If Session(strscrid & "Dsflds") IsNot Nothing Then
        dsFlds = CType(Session(strscrid & "Dsflds"), DataSet)

      End If
    Catch
      Throw
    End Try
  End Sub

#End Region

#Region "ProcRefreshSessions"

  ''' <summary>
  ''' Refreshes per-request display state. The browser language is preferred when the session has
  ''' one; otherwise the branch default language is used.
  ''' </summary>
  Private Sub ProcRefreshSessions()
    Try

      If Not IsNothing(Session("evUsrBrwLang")) Then
        strlang = Session("evUsrBrwLang")
      Else
        strlang = Session("evBrDefLangId")
      End If

      tdBusDt.InnerText = Session("evBusnsDt")
      ' Only today's server date shows, because VB's Date-to-String conversion drops a midnight
      ' time part. The format follows the current culture.
      sbDatePnl.InnerText = CType(Now.Date, String)

      FnRecModifyStatus(False)

      ' This is Nothing when the request has no SCRTYP parameter.
      StrScrType = Request.QueryString("SCRTYP")

    Catch
      Throw
    End Try
  End Sub

#End Region

#Region "ProcAsgnEntValues"

  ''' <summary>
  ''' Fills the header from the hidden query-string field and the session. For example, bank "B" and
  ''' branch "K" show as "B-K", and user "u1" with role "r1" shows as "u1[r1]".
  ''' </summary>
  Private Sub ProcAsgnEntValues()

    Try
      HdnMenuID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
      HdnScreenID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
      tdMenuPath.InnerText = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
      tdBankName.InnerText = Session("evBnkName") & "-" & Session("evBrName")
      LBLCmpName.Text = Session("evCmpName")
      tdPrdDesc.InnerText = Session("evPrdDesc")
      sbUsrPnl.InnerText = CType(Session("evUsrId") & "[" & Session("evJobRole") & "]", String)

    Catch
      Throw
    End Try

  End Sub

#End Region


#Region "ProcDraftAction"

  ''' <summary>
  ''' A result of "-1" takes the success branch. Any other value shows ToolTxt's text with False.
  ''' The success branch reloads the controls, records the action in the toolbar trail, flags key
  ''' and non-key fields to be cleared, and shows message code "F".
  ''' </summary>
  Private Sub ProcDraftAction()
    Try
      Dim strRes As Object
      strRes = FnSaveValues()
      If strRes <> "-1" Then
        FnShowMsgPage(ToolTxt.Value.Trim(), False)
      Else
        FnRetriveFromDs()
        ' This must follow FnRetriveFromDs, which resets HdnDynTlBrChange from the data set's
        ' DynTlBrChange cell. Stored "A#B" with ToolTxt "X" becomes "X#A#B".
        HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
        Me.ViewState("ClrKeyFlds") = True
        Me.ViewState("ClrNonKeyFlds") = True
        HdnErrMsgTxt.Value = "-1"
        FnShowMsgPage("F", True)
      End If
    Catch
      Throw
    End Try
  End Sub

#End Region

#Region "ProcGetHistoryAction"

  ''' <summary>
  ''' On success, the fetched values are loaded and kept: both clear flags are False. Focus then
  ''' goes to txtGetIt.
  ''' </summary>
  Private Sub ProcGetHistoryAction()
    Try
      Dim strRes As Object
      strRes = FnGetHistoryValues()
      If strRes <> "-1" Then
        FnShowMsgPage(ToolTxt.Value.Trim(), False)
      Else
        FnRetriveFromDs()
        HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
        Me.ViewState("ClrKeyFlds") = False
        Me.ViewState("ClrNonKeyFlds") = False
        FnShowNonKeyFlds(False, True)
        FnEnableBtnCtls(True)
        SetFocus("txtGetIt")
      End If
    Catch
      Throw
    End Try
  End Sub

#End Region


#Region "ProcGetDraftAction"

  ''' <summary>
  ''' Differs from ProcGetHistoryAction only in the first FnShowNonKeyFlds argument and in setting
  ''' no focus.
  ''' </summary>
  Private Sub ProcGetDraftAction()
    Try
      Dim strRes As Object
      strRes = FnGetDraftValues()
      If strRes <> "-1" Then
        FnShowMsgPage(ToolTxt.Value.Trim(), False)
      Else
        FnRetriveFromDs()
        HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
        Me.ViewState("ClrKeyFlds") = False
        Me.ViewState("ClrNonKeyFlds") = False
        FnShowNonKeyFlds(True, True)
        FnEnableBtnCtls(True)
      End If
    Catch
      Throw
    End Try
  End Sub

#End Region

#Region "GetUnauthorised"

  ''' <summary>
  ''' Like ProcGetHistoryAction, but it also disables TXTPrdID, TXTPrdChrgID and their find buttons.
  ''' The loaded record's key therefore cannot be edited.
  ''' </summary>
  Private Sub ProcGetUnauthorised()
    Try
      Dim strRes As Object
      strRes = FnGetUnauthorised()

      If strRes <> "-1" Then
        FnShowMsgPage(ToolTxt.Value.Trim(), False)
      Else
        FnRetriveFromDs()
        HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
        Me.ViewState("ClrKeyFlds") = False
        Me.ViewState("ClrNonKeyFlds") = False
        FnShowNonKeyFlds(False, False)
        FnEnableKeyCtls(False)
        FnEnableSubKeyCtls(False)
        FnEnableBtnCtls(True)
        SetFocus("txtGetIt")
      End If

    Catch
      Throw
    End Try
  End Sub

#End Region

#Region "ProcApprovalAction"

  ''' <summary>
  ''' Same flow as ProcDraftAction, saving through FnSaveValues, with message code "AP".
  ''' </summary>
  Private Sub ProcApprovalAction()
    Try
      Dim strRes As Object
      strRes = FnSaveValues()
      If strRes <> "-1" Then
        FnShowMsgPage(ToolTxt.Value.Trim(), False)
      Else
        FnRetriveFromDs()
        HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
        Me.ViewState("ClrKeyFlds") = True
        Me.ViewState("ClrNonKeyFlds") = True
        HdnErrMsgTxt.Value = "-1"
        FnShowMsgPage("AP", True)
      End If
    Catch
      Throw
    End Try
  End Sub

#End Region

#Region "ProcRejectAction"

  ''' <summary>
  ''' Same flow as ProcDraftAction, with message code "R".
  ''' </summary>
  Private Sub ProcRejectAction()
    Try
      Dim strRes As Object
      strRes = FnSaveValues()
      If strRes <> "-1" Then
        FnShowMsgPage(ToolTxt.Value.Trim(), False)
      Else
        FnRetriveFromDs()
        HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
        Me.ViewState("ClrKeyFlds") = True
        Me.ViewState("ClrNonKeyFlds") = True
        HdnErrMsgTxt.Value = "-1"
        FnShowMsgPage("R", True)
      End If
    Catch
      Throw
    End Try
  End Sub

#End Region

#Region "ProcConfirmAction"

  ''' <summary>
  ''' Same flow as ProcDraftAction, with message code "CN".
  ''' </summary>
  Private Sub ProcConfirmAction()
    Try
      Dim strRes As Object
      strRes = FnSaveValues()
      If strRes <> "-1" Then
        FnShowMsgPage(ToolTxt.Value.Trim(), False)
      Else
        FnRetriveFromDs()
        HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
        Me.ViewState("ClrKeyFlds") = True
        Me.ViewState("ClrNonKeyFlds") = True
        HdnErrMsgTxt.Value = "-1"
        FnShowMsgPage("CN", True)
      End If
    Catch
      Throw
    End Try
  End Sub

#End Region

#Region "ProcExecuteAction"

  ''' <summary>
  ''' Unlike the save actions, success neither reloads the controls nor touches the toolbar trail or
  ''' the clear flags. It only shows code "E".
  ''' </summary>
  Private Sub ProcExecuteAction()
    Try
      Dim strRes As Object
      strRes = FnExecuteValues()
      If strRes <> "-1" Then
        FnShowMsgPage(ToolTxt.Value.Trim(), False)
      Else
        HdnErrMsgTxt.Value = "-1"
        FnShowMsgPage("E", True)
      End If
    Catch
      Throw
    End Try
  End Sub

#End Region

#Region "PrintAction"

  Private Sub ProcPrintAction()

    Dim dr As DataRow
    Dim strURL As String
    Try
      Dim strRes As Object
      strRes = FnPrintValues()
      If strRes <> "-1" Then
        FnShowMsgPage(ToolTxt.Value.Trim(), False)
      Else
        ' The URL cell is filled by FnAssignToDataset from HDN_URL. If it is still DBNull,
        ' assigning it to strURL throws.
        dr = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
        strURL = dr("URL")
        ProcGenerateRpt(strURL)
        dr = Nothing
        ' Focus moves to TXTChargeId only while that control is enabled.
        FnFocusToFirstCtl()
      End If
    Catch
      Throw
    End Try

  End Sub

#End Region

#Region "ProcDeleteAction"

  ''' <summary>
  ''' Reloads and updates the toolbar trail like the save actions but leaves the ViewState clear
  ''' flags untouched. It shows code "D".
  ''' </summary>
  Private Sub ProcDeleteAction()
    Try
      Dim strRes As Object
      strRes = FnDeleteValues()
      If strRes <> "-1" Then
        FnShowMsgPage(ToolTxt.Value.Trim(), False)
      Else
        FnRetriveFromDs()
        HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
        HdnErrMsgTxt.Value = "-1"
        FnShowMsgPage("D", True)
      End If
    Catch
      Throw
    End Try
  End Sub

#End Region


#End Region

End Class
End Namespace
