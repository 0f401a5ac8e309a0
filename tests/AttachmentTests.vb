Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>
''' Each test starts from a fresh reservation opened in view_reservas, so its files go under that
''' reservation's passenger.
''' </summary>
Public Class AttachmentTests

    ''' <summary>Opens a new reservation's modal in view_reservas and returns its passenger's id.</summary>
    Private Shared Function OpenPassenger(web As WebSession) As String
        ' The pattern puts a literal 3 before the hour, minutes, seconds and tenths. For example,
        ' 14:05:09.7 gives 31405097, and the leading 3 keeps it apart from the cédulas
        ' ManageReservationTests starts with 1.
        Dim id = ReservaTests.Reserve(web, DateTime.Now.ToString("3HHmmssf"))
        web.Get("/BloqueoCupos/view_reservas.aspx")
        ' This captures the first cell of each grid row in display order. The new id's list index
        ' is then its row index for the editReg$ argument, or -1 if it is absent.
        Dim ids = Regex.Matches(web.Html, "<tr>\s*<td[^>]*>(\d+)</td>").Select(Function(m) m.Groups(1).Value).ToList()
        web.PostBack("grvReservasID", New Dictionary(Of String, String) From {{"__EVENTARGUMENT", "editReg$" & ids.IndexOf(CStr(id))}})
        Return CStr(Db.Scalar("select id_pax from dbo.fv_blqcupos_regpaxcupos where int_nroreserva = $1", id))
    End Function

    Private Shared Sub Attach(web As WebSession, fileName As String, content As String)
        ' The file dictionary key joins the upload control name and the file name with "|". ctl02
        ' targets the first passenger row.
        web.PostBack("", New Dictionary(Of String, String) From {{"grvPaxCupoID$ctl02$btnAdjuntarID", "Adjuntar"}},
                     New Dictionary(Of String, String) From {{"grvPaxCupoID$ctl02$FileUpload1|" & fileName, content}})
    End Sub

    <Fact>
    Public Sub AttachListAndDownloadAPassengersFile()
        Dim web As New WebSession()
        web.LogIn("10000001", "clave1")
        Dim pax = OpenPassenger(web)
        ' The space and ampersand in the name test that the listing below HTML-encodes it as
        ' &amp;.
        Attach(web, "pago 1&2.txt", "Transferencia 123" & vbLf)
        Assert.Equal("Archivo adjuntado correctamente.", web.TextOf("lbl_RegOkID"))

        web.Get("/BloqueoCupos/archivos.aspx")
        web.PostBack("btn_consultaID", New Dictionary(Of String, String) From {{"inp_idPaxID", pax}})
        Assert.Contains("<td>pago 1&amp;2.txt</td>", web.Html)
        ' Row 0 of the listing is targeted with a different folder id, which yields the directory
        ' error echoing that id.
        web.PostBack("Grdvw_archID", New Dictionary(Of String, String) From {{"__EVENTARGUMENT", "cn_getfileID$0"}, {"inp_idPaxID", "12<34>"}})
        Assert.Equal("El directorio : 12<34>no existe.", web.TextOf("lbl_errordirectoryID"))
        web.PostBack("Grdvw_archID", New Dictionary(Of String, String) From {{"__EVENTARGUMENT", "cn_getfileID$0"}, {"inp_idPaxID", pax}})
        ' The downloaded bytes, decoded as UTF-8, must equal the uploaded text exactly, including
        ' the trailing line feed.
        Assert.Equal("Transferencia 123" & vbLf, Text.Encoding.UTF8.GetString(web.Body))
    End Sub

    <Fact>
    Public Sub AttachWithoutAFileOrListAPassengerWithoutFolder()
        Dim web As New WebSession()
        web.LogIn("10000001", "clave1")
        OpenPassenger(web)
        ' An empty name with Nothing content posts the button without a chosen file.
        Attach(web, "", Nothing)
        Assert.Equal("No se ha seleccionado un archivo.", web.TextOf("lbl_errorID"))

        web.Get("/BloqueoCupos/archivos.aspx")
        web.PostBack("btn_consultaID", New Dictionary(Of String, String) From {{"inp_idPaxID", "999999999"}})
        Assert.Equal("No existe el directorio.", web.TextOf("lbl_errorID"))
    End Sub

End Class
