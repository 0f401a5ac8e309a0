Imports Xunit

''' <summary>
''' Every test here runs against one shared database, and Db turns off parallel test runs. Each test
''' therefore either deletes the cédula it registers or reads expected values back from the tables.
''' </summary>
Public Class AccountTests

    <Fact>
    Public Sub PayrollEmployeeRegistersAndLogsIn()
        ' Removing the row first lets the test run again: an existing cédula is refused with "ya
        ' esta registrado", as RegistrationRefusals shows, and then there would be no redirect.
        Db.Rows("delete from maestro_seguridad.maestro_usuarios where int_cedula = 12345678")
        Dim web As New WebSession()
        web.Get("/Registro.aspx")
        ' Only the cédula and two matching passwords are posted. The name and mail checked below
        ' are never typed, so registration must fill them in from the cédula.
        web.PostBack("btnRegID", WebSession.Fields("txt_cedulaID", "12345678", "inpClaveID", "nueva1", "inpClaveBID", "nueva1"))
        ' A successful registration ends on the login page rather than showing a message.
        Assert.EndsWith("/login.aspx", web.Url.AbsolutePath)
        ' Single() fails the test if no row was inserted or more than one was.
        Dim row = Db.Rows("select str_nombre, str_correo from maestro_seguridad.maestro_usuarios where int_cedula = 12345678").Single()
        Assert.Equal("María Rodríguez", CStr(row(0)))
        Assert.Equal("maria.rodriguez@empresa.example", CStr(row(1)))
        ' The new password works at once, and the login lands on the same page as for a seeded
        ' account.
        web.LogIn("12345678", "nueva1")
        Assert.EndsWith("/BloqueoCupos/RegReserva.aspx", web.Url.AbsolutePath)
    End Sub

    <Fact>
    Public Sub FreelanceAdviserRegistersWithTypedMailAndLogsIn()
        ' This is the same clean-up as the payroll case, keyed on the code typed into
        ' txt_codSiproID.
        Db.Rows("delete from maestro_seguridad.maestro_usuarios where int_cedula = 123")
        Dim web As New WebSession()
        web.Get("/Registro.aspx")
        ' Posting inpFreeID as "on" takes the freelance path, where the mail is typed. The select
        ' below shows the code is stored as int_cedula.
        web.PostBack("btnRegID", WebSession.Fields("inpFreeID", "on", "txt_codSiproID", "123", "txt_emailFreeID", "libre@correo.example", "inpClaveID", "libre1", "inpClaveBID", "libre1"))
        Assert.EndsWith("/login.aspx", web.Url.AbsolutePath)
        Assert.Equal("libre@correo.example", CStr(Db.Scalar("select str_correo from maestro_seguridad.maestro_usuarios where int_cedula = 123")))
        web.LogIn("123", "libre1")
        Assert.EndsWith("/BloqueoCupos/RegReserva.aspx", web.Url.AbsolutePath)
    End Sub

    ''' <summary>
    ''' Each row expects the exact lbl_errorID text. A dotted cédula is refused as unknown rather
    ''' than read as 12345678.
    ''' </summary>
    <Theory>
    <InlineData("12345678", "uno", "dos", "Las claves deben ser las mismas.")>
    <InlineData("10000001", "x", "x", "El usuario ya esta registrado en el sistema.")>
    <InlineData("99999999", "x", "x", "El usuario no esta registrado en Velridex.")>
    <InlineData("12.345.678", "x", "x", "El usuario no esta registrado en Velridex.")>
    Public Sub RegistrationRefusals(cedula As String, clave As String, clave2 As String, message As String)
        ' The first case reuses the cédula that the payroll test registers, so the password
        ' mismatch must be reported whether or not that account exists.
        Dim web As New WebSession()
        web.Get("/Registro.aspx")
        web.PostBack("btnRegID", WebSession.Fields("txt_cedulaID", cedula, "inpClaveID", clave, "inpClaveBID", clave2))
        Assert.Equal(message, web.TextOf("lbl_errorID"))
    End Sub

    <Fact>
    Public Sub RecoverPasswordSendsItByMail()
        ' Counting outbox rows before and after shows that exactly one mail was queued, whatever
        ' earlier tests added.
        Dim before = CLng(Db.Scalar("select count(*) from dbo.fv_outbox"))
        Dim web As New WebSession()
        web.Get("/recuperarclave.aspx")
        web.PostBack("btnRegID", WebSession.Fields("txt_cedulaID", "10000001"))
        Assert.Equal("Se ha enviado la clave de acceso a su correo.", web.TextOf("lbl_RegOkID"))
        ' The highest id is the newest outbox row. Runs are serial, so it is the mail this request
        ' queued.
        Dim mail = Db.Rows("select receptor, mensaje from dbo.fv_outbox order by id desc limit 1").Single()
        Assert.Equal(before + 1, CLng(Db.Scalar("select count(*) from dbo.fv_outbox")))
        Assert.Equal("ana.perez@empresa.example", CStr(mail(0)))
        ' The mail body must carry the stored password itself.
        Assert.Contains("Clave: clave1", CStr(mail(1)))

        ' The page is reloaded so the second postback starts from a fresh page rather than the
        ' success page.
        web.Get("/recuperarclave.aspx")
        web.PostBack("btnRegID", WebSession.Fields("txt_cedulaID", "99999999"))
        Assert.Equal("Sus datos no se encuentran registrados. Por favor registrese en aplicación.", web.TextOf("lbl_errorID"))
    End Sub

    <Fact>
    Public Sub LogoutEndsTheSessionAndLoginSendsALoggedInUserOn()
        Dim web As New WebSession()
        web.LogIn("20000001", "clave2")
        ' Visiting login while logged in forwards to the reservation page instead of showing the
        ' form.
        web.Get("/login.aspx")
        Assert.EndsWith("/BloqueoCupos/RegReserva.aspx", web.Url.AbsolutePath)
        ' The logout button sits inside the header control, hence the ctr_headerID$ prefix on the
        ' event target.
        web.PostBack("ctr_headerID$btnsalirID")
        Assert.EndsWith("/login.aspx", web.Url.AbsolutePath)
        ' A protected page now sends the browser back to login, which shows the session itself
        ' ended.
        web.Get("/BloqueoCupos/RegReserva.aspx")
        Assert.EndsWith("/login.aspx", web.Url.AbsolutePath)
    End Sub

    <Fact>
    Public Sub HeaderAndSidebarShowTheUserAndTheReportsMenuOnlyForListedUsers()
        Dim boss As New WebSession()
        boss.LogIn("10000001", "clave1")
        boss.Get("/BloqueoCupos/dashboard.aspx")
        ' The name is read from the table, so the test follows whatever the data holds.
        Dim name = CStr(Db.Scalar("select str_nombre from maestro_seguridad.maestro_usuarios where int_cedula = 10000001"))
        Assert.Equal(name, boss.TextOf("ctr_headerID_sp_userAID"))
        Assert.Equal(name, boss.TextOf("ctr_sidebarID_lbl_mnuUserID"))
        ' The reports link is checked as a substring of the raw HTML. 20000001 must not get it
        ' anywhere in the markup.
        Assert.Contains("bloq_reportes.aspx", boss.Html)

        Dim adviser As New WebSession()
        adviser.LogIn("20000001", "clave2")
        adviser.Get("/BloqueoCupos/dashboard.aspx")
        Assert.Equal(CStr(Db.Scalar("select str_nombre from maestro_seguridad.maestro_usuarios where int_cedula = 20000001")), adviser.TextOf("ctr_headerID_sp_userAID"))
        Assert.DoesNotContain("bloq_reportes.aspx", adviser.Html)
    End Sub

End Class
