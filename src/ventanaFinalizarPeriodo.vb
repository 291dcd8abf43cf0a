''' <summary>
''' Dialog that sets or clears the end date of one horas_convenio row. The two public fields give
''' the row key and the employee recorded as modifier. Accepting writes the chosen date, or NULL
''' when periodo_abierto is checked, with a modification timestamp. Database and other errors are
''' shown through ControlErrores in a message box, and the form closes either way.
''' </summary>
Public Class ventanaFinalizarPeriodo
    Public _id_hora_conv As String
    Public _auth_id As String
    Private err As New ControlErrores

    Private Sub ventanaFinalizarPeriodo_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub aceptar_Click(sender As Object, e As EventArgs) Handles aceptar.Click
        Dim bbdd As New BBDD
        Dim sql As String = ""
        Dim tools As New Tools

        Try
            If Not bbdd.isOpen() Then
                bbdd.abrirConexion()
            End If

            Dim fecha_fin As String = ""
            If Not periodo_abierto.Checked Then
                ' Splits the short date text on "/" and reverses its parts, so a dd/mm/yyyy
                ' display becomes the quoted literal 'yyyy-mm-dd'.
                fecha_fin = "'" & Split(fecha.Value.ToShortDateString, "/")(2) & "-" & Split(fecha.Value.ToShortDateString, "/")(1) & "-" & Split(fecha.Value.ToShortDateString, "/")(0) & "'"
            Else
                ' Left unquoted so the UPDATE clears f_fin instead of storing text.
                fecha_fin = "NULL"
            End If

            sql = "UPDATE horas_convenio SET f_fin = " & fecha_fin & ", cod_empleado_mod = '" & MySqlConnector.MySqlHelper.EscapeString(_auth_id) & "', fh_mod = NOW() WHERE id_hora_conv = '" & MySqlConnector.MySqlHelper.EscapeString(_id_hora_conv) & "'"
            bbdd.manipuladorDatos(sql)

            bbdd.cerrarConexion()


        Catch mysqlEx2 As MySqlConnector.MySqlException
            MsgBox(err.getError(_auth_id, Nothing, "MySqlException", mysqlEx2.Message, "Finalizar periodo.", Nothing, Nothing, mysqlEx2.Number), MsgBoxStyle.Critical)
        Catch ex2 As Exception
            MsgBox(err.getError(_auth_id, Nothing, "Exception", ex2.Message, "Finalizar periodo.", Nothing, Nothing, 0), MsgBoxStyle.Critical)
        End Try

        ' Reached after success or after an error message, so the dialog never stays open.
        Close()
    End Sub

    Private Sub cancelar_Click(sender As Object, e As EventArgs) Handles cancelar.Click
        Close()
    End Sub

    Private Sub periodo_abierto_CheckedChanged(sender As Object, e As EventArgs) Handles periodo_abierto.CheckedChanged
        ' Disables the picker while its value would be ignored on accept.
        If periodo_abierto.Checked Then
            fecha.Enabled = False
        Else
            fecha.Enabled = True
        End If

    End Sub
End Class
