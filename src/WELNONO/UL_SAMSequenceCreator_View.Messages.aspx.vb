Imports WELNONOFRW.FRW
Imports DAL_SysAdmin

Imports TTDateWeb
Imports TTUtilityDll
Imports TTBS.Framework.MgmtWeb.WebUIComponents
Imports TTCommon.RADConvert
Imports TTBuilder.DynBuilder

Imports OM_SysAdmin
Imports System.Web.UI

Namespace WELNONO
Partial Public Class UL_SAMSequenceCreator_View
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs the Get Draft (G), History (H) or Get Unauthorised (U) toolbar action chosen by
    ''' ToolTxt; any other ToolTxt value does nothing. In view mode (evOprtnTag "V") the action is
    ''' not run here: the mode is recorded in Session and the browser is sent to StrAddPageName. In
    ''' any other mode the matching Proc routine runs on this page.
    ''' </summary>
    Private Function FnGHUToolBarAction(ByVal Action As String, Optional blnFrmShowMsg As Boolean = False)
        Try
            ' HdnPageQryStrVal is laid out as "MID|SCR|MPT|ACR", so fields 1 to 4 give the menu
            ' id, the key fields, the menu path and the access rights used to rebuild the query
            ' string below.
            Dim StrScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim StrKeyFields As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            Dim StrMpt As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            Dim StrAccRights As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            If ToolTxt.Value.Trim() = "G" Then
                If Not blnFrmShowMsg Then
                    ' The audit row is skipped when blnFrmShowMsg is True.
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format((Now.Date), Global_asax.DateFormat), "GetDraft")
                End If
                ' From view mode the action continues on the add page, so the request tag, stored
                ' values and a redirect are prepared instead of fetching here.
                If FnRtnColValue("evOprtnTag") = "V" Then
                    ' Session.Add replaces any earlier entry under this key, so only the latest
                    ' requested mode is kept for the add page.
                    Session.Add(StrKeyFields & "CALLED", "G")
                    ' The tag is changed before AsgnEntColintoStorage, so the stored entity values
                    ' already carry the new mode.
                    FnChangeColValues("evOprtnTag", "G")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        ' Passing False to Redirect lets the request finish normally instead of
                        ' aborting the thread. Only MPT is URL-encoded. CHILD=YES is added again
                        ' so the target page keeps its child-page state.
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAccRights & "&MID=" & StrScrId & "&SCR=" & StrKeyFields & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrMpt) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAccRights & "&MID=" & StrScrId & "&SCR=" & StrKeyFields & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrMpt) & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    ' evOprtnTag is set first, so ProcGetDraftAction sees "G" in ColnEntVar.
                    FnChangeColValues("evOprtnTag", "G")
                    ProcGetDraftAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            ElseIf ToolTxt.Value.Trim() = "H" Then
                If Not blnFrmShowMsg Then
                    ' Same audit rule as the Get Draft branch, logged as "History".
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format((Now.Date), Global_asax.DateFormat), "History")

                End If
                ' Same view-mode redirect as the Get Draft branch, with mode "H".
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(StrKeyFields & "CALLED", "H")
                    FnChangeColValues("evOprtnTag", "H")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAccRights & "&MID=" & StrScrId & "&SCR=" & StrKeyFields & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrMpt) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAccRights & "&MID=" & StrScrId & "&SCR=" & StrKeyFields & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrMpt) & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    ' evOprtnTag is set to "H" before ProcGetHistoryAction runs.
                    FnChangeColValues("evOprtnTag", "H")
                    ProcGetHistoryAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            ElseIf ToolTxt.Value.Trim() = "U" Then
                If Not blnFrmShowMsg Then
                    ' Same audit rule, logged as "GetUnauthorised".
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format((Now.Date), Global_asax.DateFormat), "GetUnauthorised")
                End If
                ' Same view-mode redirect as the Get Draft branch, with mode "U".
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(StrKeyFields & "CALLED", "U")
                    FnChangeColValues("evOprtnTag", "U")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAccRights & "&MID=" & StrScrId & "&SCR=" & StrKeyFields & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrMpt) & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAccRights & "&MID=" & StrScrId & "&SCR=" & StrKeyFields & "&MPT=" & System.Web.HttpUtility.UrlEncode(StrMpt) & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    ' evOprtnTag is set to "U" before ProcGetUnauthorised runs.
                    FnChangeColValues("evOprtnTag", "U")
                    ProcGetUnauthorised()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            End If
        Catch e As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Looks up the uppercased txtGetIt text through objUIFunctions and opens the matching screen.
    ''' It first primes the Session entries that the target page reads back through FnGetItAction
    ''' and ProcRetKeyFldValFrmSes.
    ''' </summary>
    Private Function FnGetIt()
        Try
            Dim txtval As String = Request.Form("txtGetIt").ToUpper
            Dim DictRetItem As New Collection
            DictRetItem = objUIFunctions.FnGetItCommon(txtval, FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Session("evUsrId"), Session("evJobRole"))
            ' A Nothing result means no screen was found, so focus returns to the text box and
            ' nothing else changes.
            If IsNothing(DictRetItem) Then
                SetFocus("txtGetIt")
                Exit Function
            End If
            Session("BtnTriggered") = "btnGetIt"
            ' A value of -1 is the Visual Basic value of True.
            If DictRetItem("HasValues") = -1 Then
                Dim StrOldHdnPageQryStrVal As String
                StrOldHdnPageQryStrVal = HdnPageQryStrVal.Value
                ' This page's own value is swapped temporarily for the target screen's, in the
                ' same "MID|SCR|MPT|ACR" layout that FnInitScrSessions builds.
                HdnPageQryStrVal.Value = DictRetItem("MnuId") + "|"
                HdnPageQryStrVal.Value += DictRetItem("ScreenId") + "|"
                HdnPageQryStrVal.Value += DictRetItem("MenuPath") + "|"
                HdnPageQryStrVal.Value += DictRetItem("AccessRights")
                ' The CALLED entry holds acronym, type, mode and key fields joined by
                ' StrSeperator. ProcRetKeyFldValFrmSes later reads field 2 as the toolbar action
                ' and field 3 as the purpose text.
                Session.Item(DictRetItem("ScreenId") & "CALLED") = DictRetItem("ScrAcronym") + StrSeperator

                Session.Item(DictRetItem("ScreenId") & "CALLED") += DictRetItem("ScrType") + StrSeperator

                Session.Item(DictRetItem("ScreenId") & "CALLED") += DictRetItem("Mode") + StrSeperator

                Session.Item(DictRetItem("ScreenId") & "CALLED") += DictRetItem("KeyFields")

                ' FnGetItAction applies the mode only when both this entry and the CALLED entry
                ' exist under the same screen id.
                Session.Item(DictRetItem("ScreenId") & "PrntTlBarAXN") = DictRetItem("Mode") 'This variable has been initiated here to be used in Print Screen module.

                ' The screen type is checked only when SplitLength is above 1. EV and N screens
                ' open in a new window through a startup script; every other case redirects.
                If DictRetItem("SplitLength") > 1 Then
                    If UCase(DictRetItem("ScrType")) = "EV" Then
                        Session("evScrType") = "EV"
                        RegisterStartupScript("OpenNewWindow", DictRetItem("PageType"))
                    ElseIf UCase(DictRetItem("ScrType")) = "N" Then
                        RegisterStartupScript("OpenNewWindow", DictRetItem("PageType"))
                    Else
                        Response.Redirect(DictRetItem("PageType"), False)
                    End If
                Else
                    Response.Redirect(DictRetItem("PageType"), False)
                End If
                ' Redirect is called with False, so execution reaches this line in every branch
                ' and this page keeps its own hidden value.
                HdnPageQryStrVal.Value = StrOldHdnPageQryStrVal
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' ColnEntVar is an array of Collections, each keyed by NAME and INNERTEXT. Every entry whose
    ''' NAME matches is updated, not only the first. Unlike FnRtnColValue, there is no check for
    ''' Nothing, so ColnEntVar must already be filled.
    ''' </summary>
    Public Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)
        Try
            Dim intFor As Integer
            Dim InnerText
            For intFor = 0 To UBound(ColnEntVar)
                If ColnEntVar(intFor).Item("NAME") = ItemName Then
                    InnerText = ColnEntVar(intFor).Item("INNERTEXT")
                    ' A Collection item cannot be replaced by key, so it is removed and added
                    ' again under the same key. With Append, "AB" plus "C" gives "ABC".
                    ColnEntVar(intFor).Remove("INNERTEXT")
                    If Append Then
                        ColnEntVar(intFor).Add(InnerText + ItemValue, "INNERTEXT")
                    Else
                        ColnEntVar(intFor).Add(ItemValue, "INNERTEXT")
                    End If
                End If
            Next
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Returns the INNERTEXT of the first matching entry, or "" when there is no match or
    ''' ColnEntVar is Nothing.
    ''' </summary>
    Public Function FnRtnColValue(ByVal ItemName As String) As String
        Try
            FnRtnColValue = ""
            If Not IsNothing(ColnEntVar) Then
                Dim intFor As Integer
                For intFor = 0 To UBound(ColnEntVar)
                    If ColnEntVar(intFor).Item("NAME") = ItemName Then
                        FnRtnColValue = ColnEntVar(intFor).Item("INNERTEXT")
                        Exit Function
                    End If
                Next
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Counts only direct children of the ERRMSG root that have this name, and returns False when
    ''' there are none. Callers uppercase both the XML and the name, so the match ignores case.
    ''' </summary>
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Try
            Dim XmlDoc As New Xml.XmlDocument
            ' With no resolver, external entities and DTDs in the message text are not fetched.
            XmlDoc.XmlResolver = Nothing
            XmlDoc.LoadXml(StrXML)
            Dim xmlNod As Xml.XmlNode
            xmlNod = XmlDoc.SelectSingleNode("ERRMSG")
            Dim Intcnt As Integer = xmlNod.SelectNodes(MsgType).Count
            If Intcnt > 0 Then
                Return True
            End If
        Catch e As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Fills the three ByRef strings from the BTNTYPE, DEFFOCUS and DEFEVENT children of
    ''' ERRMSG/MSGBOXSET. It fails if any of them is absent.
    ''' </summary>
    Private Function FnMsgBoxSettings(ByVal XDoc As Xml.XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)
        Try
            Dim XNod As Xml.XmlElement
            XNod = XDoc.SelectSingleNode("ERRMSG").Item("MSGBOXSET")
            StrBtnType = XNod.Item("BTNTYPE").InnerText
            StrDefFocus = XNod.Item("DEFFOCUS").InnerText
            StrDefEvent = XNod.Item("DEFEVENT").InnerText
            XNod = Nothing
        Catch e As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Shows StrRtnErrMsg through the client FnDispMsg. Button settings come from MSGBOXSET when
    ''' present, otherwise from Action. After the message, the toolbar is resumed or restored
    ''' according to the message types found.
    ''' </summary>
    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)
        Try
            Dim XmlDoc As New System.Xml.XmlDocument
            XmlDoc.XmlResolver = Nothing
            XmlDoc.LoadXml(StrRtnErrMsg)
            Dim xNod As Xml.XmlNode = XmlDoc.SelectSingleNode("ERRMSG")
            Dim StrBtnType, StrDefFocus, StrDefEvent As String
            Dim BtnDefault As String
            Dim ScrTyp As String
            If xNod.SelectNodes("MSGBOXSET").Count > 0 Then     'Additional Tags for MsgBox Implementation in VB
                FnMsgBoxSettings(XmlDoc, StrBtnType, StrDefFocus, StrDefEvent)
            Else
                ' An action outside every Case leaves the three settings as Nothing, and they are
                ' written into the script as empty text.
                Select Case Action
                    Case "F", "V", "D", "N", "M", "R", "H", "G", "U", "PB", "Z", "AP", "P"
                        StrDefEvent = "ok"
                        StrDefFocus = "ok"
                        StrBtnType = "ok"
                    Case "C", "A", "E"
                        ' Business-rule exceptions on C, A or E add resource P038 to the message
                        ' and ask yes/no, focusing Yes while No is the default event.
                        If FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("BRExceptions")) Then
                            StrRtnErrMsg = FnSetTagValue(StrRtnErrMsg, "MSGVALUE", objTdll.FNReadResource("P038", strlang, "MSG"))
                            StrBtnType = "yesno"
                            StrDefFocus = "yes"
                            StrDefEvent = "no"
                        Else
                            StrDefEvent = "ok"
                            StrDefFocus = "ok"
                            StrBtnType = "ok"
                        End If

                    Case "CN"
                        ' The P039 text is passed as the last FnDispMsg argument only in this
                        ' branch; otherwise BtnDefault is empty.
                        If blnHasChildPage Then
                            BtnDefault = objTdll.FNReadResource("P039", strlang, "MSG")
                            StrDefEvent = "yes"
                            StrDefFocus = "yes"
                            StrBtnType = "yesno"
                        Else
                            StrDefEvent = "ok"
                            StrDefFocus = "ok"
                            StrBtnType = "ok"
                        End If
                End Select

            End If

            ' An E action whose message has no text shows no dialog and reloads values through
            ' FnRetriveFromDs instead.
            If Action = "E" And FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "" Then
                FnRetriveFromDs()
            Else
                ' Only the message XML is JavaScript-encoded so that it fits inside the
                ' single-quoted literal.
                Dim StrTBseter As String = "<SCRIPT language='javascript'>FnDispMsg('" & System.Web.HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) & "','','','" & StrBtnType & "', 'Alert',true,'" & StrDefFocus & "','" & StrDefEvent & "','" & BtnDefault & "');"
                ' Process messages after a toolbar action let the client continue through
                ' FnAfterTBaction.
                If AfterTbAction And FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("Process")) Then
                    ' ViewState ScrType is used first. Without it, "Y" or "N" follows
                    ' blnHasChildPage.
                    If Not ViewState("ScrType") = Nothing Then
                        ScrTyp = ViewState("ScrType")
                    Else
                        If blnHasChildPage Then
                            ScrTyp = "Y"
                        Else
                            ScrTyp = "N"
                        End If
                    End If
                    HdnScrType.Value = Trim(ScrTyp)
                    StrTBseter += "FnAfterTBaction('" & Trim(ScrTyp) & "');"
                Else
                    If FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("Validations")) Then
                        ' On validation errors, ToolTxt goes back to the action before the failed
                        ' one, and the toolbar is rebuilt in that mode.
                        ToolTxt.Value = ViewState("PreTBAction")
                        If Not ViewState("ScrType") = Nothing Then
                            ScrTyp = ViewState("ScrType")
                        Else
                            If blnHasChildPage Then
                                ScrTyp = "Y"
                            Else
                                ScrTyp = "N"
                            End If
                        End If
                        HdnScrType.Value = Trim(ScrTyp)
                        StrTBseter += "objTB.Build('" & Trim(ScrTyp) & "');" + _
                                      "objTB.fnChangeTBBtn('" & Trim(ScrTyp) & "');"
                    End If
                End If
                StrTBseter += "</SCRIPT>"

                ' A startup script whose key is already registered in this request is not added
                ' again, so only the first ErrorMsg script is sent.
                RegisterStartupScript("ErrorMsg", StrTBseter)
                ViewState("StrRtnErrMsg") = StrRtnErrMsg
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' The new inner XML is the current MSGVALUE content followed by value, and value is parsed as
    ''' markup. With TagName "MSGVALUE", as the only caller passes, "Rule failed. " plus the P038
    ''' text gives both joined.
    ''' </summary>
    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        Try
            Dim docXml As New System.Xml.XmlDocument
            docXml.XmlResolver = Nothing
            docXml.LoadXml(XMLStr)
            Dim XNode As Xml.XmlElement = docXml.GetElementsByTagName(TagName).Item(0)
            XNode.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") + value
            FnSetTagValue = docXml.InnerXml
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Returns the inner XML, with markup kept, of the first element with this case-sensitive name
    ''' anywhere in the document, or "" when none exists.
    ''' </summary>
    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
        Try
            Dim docXml As New System.Xml.XmlDocument
            docXml.XmlResolver = Nothing
            docXml.LoadXml(Str)
            Dim XNodeList As Xml.XmlNodeList = docXml.GetElementsByTagName(TagName)
            If XNodeList.Count > 0 Then
                FnGetTagValue = XNodeList.Item(0).InnerXml
            Else
                FnGetTagValue = ""
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' The position is 1-based. For "10|S1|Home&gt;Seq|RW", position 3 gives "Home&gt;Seq" and
    ''' position 5 gives "". An empty Value still splits into one empty field.
    ''' </summary>
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        Try
            Dim StrArry(4) As String
            StrArry = Split(Value, "|")
            If StrArry.Length >= ForMenuOrScreenOrPathOrRights Then
                Return StrArry(ForMenuOrScreenOrPathOrRights - 1)
            Else
                Return ""
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Passes the logged-in UNQID with the screen and key fields, and returns whatever
    ''' objUIFunctions gives back.
    ''' </summary>
    Private Function FnGetUnAuthorizedId(ByVal ScrId As String, ByVal KeyFields As String)
        Try
            Dim StrUnAuthID(2) As String
            Dim Loginid As String = Session.Item("UNQID")
            StrUnAuthID = objUIFunctions.FnGetUnAuthorizedId(Loginid, ScrId, KeyFields)
            Return StrUnAuthID
        Catch
            Throw
        End Try
    End Function
End Class
End Namespace
