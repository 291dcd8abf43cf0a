Imports MySqlConnector

''' <summary>
''' Copies a centre's calendar of one year (its centre and excess-workday holidays and the schedule
''' periods the details form shows for that year) to another centre of the same company. What the
''' destination had for that year is replaced, and its validation for the year is withdrawn.
''' </summary>
Public Class ventanaCopiarcalendario
    ''' <summary>
    ''' Filled in by the caller before the form is shown: _id_centro_trabajo is the centre the
    ''' calendar is copied from, _anyo_sel the year copied, and _auth_id is written as the creator
    ''' or remover of the new rows and sent with every error message.
    ''' </summary>
    Public _id_empresa, _auth_id, _centro_sel_title, _id_centro_trabajo As String
    Public _anyo_sel As Integer
    Private err As New ControlErrores
    Private tool As New Tools

    Private Sub ventanaCopiarcalendario_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        tool.CenterForm(Me, ParentForm)
        titulo.Text = _centro_sel_title & " " & _anyo_sel
        Try
            ' Lists the company's other centres and leaves out the source, so the source can never
            ' be picked as its own destination.
            Dim da As New MySqlDataAdapter("SELECT ct.id_centro_trabajo, ct.centro_trabajo
                                            FROM centros_trabajo AS ct
                                            INNER JOIN delegaciones AS d ON d.id_delegacion = ct.id_delegacion
                                            WHERE d.id_empresa = @id_empresa AND ct.id_centro_trabajo <> @id_centro_trabajo
                                            ORDER BY ct.centro_trabajo", New BBDD().conectionString)
            da.SelectCommand.Parameters.AddWithValue("@id_empresa", _id_empresa)
            da.SelectCommand.Parameters.AddWithValue("@id_centro_trabajo", _id_centro_trabajo)
            Dim dt As New DataTable
            da.Fill(dt)
            ' After binding, SelectedValue holds an id_centro_trabajo. If the company has no other
            ' centre, the list is empty and SelectedValue stays Nothing, which aceptar_Click
            ' checks before doing anything.
            combo_centros.DataSource = dt
            combo_centros.DisplayMember = "centro_trabajo"
            combo_centros.ValueMember = "id_centro_trabajo"
        Catch ex As MySqlException
            MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Cargar centros copiar calendario.", Nothing, Nothing, ex.Number), MsgBoxStyle.Critical)
        Catch ex As Exception
            MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Cargar centros copiar calendario.", Nothing, Nothing, 0), MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub aceptar_Click(sender As Object, e As EventArgs) Handles aceptar.Click
        If combo_centros.SelectedValue Is Nothing Then
            MsgBox("No has seleccionado el centro al que copiar el calendario.", MsgBoxStyle.Critical)
            Return
        End If
        Dim bbk As New BBDD
        ' A schedule period counts for the year if it starts in or before it and ends in or after
        ' it, or has no end. For example, with f_ini 2022-06-01 and f_fin NULL it matches 2024. A
        ' period that spans several years matches each of them, so the deletes below remove it
        ' whole, and the copy brings the source's whole period with its original dates.
        Dim periodo As String = "id_centro_trabajo = @centro AND YEAR(f_ini) <= @anyo AND (YEAR(f_fin) >= @anyo OR f_fin IS NULL)"
        Try
            bbk.abrirConexion()
            ' Every statement runs in this transaction through comando. On any exception, Commit
            ' is never reached, so none of the deletes or inserts is committed.
            bbk.myTrans = bbk.conexion.BeginTransaction

            ' The destination's holidays for the year are cleared first, so the insert that
            ' follows replaces them instead of adding duplicates.
            ejecutar(bbk, "DELETE FROM festivos_convenio WHERE id_centro_trabajo = @destino AND YEAR(fecha) = @anyo")
            ejecutar(bbk, "INSERT INTO festivos_convenio (fecha, id_centro_trabajo, id_calendario_base, id_tipo_festivo, cod_empleado_creacion, fh_creacion)
                           SELECT fecha, @destino, id_calendario_base, id_tipo_festivo, @auth_id, NOW() FROM festivos_convenio
                           WHERE id_centro_trabajo = @origen AND YEAR(fecha) = @anyo")

            ' The weekday rows are deleted before the periods they point to. The subquery needs
            ' those periods to still exist to find their ids.
            ejecutar(bbk, "DELETE FROM horas_convenio_dias WHERE id_hora_conv IN (SELECT id_hora_conv FROM horas_convenio WHERE " & periodo.Replace("@centro", "@destino") & ")")
            ejecutar(bbk, "DELETE FROM horas_convenio WHERE " & periodo.Replace("@centro", "@destino"))

            ' Each period is copied on its own so that its weekdays go to the new id.
            Dim periodos As New List(Of Long)
            ' All the ids are read and the reader is closed before any insert runs, because the
            ' connection cannot run another command while a data reader is open on it.
            Dim cmd As MySqlCommand = comando(bbk, "SELECT id_hora_conv FROM horas_convenio WHERE " & periodo.Replace("@centro", "@origen"))
            Using dr As MySqlDataReader = cmd.ExecuteReader
                While dr.Read
                    periodos.Add(dr("id_hora_conv"))
                End While
            End Using
            For Each id_hora_conv In periodos
                cmd = comando(bbk, "INSERT INTO horas_convenio (id_centro_trabajo, id_tipo_dia, tipo_agrupacion, hora_min, hora_max, f_ini, f_fin, cod_empleado_creacion, fh_creacion)
                                    SELECT @destino, id_tipo_dia, tipo_agrupacion, hora_min, hora_max, f_ini, f_fin, @auth_id, NOW() FROM horas_convenio WHERE id_hora_conv = @id_hora_conv")
                cmd.Parameters.AddWithValue("@id_hora_conv", id_hora_conv)
                cmd.ExecuteNonQuery()
                Dim nuevo As Long = cmd.LastInsertedId
                cmd = comando(bbk, "INSERT INTO horas_convenio_dias (id_hora_conv, id_dia_semana) SELECT @nuevo, id_dia_semana FROM horas_convenio_dias WHERE id_hora_conv = @id_hora_conv")
                cmd.Parameters.AddWithValue("@nuevo", nuevo)
                cmd.Parameters.AddWithValue("@id_hora_conv", id_hora_conv)
                cmd.ExecuteNonQuery()
            Next

            ' The destination's validation for the year is marked as withdrawn (who and when)
            ' rather than deleted.
            ejecutar(bbk, "UPDATE calendarios_validaciones SET cod_empleado_desvalida = @auth_id, fh_desvalida = NOW() WHERE id_centro_trabajo = @destino AND anyo = @anyo")
            bbk.myTrans.Commit()
            bbk.cerrarConexion()
            ' The log entry is written only after the commit has succeeded.
            tool.log(_auth_id, "", "Info", "Copiado el calendario " & _anyo_sel & " de " & _centro_sel_title & " al centro " & combo_centros.Text & ".", "Modificación Calendario", True)
            Close()
        Catch ex As MySqlException
            bbk.cerrarConexion()
            MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Copiar calendario.", Nothing, Nothing, ex.Number), MsgBoxStyle.Critical)
        Catch ex As Exception
            bbk.cerrarConexion()
            MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Copiar calendario.", Nothing, Nothing, 0), MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>A command in the open transaction with the values every statement here uses.</summary>
    Private Function comando(bbk As BBDD, sql As String) As MySqlCommand
        ' The command is tied to the open transaction, which MySqlConnector requires while a
        ' transaction is active. All four parameters are added to every statement, so any SQL
        ' string here can use any of them. @destino is read again from the combo each time.
        Dim cmd As New MySqlCommand(sql, bbk.conexion, bbk.myTrans)
        cmd.Parameters.AddWithValue("@origen", _id_centro_trabajo)
        cmd.Parameters.AddWithValue("@destino", combo_centros.SelectedValue)
        cmd.Parameters.AddWithValue("@anyo", _anyo_sel)
        cmd.Parameters.AddWithValue("@auth_id", _auth_id)
        Return cmd
    End Function

    Private Sub ejecutar(bbk As BBDD, sql As String)
        comando(bbk, sql).ExecuteNonQuery()
    End Sub

    Private Sub cancelar_Click(sender As Object, e As EventArgs) Handles cancelar.Click
        Close()
    End Sub
End Class
