Imports System.Data.SqlClient


Public Class login
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' A new session has no "bitLogin" entry. Nothing compared with True gives False, so the user
    ''' stays here until a login succeeds.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Session("bitLogin") = True Then
            Response.Redirect("BloqueoCupos/RegReserva.aspx")
        Else

        End If
    End Sub

    Private Sub btn_loginID_ServerClick(sender As Object, e As EventArgs) Handles btn_loginID.ServerClick
        Dim strQuery As String = Nothing

        ' Matches only active users (bit_status = 1) with this exact id and key. The handler reads
        ' fields by position, name at index 1 and email at index 5, so the column order must not
        ' change.
        strQuery = "select int_cedula,str_nombre,str_clave,int_rol,bit_status,str_correo from" & _
                    " Maestro_Seguridad.dbo.Maestro_Usuarios where bit_status = 1 and int_cedula = @cedula and" & _
                   " str_clave = @clave"

        Dim da As New SqlDataAdapter(strQuery, _str_Conexion)
        ' If(x, String.Empty) swaps a Nothing input for an empty string, so the parameter never
        ' holds Nothing and such a request finds no row.
        da.SelectCommand.Parameters.AddWithValue("@cedula", If(inpcedulaID.Value, String.Empty))
        da.SelectCommand.Parameters.AddWithValue("@clave", If(inppassID.Value, String.Empty))
        Dim dt As New DataTable

        Dim userNombre As String = Nothing
        Dim userCorreo As String = Nothing

        Try
            ' Fill opens and closes the connection itself, so no explicit Open or Close is needed.
            da.Fill(dt)
            If dt.Rows.Count > 0 Then
                userNombre = dt.Rows(0).Item(1).ToString()
                userCorreo = dt.Rows(0).Item(5).ToString()

                ' Page_Load checks these session entries to skip the login form on later visits.
                Session.Add("bitLogin", True)
                Session.Add("User_CI", inpcedulaID.Value.ToString())
                Session.Add("user_nombre", userNombre)
                Session.Add("user_correo", userCorreo)

                Response.Redirect("BloqueoCupos/RegReserva.aspx")
            Else
                ' Stores False so an earlier True in this session is replaced and the redirect in
                ' Page_Load no longer happens.
                Session.Add("bitLogin", False)
                dv_errorID.Visible = True
                lbl_errorID.Text = "El usuario no está registrado."
            End If
        Catch ex As Exception
            ' Any failure in the query or row handling shows only a generic message, and no
            ' exception detail reaches the page.
            dv_errorID.Visible = True
            lbl_errorID.Text = "Error. Contacte al administrador del sistema."
        End Try
    End Sub

End Class
