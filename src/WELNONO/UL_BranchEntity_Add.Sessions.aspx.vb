Namespace WELNONO
Partial Public Class UL_BranchEntity_Add
    Inherits System.Web.UI.Page

#Region "Entity Variables"

    ''' <summary>
    ''' Builds the 24 entity variables sent with every OM call, each a Collection holding the value
    ''' ("INNERTEXT") and the name ("NAME").
    ''' </summary>
    Private Sub procInitEntVar()
        Try
            ' Indexes 0 to 23 give 24 slots. Every slot must hold a Collection, because
            ' FnChangeColValues and FnRtnColValue read NAME on each entry in turn. Lookups go by
            ' NAME, so slot order does not matter to them.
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
            ' Menu id, screen id and access rights (slot 14) come from HdnPageQryStrVal as it
            ' stands. FnInitScrSessions should therefore rebuild it first, otherwise these slots
            ' get its earlier or empty parts.
            ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), "INNERTEXT")
            ColnEntVar(4).Add("evMnuId", "NAME")

            ColnEntVar(5) = New Collection
            ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), "INNERTEXT")
            ColnEntVar(5).Add("evScrId", "NAME")

            ColnEntVar(6) = New Collection
            ' evOprtnTag starts as "Z". Toolbar actions replace it, and FnGHUToolBarAction treats
            ' "V" as view mode.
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
            ColnEntVar(17).Add(Session.SessionID, "INNERTEXT")
            ColnEntVar(17).Add("evGenUniqueID", "NAME")

            ColnEntVar(18) = New Collection
            ColnEntVar(18).Add("", "INNERTEXT")
            ColnEntVar(18).Add("evOMSplValue", "NAME")

            ColnEntVar(19) = New Collection
            ColnEntVar(19).Add("", "INNERTEXT")
            ' Starts empty, and FnAssgnSessValFrmOM does nothing until it holds text.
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

#Region "Up and Close"

    ''' <summary>
    ''' Sends the browser to the parent menu entry. The hidden field is borrowed to build the link
    ''' and then given back its own value.
    ''' </summary>
    Private Sub ProcBtnUp()
        Dim dsMenu As DataSet
        Dim drMenu As DataRow
        Dim StrLink, StrMnuType, StrUrl, StrOldHdnVal As String
        Try
            ' The first argument joins screen id, user id and the current time of day; menu id,
            ' user id and job role follow. Only the first row of the first table is used.
            dsMenu = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            If dsMenu.Tables.Count > 0 Then
                drMenu = dsMenu.Tables(0).Rows(0)
                ' The hidden field is overwritten with the parent's MID|SCR|MPT|ACR so
                ' FnRetPageHdnVal can pick its parts. It is restored afterwards so the rest of the
                ' request still sees this screen.
                StrOldHdnVal = HdnPageQryStrVal.Value
                ' FnChkDBNull turns DBNull columns into "" and trims them, so a missing value
                ' leaves an empty part but keeps the four-part layout.
                HdnPageQryStrVal.Value = FnChkDBNull(drMenu("MId"), "String").Trim() + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drMenu("ScrId"), "String").Trim() + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drMenu("MenuPath"), "String").Trim() + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drMenu("AccessRights"), "String").Trim()
                StrLink = FnChkDBNull(drMenu("link"), "String").Trim()
                StrMnuType = FnChkDBNull(drMenu("MnuType"), "String").Trim()
                ' A menu of type "M" is linked as stored. Any other type gets a query string: link
                ' "Branch.aspx" with parts M02, S07, Home, RW becomes
                ' Branch.aspx?ACR=RW&MID=M02&SCR=S07&MPT=Home.
                If StrMnuType = "M" Then
                    StrUrl = StrLink
                Else
                    StrUrl = StrLink + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + _
                             "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "&MPT=" + System.Web.HttpUtility.UrlEncode(FnRetPageHdnVal(HdnPageQryStrVal.Value, 3))
                End If
                HdnPageQryStrVal.Value = StrOldHdnVal
                drMenu = Nothing
                ' The link is handed to the client function FnLinkUp. Nothing is registered when
                ' the reply has no tables.
                RegisterStartupScript("UpMenu", "<SCRIPT language='javascript'>FnLinkUp('" + StrUrl + "')</SCRIPT>")
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Sends the browser to the top menu entry, built as in ProcBtnUp.
    ''' </summary>
    Private Sub ProcBtnClose()
        Dim dsMenu As DataSet
        Dim drMenu As DataRow
        Dim StrLink, StrMnuType, StrUrl, StrOldHdnVal As String
        Try
            dsMenu = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            If dsMenu.Tables.Count > 0 Then
                drMenu = dsMenu.Tables(0).Rows(0)
                StrOldHdnVal = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = FnChkDBNull(drMenu("MId"), "String").Trim() + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drMenu("ScrId"), "String").Trim() + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drMenu("MenuPath"), "String").Trim() + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drMenu("AccessRights"), "String").Trim()
                StrLink = FnChkDBNull(drMenu("link"), "String").Trim()
                StrMnuType = FnChkDBNull(drMenu("MnuType"), "String").Trim()
                If StrMnuType = "M" Then
                    StrUrl = StrLink
                Else
                    StrUrl = StrLink + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + _
                             "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "&MPT=" + System.Web.HttpUtility.UrlEncode(FnRetPageHdnVal(HdnPageQryStrVal.Value, 3))
                End If
                HdnPageQryStrVal.Value = StrOldHdnVal
                drMenu = Nothing
                ' Registered under "CloseMenu", so it can sit beside the "UpMenu" script of
                ' ProcBtnUp in one response.
                RegisterStartupScript("CloseMenu", "<SCRIPT language='javascript'>FnLinkUp('" + StrUrl + "')</SCRIPT>")
            End If
        Catch
            Throw
        End Try
    End Sub

#End Region

#Region "Session Storage"

    'The entity variables and the dataset are kept in session under the screen id (part 2)
    Private Sub AsgnEntColintoStorage()
        ' The key is screen id & "EntColl", and both the Add and the assignment branch leave
        ' ColnEntVar under it. Screens that share a screen id share the entry.
        Try
            Dim StrScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(StrScrId & "EntColl") Is Nothing Then
                Session.Add(StrScrId & "EntColl", ColnEntVar)
            Else
                Session(StrScrId & "EntColl") = ColnEntVar
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' With nothing stored for this screen id, procInitEntVar builds fresh entity variables, so
    ''' evOprtnTag restarts at "Z". A stored object that is not a Collection array makes CType
    ''' throw.
    ''' </summary>
    Private Sub GetEntColFrmStorage()
        Try
            Dim StrScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(StrScrId & "EntColl") IsNot Nothing Then
                ColnEntVar = CType(Session(StrScrId & "EntColl"), Collection())
            Else
                procInitEntVar()
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Saved under screen id &amp; "Dsflds", beside the entity variables.
    ''' </summary>
    Private Sub AsgnDsfldsintoSession()
        Try
            Dim StrScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(StrScrId & "Dsflds") Is Nothing Then
                Session.Add(StrScrId & "Dsflds", dsFlds)
            Else
                Session(StrScrId & "Dsflds") = dsFlds
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' With nothing stored, dsFlds keeps whatever value it already has.
    ''' </summary>
    Private Sub GetDsfldsFrmSession()
        Try
            Dim StrScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(StrScrId & "Dsflds") IsNot Nothing Then
                dsFlds = CType(Session(StrScrId & "Dsflds"), DataSet)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Language, business date, status bar and the screen type (SCRTYP) of this request.
    ''' </summary>
    Private Sub ProcRefreshSessions()
        Try
            ' The browser language wins over the branch default language whenever the session
            ' holds one.
            If Not IsNothing(Session("evUsrBrwLang")) Then
                strlang = Session("evUsrBrwLang")
            Else
                strlang = Session("evBrDefLangId")
            End If
            tdBusDt.InnerText = Session("evBusnsDt")
            sbDatePnl.InnerText = CType(Now.Date, String)
            ' Called with False, so a toolbar change meant for another action is parked in
            ' ViewState.
            FnRecModifyStatus(False)
            ' StrScrType is Nothing when SCRTYP is absent from the query string.
            StrScrType = Request.QueryString("SCRTYP")
        Catch
            Throw
        End Try
    End Sub

#End Region

#Region "Form Level Functions"

    ''' <summary>
    ''' Rebuilds HdnPageQryStrVal as "MID|SCR|MPT|ACR" from the query string; a part missing there
    ''' keeps its earlier value.
    ''' </summary>
    Private Function FnInitScrSessions()
        ' Example: with the field at "M01|S05|Home|RW" and only MID=M02 in the query string, the
        ' field becomes "M02|S05|Home|RW".
        Try
            ' The earlier value is copied first because the field is rewritten part by part below.
            Dim StrPageHdnVal As String = HdnPageQryStrVal.Value
            If Request.QueryString("MID") <> "" Then
                HdnPageQryStrVal.Value = Request.QueryString("MID") & "|"
            Else
                HdnPageQryStrVal.Value = FnRetPageHdnVal(StrPageHdnVal, 1) & "|"
            End If
            If Request.QueryString("SCR") <> "" Then
                HdnPageQryStrVal.Value += Request.QueryString("SCR") & "|"
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(StrPageHdnVal, 2) & "|"
            End If
            If Request.QueryString("MPT") <> "" Then
                HdnPageQryStrVal.Value += Request.QueryString("MPT") & "|"
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(StrPageHdnVal, 3) & "|"
            End If
            If Request.QueryString("ACR") <> "" Then
                HdnPageQryStrVal.Value += Request.QueryString("ACR")
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(StrPageHdnVal, 4)
            End If
            ' HdnStrTag takes the access rights only when they are not empty; otherwise it keeps
            ' its old content.
            If FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) <> "" Then
                HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' DBNull becomes "" (String) or 0 (numeric types); line breaks are dropped and the value is
    ''' trimmed.
    ''' </summary>
    Function FnChkDBNull(ByVal strValue, ByVal StrType)
        ' The type name is matched after trimming and upper-casing, so " string " also counts as
        ' String. Example: DBNull as "Int32" gives 0, and "  A" & vbCrLf & "B " as "String" gives
        ' "AB". Any other type name leaves the value as it is before line breaks are removed.
        Try
            Select Case UCase(Trim(StrType))
                Case UCase("String")
                    If IsDBNull(strValue) Then strValue = ""
                Case UCase("Int16"), UCase("Int32"), UCase("Int64"), UCase("Double")
                    If IsDBNull(strValue) Then strValue = 0
            End Select
            strValue = Replace(strValue, vbCrLf, "")
            strValue = Replace(strValue, vbCr, "")
            strValue = Replace(strValue, vbLf, "")
            FnChkDBNull = Trim(strValue)
        Catch
            Throw
        End Try
    End Function

    'CHILD=YES makes this a child page; the flag is kept in ViewState for the postbacks
    Private Function FnVerifyChildPage()
        ' A CHILD value other than YES or NO leaves IsChildPage as it already was. A missing CHILD
        ' always clears it.
        Try
            If Request.QueryString("CHILD") Is Nothing Then
                IsChildPage = False
            ElseIf Request.QueryString("CHILD") = "YES" Then
                IsChildPage = True
            ElseIf Request.QueryString("CHILD") = "NO" Then
                IsChildPage = False
            End If
            ViewState("IsChildPage") = IsChildPage
        Catch
            Throw
        End Try
    End Function

    'Runs the action a Get It left for this screen in session
    Private Function FnGetItAction()
        ' Both session entries for this screen id must exist. evOprtnTag then takes the
        ' PrntTlBarAXN mode, and the CALLED value is parsed for key fields and the action. The
        ' entries are not removed here, so they remain for later requests.
        Try
            Dim StrScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(StrScrId & "PrntTlBarAXN") IsNot Nothing Then
                If Session(StrScrId & "CALLED") IsNot Nothing Then
                    FnChangeColValues("evOprtnTag", Session(StrScrId & "PrntTlBarAXN"), False)
                    ProcRetKeyFldValFrmSes(Session(StrScrId & "CALLED"))
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Turns the TBLOMTASK rows into client calls FnTaskGroupsProp('ctl','enable','visible',
    ''' 'readonly','rowhide','clear'); rows without CTLID are skipped.
    ''' </summary>
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String
        ' ENABLE, VISIBLE, READONLY, ROWHIDE and CLEARCTL are lower-cased, while CTLID and
        ' FOCUSTOCTRL keep their case. Each row with a focus target overwrites
        ' ViewState("FocusToCtrl") and calls SetFocus, so the last such row wins. With no usable
        ' rows the result stays Nothing, which VB compares equal to "", so the caller registers
        ' nothing.
        Dim IntLoop As Integer
        Dim StrTaskGroupProp As String
        Dim StrCtlID, StrEnable, StrVisible, StrEditable, StrHidden, StrClear, StrFocus As String
        Dim dRow As DataRow
        Try
            For IntLoop = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                dRow = dsFlds.Tables("TBLOMTASK").Rows(IntLoop)
                ' A row with an empty CTLID adds no call and sets no focus, though its other
                ' columns are still read.
                StrCtlID = Trim(FnChkDBNull(dRow("CTLID"), "String"))
                StrEnable = LCase(Trim(FnChkDBNull(dRow("ENABLE"), "String")))
                StrVisible = LCase(Trim(FnChkDBNull(dRow("VISIBLE"), "String")))
                StrEditable = LCase(Trim(FnChkDBNull(dRow("READONLY"), "String")))
                StrHidden = LCase(Trim(FnChkDBNull(dRow("ROWHIDE"), "String")))
                StrClear = LCase(Trim(FnChkDBNull(dRow("CLEARCTL"), "String")))
                StrFocus = Trim(FnChkDBNull(dRow("FOCUSTOCTRL"), "String"))
                If StrCtlID <> "" Then
                    StrTaskGroupProp += "FnTaskGroupsProp('" & StrCtlID & "','" & StrEnable & "','" & StrVisible & _
                                        "','" & StrEditable & "','" & StrHidden & "','" & StrClear & "')" & vbCrLf
                    If StrFocus <> "" Then
                        ViewState("FocusToCtrl") = StrFocus
                        SetFocus(StrFocus)
                    End If
                End If
                dRow = Nothing
            Next
            Return StrTaskGroupProp
        Catch
            Throw
        End Try
    End Function

    'Registers the OM task group script and keeps it in ViewState
    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet)
        Dim StrTaskGroups As String
        Try
            ' Whether "OMTask" is already registered on this page is passed on to
            ' ProcRegStartOMTask.
            StrTaskGroups = FnOMTaskGroupsProp(dsFlds)
            If StrTaskGroups <> "" Then
                ViewState("OMTaskGroup") = StrTaskGroups
                ProcRegStartOMTask(StrTaskGroups, IsStartupScriptRegistered("OMTask"))
            End If
        Catch
            Throw
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the resource caption when there is one (and writes it into the caption XML), else
    ''' the default caption.
    ''' </summary>
    Private Function FnAsgnCaptn(ByRef xmlDoc As System.Xml.XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String
        ' VB compares a Nothing string equal to "", so an empty ResValue counts as no resource.
        ' The XPath finds the DETAIL/Table whose PageCtlName equals StrName and sets its first
        ' PageCtlCaption. Example: StrName "lblBrId" with ResValue "Branch Code" returns "Branch
        ' Code" when that caption node exists, otherwise strCaptn.
        Dim xmlCapNode As System.Xml.XmlNode
        Dim xmlCapNodeCol As System.Xml.XmlNodeList
        Dim blnCaptsAsgnd As Boolean = False
        Try
            If ResValue <> Nothing Then
                xmlCapNode = xmlDoc.SelectSingleNode("DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName")
                If IsNothing(xmlCapNode) = False Then
                    xmlCapNodeCol = xmlCapNode.ParentNode.SelectNodes("PageCtlCaption")
                    If xmlCapNodeCol.Count > 0 Then
                        xmlCapNodeCol.Item(0).InnerText = ResValue
                        blnCaptsAsgnd = True
                    End If
                End If
            End If
            If blnCaptsAsgnd Then
                FnAsgnCaptn = ResValue
            Else
                FnAsgnCaptn = strCaptn
            End If
        Catch
            Throw
        End Try
    End Function

    'evOMSessionValue "name|value,name|value" sets Session(name) = value
    Private Function FnAssgnSessValFrmOM()
        ' Example: "evBrName|Main,,evBrCyId|7" sets Session("evBrName") to "Main" and
        ' Session("evBrCyId") to "7". The empty entry and any entry with an empty name are
        ' skipped.
        Dim StrSesVarArray() As String
        Dim StrSesVar() As String
        Dim IntSesVar As Integer
        Try
            If FnRtnColValue("evOMSessionValue") <> "" Then
                StrSesVarArray = FnSplit(FnRtnColValue("evOMSessionValue"), ",")
                For IntSesVar = 0 To StrSesVarArray.Length - 1
                    If StrSesVarArray(IntSesVar) <> "" Then
                        StrSesVar = FnSplit(StrSesVarArray(IntSesVar), "|")
                        If StrSesVar(0) <> "" Then
                            Session(StrSesVar(0)) = StrSesVar(1)
                        End If
                    End If
                Next
            End If
        Catch
            Throw
        End Try
    End Function

    Private Function FnSplit(ByVal Value As String, ByVal Splitter As String) As String()
        Try
            Return Split(Value, Splitter)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Parks a toolbar change meant for another action in ViewState; on the message path it is put
    ''' back when it belongs to the current action.
    ''' </summary>
    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False)
        ' The hidden field's text before the first "#" names the action it belongs to. Example:
        ' "A#..." while ToolTxt is "M" moves into ViewState("DynTlBar") and the field is cleared.
        ' Later, with IsFrmErrMsg True and ToolTxt at "A", it is copied back and ViewState
        ' emptied.
        Dim StrDynTlBrChange() As String
        Try
            If IsFrmErrMsg = False Then
                If HdnDynTlBrChange.Value <> "" Then
                    StrDynTlBrChange = Split(HdnDynTlBrChange.Value, "#")
                    If StrDynTlBrChange(0) <> ToolTxt.Value Then
                        ViewState("DynTlBar") = HdnDynTlBrChange.Value
                        HdnDynTlBrChange.Value = ""
                    End If
                End If
            Else
                If ViewState("DynTlBar") <> "" Then
                    StrDynTlBrChange = Split(ViewState("DynTlBar"), "#")
                    If StrDynTlBrChange(0) = ToolTxt.Value Then
                        HdnDynTlBrChange.Value = ViewState("DynTlBar")
                        ViewState("DynTlBar") = ""
                    End If
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Fills a list from the OM list items of strPurpose ("&lt;Select&gt;" first) and selects again the
    ''' value it had.
    ''' </summary>
    Private Function FnFillcombo(ByVal ctrlName As System.Web.UI.WebControls.DropDownList, ByVal strPurpose As String)
        Try
            Dim i As Integer
            Dim strValf As String = ""
            Dim Dtset As DataSet
            Dim DtList As DataTable
            ' evDateTime is stamped as the date, two spaces and the time of day before the request
            ' is built from the entity variables and dsFlds. The reply XML then becomes Dtset.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dtset = objTdll.FnXMLToDS(objOMan.FnRtnListItem(strPurpose, objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg)), "")
            ' The current selection is read before the list is cleared. It is selected again at
            ' the end only if a rebuilt item has the same trimmed value.
            If Not IsNothing(ctrlName.SelectedItem) Then
                strValf = ctrlName.SelectedItem.Value
            End If
            ctrlName.Items.Clear()
            ctrlName.Items.Add(New System.Web.UI.WebControls.ListItem("<Select>", ""))
            If Dtset.Tables.Count > 0 Then
                DtList = Dtset.Tables(0)
                For i = 0 To DtList.Rows.Count - 1
                    ' With two or more columns, column 0 is the text and column 1 the value. With
                    ' one column, column 0 is both.
                    If DtList.Columns.Count > 1 Then
                        ctrlName.Items.Add(New System.Web.UI.WebControls.ListItem(DtList.Rows(i).Item(0), DtList.Rows(i).Item(1)))
                    Else
                        ctrlName.Items.Add(New System.Web.UI.WebControls.ListItem(DtList.Rows(i).Item(0), DtList.Rows(i).Item(0)))
                    End If
                Next
                DtList = Nothing
            End If
            Dim liSelItem As System.Web.UI.WebControls.ListItem = ctrlName.Items.FindByValue(FnChkDBNull(strValf, "String"))
            If Not IsNothing(liSelItem) Then liSelItem.Selected = True
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' KeyWords = ScrAcronym§ScrType§Mode§BrId: part 3 is the branch id; the mode runs as a
    ''' toolbar action ("C" runs as "M", "" as "Z").
    ''' </summary>
    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)
        ' Example: parts BRN, EV, M, 101 put "101" into TXTBrId, set ToolTxt to "M" and run
        ' FnToolbarActions("M", True). Mode "C" sets ToolTxt to "C" but runs "M", and an empty
        ' mode runs "Z". With three parts no key field is set. With two or fewer, ToolTxt becomes
        ' "Z" and no action runs.
        Dim arrKeyWords() As String
        Dim IntKcnt As Integer
        Try
            arrKeyWords = Split(KeyWords, StrSeperator)
            For IntKcnt = 3 To arrKeyWords.Length - 1
                Select Case IntKcnt
                    Case 3
                        TXTBrId.Text = arrKeyWords(3).ToString
                End Select
            Next
            If arrKeyWords.Length > 2 Then
                Select Case arrKeyWords(2)
                    Case "C"
                        ToolTxt.Value = arrKeyWords(2)
                        FnToolbarActions("M", True)
                    Case ""
                        ToolTxt.Value = "Z"
                        FnToolbarActions("Z", True)
                    Case Else
                        ToolTxt.Value = arrKeyWords(2)
                        FnToolbarActions(ToolTxt.Value, True)
                End Select
            Else
                ToolTxt.Value = "Z"
            End If
        Catch
            Throw
        End Try
    End Function

    'A child page takes the action of its parent ("V" on a view screen)
    Public Function FnRetSessionVar()
        ' Any screen type but "V" takes Session("ParentPgAction"). The action is written into
        ' evOprtnTag before FnAssignToDataset runs.
        Try
            If StrScrType = "V" Then
                ToolTxt.Value = "V"
            Else
                ToolTxt.Value = Session("ParentPgAction")
            End If
            FnChangeColValues("evOprtnTag", ToolTxt.Value, False)
            FnAssignToDataset()
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "OM Calls"

    ''' <summary>
    ''' Every OM call: controls to dataset, evDateTime stamp, the call, the reply (1) back into the
    ''' entity variables and the dataset, the status (0) returned, then the OM tasks.
    ''' </summary>
    Function FnSaveValues()
        ' Order matters here. FnAssignToDataset must run before FuncSetXMLString serialises
        ' dsFlds, or the request misses the latest control values. FnExecuteTask runs only after
        ' the reply has been handed to FuncGetXMLString, so it works on the returned state.
        ' blnAllowOverride goes with each request.
        Dim StrReturns() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            StrReturns = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrReturns(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnSaveValues = StrReturns(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    Function FnRetValues() As String
        Dim StrReturns() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            ' Same sequence as FnSaveValues, sent through FnFetchFrmDB.
            StrReturns = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrReturns(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnRetValues = StrReturns(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    'Unauthorised, history and draft fetches differ from FnRetValues only by evOprtnTag
    Function FnGetUnauthorised() As String
        Dim StrReturns() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            StrReturns = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrReturns(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetUnauthorised = StrReturns(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    Function FnGetHistoryValues() As String
        Dim StrReturns() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            StrReturns = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrReturns(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetHistoryValues = StrReturns(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    Function FnGetDraftValues() As String
        Dim StrReturns() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            StrReturns = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrReturns(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetDraftValues = StrReturns(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    Function FnDeleteValues() As String
        Dim StrReturns() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            ' Same sequence, sent through FnDeleteFrmDB. The status string in StrReturns(0) is
            ' returned to the caller.
            StrReturns = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrReturns(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnDeleteValues = StrReturns(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

#End Region

End Class
End Namespace
