Namespace WELNONO
    '----------------------------------------------------------------------------------------------------------------------
    'CLASS         : TTList
    'PURPOSE       : Answers the Get Draft, Get Unauthorised and History list that TTScript.js draws for a screen. The form
    '                posts PAGE (the screen's page, whose object manager gives the rows), ACT (G, U or H) and the screen's
    '                fields, where the typed key fields are read (TXT<Key> or CBO<Key>). The reply is FnGHUList's XML.
    '----------------------------------------------------------------------------------------------------------------------
    Public Class TTList
        Implements IHttpHandler, SessionState.IRequiresSessionState

        Public ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
            Get
                Return True
            End Get
        End Property

        Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
            Dim objOMan As SAM.OM.clsOMBase
            If CStr(context.Session("evUsrId")) = "" Then
                context.Response.StatusCode = 403
                Exit Sub
            End If
            objOMan = FnScreenOM(context.Request.Form("PAGE"))
            Dim StrKeys() As String = Array.ConvertAll(objOMan.KeyFields, _
                Function(k) (context.Request.Form("TXT" & k) & context.Request.Form("CBO" & k)).Trim)
            context.Response.ContentType = "text/xml"
            context.Response.Write(objOMan.FnGHUList(context.Request.Form("ACT"), StrKeys))
        End Sub

        ' The object manager that the screen's page creates (its field of an object-manager type).
        Private Function FnScreenOM(ByVal StrPage As String) As SAM.OM.clsOMBase
            Dim TypPage As Type = Compilation.BuildManager.GetCompiledType(StrPage)
            Do Until TypPage Is Nothing
                For Each FldOM As Reflection.FieldInfo In TypPage.GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or _
                                                                          Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.DeclaredOnly)
                    If GetType(SAM.OM.clsOMBase).IsAssignableFrom(FldOM.FieldType) Then Return Activator.CreateInstance(FldOM.FieldType)
                Next
                TypPage = TypPage.BaseType
            Loop
            Throw New ArgumentException(StrPage & " has no object manager")
        End Function

    End Class
End Namespace
