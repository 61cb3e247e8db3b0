Imports PCGGlobal
Imports COMWEBS
Imports System.Web.UI
Imports WELNONOFRW.FRW
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Imports WELNONO.SAM.OM
Imports WELNONO.SAM
Imports WELNONO.DAL_WELNONO

Namespace WELNONO
Partial Public Class UL_UIMapping_Add
    Inherits System.Web.UI.Page

#Region "Class Level Variables."




#End Region

#Region "Page.Controls"
#End Region

#Region "Page.Events"


    ' **********************************************************************************
    '   Procedure 	 :  Page_Unload
    '   Description  :  Clears the class level variables    
    ' **********************************************************************************
    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload

        Try

            ActionTag = Nothing

            objErr = Nothing
            objTdll = Nothing

            objUIFunctions = Nothing


            StrSeperator = Nothing
            strlang = Nothing
            dsXML = Nothing
            StrErrMsg = Nothing
            blnAllowOverride = Nothing

            StrRtnErrMsg = Nothing
            StrXmlCaption = Nothing
            StrDetXmlSchema = Nothing
            dsFlds = Nothing
            objAudTrl = Nothing
            objSecurity = Nothing
            ObjWELNONO = Nothing
            objXmlMsg = Nothing
            ObjOmMgr = Nothing
            ColnEntVar = Nothing
            objOMan = Nothing

            IsChildPage = Nothing

            blnHasChildPage = Nothing
            StrOpenPageName = Nothing
            StrAddPageName = Nothing

        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try


    End Sub

#End Region

#Region "Page.Methods"
    ' **********************************************************************************
    '   Procedure 	 :  procInitEntVar
    '   Description  :  Function has been used to Loads the collection objects with 
    '                   values from Hidden fields and Stores them in Array
    '                   object,it was declared as study variables      
    '   Created Date :  17/Mar/07
    ' **********************************************************************************
    Private Sub procInitEntVar()
        Try
            ReDim ColnEntVar(23)

            ColnEntVar(0) = New Collection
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
            ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), "INNERTEXT")
            ColnEntVar(4).Add("evMnuId", "NAME")

            ColnEntVar(5) = New Collection
            ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), "INNERTEXT")
            ColnEntVar(5).Add("evScrId", "NAME")

            ColnEntVar(6) = New Collection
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
            ColnEntVar(17).Add(CStr(Session.SessionID), "INNERTEXT")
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


        Catch ex As Exception
            Throw
        End Try


    End Sub

    Private Sub ProcBtnUp()

        Dim dsUp As DataSet
        Dim strLinkUp, strLinkPath, strMnuPath, strLinkScript, strMnuType As String
        Dim drow As DataRow
        Dim strPageHdnVal As String

        Try
            dsUp = New DataSet

            dsUp = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            If dsUp.Tables.Count > 0 Then

                drow = dsUp.Tables(0).Rows(0)

                strPageHdnVal = HdnPageQryStrVal.Value
                'Assign Menu path to the hidden variable to be used by Child page
                HdnPageQryStrVal.Value = FnChkDBNull(drow("MId"), "String").Trim() + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drow("ScrId"), "String").Trim() + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drow("MenuPath"), "String").Trim() + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drow("AccessRights"), "String").Trim()

                strLinkPath = FnChkDBNull(drow("link"), "String").Trim()

                strMnuType = FnChkDBNull(drow("MnuType"), "String").Trim()

                If strMnuType = "M" Then
                    strLinkUp = strLinkPath
                Else
                    strLinkUp = strLinkPath & "?ACR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) & "&MID=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) & "&SCR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "&MPT=" & System.Web.HttpUtility.UrlEncode(FnRetPageHdnVal(HdnPageQryStrVal.Value, 3))
                End If

                HdnPageQryStrVal.Value = strPageHdnVal
                drow = Nothing
                strLinkScript = "<SCRIPT language='javascript'>FnLinkUp('" & strLinkUp & "')</SCRIPT>"

                RegisterStartupScript("UpMenu", strLinkScript)
            End If


        Catch err As Exception

            Throw

        End Try


    End Sub

    Private Sub ProcBtnClose()
        Dim dsTpMnu As DataSet
        Dim strLnkTop, strLinkPath, strMnuPath, strLinkScript, strMnuType As String
        Dim drow As DataRow
        Dim strPageHdnVal As String

        Try

            dsTpMnu = New DataSet

            dsTpMnu = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))

            If dsTpMnu.Tables.Count > 0 Then

                drow = dsTpMnu.Tables(0).Rows(0)

                strPageHdnVal = HdnPageQryStrVal.Value
                'Assign Menu path to the hidden variable to be used by Child page
                HdnPageQryStrVal.Value = FnChkDBNull(drow("MId"), "String").Trim() + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drow("ScrId"), "String").Trim() + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drow("MenuPath"), "String").Trim() + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drow("AccessRights"), "String").Trim()

                strLinkPath = FnChkDBNull(drow("link"), "String").Trim()
                strMnuType = FnChkDBNull(drow("MnuType"), "String").Trim()

                If strMnuType = "M" Then
                    strLnkTop = strLinkPath
                Else
                    strLnkTop = strLinkPath & "?ACR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) & "&MID=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) & "&SCR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "&MPT=" & System.Web.HttpUtility.UrlEncode(FnRetPageHdnVal(HdnPageQryStrVal.Value, 3))
                End If

                HdnPageQryStrVal.Value = strPageHdnVal

                drow = Nothing
                strLinkScript = "<SCRIPT language='javascript'>FnLinkUp('" & strLnkTop & "')</SCRIPT>"

                RegisterStartupScript("CloseMenu", strLinkScript)
            End If
        Catch err As Exception

            Throw

        End Try

    End Sub

    ' **********************************************************************************
    '   Procedure 	 :  AsgnEntColintoStorage
    '   Description  :  Function has been used to assgin the enterprise task variables
    '                   to Session Object, the Session object variables not accessibe
    '                   in DLL's, so created Arrary of collection objects and assigned
    '                   to Session object.Finally collection objects will be accessed in 
    '                   DLL by passing it as argument      
    '   Created Date :  17/Mar/07
    ' **********************************************************************************
    Private Sub AsgnEntColintoStorage()
        Try
            Dim strPageKeyVal As String

            strPageKeyVal = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

            If Session(strPageKeyVal & "EntColl") Is Nothing Then
                Session.Add(strPageKeyVal & "EntColl", ColnEntVar)
            Else
                Session(strPageKeyVal & "EntColl") = ColnEntVar
            End If

        Catch ex As Exception
            Throw
        End Try

    End Sub

    ' **********************************************************************************
    '   Procedure 	 :  GetEntColFrmStorage
    '   Description  :  Function has been used to Get the enterprise task variables
    '                   from Session Object, the Session object variables not accessibe
    '                   in DLL's, so created Arrary of collection objects and assigned
    '                   to Session object.Finally collection objects will be accessed in 
    '                   DLL by passing it as argument      
    '   Created Date :  17/Mar/07
    ' **********************************************************************************
    Private Sub GetEntColFrmStorage()

        Try
            Dim strPageKeyVal As String

            strPageKeyVal = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

            If Session(strPageKeyVal & "EntColl") IsNot Nothing Then
                ColnEntVar = Session(strPageKeyVal & "EntColl")
            Else
                procInitEntVar()
            End If

        Catch ex As Exception
            Throw
        End Try

    End Sub

    ' **********************************************************************************
    '   Procedure 	 :  AsgnDsfldsintoSession
    '   Description  :  Function has been used to Assgin the Dataset returned by framework
    '                   to Session Object to save view state space and get back the dataset
    '                   in any method after loading the page.       
    '   Created Date :  17/Mar/07
    ' **********************************************************************************
    Private Sub AsgnDsfldsintoSession()
        Try
            Dim strPageKeyVal As String

            strPageKeyVal = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

            If Session(strPageKeyVal & "Dsflds") Is Nothing Then
                Session.Add(strPageKeyVal & "Dsflds", dsFlds)
            Else
                Session(strPageKeyVal & "Dsflds") = dsFlds
            End If

        Catch ex As Exception

            Throw

        End Try

    End Sub

    Private Sub GetDsfldsFrmSession()
        ' **********************************************************************************
        '   Procedure 	 :  GetDsfldsFrmSession
        '   Description  :  Function has been used to Get the Dataset returned by framework
        '                   from Session Object.       
        '   Created Date :  17/Mar/07
        ' **********************************************************************************

        Try
            Dim strPageKeyVal As String

            strPageKeyVal = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

            If Session(strPageKeyVal & "Dsflds") IsNot Nothing Then
                dsFlds = Session(strPageKeyVal & "Dsflds")
            End If

        Catch ex As Exception

            Throw

        End Try

    End Sub

    ' **********************************************************************************
    '   Procedure 	 :  ProcRefreshSessions
    '   Description  :  Function has been used to load the values to hidden fields
    '                   from session variables       
    '   Created Date :  17/Mar/07
    ' **********************************************************************************

    Private Sub ProcRefreshSessions()

        Try

            If Not IsNothing(Session("evUsrBrwLang")) Then
                'User has logged in through web, hence set the Preferred browsing language.
                strlang = CStr(Session("evUsrBrwLang"))
            Else
                'User has logged in through client/server, assign the Bank Language.
                strlang = CStr(Session("evBrDefLangId"))
            End If
            tdBusDt.InnerText = CStr(Session("evBusnsDt"))
            sbDatePnl.InnerText = CStr(Date.Now.Date)
            FnRecModifyStatus(False)

        Catch ex As Exception
            Throw
        End Try

    End Sub


    ' **********************************************************************************
    '   Procedure 	 :  ProcAsgnEntValues
    '   Description  :  Function has been used to  Update the Session Object with 
    '                   With values and also to assign the session object values to  
    '                   hidden Fields      
    '   Created Date :  17/Mar/07
    ' **********************************************************************************
    Private Sub ProcAsgnEntValues()
        Try
            HdnMenuID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            HdnScreenID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            'Assign the Menu path to the Page header.
            tdMenuPath.InnerText = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)

            tdBankName.InnerText = Session("evBnkName") & "-" & Session("evBrName")

            LBLCmpName.Text = Session("evCmpName")


            'set the Product description
            tdPrdDesc.InnerText = Session("evPrdDesc")

            'Set the User Panel             

            sbUsrPnl.InnerText = Session("evUsrId") & "[" & Session("evJobRole") & "]"
        Catch ex As Exception
            Throw
        End Try

    End Sub

    ' **********************************************************************************
    '   Procedure 	 :  ProcDraftAction
    '   Description  :  Function has been used to do the draft action on the object
    '                   called from base class. 
    '   Created Date :  17/Mar/07
    ' **********************************************************************************
    Private Sub ProcDraftAction()

        Try

            Dim strRetVal As Object
            strRetVal = FnSaveValues()
            If strRetVal <> "-1" Then

                FnShowMsgPage(ToolTxt.Value.Trim(), False)


            Else

                FnRetriveFromDs()
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("N", True)
            End If
        Catch ex As Exception
            Throw
        End Try

    End Sub

    ' **********************************************************************************
    '   Procedure 	 :  ProcGetHistoryAction
    '   Description  :  Function has been used to do the GetHistroy action on the object
    '                   called from base class. 
    '   Created Date :  17/Mar/07
    ' **********************************************************************************
    Private Sub ProcGetHistoryAction()
        Try
            Dim strRetVal As Object


            strRetVal = FnGetHistoryValues()
            If strRetVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            End If
            FnRetriveFromDs()
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(False, True)

            FnEnableBtnCtls(True)

        Catch ex As Exception
            Throw
        End Try
    End Sub

    ' **********************************************************************************
    '   Procedure 	 :  ProcGetDraftAction
    '   Description  :  Function has been used to do the GetDraft action on the object
    '                   called from base class. 
    '   Created Date :  17/Mar/07
    ' **********************************************************************************
    Private Sub ProcGetDraftAction()
        Try
            Dim strRetVal As Object


            strRetVal = FnGetDraftValues()
            If strRetVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            End If
            FnRetriveFromDs()
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(True, True)

            FnEnableBtnCtls(True)

        Catch ex As Exception
            Throw
        End Try
    End Sub

    ' **********************************************************************************
    '   Procedure 	 :  ProcGetUnauthorised
    '   Description  :  Function has been used to do the GetUnathorised action on the object
    '                   called from base class. 
    '   Created Date :  17/Mar/07
    ' **********************************************************************************
    Private Sub ProcGetUnauthorised()
        Try
            Dim strRetVal As Object


            strRetVal = FnGetUnauthorised()
            If strRetVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            End If
            FnRetriveFromDs()
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(False, False)
            FnEnableKeyCtls(False)
            FnEnableSubKeyCtls(False)
            FnEnableBtnCtls(True)

        Catch ex As Exception
            Throw
        End Try

    End Sub

    ' **********************************************************************************
    '   Procedure 	 :  ProcApprovalAction
    '   Description  :  Function has been used to do the Approval action on the object
    '                   called from base class. 
    '   Created Date :  17/Mar/07
    ' **********************************************************************************
    Private Sub ProcApprovalAction()
        Try

            Dim strRetVal As Object


            strRetVal = FnSaveValues()
            If strRetVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            End If
            FnRetriveFromDs()
            ViewState("ClrKeyFlds") = True
            ViewState("ClrNonKeyFlds") = True
            HdnErrMsgTxt.Value = "-1"
            FnShowMsgPage("N", True)

        Catch ex As Exception
            Throw
        End Try

    End Sub

    ' **********************************************************************************
    '   Procedure 	 :  ProcRejectAction
    '   Description  :  Function has been used to do the Reject action on the object
    '                   called from base class. 
    '   Created Date :  17/Mar/07
    ' **********************************************************************************
    Private Sub ProcRejectAction()
        Try

            Dim strRetVal As Object


            strRetVal = FnSaveValues()
            If strRetVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            End If
            FnRetriveFromDs()
            ViewState("ClrKeyFlds") = True
            ViewState("ClrNonKeyFlds") = True
            HdnErrMsgTxt.Value = "-1"
            FnShowMsgPage("N", True)

        Catch ex As Exception
            Throw
        End Try

    End Sub
    ' **********************************************************************************
    '   Procedure 	 :  ProcConfirmAction
    '   Description  :  Function has been used to do the Confirm action on the object
    '                   called from base class. 
    '   Created Date :  17/Mar/07
    ' **********************************************************************************
    Private Sub ProcConfirmAction()
        Try

            Dim strRetVal As Object


            strRetVal = FnSaveValues()
            If strRetVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            End If
            FnRetriveFromDs()
            ViewState("ClrKeyFlds") = True
            ViewState("ClrNonKeyFlds") = True
            HdnErrMsgTxt.Value = "-1"
            FnShowMsgPage("N", True)

        Catch ex As Exception
            Throw
        End Try

    End Sub
    ' **********************************************************************************
    '   Procedure 	 :  ProcExecuteAction
    '   Description  :  Function has been used to do the Execute action on the object
    '                   called from base class. 
    '   Created Date :  17/Mar/07
    ' **********************************************************************************
    Private Sub ProcExecuteAction()
        Try

            Dim strRetVal As Object
            strRetVal = FnExecuteValues()
            If strRetVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            End If
            HdnErrMsgTxt.Value = "-1"
            FnShowMsgPage("E", True)
        Catch ex As Exception
            Throw
        End Try

    End Sub

    ' **********************************************************************************
    '   Procedure 	 :  ProcDeleteAction
    '   Description  :  Function has been used to do the Delete action on the object
    '                   called from base class. 
    '   Created Date :  17/Mar/07
    ' **********************************************************************************
    Private Sub ProcDeleteAction()
        Try

            Dim strRetVal As Object


            strRetVal = FnDeleteValues()
            If strRetVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            End If
            FnRetriveFromDs()
            HdnErrMsgTxt.Value = "-1"
            FnShowMsgPage("N", True)
        Catch ex As Exception

            Throw

        End Try

    End Sub

#End Region

End Class
End Namespace
