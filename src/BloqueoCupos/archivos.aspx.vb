''' <summary>
''' Lets a logged-in user list and download the files in a subdirectory under the attachments root
''' set by the RutaAdjuntos app setting. The consult button passes the typed identifier to
''' ListarArchivos, which binds the bare file names into the grid. A row command rebuilds the same
''' directory from the input field and streams the chosen file as an attachment. Both paths check
''' the combined path with EstaDentroDeBase first, so only directories strictly below the root are
''' read.
''' </summary>
Public Class archivos
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' The identifier is appended with no separator, so this value needs its own trailing separator
    ''' for the combined path to land inside it.
    ''' </summary>
    Public str_rutFileNew As String = System.Web.Configuration.WebConfigurationManager.AppSettings("RutaAdjuntos")

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A missing session flag fails this comparison, so the request is redirected to the login
        ' page.
        If Session("bitLogin") = True Then
            If Not Page.IsPostBack Then

            End If
        Else
            Response.Redirect("../login.aspx")
        End If
    End Sub

    Public Sub ListarArchivos(ByVal strexp As String)


        Dim str_dir_pax As ObjectModel.ReadOnlyCollection(Of String) = Nothing
        Dim str_archivos As ObjectModel.ReadOnlyCollection(Of String) = Nothing
        Dim str_temp_pax As String = Nothing
        Dim dt_archivos As New DataTable
        Dim strNuevaRuta As String = Nothing
        ' For example, root D:\adj\ and identifier 123 give D:\adj\123, but a root without the
        ' trailing backslash gives D:\adj123, which EstaDentroDeBase rejects.
        strNuevaRuta = str_rutFileNew & strexp

        dt_archivos.Columns.AddRange(New DataColumn(0) {New DataColumn("archivo", GetType(String))})

        If (EstaDentroDeBase(strNuevaRuta) AndAlso My.Computer.FileSystem.DirectoryExists(strNuevaRuta)) Then
            str_dir_pax = My.Computer.FileSystem.GetFiles(strNuevaRuta & "\")
            ' An empty directory binds Nothing, which clears the grid without showing the error
            ' panel.
            If (str_dir_pax.Count >= 1) Then
                str_archivos = My.Computer.FileSystem.GetFiles(strNuevaRuta)

                For Each foundFile As String In str_archivos
                    str_temp_pax = IO.Path.GetFileName(foundFile)
                    dt_archivos.Rows.Add(str_temp_pax)
                Next

                Me.Grdvw_archID.DataSource = dt_archivos
                Me.Grdvw_archID.DataBind()
            Else
                Me.Grdvw_archID.DataSource = Nothing
                Me.Grdvw_archID.DataBind()
            End If
        Else
            Me.Grdvw_archID.DataSource = Nothing
            Me.Grdvw_archID.DataBind()
            dv_regOkID.Visible = False
            dv_errorID.Visible = True
            Me.lbl_errorID.Text = "No existe el directorio."
        End If
    End Sub

    Private Sub Grdvw_archID_RowCommand(sender As Object, e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles Grdvw_archID.RowCommand


        If e.CommandName = "cn_getfileID" Then
            Dim str_exp As String = Nothing
            Dim strNuevaRuta As String = Nothing
            Dim str_archivos As Collections.ObjectModel.ReadOnlyCollection(Of String) = Nothing
            ' The directory comes from the current input value, not from the earlier listing, so
            ' editing the box before clicking a row targets another directory.
            str_exp = inp_idPaxID.Value
            strNuevaRuta = str_rutFileNew & str_exp


            If (EstaDentroDeBase(strNuevaRuta) AndAlso My.Computer.FileSystem.DirectoryExists(strNuevaRuta)) Then
                str_archivos = My.Computer.FileSystem.GetFiles(strNuevaRuta & "\")
                If (str_archivos.Count >= 1) Then
                    Try
                        ' CommandArgument is read as the row's index among the grid's currently
                        ' rendered rows.
                        Dim iRowIndex As Integer = Convert.ToInt32(e.CommandArgument)
                        Dim rowSelected As GridViewRow = Grdvw_archID.Rows(iRowIndex)
                        Dim name_archivo As TableCell = rowSelected.Cells(0)


                        dv_errordirectoryID.Visible = False
                        ' The cell text is HTML-decoded, then GetFileName strips any directory
                        ' part, so the file is looked up only inside the checked directory.
                        Dim sfi As New IO.FileInfo(strNuevaRuta & "\" & IO.Path.GetFileName(Server.HtmlDecode(name_archivo.Text)))
                        Response.Clear()
                        Response.ClearHeaders()
                        Response.ClearContent()
                        Response.AddHeader("Content-Disposition", "attachment; filename=" & sfi.Name)
                        Response.AddHeader("Content-Length", sfi.Length.ToString())
                        Response.ContentType = "text/plain"
                        ' The headers are flushed before TransmitFile writes the file body, and
                        ' Response.End stops the rest of the page from rendering into the
                        ' download.
                        Response.Flush()
                        Response.TransmitFile(sfi.FullName)
                        Response.End()
                        Exit Sub

                    Catch ex As Exception
                        dv_errordirectoryID.Visible = True
                        lbl_errordirectoryID.Text = "Hubo un error, contacte al administrador del sistema."
                    End Try

                Else
                    dv_errordirectoryID.Visible = True
                    lbl_errordirectoryID.Text = "No hay archivos dentro del directorio."
                End If
            Else
                dv_errordirectoryID.Visible = True
                ' The identifier comes straight from user input, so it is HTML-encoded before it
                ' is echoed.
                lbl_errordirectoryID.Text = "El directorio : " & Server.HtmlEncode(str_exp) & "no existe."
            End If
        Else
            dv_errordirectoryID.Visible = True
            lbl_errordirectoryID.Text = "NO Entro"
        End If

    End Sub

    ''' <summary>
    ''' Returns True only when the resolved path lies strictly below the resolved root, and any
    ''' exception from GetFullPath, such as one caused by invalid characters, yields False.
    ''' </summary>
    Private Function EstaDentroDeBase(ByVal strRuta As String) As Boolean
        Try
            Dim strBase As String = IO.Path.GetFullPath(str_rutFileNew)
            If Not strBase.EndsWith(IO.Path.DirectorySeparatorChar.ToString()) Then
                ' With the separator added, a sibling such as D:\adjunto no longer matches the
                ' root D:\adj.
                strBase &= IO.Path.DirectorySeparatorChar
            End If
            Dim strCompleta As String = IO.Path.GetFullPath(strRuta)
            ' The length test rejects the root itself. GetFullPath has already collapsed segments
            ' like ..\, so 123\..\..\x resolves to D:\x and fails.
            Return strCompleta.Length > strBase.Length AndAlso strCompleta.StartsWith(strBase, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Sub btn_consultaID_ServerClick(sender As Object, e As EventArgs) Handles btn_consultaID.ServerClick
        ListarArchivos(inp_idPaxID.Value)
    End Sub

    ''' <summary>
    ''' Copies a fixed local file to another fixed path through Network.DownloadFile, with no
    ''' credentials, no progress UI, a 100000 ms timeout and overwrite enabled.
    ''' </summary>
    Sub descargar_test()
        Dim str_idpax As String = ""

        Dim strNuevaRuta As String = "C:\Users\obdavex\Documents\250615_sql_2.txt"
        Dim sfi As New IO.FileInfo(str_idpax)
        My.Computer.Network.DownloadFile(
 "C:\Bloqueos_QV\250615_sql_2.txt", strNuevaRuta, "", "", False, 100000, True)
    End Sub

    Private Sub Button1_ServerClick(sender As Object, e As EventArgs) Handles Button1.ServerClick
        descargar_test()
    End Sub
End Class
