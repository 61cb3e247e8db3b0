Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Xml
Imports System.Web.UI.HtmlControls
Imports TTSelector
Imports OM_SysAdmin
Imports DAL_SysAdmin
Namespace WELNONO
Partial Public Class UL_BusinessOperationsEntity_Add
    Inherits System.Web.UI.Page
#Region " Web Form Designer Generated Code "
    '----------------------------------------------------------------------------------------------------------------------
    'PROCEDURE     : FnGetIt
    'PURPOSE       : To Retrieve Screen IDs
    '----------------------------------------------------------------------------------------------------------------------
    Private Function FnGetIt()
        ' Opens the screen named by the Get It key: a shared lookup returns a collection
        ' describing the target, and this page passes it on through session entries and a
        ' temporarily rewritten hidden value.
        Try
            Dim StrDictKey As String
            Dim ColGetIt As New Collection

            ' The posted txtGetIt field is read straight from the form and uppercased, so the key
            ' goes to the lookup in upper case whatever was typed.
            StrDictKey = Request.Form("txtGetIt").ToUpper

            'Call the common FnGetIt function
            ColGetIt = objUIFunctions.FnGetItCommon(StrDictKey, FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), CType(Session("evUsrId"), String), CType(Session("evJobRole"), String))

            ' A Nothing result means the lookup gave nothing to open, so focus returns to the
            ' input box and no session entries are written.
            If IsNothing(ColGetIt) Then
                SetFocus("txtGetIt")
            Else
                ' Set before any window opens; Page_Load reads this flag on a first load, removes
                ' it, and runs FnGetItAction to apply the stored mode and key fields.
                Session("BtnTriggered") = "btnGetIt"
                ' Only a HasValues of -1 goes on to open a screen; any other value leaves just the
                ' BtnTriggered flag set.
                If ColGetIt("HasValues") = -1 Then
                    ' The hidden value is rewritten in the same "menu|screen|path|rights" form
                    ' that FnRetPageHdnVal splits, then put back at the end, so this page keeps
                    ' its own ids after the target is opened.
                    Dim StrOldPageId As String = HdnPageQryStrVal.Value
                    HdnPageQryStrVal.Value = ColGetIt("MnuId") + "|"
                    HdnPageQryStrVal.Value += ColGetIt("ScreenId") + "|"
                    HdnPageQryStrVal.Value += ColGetIt("MenuPath") + "|"
                    HdnPageQryStrVal.Value += ColGetIt("AccessRights")

                    ' The CALLED entry is keyed by the target screen id and joins acronym, screen
                    ' type, mode and key fields with StrSeperator; FnGetItAction hands it to
                    ' ProcRetKeyFldValFrmSes, and PreRender removes it after the first load.
                    Session(ColGetIt("ScreenId") & "CALLED") = ColGetIt("ScrAcronym") + StrSeperator
                    Session(ColGetIt("ScreenId") & "CALLED") += ColGetIt("ScrType") + StrSeperator
                    Session(ColGetIt("ScreenId") & "CALLED") += ColGetIt("Mode") + StrSeperator
                    Session(ColGetIt("ScreenId") & "CALLED") += ColGetIt("KeyFields")
                    ' The mode is also stored alone as the parent toolbar action, which
                    ' FnGetItAction applies as evOprtnTag.
                    Session(ColGetIt("ScreenId") & "PrntTlBarAXN") = ColGetIt("Mode")
                    ' With a SplitLength above 1 the screen type decides how to open: "EV" and "N"
                    ' register the PageType value as a startup script named OpenNewWindow, and any
                    ' other type redirects.
                    If ColGetIt("SplitLength") > 1 Then
                        Select Case UCase(ColGetIt("ScrType"))
                            Case "EV"
                                ' "EV" also leaves evScrType in session; Page_Load copies it into
                                ' ViewState and clears the session entry.
                                Session("evScrType") = "EV"
                                RegisterStartupScript("OpenNewWindow", ColGetIt("PageType"))
                            Case "N"
                                RegisterStartupScript("OpenNewWindow", ColGetIt("PageType"))
                            Case Else
                                ' Redirect with False does not end the response, so the restore of
                                ' the hidden value below still runs.
                                Response.Redirect(ColGetIt("PageType"), False)
                        End Select
                    Else
                        Response.Redirect(ColGetIt("PageType"), False)
                    End If
                    HdnPageQryStrVal.Value = StrOldPageId
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    '----------------------------------------------------------------------------------------------------------------------
    'PROCEDURE     : FnChangeColValues
    'PURPOSE       : Procedure to change the values of Collection (Screen Var)
    '----------------------------------------------------------------------------------------------------------------------
    Function FnChangeColValues(ByVal ItemName As String, _
                            ByVal ItemValue As String, Optional ByVal Append As Boolean = False)
        ' Each ColnEntVar entry is a collection keyed "NAME" and "INNERTEXT"; the loop checks
        ' every entry, so all entries with the given name are changed, not only the first.
        Try
            Dim StrOldValue As Object
            For i As Integer = 0 To UBound(ColnEntVar)
                If ColnEntVar(i)("NAME") = ItemName Then
                    StrOldValue = ColnEntVar(i)("INNERTEXT")
                    ' A VB Collection item cannot be overwritten in place, so the old text is
                    ' removed and re-added under the same key. With Append, old "AB" and value "C"
                    ' give "ABC".
                    ColnEntVar(i).Remove("INNERTEXT")
                    If Append Then
                        ColnEntVar(i).Add(StrOldValue + ItemValue, "INNERTEXT")
                    Else
                        ColnEntVar(i).Add(ItemValue, "INNERTEXT")
                    End If
                End If
            Next
        Catch

            Throw 
        End Try
    End Function

    '----------------------------------------------------------------------------------------------------------------------
    'PROCEDURE     : FnRtnColValue
    'PURPOSE       : Procedure to return the values of Collection (Screen Var)
    '----------------------------------------------------------------------------------------------------------------------
    Function FnRtnColValue(ByVal ItemName As String) As String
        ' Returns "" when ColnEntVar is Nothing or no entry has the name; otherwise the INNERTEXT
        ' of the first matching entry.
        Try
            FnRtnColValue = ""
            If Not ColnEntVar Is Nothing Then
                For i As Integer = 0 To UBound(ColnEntVar)
                    If ColnEntVar(i)("NAME") = ItemName Then
                        FnRtnColValue = ColnEntVar(i)("INNERTEXT")
                        Exit For
                    End If
                Next
            End If
        Catch

            Throw 

        End Try


    End Function
    '----------------------------------------------------------------------------------------------------------------------
    'FUNCTION      : FnIsMsgTypeExist()
    'PURPOSE       : To Check Whether the Given Message Type is Exists or not
    '----------------------------------------------------------------------------------------------------------------------
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Dim ErrMsgNode As XmlNode
        Dim XDoc As XmlDocument
        Dim ErNodElst As XmlNodeList
        Dim NdCount As Integer
        Try
            ' Callers pass both the XML and the type name through UCase, so the ERRMSG root and
            ' child names match whatever case the message was built with. With XmlResolver set to
            ' Nothing, no external resources are resolved while loading.
            XDoc = New XmlDocument()
            XDoc.XmlResolver = Nothing
            XDoc.LoadXml(StrXML)
            ErrMsgNode = XDoc.SelectSingleNode("ERRMSG")
            ' A bare name selects only direct children of ERRMSG, so "<ERRMSG><PROCESS/></ERRMSG>"
            ' with "PROCESS" gives one node and True; with no such child the function falls
            ' through and returns False.
            ErNodElst = ErrMsgNode.SelectNodes(MsgType)
            NdCount = ErNodElst.Count
            If NdCount > 0 Then
                Return True
            End If
        Catch

            Throw 

        End Try
    End Function

    '----------------------------------------------------------------------------------------------------------------------
    'FUNCTION      : FnMsgBoxSettings()
    'PURPOSE       : 
    '       To read the Message xml file and Set the Button Type, Default Focus Button
    ' and Default even on the Enter key press of the message popup page
    'PARAMETERS    :
    ' XMLDOCUMENT - Input XML                           (Byval)
    ' STRING - Type of Button (ok,yes,no ..etc)         (ByRef)
    ' STRING - Name of the Default Focus Button         (ByRef)
    ' STRING - Name of the Default Event (onclick)      (ByRef)
    '----------------------------------------------------------------------------------------------------------------------
    Private Function FnMsgBoxSettings(ByVal XDoc As XmlDocument, _
                    ByRef StrBtnType As String, _
                    ByRef StrDefFocus As String, _
                    ByRef StrDefEvent As String)

        Dim ErrSetElmt As XmlElement           'XmlElement to hold MSGBOXSET
        Try
            ' The three settings are read from the MSGBOXSET child of ERRMSG into the ByRef
            ' arguments; FnShowMsgPage calls this only after counting at least one MSGBOXSET.
            ErrSetElmt = XDoc.SelectSingleNode("ERRMSG").Item("MSGBOXSET")
            StrBtnType = ErrSetElmt.Item("BTNTYPE").InnerText
            StrDefFocus = ErrSetElmt.Item("DEFFOCUS").InnerText
            StrDefEvent = ErrSetElmt.Item("DEFEVENT").InnerText

            ErrSetElmt = Nothing
        Catch

            Throw 

        End Try
    End Function
    '----------------------------------------------------------------------------------------------------------------------
    'PROCEDURE     : FnShowMsgPage()
    'PURPOSE       : To display the content of Error Message saved in the file.
    '----------------------------------------------------------------------------------------------------------------------
    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)
        Dim StrShowMsg As String            'Scripting language for Show Message Popup
        Dim XDocMsgXmlDoc As XmlDocument
        Dim ErrMsgNode As XmlNode
        Dim MsgCount As Integer
        Dim strDefBtn, strDefEvnt, strBtmType As String
        Dim strScrType As String
        Dim blnFlg As Boolean

        Try
            XDocMsgXmlDoc = New XmlDocument()
            XDocMsgXmlDoc.XmlResolver = Nothing
            ' StrRtnErrMsg must hold an ERRMSG XML document before this runs; Page_Load, for
            ' instance, copies the menu check's message into it first.
            XDocMsgXmlDoc.LoadXml(StrRtnErrMsg)
            ErrMsgNode = XDocMsgXmlDoc.SelectSingleNode("ERRMSG")
            ' An explicit MSGBOXSET in the message wins; only without one are the buttons chosen
            ' from the action code.
            MsgCount = ErrMsgNode.SelectNodes("MSGBOXSET").Count
            If MsgCount > 0 Then
                FnMsgBoxSettings(XDocMsgXmlDoc, strBtmType, strDefBtn, strDefEvnt)
            Else
                '''Call Make Button Function
                Select Case Action
                    ' These codes show a single OK button. A code not listed in either case leaves
                    ' the three button strings unset, so the script below is built with empty
                    ' values for them.
                    Case "F", "V", "D", "N", "M", "R", "H", "G", "U", "E", "PB", "Z"
                        'In the Above case then ther is a Validation or  Error Message
                        strBtmType = "ok"
                        strDefEvnt = "ok"
                        strDefBtn = "ok"
                    Case "C", "A"
                        'Here Confirm and Commit Messages
                        blnFlg = FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("BRExceptions"))
                        If blnFlg Then
                            StrRtnErrMsg = FnSetTagValue(StrRtnErrMsg, "MSGVALUE", " Do You Want to Continue? ")
                            strBtmType = "yesno"
                            strDefEvnt = "yes"
                            strDefBtn = "no"
                        Else
                            strBtmType = "ok"
                            strDefEvnt = "ok"
                            strDefBtn = "ok"
                        End If
                End Select
            End If
            ' An "E" action with an empty MSGVALUE shows no popup and only reloads the entity
            ' values from the dataset.
            blnFlg = (Action = "E") And (FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "")
            If blnFlg Then
                FnRetriveFromDs()
            Else
                ' The message is escaped with JavaScriptStringEncode because it sits inside single
                ' quotes in the FnDispMsg call.
                StrShowMsg = "<SCRIPT language='javascript'>FnDispMsg('" & System.Web.HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) & "','','','" & strBtmType & "', 'Alert',true,'" & strDefEvnt & "','" & strDefBtn & "');"
                '' Dont show the 'CallAfter...' msg if the Error Msg During Transaction Action.
                blnFlg = (AfterTbAction) And (FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("Process")))
                ' After a toolbar action, a "Process" message adds FnAfterTBaction with the screen
                ' type: the ViewState value when set, otherwise "Y" if the page has child pages
                ' and "N" if not.
                If blnFlg Then
                    'Hiding the Tool Bar at the After Transaction is Completing
                    If Not ViewState("ScrType") = Nothing Then
                        strScrType = ViewState("ScrType")
                    Else
                        If blnHasChildPage Then
                            strScrType = "Y"
                        Else
                            strScrType = "N"
                        End If
                    End If
                    Me.HdnScrType.Value = Trim(strScrType)
                    StrShowMsg = StrShowMsg + "FnAfterTBaction('" & Trim(strScrType) & "');"
                Else
                    blnFlg = FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("Validations"))
                    If blnFlg Then
                        ' A "Validations" message rolls ToolTxt back to the previous toolbar
                        ' action and rebuilds the toolbar for the same screen type, so the
                        ' rejected button does not stay selected.
                        ToolTxt.Value = ViewState("PreTBAction")
                        'Ti-Bar's Current Selected Button are Rollbacked to the Previous Selected Button.
                        If Not ViewState("ScrType") = Nothing Then
                            strScrType = ViewState("ScrType")
                        Else
                            If blnHasChildPage Then
                                strScrType = "Y"
                            Else
                                strScrType = "N"
                            End If
                        End If
                        Me.HdnScrType.Value = Trim(strScrType)
                        StrShowMsg = StrShowMsg + "objTB.Build('" & Trim(strScrType) & "');objTB.fnChangeTBBtn('" & Trim(strScrType) & "');"
                    End If
                End If
                'Building the Error Mesg
                StrShowMsg = StrShowMsg + "</SCRIPT>"
                RegisterStartupScript("ErrorMsg", StrShowMsg)
                ' Kept in ViewState because btnHdnErrMsg_ServerClick checks it for a "Process"
                ' message on a later postback.
                ViewState("StrRtnErrMsg") = StrRtnErrMsg
            End If
        Catch

            Throw 

        End Try
    End Function
    '----------------------------------------------------------------------------------------------------------------------
    'FUNCTION      : FnSetTagValue()
    'PURPOSE       : To Set the given value to the Given Tag in the given xml node set
    '----------------------------------------------------------------------------------------------------------------------
    Private Function FnSetTagValue(ByVal XMLStr As String, _
                            ByVal TagName As String, _
                            ByVal value As String) As String

        Dim XDoc As XmlDocument
        Dim XtagElmt As XmlElement
        Try
            XDoc = New XmlDocument()
            XDoc.XmlResolver = Nothing
            XDoc.LoadXml(XMLStr)
            ' Only the first element named TagName is changed; its new inner XML is the current
            ' MSGVALUE text with value appended, so "Limit exceeded." becomes "Limit exceeded. Do
            ' You Want to Continue? ". The updated document is returned as a string.
            XtagElmt = XDoc.GetElementsByTagName(TagName).Item(0)
            XtagElmt.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") + value
            Return XDoc.InnerXml
        Catch

            Throw 

        End Try
    End Function
    '----------------------------------------------------------------------------------------------------------------------
    'FUNCTION      : FnGetTagValue()
    'PURPOSE       : To get the Value of the Given Tag vlaue From the given String
    '----------------------------------------------------------------------------------------------------------------------
    Private Function FnGetTagValue(ByVal Str As String, _
                             ByVal TagName As String) As String
        Dim XDoc As XmlDocument
        Dim XNodelst As XmlNodeList
        Try
            XDoc = New XmlDocument()
            XDoc.XmlResolver = Nothing
            XDoc.LoadXml(Str)
            ' GetElementsByTagName searches the whole document, so the first matching element at
            ' any depth is used; a missing tag returns "" rather than failing.
            XNodelst = XDoc.GetElementsByTagName(TagName)
            If XNodelst.Count > 0 Then
                Return XNodelst.Item(0).InnerXml
            Else
                Return ""
            End If
        Catch

            Throw 

        End Try
    End Function

    '----------------------------------------------------------------------------------------------------------------------
    'FUNCTION      : FnRetPageHdnVal()
    'PURPOSE       : To get the Value of Menu Id, screen Id, Menu Path and Access Rights
    '----------------------------------------------------------------------------------------------------------------------
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        Dim StrarrPageVal(4) As String
        Try
            ' Positions are 1-based: for "M1|S1|P1|RW", 2 gives "S1" and 4 gives "RW", while 5
            ' gives "" because only four parts exist. A value such as "M1" returns "" for every
            ' position above 1.
            StrarrPageVal = Split(Value, "|")
            If StrarrPageVal.Length >= ForMenuOrScreenOrPathOrRights Then
                Return StrarrPageVal(ForMenuOrScreenOrPathOrRights - 1)
            Else
                Return ""
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
    '----------------------------------------------------------------------------------------------------------------------
    'PROCEDURE     : FnGetUnAuthorizedId
    '----------------------------------------------------------------------------------------------------------------------
    Private Function FnGetUnAuthorizedId(ByVal ScrId As String, _
                                        ByVal KeyFields As String)
        Dim StrRetValueSet(2) As String
        Dim StrUnqId As String
        Try
            ' The lookup is scoped to the UNQID that Page_Load stores from the session id, and the
            ' returned array is passed back as it is.
            StrUnqId = Session("UNQID")
            StrRetValueSet = objUIFunctions.FnGetUnAuthorizedId(StrUnqId, ScrId, KeyFields)
            Return StrRetValueSet
        Catch

            Throw

        End Try
    End Function
    '----------------------------------------------------------------------------------------------------------------------
    'PROCEDURE     : FnInitScrSessions
    'PURPOSE       : Called during Page Level to init Session values 
    '----------------------------------------------------------------------------------------------------------------------
    Private Function FnInitScrSessions()
        Dim StrPgHdnVal As String
        Try
            ' The old hidden value is read first so each part missing from the query string keeps
            ' its earlier value.
            StrPgHdnVal = HdnPageQryStrVal.Value
            ' The hidden value is rebuilt as "MID|SCR|MPT|ACR". For example, with MID=10 and no
            ' SCR, MPT or ACR in the query, and an old value "9|S1|P1|RW", the result is
            ' "10|S1|P1|RW".
            If Not Request.QueryString("MID") = "" Then
                HdnPageQryStrVal.Value = Request.QueryString("MID") + "|"
            Else
                HdnPageQryStrVal.Value = FnRetPageHdnVal(StrPgHdnVal, 1) + "|"
            End If
            If Not Request.QueryString("SCR") = "" Then
                HdnPageQryStrVal.Value += Request.QueryString("SCR") + "|"
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(StrPgHdnVal, 2) + "|"
            End If
            If Not Request.QueryString("MPT") = "" Then
                HdnPageQryStrVal.Value += Request.QueryString("MPT") + "|"
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(StrPgHdnVal, 3) + "|"
            End If
            If Not Request.QueryString("ACR") = "" Then
                HdnPageQryStrVal.Value += Request.QueryString("ACR")
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(StrPgHdnVal, 4)
            End If
            ' A non-empty access-rights part is copied into HdnStrTag; an empty one leaves
            ' HdnStrTag as it was.
            If Not FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) = "" Then
                HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    '----------------------------------------------------------------------------------------------------------------------
    'FUNCTION      : FnRtnBlnValue
    'PURPOSE       : This function is to return Y or N from the Checked state of the given control
    '----------------------------------------------------------------------------------------------------------------------
    Private Function FnRtnBlnValue(ByVal Ctrl) As String
        Try
            ' Ctrl is late bound, so any control with a Checked property works; checked gives "Y",
            ' unchecked "N".
            If Ctrl.Checked = True Then
                Return "Y"
            Else
                Return "N"
            End If
        Catch
            Throw
        End Try

    End Function
    '----------------------------------------------------------------------------------------------------------------------
    'FUNCTION      : FnSetBlnValue
    'PURPOSE       : This function is to set the Checked state of the given control from Y or N
    '----------------------------------------------------------------------------------------------------------------------
    Private Function FnSetBlnValue(ByRef Ctrl As Object, ByVal CtrlValue As String)
        Try
            ' Only an exact "Y" checks the control; "y", "N", "" or any other value unchecks it.
            If CtrlValue = "Y" Then
                Ctrl.Checked = True
            Else
                Ctrl.Checked = False
            End If
        Catch
            Throw
        End Try

    End Function

    '----------------------------------------------------------------------------------------------------------------------
    'FUNCTION      : FnChkDBNull()
    'PURPOSE       : To Take Out the DBNull value from the given input, Data Type based
    '----------------------------------------------------------------------------------------------------------------------
    Function FnChkDBNull(ByVal strValue, ByVal StrType)
        Dim strTypeNm As String
        Try
            '''Type Name to be UCased to Achieve Inter DB Compatibility
            strTypeNm = UCase(Trim(StrType))
            ' Type names are compared in upper case, so "string" and "STRING" both match. A DBNull
            ' becomes "" for String and 0 for Int16, Int32, Int64 or Double; other type names get
            ' no DBNull handling.
            If strTypeNm = UCase("String") Then
                '''String Type
                If IsDBNull(strValue) Then
                    strValue = ""
                End If
            ElseIf strTypeNm = UCase("Int16") OrElse strTypeNm = UCase("Int32") OrElse strTypeNm = UCase("Int64") OrElse strTypeNm = UCase("Double") Then
                '''Numeric Type
                If IsDBNull(strValue) Then
                    strValue = 0
                End If
            End If
            ''Taking Out the \r\n from the textval
            strValue = Replace(strValue, vbCrLf, "")
            ' CR-LF pairs are removed first, then any lone carriage return or line feed, and the
            ' result is trimmed: " ab" & vbCrLf & "cd " returns "abcd". Values come back as
            ' strings, so a DBNull Int32 returns "0".
            strValue = Replace(strValue, vbCr, "")
            strValue = Replace(strValue, vbLf, "")
            '''All Other type
            Return Trim(strValue)
        Catch
            Throw 

        End Try
    End Function

    '----------------------------------------------------------------------------------------------------------------------
    'FUNCTION      : FnVerifyChildPage
    'PURPOSE       : To set the child page status from the query string
    '----------------------------------------------------------------------------------------------------------------------
    Private Function FnVerifyChildPage()
        Try
            ' CHILD absent or "NO" marks the page as not a child and "YES" marks it as one; any
            ' other value leaves IsChildPage unchanged. The result goes to ViewState because
            ' Page_Load reads it back from there on postbacks.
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
    Private Function FnGetItAction()
        Try
            Dim StrOprtnTag As String
            Dim StrCalledVal As String
            Dim StrTemp As String
            ' Looks up entries keyed by this page's own screen id, the second hidden-value part,
            ' which FnGetIt on the calling page wrote under the target screen id. Both the toolbar
            ' action and the CALLED entry must exist, or nothing changes.
            StrTemp = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not Session(StrTemp & "PrntTlBarAXN") Is Nothing Then
                If Not Session(StrTemp & "CALLED") Is Nothing Then
                    StrOprtnTag = Session(StrTemp & "PrntTlBarAXN")
                    ' The stored mode replaces the operation tag outright, since Append defaults
                    ' to False.
                    FnChangeColValues("evOprtnTag", StrOprtnTag)
                    StrCalledVal = Session(StrTemp & "CALLED")
                    ProcRetKeyFldValFrmSes(StrCalledVal)
                End If
            End If
        Catch
            Throw
        End Try
    End Function
#End Region
End Class
End Namespace
