Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>
''' Drives the reservation search and reservation form pages through WebSession and checks what they
''' write to the database.
''' </summary>
Public Class ReservaTests

    ''' <summary>An allotment of its own for each test: 5 seats of route 66 (or 68 in dollars) four weeks ahead.</summary>
    Friend Shared Function NewAllotment(Optional moneda As Integer = 1, Optional cupos As Integer = 5, Optional vuelo As String = "VS205") As String
        ' "R" plus the time to the millisecond, for example "R140307250". It is unique per
        ' millisecond within a day.
        Dim locator = "R" & DateTime.Now.ToString("HHmmssfff")
        ' $4 fills both int_cupos and int_cuposrest, so the allotment starts full. Currency 1 gets
        ' route 66 and any other currency gets route 68, and the date is 28 days ahead.
        Db.Rows("insert into dbo.fv_bloqcupos_cuposxlocalizador(str_localizador,int_cupos,int_cuposrest,int_la,dt_fecreserva,str_vuelo,id_ruta,int_moneda,total_ftu,activo) values($1,$4,$4,2,current_date + 28,$5,$2,$3,'100.00',true)", locator, If(moneda = 1, 66, 68), moneda, cupos, vuelo)
        Return locator
    End Function

    ''' <summary>Reserves one passenger on a new allotment through the pages; returns the reservation's number.</summary>
    Friend Shared Function Reserve(web As WebSession, cedula As String, Optional moneda As Integer = 1) As Integer
        Dim locator = NewAllotment(moneda)
        OpenReservation(web, locator, 28)
        Dim fields = Pax(2, "Pasajero", cedula, "")
        ' Adding the save button's name and caption makes the empty-target postback act as a click
        ' on that button.
        fields(GridName(web, "btnSaveID")) = "Guardar reserva"
        web.PostBack("", fields)
        ' The allotment is new, so its locator matches exactly the reservation just saved.
        Return CInt(Db.Scalar("select id_reserva from dbo.fv_bloqcupos_reservas where str_nrolocalizador = $1", locator))
    End Function

    Private Shared Function DateAhead(days As Integer) As String
        Return Date.Today.AddDays(days).ToString("dd/MM/yyyy")
    End Function

    Private Shared Function Search(web As WebSession, fecha As String, ruta As String) As String
        web.Get("/BloqueoCupos/RegReserva.aspx")
        If fecha <> "" Then web.PostBack("txt_fechaID", New Dictionary(Of String, String) From {{"txt_fechaID", fecha}})
        ' "Seleccione la ruta" is the list's placeholder, which means no route filter.
        Return web.PostBack("btn_consltID", New Dictionary(Of String, String) From {{"lst_rutaID", ruta}})
    End Function

    ''' <summary>Searches by date, picks the allotment's row and lands on reserva_cupos.aspx.</summary>
    Private Shared Sub OpenReservation(web As WebSession, locator As String, days As Integer)
        Search(web, DateAhead(days), "Seleccione la ruta")
        ' By the row's first cell (the allotment's id): an adviser's rows do not show the locator.
        Dim id = Db.Scalar("select id from dbo.fv_bloqcupos_cuposxlocalizador where str_localizador = $1", locator)
        ' Only rows that open with a `<td>` are taken, so the index counts data rows the way the
        ' grid's row command does.
        Dim rows = Regex.Matches(web.Html, "<tr>\s*<td.*?</tr>", RegexOptions.Singleline).Select(Function(m) m.Value).ToList()
        ' FindIndex returns -1 when no row's first cell is the allotment's id.
        Dim index = rows.FindIndex(Function(r) Regex.IsMatch(r, "^<tr>\s*<td[^>]*>" & id.ToString() & "</td>"))
        ' The "regBloq$" command with the row index selects that row, which opens
        ' reserva_cupos.aspx.
        web.PostBack("grvLstConsultaID", New Dictionary(Of String, String) From {{"__EVENTARGUMENT", "regBloq$" & index}})
    End Sub

    Private Shared Function Pax(row As Integer, nombre As String, cedula As String, codigo As String) As Dictionary(Of String, String)
        ' Builds names such as "grvCupoPaxID$ctl02$". It works only for single-digit rows, because
        ' row 10 would become "ctl010".
        Dim p = "grvCupoPaxID$ctl0" & row & "$"
        Return New Dictionary(Of String, String) From {{p & "txtNamePaxID", nombre}, {p & "txtApellPaxID", "Prueba"}, {p & "txtDniPaxID", cedula}, {p & "txtTlfnoPaxID", "04140000000"}, {p & "txtCodFactuID", codigo}}
    End Function

    ''' <summary>The posted name of a grid's control, e.g. "grvCupoPaxID$ctl04$btnSaveID".</summary>
    Private Shared Function GridName(web As WebSession, suffix As String) As String
        ' When the grid has no such control, the failed match yields an empty string.
        Return Regex.Match(web.Html, "name=""(grvCupoPaxID\$[^""]*\$" & suffix & ")""").Groups(1).Value
    End Function

    <Fact>
    Public Sub SearchByRouteDateOrBothWarnsInsideFourDaysAndClears()
        Dim locator = NewAllotment()
        Dim web As New WebSession()
        web.LogIn("10000001", "clave1")
        Assert.Contains(">" & locator & "<", Search(web, "", "CCS PMV"))
        Assert.Contains(">" & locator & "<", Search(web, DateAhead(28), "Seleccione la ruta"))
        Dim routes = Db.Rows("select distinct r.str_ruta from dbo.fv_bloqcupos_cuposxlocalizador c join dbo.fv_blqcupos_rutas r on r.id_ruta = c.id_ruta where c.dt_fecreserva = current_date + 28 order by 1").Select(Function(r) CStr(r(0)))
        ' After a date search, the route list holds the placeholder followed by the routes that
        ' have allotments on that date, in the same order as the query.
        Assert.Equal(routes.Prepend("Seleccione la ruta"), Regex.Matches(Regex.Match(web.Html, "<select name=""lst_rutaID"".*?</select>", RegexOptions.Singleline).Value, ">([^<]+)</option>").Select(Function(m) m.Groups(1).Value))
        Assert.Contains(">" & locator & "<", Search(web, DateAhead(28), "CCS PMV"))
        ' Twenty-eight days ahead is outside the warning window, so the warning element is absent.
        Assert.Null(web.TextOf("dv_infoDiasRsvID"))

        web.PostBack("btn_cleanConsltID")
        Assert.Equal("", web.ValueOf("txt_fechaID"))
        Assert.DoesNotContain(locator, web.Html)

        ' Three days ahead falls inside the four-day limit that the warning quotes.
        web.PostBack("txt_fechaID", New Dictionary(Of String, String) From {{"txt_fechaID", DateAhead(3)}})
        Assert.Contains("menor a la cantidad de días (4)", web.TextOf("dv_infoDiasRsvID"))

        ' An impossible date makes the search fail with the generic error text.
        web.PostBack("btn_consltID", New Dictionary(Of String, String) From {{"txt_fechaID", "31/02/2030"}})
        Assert.Equal("Hubo un error. Contacte al administrador del sistema.", web.TextOf("sp_errorConsltID"))

        Dim adviser As New WebSession()
        adviser.LogIn("20000001", "clave2")
        ' The assertion is only on the locator's text, so it holds whether the adviser's results
        ' leave the row out or show it without its locator.
        Assert.DoesNotContain(locator, Search(adviser, DateAhead(28), "Seleccione la ruta"))
    End Sub

    <Fact>
    Public Sub PickedRowFillsTheReservationForm()
        ' The ampersand checks that the flight number comes back in the form decoded to its
        ' original text.
        Dim locator = NewAllotment(vuelo:="VS&205")
        Dim web As New WebSession()
        web.LogIn("10000001", "clave1")
        OpenReservation(web, locator, 28)
        Assert.EndsWith("/BloqueoCupos/reserva_cupos.aspx", web.Url.AbsolutePath)
        Assert.Equal(locator, web.ValueOf("txt_localizadorID"))
        Assert.Equal(DateAhead(28), web.ValueOf("txt_fecRsvID"))
        Assert.Equal("5", web.ValueOf("inpCuposID"))
        Assert.Equal("Bs.F", web.ValueOf("inpMonedaID"))
        Assert.Equal("VS&205", web.ValueOf("inpNroVueloID"))
        ' Airline 2 is the int_la value stored by NewAllotment.
        Assert.Matches("<option selected=""selected"" value=""2"">", web.Html)
        Assert.Matches("<option selected=""selected"" value=""CCS PMV"">", web.Html)
    End Sub

    <Fact>
    Public Sub ReserveTwoPassengersRemoveOneLookUpBillingAndSave()
        Dim locator = NewAllotment()
        Dim mails = CLng(Db.Scalar("select count(*) from dbo.fv_outbox"))
        Dim web As New WebSession()
        web.LogIn("10000001", "clave1")
        OpenReservation(web, locator, 28)
        Dim first = Pax(2, "Juan", "7000001", "")
        first(GridName(web, "btnAddID")) = "Agregar pasajero"
        web.PostBack("", first)
        ' Rosa goes into row 3 with billing code 123. The "Delete$0" command in the same post
        ' removes grid row 0, the first passenger Juan.
        Dim second = Pax(3, "Rosa", "7000002", "123")
        second("__EVENTARGUMENT") = "Delete$0"
        web.PostBack("grvCupoPaxID", second)
        Assert.Equal({"Rosa"}, web.FormFields().Where(Function(f) f.Key.EndsWith("$txtNamePaxID")).Select(Function(f) f.Value))
        ' With Juan gone, Rosa sits in ctl02. Her billing-code link looks up code 123 and shows
        ' the client's name.
        web.PostBack("grvCupoPaxID$ctl02$lnkCodFactID")
        Assert.Equal("Viajes Ejemplo, C.A.", web.TextOf("nombreClienteID"))

        web.Click(GridName(web, "btnSaveID"))
        Dim id = CInt(Db.Scalar("select id_reserva from dbo.fv_bloqcupos_reservas where str_nrolocalizador = $1", locator))
        Assert.Equal("La reserva fue registrada correctamente. Tiene 24 horas para registrar el pago. N° reserva: " & id, web.TextOf("lbl_RegOkID"))
        Assert.Equal("Rosa", CStr(Db.Scalar("select string_agg(str_nombres, ',') from dbo.fv_blqcupos_regpaxcupos where int_nroreserva = $1 and str_codfactcliente = '123'", id)))
        ' One passenger was saved, so the remaining seats drop from 5 to 4.
        Assert.Equal(4, CInt(Db.Scalar("select int_cuposrest from dbo.fv_bloqcupos_cuposxlocalizador where str_localizador = $1", locator)))
        ' Saving queues exactly one mail in the outbox.
        Assert.Equal(mails + 1, CLng(Db.Scalar("select count(*) from dbo.fv_outbox")))
        Assert.Contains("Localizador: " & locator, CStr(Db.Scalar("select mensaje from dbo.fv_outbox order by id desc limit 1")))
    End Sub

    <Theory>
    <InlineData("txt_localizadorID", "", "Debe ingresar un número de localizador.")>
    <InlineData("txt_fecRsvID", "", "Debe elegir una fecha de reserva.")>
    <InlineData("txt_fecRsvID", "31/02/2030", "Debe elegir una fecha de reserva.")>
    <InlineData("lstLaID", "Seleccione la aerolinea", "Debe seleccionar una línea aérea.")>
    Public Sub SaveWithoutLocatorOrDateWritesNothing(field As String, value As String, message As String)
        Dim locator = NewAllotment()
        Dim web As New WebSession()
        web.LogIn("10000001", "clave1")
        OpenReservation(web, locator, 28)
        Dim fields = Pax(2, "Juan", "7000003", "")
        ' Each case blanks one field or gives it an invalid value. "31/02/2030" gets the same
        ' message as an empty date.
        fields(field) = value
        fields(GridName(web, "btnSaveID")) = "Guardar reserva"
        web.PostBack("", fields)
        Assert.Equal(message, web.TextOf("lbl_errorID"))
        ' A refused save leaves no reservation under the locator.
        Assert.Equal(0L, CLng(Db.Scalar("select count(*) from dbo.fv_bloqcupos_reservas where str_nrolocalizador = $1", locator)))
    End Sub

    <Fact>
    Public Sub TwoAdvisersOnTheLastSeatsNeitherDuplicateAPassengerNorLeaveAHalfSavedReservation()
        Dim locator = NewAllotment(cupos:=2)
        Dim first As New WebSession(), second As New WebSession()
        first.LogIn("10000001", "clave1")
        second.LogIn("20000001", "clave2")
        OpenReservation(first, locator, 28)
        ' Both advisers open the two-seat allotment before either one saves, so the second still
        ' sees two seats.
        OpenReservation(second, locator, 28)
        Dim taken = Pax(2, "Juan", "7100001", "")
        taken(GridName(first, "btnSaveID")) = "Guardar reserva"
        first.PostBack("", taken)
        ' Returns one row of reservations, passengers and seats remaining. The counts come back as
        ' Long and int_cuposrest as Integer, which is why the expected values are 1L, 1L and 1.
        Const counts = "select (select count(*) from dbo.fv_bloqcupos_reservas where str_nrolocalizador = $1), (select count(*) from dbo.fv_blqcupos_regpaxcupos where str_localizador = $1), (select int_cuposrest from dbo.fv_bloqcupos_cuposxlocalizador where str_localizador = $1)"
        Assert.Equal(New Object() {1L, 1L, 1}, Db.Rows(counts, locator).Single())

        ' The second adviser still sees two seats: the passenger already on the locator is refused...
        For Each cedulas In {({"7100002", "7100001"}, "El pasajero con el número de cédula: 7100001 - Ya existe para el localizador seleccionado."),
                             ({"7100002", "7100003"}, "La cantidad de cupos para el localizador estan agotados.")}
            ' First case: a new cedula plus the one the first adviser already saved. Second case:
            ' two new cedulas for the one seat that is left.
            Dim row = Pax(2, "Rosa", cedulas.Item1(0), "")
            row(GridName(second, "btnAddID")) = "Agregar pasajero"
            second.PostBack("", row)
            row = Pax(3, "Luis", cedulas.Item1(1), "")
            row(GridName(second, "btnSaveID")) = "Guardar reserva"
            second.PostBack("", row)
            Assert.Equal(cedulas.Item2, second.TextOf("lbl_errorID"))
            ' ...and a save that runs out of seats undoes its reservation and its passengers.
            Assert.Equal(New Object() {1L, 1L, 1}, Db.Rows(counts, locator).Single())
        Next
    End Sub

End Class
