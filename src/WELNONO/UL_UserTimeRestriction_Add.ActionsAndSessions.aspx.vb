Imports System.Data.SqlClient
Imports OracleClient
Imports System.Math
Imports System.text
Imports TTClassGenPageSysAdmin
Imports TTClassGenPage
Imports DO_SysAdmin
Imports System.Reflection
Imports TTClassDataMgt
Imports DAL_SysAdmin
Imports TTClassOrcDAAC
Imports TTClassSqlDAAC
Namespace WELNONO
    Partial Public Class UL_UserTimeRestriction_Add
        Inherits System.Web.UI.Page

        '-----------------------INITIALIZE ENTITY VARIABLES COLLECTION--------------------
        Private Sub procInitEntVar()
            ' Builds the 24 name/value pairs that the screen's operations read. Each slot is a
            ' Collection holding the value under the key "INNERTEXT" and the variable name under
            ' "NAME". Session values are copied at the moment this runs, so a later change to the
            ' session is not seen until the collection is rebuilt.
            Try
                ' ReDim with an upper bound of 23 gives slots 0 to 23, one for each of the 24
                ' declarations below. Adding a variable means raising this bound as well.
                ReDim ColnEntVar(23)
                ColnEntVar(0) = New Collection() 'DECLARATION 1
                ColnEntVar(0).Add(Session("evUsrId"), "INNERTEXT")
                ColnEntVar(0).Add("evUsrId", "NAME")
                ColnEntVar(1) = New Collection() 'DECLARATION 2
                ColnEntVar(1).Add(Session("evJobRole"), "INNERTEXT")
                ColnEntVar(1).Add("evJobRole", "NAME")
                ColnEntVar(2) = New Collection() 'DECLARATION 3
                ColnEntVar(2).Add(Session("evLogDt"), "INNERTEXT")
                ColnEntVar(2).Add("evLogDt", "NAME")
                ColnEntVar(3) = New Collection() 'DECLARATION 4
                ColnEntVar(3).Add(Session("evLogTime"), "INNERTEXT")
                ColnEntVar(3).Add("evLogTime", "NAME")
                ColnEntVar(4) = New Collection() 'DECLARATION 5
                ' The hidden field holds pipe-separated values in the order menu id, screen id,
                ' menu path, access rights, which ProcBtnUp builds the same way. Position 1 is
                ' therefore the menu id, 2 the screen id and 4 the access rights.
                ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), "INNERTEXT")
                ColnEntVar(4).Add("evMnuId", "NAME")
                ColnEntVar(5) = New Collection() 'DECLARATION 6
                ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), "INNERTEXT")
                ColnEntVar(5).Add("evScrId", "NAME")
                ColnEntVar(6) = New Collection() 'DECLARATION 7
                ' A fresh collection starts with the operation tag "Z". Page_Load treats only a
                ' first letter of "V" as view mode, so a newly built collection always counts as
                ' add or modify.
                ColnEntVar(6).Add("Z", "INNERTEXT")
                ColnEntVar(6).Add("evOprtnTag", "NAME")
                ColnEntVar(7) = New Collection() 'DECLARATION 8
                ColnEntVar(7).Add("", "INNERTEXT")
                ColnEntVar(7).Add("evRecStatus", "NAME")
                ColnEntVar(8) = New Collection() 'DECLARATION 9
                ColnEntVar(8).Add("", "INNERTEXT")
                ColnEntVar(8).Add("evTaskName", "NAME")
                ColnEntVar(9) = New Collection() 'DECLARATION 10
                ColnEntVar(9).Add(Session("evBrId"), "INNERTEXT")
                ColnEntVar(9).Add("evBrId", "NAME")
                ColnEntVar(10) = New Collection() 'DECLARATION 11
                ColnEntVar(10).Add(Session("evBrName"), "INNERTEXT")
                ColnEntVar(10).Add("evBrName", "NAME")
                ColnEntVar(11) = New Collection() 'DECLARATION 12
                ColnEntVar(11).Add(Session("evBusnsDt"), "INNERTEXT")
                ColnEntVar(11).Add("evBusnsDt", "NAME")
                ColnEntVar(12) = New Collection() 'DECLARATION 13
                ColnEntVar(12).Add(Session("evBrCyId"), "INNERTEXT")
                ColnEntVar(12).Add("evBrCyId", "NAME")
                ColnEntVar(13) = New Collection() 'DECLARATION 14
                ColnEntVar(13).Add(Session("evBrDefLangId"), "INNERTEXT")
                ColnEntVar(13).Add("evBrDefLangId", "NAME")
                ColnEntVar(14) = New Collection() 'DECLARATION 15
                ColnEntVar(14).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 4), "INNERTEXT")
                ColnEntVar(14).Add("evAccessRights", "NAME")
                ColnEntVar(15) = New Collection() 'DECLARATION 16
                ColnEntVar(15).Add(Session("evDateTime"), "INNERTEXT")
                ColnEntVar(15).Add("evDateTime", "NAME")
                ColnEntVar(16) = New Collection() 'DECLARATION 17
                ColnEntVar(16).Add(Session("evUsrBrwLang"), "INNERTEXT")
                ColnEntVar(16).Add("evUsrBrwLang", "NAME")
                ColnEntVar(17) = New Collection() 'DECLARATION 18
                ' The session id is stored as the unique id, so every request in one browser
                ' session reports the same value.
                ColnEntVar(17).Add(Session.SessionID, "INNERTEXT")
                ColnEntVar(17).Add("evGenUniqueID", "NAME")
                ColnEntVar(18) = New Collection() 'DECLARATION 19
                ColnEntVar(18).Add("", "INNERTEXT")
                ColnEntVar(18).Add("evOMSplValue", "NAME")
                ColnEntVar(19) = New Collection() 'DECLARATION 20
                ColnEntVar(19).Add("", "INNERTEXT")
                ColnEntVar(19).Add("evOMSessionValue", "NAME")
                ColnEntVar(20) = New Collection() 'DECLARATION 21
                ColnEntVar(20).Add(Session("evCmpName"), "INNERTEXT")
                ColnEntVar(20).Add("evCmpName", "NAME")
                ColnEntVar(21) = New Collection() 'DECLARATION 22
                ColnEntVar(21).Add("", "INNERTEXT")
                ColnEntVar(21).Add("evRecModifiedStatus", "NAME")

                ColnEntVar(22) = New Collection() 'DECLARATION 23
                ColnEntVar(22).Add("", "INNERTEXT")
                ColnEntVar(22).Add("evModifiedBy", "NAME")
                ColnEntVar(23) = New Collection() 'DECLARATION 24
                ColnEntVar(23).Add("", "INNERTEXT")
                ColnEntVar(23).Add("evModifiedDate", "NAME")
            Catch
                Throw
            End Try
        End Sub

        '------------------------------------PROCESS ON UP BUTTON-----------------------------------
        Private Sub ProcBtnUp()
            ' Navigates to the parent menu entry. Exceptions are rethrown here and reach the
            ' handler in Page_Load or BtnParent_ServerClick, which publishes them and redirects to
            ' the error page.
            Try
                Dim strPath, strMType, strLoadPage, strUpMenu, strScript As String
                '-----FETCHES THE RECORDS OF THE SELECTED PARENT MENU RECORDS 
                Dim ds As New DataSet
                ' The first argument joins the screen id, the user id and the current time of day,
                ' so it differs from one call to the next. The menu id and the user's job role
                ' select the parent entry.
                ds = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + _
                Session("evUsrId") + Now.TimeOfDay.ToString, _
                  FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), _
                Session("evUsrId"), Session("evJobRole"))
                ' The code only checks that a table came back. It then reads the first row.
                If ds.Tables.Count > 0 Then
                    Dim dr As DataRow
                    dr = ds.Tables(0).Rows(0)
                    ' The current hidden value is saved because the field is briefly overwritten
                    ' with the parent's fields. This lets FnRetPageHdnVal read positions 1 to 4
                    ' from the parent row, and the saved value is put back afterwards.
                    strUpMenu = HdnPageQryStrVal.Value
                    HdnPageQryStrVal.Value = FnChkDBNull(dr("MId"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(dr("ScrId"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(dr("MenuPath"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(dr("AccessRights"), "String").Trim
                    strPath = FnChkDBNull(dr("link"), "String").Trim
                    strMType = FnChkDBNull(dr("MnuType"), "String").Trim
                    ' Menu type "M" links to the bare path. Any other type gets the parent's
                    ' access rights, menu id, screen id and path appended as ACR, MID, SCR and
                    ' MPT. Only MPT is URL-encoded, so a path "Admin/Users" is sent as
                    ' "Admin%2fUsers".
                    If strMType = "M" Then
                        strLoadPage = strPath
                    Else
                        strLoadPage = strPath + "?ACR=" _
                        + FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&MID=" _
                        + FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + "&SCR=" _
                        + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "&MPT=" _
                        + System.Web.HttpUtility.UrlEncode(FnRetPageHdnVal(HdnPageQryStrVal.Value, 3))
                    End If
                    ' Putting the saved value back means this page's own state still refers to the
                    ' current screen, not the parent.
                    HdnPageQryStrVal.Value = strUpMenu
                    dr = Nothing
                    ' Navigation happens in the browser through the client function FnLinkUp. The
                    ' server only registers the startup script.
                    strScript = "<SCRIPT language='javascript'>FnLinkUp('" + strLoadPage + "')</SCRIPT>"
                    RegisterStartupScript("UpMenu", strScript)
                End If
            Catch ex As Exception
                '---Rethrows the Exception to global Exception Handler---
                Throw
            End Try
        End Sub

        '------------------------------------PROCESS ON close BUTTON-----------------------------------
        Private Sub ProcBtnClose()
            ' Works like ProcBtnUp but asks for the top menu entry instead of the parent. Its
            ' script is registered under "CloseMenu", so it does not collide with the "UpMenu"
            ' key.
            Try
                '--------FETCHES THE RECROD FROM MENU TABLE BASED ON THE MODULE ID
                Dim strPath, strMType, strLoadPage, strUpMenu, strScript As String
                '-----FETCHES THE RECORDS OF THE SELECTED PARENT MENU RECORDS 
                Dim ds As New DataSet
                ' The arguments are built the same way as in ProcBtnUp: a time-stamped key, then
                ' the menu id, the user id and the job role.
                ds = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + _
                Session("evUsrId") + Now.TimeOfDay.ToString, _
                  FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), _
                Session("evUsrId"), Session("evJobRole"))

                If ds.Tables.Count > 0 Then
                    Dim dr As DataRow
                    dr = ds.Tables(0).Rows(0)
                    strUpMenu = HdnPageQryStrVal.Value
                    HdnPageQryStrVal.Value = FnChkDBNull(dr("MId"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(dr("ScrId"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(dr("MenuPath"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(dr("AccessRights"), "String").Trim
                    strPath = FnChkDBNull(dr("link"), "String").Trim
                    strMType = FnChkDBNull(dr("MnuType"), "String").Trim
                    If strMType = "M" Then
                        strLoadPage = strPath
                    Else
                        strLoadPage = strPath + "?ACR=" _
                        + FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&MID=" _
                        + FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + "&SCR=" _
                        + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "&MPT=" _
                        + System.Web.HttpUtility.UrlEncode(FnRetPageHdnVal(HdnPageQryStrVal.Value, 3))
                    End If

                    ' Restores the page's own pipe string, which was overwritten only to build the
                    ' link.
                    HdnPageQryStrVal.Value = strUpMenu
                    dr = Nothing
                    strScript = "<SCRIPT language='javascript'>FnLinkUp('" + strLoadPage + "')</SCRIPT>"
                    RegisterStartupScript("CloseMenu", strScript)
                End If
            Catch ex As Exception
                '---Rethrows the Exception to global Exception Handler---
                Throw
            End Try
        End Sub

        '----------------------- ASSIGN ENTITY VARIABLES COLLECTIONS TO SESSION --------------
        Private Sub AsgnEntColintoStorage()
            ' Saves the entity collection under a key made from the screen id. Screen "S02" uses
            ' "S02EntColl", so screens sharing one session do not overwrite each other.
            Try
                Dim strScreenId As String
                strScreenId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                If Session(strScreenId + "EntColl") Is Nothing Then
                    Session.Add(strScreenId + "EntColl", ColnEntVar)
                Else
                    Session(strScreenId + "EntColl") = ColnEntVar
                End If
            Catch
                Throw
            End Try
        End Sub

        '----------------------RETIVE ENTITY COLLECTION VARIABLES FROM SESSION STORAGE-----------------------
        Private Sub GetEntColFrmStorage()
            ' Reads the collection saved for this screen. If none exists, a new one is built, so
            ' ColnEntVar is set after this call whenever FnRetPageHdnVal succeeds.
            Try
                Dim strScreenId As String
                strScreenId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                ' A stored collection is reused as it stands. Its session-derived values are not
                ' refreshed from the current session.
                If Session(strScreenId + "EntColl") IsNot Nothing Then
                    ColnEntVar = Session(strScreenId + "EntColl")
                Else
                    procInitEntVar()
                End If
            Catch
                Throw
            End Try
        End Sub

        '----------------------------------ASSIGN DATASET TO SESSION---------------------------------------
        Private Sub AsgnDsfldsintoSession()
            ' Stores the field dataset under the screen id plus "Dsflds", following the same
            ' per-screen key scheme as the entity collection.
            Try
                Dim strScreenId As String
                strScreenId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                If Session(strScreenId + "Dsflds") Is Nothing Then
                    Session.Add(strScreenId + "Dsflds", dsFlds)
                Else
                    Session(strScreenId + "Dsflds") = dsFlds
                End If
            Catch
                Throw
            End Try
        End Sub

        '-------------------------------RETRIEVE DATASET FROM SESSION-------------------------------------- 
        Private Sub GetDsfldsFrmSession()
            ' Unlike GetEntColFrmStorage, a missing entry has no fallback, and dsFlds keeps
            ' whatever value it already had.
            Try

                Dim strScreenId As String
                strScreenId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                If Session(strScreenId + "Dsflds") IsNot Nothing Then
                    dsFlds = Session(strScreenId + "Dsflds")
                End If
            Catch
                Throw
            End Try
        End Sub

        '-----------REFRESHES SESSION VARIABLES COMMON TO THE PAGE EVERYTIME PAGE IS LOADED-----------------
        Private Sub ProcRefreshSessions()
            ' Runs on every load that passes the login and menu checks, so the language and
            ' status-panel dates reflect the current session and clock.
            Try
                '----------ASSIGNING USER BROWSER LANGUAGE TO STRLANG ON EVERY PAGE LOAD-------------
                If Not IsNothing(Session("evUsrBrwLang")) Then
                    strlang = Session("evUsrBrwLang")
                Else
                    strlang = Session("evBrDefLangId")
                End If
                '-----------DISPLAYS BUSINESS DATE IN THE STATUS PANEL--------------------------------
                tdBusDt.InnerText = Session("evBusnsDt")
                '-----------DISPLAYS SYSTEM DATE IN THE STATUS PANEL ---------------------------------
                sbDatePnl.InnerText = Now.Date
                ' The modify status is reset to False on each refresh. btnHdnErrMsg_ServerClick
                ' sets it back to True when it restores a previous action.
                FnRecModifyStatus(False)
            Catch
                Throw
            End Try
        End Sub

        '-------------------------------ASSIGN ENTITY GLOBAL VARIABLES--------------------------------------
        Private Sub ProcAsgnEntValues()
            ' Copies the menu id and screen id from positions 1 and 2 of the pipe string into
            ' their own hidden fields. Position 3, the menu path, is shown in the header.
            Try
                HdnMenuID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
                HdnScreenID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                tdMenuPath.InnerText = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                ' The bank name and branch name are joined with "-", for example "Bank-Main".
                tdBankName.InnerText = Session("evBnkName") & "-" & Session("evBrName")
                LBLCmpName.Text = Session("evCmpName")
                tdPrdDesc.InnerText = Session("evPrdDesc")
                sbUsrPnl.InnerText = Session("evUsrId") & "[" & Session("evJobRole") & "]"
            Catch
                Throw
            End Try
        End Sub

        '-----------------------------PROCESS DRAFT BUTTON ACTION----------------------------------------
        Private Sub ProcDraftAction()
            ' In this and the following action routines, "-1" means success. Any other result
            ' shows the message page, using the current toolbar action as its mode and False.
            Try
                Dim strReturn
                ' Draft, approval, reject and confirm all save through FnSaveValues. They differ
                ' only in the message code passed on success.
                strReturn = FnSaveValues()
                If strReturn <> "-1" Then 'If Unable to save status
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                Else 'successfull saving
                    FnRetriveFromDs()
                    ' The current action is prepended with a "#" separator. A value of "M#Z" with
                    ' action "A" becomes "A#M#Z", so earlier actions stay in the field in order.
                    HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                    ' Both clear flags are set after a successful save, while the get actions
                    ' below set them to False. This lets a later step tell an emptied screen from
                    ' a loaded record.
                    ViewState("ClrKeyFlds") = True
                    ViewState("ClrNonKeyFlds") = True
                    HdnErrMsgTxt.Value = "-1"
                    ' Success shows the message page with code "F" and True. Approval, reject,
                    ' confirm, execute and delete use "AP", "R", "CN", "E" and "D".
                    FnShowMsgPage("F", True)
                End If
            Catch
                Throw
            End Try
        End Sub

        '------------------------------PROCESS GET HISTORY BUTTON---------------------------------------------
        Private Sub ProcGetHistoryAction()
            ' Loads a history record for viewing. Non-key fields are shown with the arguments
            ' False and True, whereas a draft uses True and True, and buttons are enabled.
            Try
                Dim strReturn
                strReturn = FnGetHistoryValues() 'get History into dataset
                If strReturn <> "-1" Then  'if returned other than -1 not data from database
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                Else 'successful
                    FnRetriveFromDs() 'retrive from dataset
                    HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                    ViewState("ClrKeyFlds") = False
                    ViewState("ClrNonKeyFlds") = False
                    FnShowNonKeyFlds(False, True)
                    FnEnableBtnCtls(True) 'enables button 
                    ' After history loads, focus moves to the get-it box, ready for the next
                    ' lookup.
                    SetFocus("txtGetIt")
                End If
            Catch
                Throw
            End Try
        End Sub

        '--------------------PROCESS GET DRAFT BUTTON-------------------------------
        Private Sub ProcGetDraftAction()
            Try
                Dim strReturn
                strReturn = FnGetDraftValues() 'get draft into dataset
                If strReturn <> "-1" Then  'if returned other than -1 data not in database 
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                Else 'successful
                    FnRetriveFromDs() 'retrive from dataset
                    HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                    ViewState("ClrKeyFlds") = False
                    ViewState("ClrNonKeyFlds") = False
                    ' Unlike history, a fetched draft is shown with both arguments True, matching
                    ' the original comment that non-key fields become editable.
                    FnShowNonKeyFlds(True, True)  'enable non key fields
                    FnEnableBtnCtls(True)
                End If
            Catch
                Throw
            End Try
        End Sub

        '--------------------PROCESS GET UNAUTHORISED BUTTON-------------------------------
        Private Sub ProcGetUnauthorised()
            ' An unauthorised record is locked: non-key, key and sub-key controls are all
            ' disabled. Only the buttons stay enabled, so the record can be acted on but not
            ' edited.
            Try
                Dim strReturn
                strReturn = FnGetUnauthorised() 'get Unauthorised into dataset
                If strReturn <> "-1" Then  'if returned other than -1 data not in database 
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                Else 'successful
                    FnRetriveFromDs() 'retrive from dataset
                    HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                    ViewState("ClrKeyFlds") = False
                    ViewState("ClrNonKeyFlds") = False
                    FnShowNonKeyFlds(False, False)  'disable non key fields
                    FnEnableKeyCtls(False)
                    FnEnableSubKeyCtls(False)
                    FnEnableBtnCtls(True)
                    SetFocus("txtGetIt")
                End If
            Catch
                Throw
            End Try
        End Sub

        '-------------------------------PROCESS APPROVAL BUTTON---------------------------------------------
        Private Sub ProcApprovalAction()
            Try
                Dim strReturn
                ' Approval saves through the same routine as draft. The current toolbar action,
                ' already recorded in ToolTxt, decides what the save does.
                strReturn = FnSaveValues()
                If strReturn <> "-1" Then 'If Unable to save status
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                Else
                    FnRetriveFromDs()
                    HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value

                    ViewState("ClrKeyFlds") = True
                    ViewState("ClrNonKeyFlds") = True
                    HdnErrMsgTxt.Value = "-1"
                    FnShowMsgPage("AP", True)  'Approved status
                End If
            Catch
                Throw
            End Try
        End Sub

        '-----------------------------PROCESS REJECT BUTTON ACTION----------------------------------------
        Private Sub ProcRejectAction()
            Try
                Dim strReturn
                strReturn = FnSaveValues()
                If strReturn <> "-1" Then 'If Unable to save status
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                Else 'successfull saving
                    FnRetriveFromDs()
                    HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                    ViewState("ClrKeyFlds") = True
                    ViewState("ClrNonKeyFlds") = True
                    HdnErrMsgTxt.Value = "-1"
                    FnShowMsgPage("R", True)
                End If
            Catch
                Throw
            End Try
        End Sub

        '-------------------------------PROCESS CONFIRM BUTTON---------------------------------------------
        Private Sub ProcConfirmAction()
            Try
                Dim strReturn
                strReturn = FnSaveValues()
                If strReturn <> "-1" Then 'If Unable to save status
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                Else
                    FnRetriveFromDs()
                    HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                    ViewState("ClrKeyFlds") = True
                    ViewState("ClrNonKeyFlds") = True
                    HdnErrMsgTxt.Value = "-1"
                    FnShowMsgPage("CN", True)
                End If
            Catch
                Throw
            End Try
        End Sub

        '-----------------------------PROCESS EXECUTE BUTTON ACTION----------------------------------------
        Private Sub ProcExecuteAction()
            ' Execute does not rebind the dataset or record the toolbar action, unlike the
            ' save-based actions. On success it only sets the error marker and shows code "E".
            Try
                Dim strStatus
                strStatus = FnExecuteValues()
                If strStatus <> "-1" Then   'If Unable to verify status
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                Else
                    HdnErrMsgTxt.Value = "-1"
                    FnShowMsgPage("E", True)
                End If
            Catch
                Throw
            End Try
        End Sub

        '-----------------------------PROCESS PRINT BUTTON ACTION----------------------------------------
        Private Sub ProcPrintAction()
            Try
                '------------IF UNABLE TO SAVE STATUS DISPLAYS ERROR MESSAGE-----
                Dim strStatus
                ' Only a "-1" result goes on to build the report.
                strStatus = FnPrintValues()
                If strStatus <> "-1" Then
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                Else
                    Dim dr As DataRow
                    ' The report URL comes from the URL column of the first row of the
                    ' TBLCONTROLDEF table in the field dataset.
                    dr = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                    ProcGenerateRpt(dr("URL"))
                    dr = Nothing
                    ' After the report is generated, focus returns to the first control instead of
                    ' a message page being shown.
                    FnFocusToFirstCtl()
                End If
            Catch
                Throw
            End Try
        End Sub

        '-------------------------------PROCESS DELETE BUTTON---------------------------------------------
        Private Sub ProcDeleteAction()
            ' Delete rebinds and records the toolbar action like a save, but it sets neither clear
            ' flag in ViewState.
            Try
                Dim strReturn
                '-----------IF ACTION UNSUCCESSFUL DISPLAYS ERROR MESSAGE----------
                strReturn = FnDeleteValues()
                If strReturn <> "-1" Then
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                Else
                    FnRetriveFromDs()
                    HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                    HdnErrMsgTxt.Value = "-1"
                    ' The success message uses code "D" with True, as the save-based actions do
                    ' with their own codes.
                    FnShowMsgPage("D", True)
                End If
            Catch
                Throw
            End Try
        End Sub
    End Class
End Namespace
