Imports Xunit

Public Class LoginTests

    <Fact>
    Public Sub LoginPageIsCompiledFromItsMarkup()
        Dim web As New WebSession()
        web.Get("login.aspx")
        Assert.Equal(Net.HttpStatusCode.OK, web.Status)
        Assert.Contains("__VIEWSTATE", web.Html)
        Assert.Equal("", web.ValueOf("inpcedulaID"))
        Assert.Contains("id=""inppassID""", web.Html)
        Assert.Contains("__doPostBack(&#39;btn_loginID&#39;", web.Html)
    End Sub

End Class
