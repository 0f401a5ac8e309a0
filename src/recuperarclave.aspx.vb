Imports System.Data.SqlClient


Public Class recuperarclave
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' One instance per page object, used only to call EnviarCorreo.
    ''' </summary>
    Private objRequest As New request

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Load runs before the button's click event on a postback, so both panels start hidden and
        ' the click handler decides which one to show.
        dv_regOkID.Visible = False
        dv_errorID.Visible = False
    End Sub

    Private Sub btnRegID_ServerClick(sender As Object, e As EventArgs) Handles btnRegID.ServerClick
        Dim strQuery As String = Nothing

        Dim userCorreo As String = Nothing
        Dim userNombre As String = Nothing
        Dim userClave As String = Nothing

        ' Looks up an active user by id only. Fields are then read by position: 1 for the name, 2
        ' for the key, 5 for the email.
        strQuery = "select int_cedula,str_nombre,str_clave,int_rol,bit_status,str_correo from" & _
        " Maestro_Seguridad.dbo.Maestro_Usuarios where bit_status = 1 and int_cedula = @cedula"


        Dim da As New SqlDataAdapter(strQuery, _str_Conexion)
        ' An empty Text finds no row, so the not-registered message is shown.
        da.SelectCommand.Parameters.AddWithValue("@cedula", If(txt_cedulaID.Text, String.Empty))
        Dim dt As New DataTable

        Try
            da.Fill(dt)

            If dt.Rows.Count > 0 Then
                userCorreo = dt.Rows(0).Item(5).ToString()
                userNombre = dt.Rows(0).Item(1).ToString()
                userClave = dt.Rows(0).Item(2).ToString()

                ' The user's email is passed as both the first and the fourth argument. If
                ' EnviarCorreo throws, the Catch runs and the success panel is never shown.
                objRequest.EnviarCorreo(userCorreo, "<html><body>Recuperación de clave<br/><br/>Nombre Asesor: " & userNombre & "<br/>" & _
                                                    "Clave: " & userClave & "<br/></body></html>", _
                                                    "soporte_tecnologia@empresa.example", userCorreo, _
                                                    "Sistema de Bloqueos - Recuperación de clave")
                dv_errorID.Visible = False
                dv_regOkID.Visible = True
                lbl_RegOkID.Text = "Se ha enviado la clave de acceso a su correo."
            Else
                ' No active user has this id.
                dv_regOkID.Visible = False
                dv_errorID.Visible = True
                lbl_errorID.Text = "Sus datos no se encuentran registrados. Por favor registrese en aplicación."
            End If
        Catch ex As Exception
            ' Resets both panels, since the exception may come after the success panel was already
            ' made visible.
            dv_regOkID.Visible = False
            dv_errorID.Visible = True
            lbl_errorID.Text = "Hubo un error al recuperar la clave. Contacte al administrador del sistema."
        End Try
    End Sub


End Class
