Imports Xunit

''' <summary>
''' The login page must render as a form, and the credentials of seeded account 10000001 must be
''' checked.
''' </summary>
Public Class LoginTests

    <Fact>
    Public Sub LoginPageIsCompiledFromItsMarkup()
        Dim web As New WebSession()
        web.Get("login.aspx")
        Assert.Equal(Net.HttpStatusCode.OK, web.Status)
        Assert.Contains("__VIEWSTATE", web.Html)
        Assert.Equal("", web.ValueOf("inpcedulaID"))
        Assert.Contains("id=""inppassID""", web.Html)
        ' The login button posts back through __doPostBack, whose quotes appear encoded as &#39;.
        Assert.Contains("__doPostBack(&#39;btn_loginID&#39;", web.Html)
    End Sub

    <Fact>
    Public Sub LoginLandsOnTheSearchPageAndAWrongPasswordIsRefused()
        Dim web As New WebSession()
        web.LogIn("10000001", "clave1")
        Assert.EndsWith("/BloqueoCupos/RegReserva.aspx", web.Url.AbsolutePath)

        Dim other As New WebSession()
        ' A wrong password for an existing cédula gets the same "no está registrado" message as an
        ' unknown user.
        other.LogIn("10000001", "equivocada")
        Assert.EndsWith("/login.aspx", other.Url.AbsolutePath)
        Assert.Equal("El usuario no está registrado.", other.TextOf("lbl_errorID"))
    End Sub

End Class
