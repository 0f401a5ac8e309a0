Imports System.Text.RegularExpressions
Imports Xunit

Public Class ManageReservationTests

    ''' <summary>
    ''' The counter is never reset, so two cédulas made in the same second still differ.
    ''' </summary>
    Private Shared _count As Integer
    Private Shared Function Cedula() As String
        _count += 1
        ' The literal 1 is followed by the time and a two-digit count. At 09:30:15 with count 3
        ' this gives 109301503, which fits in Int32 for CInt below; a count above 99 adds a digit.
        Return DateTime.Now.ToString("1HHmmss") & _count.ToString("00")
    End Function

    ''' <summary>Lists with the given query type and currency and returns the first column of the grid's rows.</summary>
    Private Shared Function List(web As WebSession, tipo As String, moneda As String) As List(Of String)
        web.Get("/BloqueoCupos/view_reservas.aspx")
        ' The tests use tipo 1 for the reservation list and 2 for the passenger list, moneda 0 for
        ' all currencies, and 1 or 2 to filter.
        web.PostBack("btnConsultaID", WebSession.Fields("lstReportesID", tipo, "lstMonedaID", moneda))
        ' This captures the first two cells of each row and returns the id for tipo 1, otherwise
        ' the cédula. A row with 57 then 109301503 gives "57" or "109301503". Cells holding tags
        ' don't match.
        Return Regex.Matches(web.Html, "<tr>\s*<td[^>]*>([^<]*)</td>\s*<td[^>]*>([^<]*)<").Select(Function(m) m.Groups(If(tipo = "1", 1, 2)).Value).ToList()
    End Function

    ''' <summary>Opens a reservation's modal from the reservations list.</summary>
    Private Shared Sub Open(web As WebSession, id As Integer)
        ' Listing all currencies keeps the index aligned with the grid the postback addresses.
        Dim ids = List(web, "1", "0")
        web.PostBack("grvReservasID", WebSession.Fields("__EVENTARGUMENT", "editReg$" & ids.IndexOf(CStr(id))))
    End Sub

    <Fact>
    Public Sub ListsFilterByCurrencyAndAnAdviserSeesOnlyHisOwn()
        Dim boss As New WebSession(), adviser As New WebSession()
        boss.LogIn("10000001", "clave1")
        adviser.LogIn("20000001", "clave2")
        Dim paxBs = Cedula(), paxUs = Cedula()
        ' Currency 1 goes to the boss and currency 2 to the adviser, so each currency filter
        ' should hold exactly one of the two reservations.
        Dim bs = CStr(ReservaTests.Reserve(boss, paxBs, 1)), us = CStr(ReservaTests.Reserve(adviser, paxUs, 2))

        Dim all = List(boss, "1", "0"), inBs = List(boss, "1", "1"), inUs = List(boss, "1", "2")
        ' And/Or evaluate every operand. The assert only reports False, not which list missed.
        Assert.True(all.Contains(bs) And all.Contains(us) And inBs.Contains(bs) And inUs.Contains(us))
        Assert.False(inBs.Contains(us) Or inUs.Contains(bs))
        Dim paxInBs = List(boss, "2", "1")
        Assert.True(paxInBs.Contains(paxBs) And Not paxInBs.Contains(paxUs))

        Dim own = List(adviser, "1", "0")
        Assert.True(own.Contains(us) And Not own.Contains(bs))
        ' Even the locator of the adviser's own reservation is absent from his listing.
        Assert.DoesNotContain(CStr(Db.Scalar("select str_nrolocalizador from dbo.fv_bloqcupos_reservas where id_reserva = $1", CInt(us))), adviser.Html)
        Dim ownPax = List(adviser, "2", "0")
        Assert.True(ownPax.Contains(paxUs) And Not ownPax.Contains(paxBs))
    End Sub

    <Fact>
    Public Sub OpenShowsTheReservationAndAnnullingGivesTheSeatBack()
        Dim web As New WebSession()
        web.LogIn("10000001", "clave1")
        Dim pax = Cedula()
        Dim id = ReservaTests.Reserve(web, pax)
        Dim locator = CStr(Db.Scalar("select str_nrolocalizador from dbo.fv_bloqcupos_reservas where id_reserva = $1", id))
        Open(web, id)
        ' The modal counts as open when its opening div tag carries display:block.
        Assert.Contains("display:block", Regex.Match(web.Html, "<div id=""portfolioModal1""[^>]*>").Value)
        Assert.Equal(CStr(id), web.TextOf("lbl_intReservaID"))
        Assert.Equal(locator, web.TextOf("sp_localizadorID"))
        ' One seat is taken, leaving 4. Annulling the passenger below returns it: 4 + 1 = 5, and
        ' taken seats go from 1 to 0.
        Assert.Equal("4", web.TextOf("sp_cupoRsrvdoID"))
        Assert.Contains(">" & pax & "<", web.Html)

        Dim mails = CLng(Db.Scalar("select count(*) from dbo.fv_outbox"))
        ' Status 4 is chosen in the first passenger row and applied by its link. The asserts show
        ' that 4 annuls.
        web.PostBack("grvPaxCupoID$ctl02$lnkActCupoID", WebSession.Fields("grvPaxCupoID$ctl02$lstStatusCupoID", "4"))
        Assert.Equal(4, CInt(Db.Scalar("select id_status from dbo.fv_blqcupos_regpaxcupos where int_nroreserva = $1", id)))
        Assert.Equal(5, CInt(Db.Scalar("select int_cuposrest from dbo.fv_bloqcupos_cuposxlocalizador where str_localizador = $1", locator)))
        Assert.Equal(0, CInt(Db.Scalar("select int_cupostomados from dbo.fv_bloqcupos_reservas where id_reserva = $1", id)))
        Assert.Equal("5", web.TextOf("sp_cupoRsrvdoID"))
        ' Annulling queues exactly one mail.
        Assert.Equal(mails + 1, CLng(Db.Scalar("select count(*) from dbo.fv_outbox")))
    End Sub

    <Fact>
    Public Sub EditAndUpdateAPassengerOrCancelTheEdit()
        Dim web As New WebSession()
        web.LogIn("10000001", "clave1")
        Dim id = ReservaTests.Reserve(web, Cedula())
        Open(web, id)
        ' Edit then Cancel on row 0 must leave no edit textbox behind.
        web.PostBack("grvPaxCupoID", WebSession.Fields("__EVENTARGUMENT", "Edit$0"))
        web.PostBack("grvPaxCupoID", WebSession.Fields("__EVENTARGUMENT", "Cancel$0"))
        Assert.DoesNotContain("txt_EditNombreID", web.Html)

        web.PostBack("grvPaxCupoID", WebSession.Fields("__EVENTARGUMENT", "Edit$0"))
        ' ctl00 is the update button of the first row. The date is typed as day/month/year, so
        ' 02/03/1990 is stored as 1990-03-02.
        web.PostBack("grvPaxCupoID$ctl02$ctl00", WebSession.Fields("grvPaxCupoID$ctl02$txt_EditNombreID", "Nombre Nuevo", "grvPaxCupoID$ctl02$txt_EditTlfnoID", "02125550000", "grvPaxCupoID$ctl02$txt_EditfecNacID", "02/03/1990", "grvPaxCupoID$ctl02$txt_boletoID", "B-77"))
        Assert.Equal("La actualización del registro fue correcta.", web.TextOf("lbl_RegOkID"))
        Dim row = Db.Rows("select str_nombres, int_telefono, dt_fecha_nacimiento, str_boleto from dbo.fv_blqcupos_regpaxcupos where int_nroreserva = $1", id).Single()
        ' Comparing the date as a formatted string ignores its time part. The phone stays text,
        ' keeping its leading zero.
        Assert.Equal({"Nombre Nuevo", "02125550000", "1990-03-02", "B-77"}, {CStr(row(0)), CStr(row(1)), CDate(row(2)).ToString("yyyy-MM-dd"), CStr(row(3))})
    End Sub

    <Fact>
    Public Sub AddPassengersToTheOpenReservationWithinItsSeats()
        Dim web As New WebSession()
        web.LogIn("10000001", "clave1")
        Dim id = ReservaTests.Reserve(web, Cedula())
        Open(web, id)
        ' The add button's name is read from the page because it sits in the footer row after one
        ' empty data row.
        Dim add = Regex.Match(web.Html, "name=""(grvAdPaxID\$ctl03\$btnAddID)""").Groups(1).Value
        Dim nuevo = Cedula()
        web.PostBack("", WebSession.Fields("grvAdPaxID$ctl02$txtNamePaxID", "Ana", "grvAdPaxID$ctl02$txtApellPaxID", "Luz", "grvAdPaxID$ctl02$txtDniPaxID", nuevo, "grvAdPaxID$ctl02$txtTlfnoPaxID", "0414", add, "Agregar fila"))
        ' The added row makes ctl03 a data row and moves the save button to ctl04.
        web.PostBack("", WebSession.Fields("grvAdPaxID$ctl03$txtNamePaxID", "Beto", "grvAdPaxID$ctl03$txtApellPaxID", "Luz", "grvAdPaxID$ctl03$txtDniPaxID", Cedula(), "grvAdPaxID$ctl03$txtTlfnoPaxID", "0414", "grvAdPaxID$ctl04$btnSaveID", "Guardar pasajeros"))
        ' Two new passengers are refused as more than the seats, yet one is accepted below.
        Assert.Equal("La cantidad de pasajeros no puede ser mayor a la cantidad de cupos asigandos.", web.TextOf("lbl_errorID"))

        ' Deleting row 1 drops the second row and moves the save button back to ctl03.
        web.PostBack("grvAdPaxID", WebSession.Fields("__EVENTARGUMENT", "Delete$1"))
        ' A "V-" prefixed DNI counts as not filled. The row is reported as 1, counting from one.
        web.PostBack("", WebSession.Fields("grvAdPaxID$ctl02$txtDniPaxID", "V-" & nuevo, "grvAdPaxID$ctl03$btnSaveID", "Guardar pasajeros"))
        Assert.Equal("Debe llenar el DNI del pasajero. Fila: 1", web.TextOf("lbl_errorID"))
        web.PostBack("", WebSession.Fields("grvAdPaxID$ctl02$txtDniPaxID", nuevo, "grvAdPaxID$ctl03$btnSaveID", "Guardar pasajeros"))
        Assert.Equal("Los cupos fueron agregados correctamente.", web.TextOf("lbl_RegOkID"))
        Assert.Equal("Ana", CStr(Db.Scalar("select str_nombres from dbo.fv_blqcupos_regpaxcupos where int_nroreserva = $1 and int_cedula = $2", id, CInt(nuevo))))
        Assert.Contains(">" & nuevo & "<", web.Html)
        ' The original passenger plus the added one give 2 seats taken.
        Assert.Equal(2, CInt(Db.Scalar("select int_cupostomados from dbo.fv_bloqcupos_reservas where id_reserva = $1", id)))
        ' The adviser's cédula goes with the new passenger, so the passenger list shows it.
        Assert.Contains(nuevo, List(web, "2", "0"))
    End Sub

    <Fact>
    Public Sub KiuLocatorRefreshAndClose()
        Dim web As New WebSession()
        web.LogIn("10000001", "clave1")
        Dim id = ReservaTests.Reserve(web, Cedula())
        Open(web, id)
        web.PostBack("lnk_editLocKiuID", WebSession.Fields("inpLocalKiuID", "KIU" & id))
        Assert.Equal("KIU" & id, CStr(Db.Scalar("select localizador_kiu from dbo.fv_blqcupos_regpaxcupos where int_nroreserva = $1", id)))
        Assert.Equal("KIU" & id, web.ValueOf("inpLocalKiuID"))

        ' Changing the row behind the page shows that refresh reads the database again.
        Db.Rows("update dbo.fv_blqcupos_regpaxcupos set str_nombres = 'Cambiado Afuera' where int_nroreserva = $1", id)
        web.PostBack("btn_refreshID")
        Assert.Contains("Cambiado Afuera", web.Html)

        web.PostBack("btnClose_cuposPaxID")
        Assert.EndsWith("/BloqueoCupos/view_reservas.aspx", web.Url.AbsolutePath)
        Assert.Contains("display:none", Regex.Match(web.Html, "<div id=""portfolioModal1""[^>]*>").Value)
    End Sub

    <Fact>
    Public Sub PassengerRowsPageListsEveryRow()
        Dim web As New WebSession()
        web.LogIn("10000001", "clave1")
        web.Get("/BloqueoCupos/view_resrvsxpax.aspx")
        ' Lazy .*? with Singleline takes the grid's table up to its first </table>, and the header
        ' row is subtracted. Every passenger row in the database must appear, for any user.
        Dim rows = Regex.Matches(Regex.Match(web.Html, "<table[^>]*id=""grvPaxCupoID"".*?</table>", RegexOptions.Singleline).Value, "<tr>").Count - 1
        Assert.Equal(CLng(Db.Scalar("select count(*) from dbo.fv_blqcupos_regpaxcupos")), CLng(rows))
    End Sub

End Class
