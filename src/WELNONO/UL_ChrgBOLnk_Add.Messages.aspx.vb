Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports WELNONOFRW.FRW

Imports System.Xml

Imports WELNONO.Global_asax


Namespace WELNONO
Partial Class UL_ChrgBOLnk_Add
    Inherits System.Web.UI.Page

#Region "Variables"

#End Region

#Region "Toolbar Actions"

    ''' <summary>
    ''' Picks its branch from ToolTxt ("G" draft, "H" history, "U" unauthorised), not from Action.
    ''' Each branch writes an audit row unless blnFrmShowMsg is True, then sets evOprtnTag to the
    ''' same letter. In view mode ("V") the page reloads through StrAddPageName. Otherwise the
    ''' matching Proc routine runs on this request.
    ''' </summary>
    Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try

            ' These are the four parts of HdnPageQryStrVal in the order FnInitScrSessions builds
            ' them: menu, screen, menu path and access rights. They are read once here and reused
            ' to rebuild the query string.
            Dim MenuId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim ScrnId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            Dim MnuPath As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            Dim AccRigts As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            If ToolTxt.Value.Trim() = "G" Then '--getdraft
                If Not blnFrmShowMsg Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                End If
                ' From view mode, the letter is left in Session under the screen ID plus "CALLED".
                ' The tag changes before AsgnEntColintoStorage and AsgnDsfldsintoSession run, so
                ' they see the new letter.
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(ScrnId & "CALLED", "G")
                    FnChangeColValues("evOprtnTag", "G")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()

                    If IsChildPage = True Then

                        ' Redirect with False does not abort the thread, and the page life cycle
                        ' carries on after it. Only MPT is URL-encoded. CHILD=YES is the value
                        ' FnVerifyChildPage reads to set IsChildPage.
                        Response.Redirect(StrAddPageName & "?ACR=" & AccRigts & "&MID=" & MenuId & "&SCR=" & ScrnId & "&MPT=" & System.Web.HttpUtility.UrlEncode(MnuPath) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & AccRigts & "&MID=" & MenuId & "&SCR=" & ScrnId & "&MPT=" & System.Web.HttpUtility.UrlEncode(MnuPath) & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    ' Outside view mode the tag is set before ProcGetDraftAction runs, so anything
                    ' it reads from the entity values already sees "G". The two storage calls
                    ' follow so they capture the result.
                    FnChangeColValues("evOprtnTag", "G")
                    ProcGetDraftAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If

            ElseIf ToolTxt.Value.Trim() = "H" Then '--gethistory
                If Not blnFrmShowMsg Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                End If
                ' This follows the same pattern as the draft branch, with "H" and
                ' ProcGetHistoryAction.
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(ScrnId & "CALLED", "H")
                    FnChangeColValues("evOprtnTag", "H")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()

                    If IsChildPage = True Then

                        Response.Redirect(StrAddPageName & "?ACR=" & AccRigts & "&MID=" & MenuId & "&SCR=" & ScrnId & "&MPT=" & System.Web.HttpUtility.UrlEncode(MnuPath) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & AccRigts & "&MID=" & MenuId & "&SCR=" & ScrnId & "&MPT=" & System.Web.HttpUtility.UrlEncode(MnuPath) & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "H")
                    ProcGetHistoryAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If

            ElseIf ToolTxt.Value.Trim() = "U" Then '--getunauthorised

                If Not blnFrmShowMsg Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                End If

                ' This follows the same pattern again, with "U" and ProcGetUnauthorised. Any other
                ' ToolTxt value does nothing.
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(ScrnId & "CALLED", "U")
                    FnChangeColValues("evOprtnTag", "U")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()

                    If IsChildPage = True Then

                        Response.Redirect(StrAddPageName & "?ACR=" & AccRigts & "&MID=" & MenuId & "&SCR=" & ScrnId & "&MPT=" & System.Web.HttpUtility.UrlEncode(MnuPath) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & AccRigts & "&MID=" & MenuId & "&SCR=" & ScrnId & "&MPT=" & System.Web.HttpUtility.UrlEncode(MnuPath) & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "U")
                    ProcGetUnauthorised()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If

            End If

        Catch
            ' Each Catch rethrows the exception unchanged, so errors reach the caller with their
            ' original stack.
            Throw
        End Try
    End Function

#End Region

#Region "GetIt"

    ''' <summary>
    ''' Handles the Get It box. The typed text is upper-cased and resolved by FnGetItCommon against
    ''' the current screen, user and job role. A Nothing result means no match, and focus returns to
    ''' the box.
    ''' </summary>
    Private Function FnGetIt()

        Try
            Dim strGetIt As String
            strGetIt = Request.Form("txtGetIt").ToUpper()

            Dim GetItValues As New Collection
            GetItValues = objUIFunctions.FnGetItCommon(strGetIt, FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Session.Item("evUsrId"), Session.Item("evJobRole"))

            If IsNothing(GetItValues) Then
                SetFocus("txtGetIt")
                Exit Function
            End If

            Session.Item("BtnTriggered") = "btnGetIt"
            ' HasValues is compared with -1, the numeric value of True in Visual Basic.
            If GetItValues.Item("HasValues") = -1 Then
                Dim TmpVar As String
                ' HdnPageQryStrVal briefly holds the target screen's four parts and is put back
                ' from TmpVar at the end. This page therefore keeps its own menu, screen, path and
                ' rights.
                TmpVar = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = GetItValues.Item("MnuId") + "|"
                HdnPageQryStrVal.Value += GetItValues.Item("ScreenId") + "|"
                HdnPageQryStrVal.Value += GetItValues.Item("MenuPath") + "|"
                HdnPageQryStrVal.Value += GetItValues.Item("AccessRights")

                ' The CALLED entry is the acronym, screen type, mode and key fields joined by
                ' StrSeperator. ProcRetKeyFldValFrmSes splits it the same way: index 2 is the
                ' mode, and indexes 3 and 4 are the product ID and charge ID. PrntTlBarAXN repeats
                ' the mode for FnGetItAction.
                Session.Item(GetItValues.Item("ScreenId") & "CALLED") = GetItValues.Item("ScrAcronym") + StrSeperator

                Session.Item(GetItValues.Item("ScreenId") & "CALLED") += GetItValues.Item("ScrType") + StrSeperator

                Session.Item(GetItValues.Item("ScreenId") & "CALLED") += GetItValues.Item("Mode") + StrSeperator

                Session.Item(GetItValues.Item("ScreenId") & "CALLED") += GetItValues.Item("KeyFields")

                Session.Item(GetItValues.Item("ScreenId") & "PrntTlBarAXN") = GetItValues.Item("Mode")

                ' When SplitLength is above 1, types "EV" and "N" register PageType as a startup
                ' script, and "EV" also sets evScrType. Every other type, and any SplitLength of 1
                ' or less, redirects to PageType.
                If GetItValues.Item("SplitLength") > 1 Then
                    Select Case UCase(GetItValues.Item("ScrType"))
                        Case "EV"
                            Session("evScrType") = "EV"
                            RegisterStartupScript("OpenNewWindow", GetItValues.Item("PageType"))
                        Case "N"
                            RegisterStartupScript("OpenNewWindow", GetItValues.Item("PageType"))
                        Case Else
                            Response.Redirect(GetItValues.Item("PageType"), False)
                    End Select
                Else
                    Response.Redirect(GetItValues.Item("PageType"), False)
                End If
                HdnPageQryStrVal.Value = TmpVar
            End If
        Catch

            Throw
        End Try
    End Function

#End Region

#Region "Column Value Functions"

    '-->function to change the values
    Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)
        ' ColnEntVar is an array of Collections keyed by "NAME" and "INNERTEXT". A Collection item
        ' cannot be replaced, so the old text is removed and added again under the same key. Every
        ' entry with the name is updated, not just the first. With Append, "AB" plus "C" gives
        ' "ABC".
        Dim StrOldVal As Object
        Try
            For i% = 0 To UBound(ColnEntVar)
                If ColnEntVar(i).Item("NAME") = ItemName Then
                    StrOldVal = ColnEntVar(i).Item("INNERTEXT")
                    ColnEntVar(i).Remove("INNERTEXT")
                    If Append = True Then
                        ColnEntVar(i).Add(StrOldVal + ItemValue, "INNERTEXT")
                    Else
                        ColnEntVar(i).Add(ItemValue, "INNERTEXT")
                    End If
                End If
            Next
        Catch
            Throw
        End Try
    End Function

    '-->function to rreturn the value
    Function FnRtnColValue(ByVal ItemName As String) As String
        Try
            ' Returns "" when ColnEntVar is Nothing or when no entry has the name. Otherwise the
            ' first match wins.
            FnRtnColValue = ""
            If Not IsNothing(ColnEntVar) Then
                For i% = 0 To UBound(ColnEntVar)
                    If ColnEntVar(i).Item("NAME") = ItemName Then
                        FnRtnColValue = ColnEntVar(i).Item("INNERTEXT")
                        Exit Function
                    End If
                Next
            End If

        Catch
            Throw
        End Try
    End Function

#End Region

#Region "ShowMsgAndDb"

    ''' <summary>
    ''' Callers pass both the XML and the type upper-cased, so "ERRMSG" and the child name match.
    ''' The result is True when ERRMSG has at least one direct child of that name, and otherwise the
    ''' Boolean default, False.
    ''' </summary>
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Try
            Dim xDoc As XmlDocument = New XmlDocument
            xDoc.LoadXml(StrXML)
            Dim Node As XmlNode = xDoc.SelectSingleNode("ERRMSG")
            Dim Count As Integer = Node.SelectNodes(MsgType).Count
            If Count > 0 Then
                Return True
            End If


        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Copies the BTNTYPE, DEFFOCUS and DEFEVENT texts under ERRMSG/MSGBOXSET into the three ByRef
    ''' arguments, in that order.
    ''' </summary>
    Private Function FnMsgBoxSettings(ByVal XDoc As XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, _
                                                                                    ByRef StrDefEvent As String)
        Try
            Dim Node As XmlElement
            Node = XDoc.SelectSingleNode("ERRMSG").Item("MSGBOXSET")
            StrBtnType = Node.Item("BTNTYPE").InnerText
            StrDefFocus = Node.Item("DEFFOCUS").InnerText
            StrDefEvent = Node.Item("DEFEVENT").InnerText
            Node = Nothing

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Builds the client call that shows StrRtnErrMsg. Button properties come from MSGBOXSET when
    ''' the XML has one, and otherwise from the action code.
    ''' </summary>
    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)
        Try
            Dim strMessageshort As String

            Dim OkBtnProp As String
            Dim YesBtnProp As String
            Dim CancelBtnProp As String

            Dim xdocCol As XmlDocument = New XmlDocument
            xdocCol.LoadXml(StrRtnErrMsg)
            Dim Node As XmlNode = xdocCol.SelectSingleNode("ERRMSG")

            If Node.SelectNodes("MSGBOXSET").Count > 0 Then
                ' The argument order maps BTNTYPE to CancelBtnProp, DEFFOCUS to YesBtnProp and
                ' DEFEVENT to OkBtnProp. These match the positions used in the FnDispMsg call
                ' below.
                FnMsgBoxSettings(xdocCol, CancelBtnProp, YesBtnProp, OkBtnProp)
            Else

                Select Case Action

                    ' These actions, and C, A or E without business-rule exceptions, get a single
                    ' "ok". An action in none of the cases leaves all three properties Nothing,
                    ' which concatenate as empty text.
                    Case "F", "V", "D", "N", "M", "R", "H", "G", "U", "PB", "Z", "AP", "P"

                        CancelBtnProp = "ok"
                        YesBtnProp = "ok"
                        OkBtnProp = "ok"
                    Case "C", "A", "E"
                        ' When BRExceptions exist, resource P038 is appended to MSGVALUE and the
                        ' box asks yes/no. Focus goes to "yes" and the default event is "no".
                        If FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("BRExceptions")) Then
                            StrRtnErrMsg = FnSetTagValue(StrRtnErrMsg, "MSGVALUE", objTdll.FNReadResource("P038", strlang, "MSG"))


                            CancelBtnProp = "yesno"
                            YesBtnProp = "yes"
                            OkBtnProp = "no"
                        Else
                            CancelBtnProp = "ok"
                            YesBtnProp = "ok"
                            OkBtnProp = "ok"
                        End If
                    Case "CN"
                        ' For "CN" on a page with child pages, resource P039 is shown as the short
                        ' message in a yes/no box. In every other case strMessageshort stays
                        ' Nothing and is passed as empty.
                        If blnHasChildPage Then
                            strMessageshort = objTdll.FNReadResource("P039", strlang, "MSG")
                            CancelBtnProp = "yesno"
                            YesBtnProp = "yes"
                            OkBtnProp = "yes"
                        Else
                            CancelBtnProp = "ok"
                            YesBtnProp = "ok"
                            OkBtnProp = "ok"
                        End If
                End Select

            End If

            ' An edit ("E") with an empty MSGVALUE shows no message and calls FnRetriveFromDs
            ' instead. "And" evaluates both sides, so FnGetTagValue parses the XML for every
            ' action.
            If Action = "E" And FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "" Then
                FnRetriveFromDs()
            Else


                ' The XML is JavaScript-string-encoded because it sits inside single quotes in the
                ' script.
                Dim ErrMsg As String = "<SCRIPT language='javascript'>FnDispMsg('" + System.Web.HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) + "','','','" + CancelBtnProp + "', 'Alert',true,'" + YesBtnProp + _
                                                                               "','" + OkBtnProp + "','" + strMessageshort + "');"
                ' Process messages after a toolbar action call FnAfterTBaction. Otherwise,
                ' validation messages restore the toolbar action saved in PreTBAction and rebuild
                ' the toolbar. The screen type is ViewState ScrType, or "Y" with child pages and
                ' "N" without, and an empty ScrType counts as unset.
                If AfterTbAction And FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("Process")) = True Then
                    Dim strTBScrType As String
                    If Me.ViewState("ScrType") <> Nothing Then
                        strTBScrType = Me.ViewState("ScrType")
                    Else
                        If blnHasChildPage Then
                            strTBScrType = "Y"
                        Else
                            strTBScrType = "N"
                        End If

                    End If
                    HdnScrType.Value = Trim(strTBScrType)
                    ErrMsg = ErrMsg + "FnAfterTBaction('" + Trim(strTBScrType) + "');"
                ElseIf FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("Validations")) = True Then
                    ToolTxt.Value = Me.ViewState("PreTBAction")

                    Dim strTBScrType As String
                    If Me.ViewState("ScrType") <> Nothing Then
                        strTBScrType = Me.ViewState("ScrType")
                    Else
                        If blnHasChildPage Then
                            strTBScrType = "Y"
                        Else
                            strTBScrType = "N"
                        End If

                    End If
                    HdnScrType.Value = Trim(strTBScrType)
                    ErrMsg = ErrMsg + "objTB.Build('" + Trim(strTBScrType) + "');objTB.fnChangeTBBtn('" + Trim(strTBScrType) + "');"
                End If
                ErrMsg = ErrMsg + "</SCRIPT>"
                RegisterStartupScript("ErrorMsg", ErrMsg)

                ' The message XML is kept in ViewState for later postbacks.
                Me.ViewState("StrRtnErrMsg") = StrRtnErrMsg

            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Sets the first element named TagName to the current MSGVALUE content followed by value, and
    ''' returns the whole document. Because the text is assigned as InnerXml, any markup in value
    ''' becomes nodes. For example, MSGVALUE "Saved." plus " Check." gives "Saved. Check.".
    ''' </summary>
    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        Try
            Dim XMLDoc As XmlDocument = New XmlDocument
            XMLDoc.LoadXml(XMLStr)
            Dim XmlEle As XmlElement = CType(XMLDoc.GetElementsByTagName(TagName).Item(0), XmlElement)
            XmlEle.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") + value
            Return XMLDoc.InnerXml
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns the inner XML of the first element named TagName, matched case-sensitively, or ""
    ''' when there is none.
    ''' </summary>
    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
        Try
            Dim XMLDoc As XmlDocument
            XMLDoc = New XmlDocument
            XMLDoc.LoadXml(Str)
            Dim XmlNodeList As XmlNodeList = XMLDoc.GetElementsByTagName(TagName)
            If XmlNodeList.Count > 0 Then
                FnGetTagValue = XmlNodeList.Item(0).InnerXml
            Else
                FnGetTagValue = ""
            End If
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "Clear page controls"

    ''' <summary>
    ''' Splits the pipe-separated list and returns the one-based part. For "M1|S1|Path|RW", 2 gives
    ''' "S1". For "M1", 3 gives "" because the array has only one element.
    ''' </summary>
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        Try
            Dim arrPageValue(4) As String
            arrPageValue = Split(Value, "|")
            If arrPageValue.Length >= ForMenuOrScreenOrPathOrRights Then
                Return arrPageValue(ForMenuOrScreenOrPathOrRights - 1)
            Else
                Return ""
            End If
        Catch

            Throw
        End Try
    End Function

#End Region

#Region "Get Unauthorized record Id"
    ''' <summary>
    ''' Passes the session UNQID, screen ID and key fields to objUIFunctions.FnGetUnAuthorizedId and
    ''' returns its array as it comes back.
    ''' </summary>
    Private Function FnGetUnAuthorizedId(ByVal ScrId As String, ByVal KeyFields As String)
        Dim StrUnAuthorize(2) As String
        Try

            Dim StrUNQID As String = Session.Item("UNQID")
            StrUnAuthorize = objUIFunctions.FnGetUnAuthorizedId(StrUNQID, ScrId, KeyFields)
            Return StrUnAuthorize
        Catch
            Throw
        End Try
    End Function

#End Region


End Class
End Namespace
