Imports MySqlConnector

''' <summary>
''' Summary of the time entries that match the filters set by NuevoParte_form. The checked entries
''' can be modified (NuevoParte_form in edit mode), deleted (kept in the *_borrados tables) or
''' looked up in their change history; the list can be exported to PDF or Excel.
''' </summary>
Public Class ResumenMensual_form

    ''' <summary>
    ''' Passed unchanged as _miCnf to each NuevoParte_form opened in edit mode from here.
    ''' </summary>
    Public miCnf As Hashtable
    Public _id_empresa As String
    ''' <summary>
    ''' Date filters as typed; "0" leaves that part of the date free.
    ''' </summary>
    Public _ano As String
    Public _mes As String
    Public _dia As String
    ''' <summary>
    ''' cod_empleado, id_subasunto and supervisor's cod_empleado; 0 leaves the filter out.
    ''' </summary>
    Public _emple As Long
    Public _asuntoV As Long
    Public _responsable As Long
    ''' <summary>
    ''' When True, only entries flagged for pending review (is_pdte_revisar = 1) are listed.
    ''' </summary>
    Public _pdte As Boolean
    ''' <summary>
    ''' Code of the logged-in employee: it goes to every error report, is stamped as
    ''' id_empleado_borra on deleted entries, and is passed as the auth id to the edit, deleted-list
    ''' and export windows.
    ''' </summary>
    Public _auth As Long
    Public _diaObj As NumericUpDown

    ''' <summary>
    ''' Used to close the loader once the list is shown and to log the ids removed by a deletion.
    ''' </summary>
    Private tool As New Tools
    Private err As New ControlErrores
    ''' <summary>
    ''' 'yyyy-MM-dd' range of the date filter, or "0" without a year.
    ''' </summary>
    Private fecha_inicio As String = "0"
    Private fecha_fin As String = "0"

    Private Sub ResumenMensual_form_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Without a year, fecha_inicio and fecha_fin stay "0" and only the month or day filters in
        ' cargarResumen apply.
        If _ano <> "0" Then
            ' A free month or day counts as 1, so the range starts at the first day of the chosen
            ' month, or of the year.
            Dim desde As Date = DateSerial(_ano, IIf(_mes = "0", 1, _mes), IIf(_dia = "0", 1, _dia))
            ' The range's end is the same day when a day is set, otherwise one month or one year
            ' later minus a day. For month 2 with no day, desde is the 1st of February,
            ' AddMonths(1) gives the 1st of March and AddDays(-1) gives the last day of February,
            ' so leap years come out right.
            Dim hasta As Date = IIf(_dia <> "0", desde, IIf(_mes <> "0", desde.AddMonths(1), desde.AddYears(1)).AddDays(-1))
            fecha_inicio = desde.ToString("yyyy-MM-dd")
            fecha_fin = hasta.ToString("yyyy-MM-dd")
        End If
        cargarResumen()
        ' Closes the loader that NuevoParte_form shows while this window opens.
        tool.cerrarLoad()
    End Sub

    ''' <summary>
    ''' Lists the entries with the columns of GenerarInforme.exportarTablaResumen, after the check
    ''' column, and a last row with the hour totals.
    ''' </summary>
    Private Sub cargarResumen()
        ' Each condition is added only for a filter that is set, so a "0" or 0 value leaves that
        ' part of the WHERE clause out entirely.
        Dim filtro As String = ""
        If _ano <> "0" Then filtro &= " AND YEAR(hp.f_picaje) = @ano"
        If _mes <> "0" Then filtro &= " AND MONTH(hp.f_picaje) = @mes"
        If _dia <> "0" Then filtro &= " AND DAY(hp.f_picaje) = @dia"
        ' Matches the employee from the contract and falls back to the entry's own employee, the
        ' same choice the Empleado column makes for the name.
        If _emple <> 0 Then filtro &= " AND IFNULL(hc.cod_empleado, hp.id_empleado) = @emple"
        If _asuntoV <> 0 Then filtro &= " AND hp.id_subasunto = @asunto"
        If _responsable <> 0 Then filtro &= " AND ph.id_empleado_parte = @responsable"
        If _pdte Then filtro &= " AND hp.is_pdte_revisar = 1"

        ' Grouping by id_hist_picaje with a left join to desglose_picaje gives one row per entry,
        ' with each hour type summed into its own column. An entry with no breakdown still
        ' appears, with every hour column at 0.
        Dim query As String = "SELECT hp.id_hist_picaje, hp.revision AS Rev, hp.f_picaje AS Fecha,
                IFNULL(UPPER(CONCAT(e_hist.apellidos, ', ', e_hist.nombre)), UPPER(CONCAT(e_empl.apellidos, ', ', e_empl.nombre))) AS Empleado,
                IF(ct.centro_trabajo IS NOT NULL, CONCAT(ct.centro_trabajo, ' (', emp.empresa, ')'), NULL) AS Centro,
                CONCAT(a.asunto, IF(s.siglas_prev <> '' OR s.subasunto <> 0 OR s.siglas_post <> '',
                    CONCAT('-', s.siglas_prev, IF(s.subasunto <> 0, s.subasunto, ''), s.siglas_post), '')) AS Asunto,
                ROUND(SUM(IF(dp.id_tipo_hora = 1, dp.horas, 0)), 2) AS Normales,
                ROUND(SUM(IF(dp.id_tipo_hora = 2, dp.horas, 0)), 2) AS Extras,
                ROUND(SUM(IF(dp.id_tipo_hora = 4, dp.horas, 0)), 2) AS `Extras Mant`,
                ROUND(SUM(IF(dp.id_tipo_hora = 5, dp.horas, 0)), 2) AS `Extras Nocturnas`,
                ROUND(SUM(IF(dp.id_tipo_hora = 17, dp.horas, 0)), 2) AS `Extras Nocturnas Mant`,
                ROUND(SUM(IF(dp.id_tipo_hora = 3, dp.horas, 0)), 2) AS `Festivos`,
                ROUND(SUM(IF(dp.id_tipo_hora = 16, dp.horas, 0)), 2) AS `Extras Festivas Mant`,
                ROUND(SUM(IF(dp.id_tipo_hora = 6, dp.horas, 0)), 2) AS `Nocturnas`,
                ROUND(SUM(IF(dp.id_tipo_hora = 7, dp.horas, 0)), 2) AS `Incapacidad Temporal`,
                ROUND(SUM(IF(dp.id_tipo_hora = 8, dp.horas, 0)), 2) AS `Vacaciones`,
                ROUND(SUM(IF(dp.id_tipo_hora = 9, dp.horas, 0)), 2) AS `Desc Compensado`,
                ROUND(SUM(IF(dp.id_tipo_hora = 10, dp.horas, 0)), 2) AS `Médico`,
                ROUND(SUM(IF(dp.id_tipo_hora = 11, dp.horas, 0)), 2) AS `Alta Previa`,
                ROUND(SUM(IF(dp.id_tipo_hora = 12, dp.horas, 0)), 2) AS `Falta Injustificada`,
                ROUND(SUM(IF(dp.id_tipo_hora = 13, dp.horas, 0)), 2) AS `Sindicales`,
                ROUND(SUM(IF(dp.id_tipo_hora = 14, dp.horas, 0)), 2) AS `Permiso Retribuido`,
                ROUND(SUM(IF(dp.id_tipo_hora = 15, dp.horas, 0)), 2) AS `Permiso No Retribuido`,
                ROUND(SUM(IF(dp.id_tipo_hora = 18, dp.horas, 0)), 2) AS `Huelga`,
                ROUND(SUM(IF(dp.id_tipo_hora = 19, dp.horas, 0)), 2) AS `Sanciones`,
                hp.observaciones AS Observaciones, hp.is_pdte_revisar AS `Pdte.Rev`, ph.id_parte_hora AS `Cod.Parte`,
                UPPER(CONCAT(eph.apellidos, ', ', eph.nombre)) AS Responsable,
                UPPER(CONCAT(ec.apellidos, ', ', ec.nombre)) AS `Empleado Creación`, hp.fh_creacion_picaje AS `Fh Creación`,
                UPPER(CONCAT(em.apellidos, ', ', em.nombre)) AS `Empleado Modifica`, hp.fh_mod AS `Fh Modificación`
            FROM historico_picajes AS hp
            LEFT JOIN historico_contratos AS hc ON hc.id_historico_contrato = hp.id_historico_contrato
            LEFT JOIN desglose_picaje AS dp ON dp.id_historico_picaje = hp.id_hist_picaje
            LEFT JOIN empleados AS e_hist ON e_hist.cod_empleado = hc.cod_empleado
            LEFT JOIN empleados AS e_empl ON e_empl.cod_empleado = hp.id_empleado
            LEFT JOIN contratos_centros_trabajo AS cct ON cct.id_historico_contrato = hc.id_historico_contrato AND cct.f_inicio <= hc.f_alta AND (hc.f_baja <= cct.f_fin OR cct.f_fin IS NULL)
            LEFT JOIN centros_trabajo AS ct ON ct.id_centro_trabajo = cct.id_centro_trabajo
            LEFT JOIN subasuntos AS s ON s.id_subasunto = hp.id_subasunto
            LEFT JOIN asuntos AS a ON a.id_asunto = s.id_asunto
            LEFT JOIN delegaciones AS dlg ON dlg.id_delegacion = a.id_delegacion_libro_asuntos
            LEFT JOIN empresas AS emp ON emp.id_empresa = dlg.id_empresa
            LEFT JOIN empleados AS ec ON ec.cod_empleado = hp.id_empleado_creacion
            LEFT JOIN empleados AS em ON em.cod_empleado = hp.id_empleado_mod
            LEFT JOIN partes_horas AS ph ON ph.id_parte_hora = hp.id_parte_hora
            LEFT JOIN empleados AS eph ON eph.cod_empleado = ph.id_empleado_parte
            LEFT JOIN (SELECT e2.id_empresa_padre, IFNULL(GROUP_CONCAT(e2.id_empresa), 0) AS ids_empresa
                       FROM empresas AS e2 WHERE e2.id_empresa_padre = @id_empresa GROUP BY e2.id_empresa_padre) AS emp2 ON emp2.id_empresa_padre = @id_empresa
            WHERE (dlg.id_empresa = @id_empresa OR dlg.id_empresa IN (emp2.ids_empresa) OR dlg.id_empresa IS NULL)" & filtro & "
            GROUP BY hp.id_hist_picaje
            ORDER BY Empleado ASC, Fecha ASC"

        Try
            ' The adapter is built from a connection string, so Fill opens and closes its own
            ' connection and no BBDD connection has to be opened here.
            Dim da As New MySqlDataAdapter(query, New BBDD().conectionString)
            da.SelectCommand.Parameters.AddWithValue("@id_empresa", _id_empresa)
            ' All parameters are always added, even for filters left out of the query text, so the
            ' parameter list never has to follow which filters are set.
            da.SelectCommand.Parameters.AddWithValue("@ano", _ano)
            da.SelectCommand.Parameters.AddWithValue("@mes", _mes)
            da.SelectCommand.Parameters.AddWithValue("@dia", _dia)
            da.SelectCommand.Parameters.AddWithValue("@emple", _emple)
            da.SelectCommand.Parameters.AddWithValue("@asunto", _asuntoV)
            da.SelectCommand.Parameters.AddWithValue("@responsable", _responsable)
            Dim table As New DataTable
            ' Invariant culture keeps Compute and the numeric columns independent of the user's
            ' regional settings.
            table.Locale = System.Globalization.CultureInfo.InvariantCulture
            da.Fill(table)

            ' Columns 6 to 24 hold the hours; the totals row has no id, so it cannot be selected.
            Dim total As DataRow = table.NewRow()
            ' The totals row has DBNull in id_hist_picaje. seleccionados and bt_exportar_Click use
            ' that to skip it.
            total("Empleado") = "TOTAL"
            For c As Integer = 6 To 24
                ' The sums are computed before the totals row is added, so it is not counted in
                ' its own total. With no rows, Compute gives DBNull and the cell stays empty.
                total(c) = table.Compute("SUM([" & table.Columns(c).ColumnName & "])", "")
            Next
            table.Rows.Add(total)

            grid_resumen.DataSource = table
            For Each columna As DataGridViewColumn In grid_resumen.Columns
                ' Only the check column, which sits before the bound columns, can be edited. Every
                ' data column is read-only.
                columna.ReadOnly = columna IsNot sel
                ' The check column shifts every data column one place right, so table columns 6 to
                ' 24 appear at grid indexes 7 to 25. For example, Normales is at table index 6 and
                ' shows at grid index 7.
                If columna.Index >= 7 And columna.Index <= 25 Then
                    columna.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    columna.Width = 60
                End If
            Next
            ' Grid column 1 is id_hist_picaje. It is hidden but still read by seleccionados and
            ' the export.
            grid_resumen.Columns(1).Visible = False
            grid_resumen.ColumnHeadersDefaultCellStyle.Font = New Font(grid_resumen.Font.FontFamily, 7, FontStyle.Bold)
        Catch ex As MySqlException
            ' The text returned by getError is what the user sees, so a failed load leaves the
            ' grid as it was.
            MsgBox(err.getError(_auth, Nothing, "MySqlException", ex.Message, "Resumen Picajes", Nothing, Nothing, ex.Number), vbCritical)
        Catch ex As Exception
            MsgBox(err.getError(_auth, Nothing, "Exception", ex.Message, "Resumen Picajes", Nothing, Nothing, 0), vbCritical)
        End Try
    End Sub

    ''' <summary>
    ''' Ids of the checked entries.
    ''' </summary>
    Private Function seleccionados() As List(Of String)
        Dim ids As New List(Of String)
        For Each fila As DataGridViewRow In grid_resumen.Rows
            ' Cell 0 is the check box and cell 1 the id. The DBNull test keeps the totals row out
            ' even if it is ticked.
            If CBool(fila.Cells(0).Value) And Not IsDBNull(fila.Cells(1).Value) Then
                ids.Add(fila.Cells(1).Value)
            End If
        Next
        ' The warning is shown here, so callers only need to test Count. An empty list makes the
        ' history loop do nothing.
        If ids.Count = 0 Then
            MsgBox("No has seleccionado ningún parte")
        End If
        Return ids
    End Function

    Private Sub grid_resumen_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles grid_resumen.CurrentCellDirtyStateChanged
        ' A ticked box counts at once, without leaving the cell.
        grid_resumen.CommitEdit(DataGridViewDataErrorContexts.Commit)
    End Sub

    Private Sub bt_modificar_Click(sender As Object, e As EventArgs) Handles bt_modificar.Click
        ' Only one NuevoParte_form is opened for all checked ids, and they are edited together.
        Dim ids As List(Of String) = seleccionados()
        If ids.Count > 0 Then
            Dim nuevaForm As New NuevoParte_form
            nuevaForm._idsModificar = ids
            nuevaForm._auth_id = _auth
            nuevaForm._miCnf = miCnf
            nuevaForm._id_empresa = _id_empresa
            ' Unlike the edit opened from the last-entry grid, this one is given the summary as
            ' formResumen.
            nuevaForm.formResumen = Me
            nuevaForm.ShowDialog()
            ' The edit form is modal, so the reload runs only after it closes and then shows the
            ' changed values.
            cargarResumen()
        End If
    End Sub

    Private Sub bt_eliminar_Click(sender As Object, e As EventArgs) Handles bt_eliminar.Click
        Dim ids As List(Of String) = seleccionados()
        ' AndAlso skips the confirmation when nothing is checked, since seleccionados has already
        ' warned the user.
        If ids.Count > 0 AndAlso MsgBox("¿Eliminar los " & ids.Count & " picajes seleccionados?", vbYesNo Or vbQuestion) = vbYes Then
            borrarPicajes(ids)
            cargarResumen()
        End If
    End Sub

    ''' <summary>
    ''' Moves each entry, its hours and its old versions to the tables HistoricoBorrados_form reads,
    ''' all in one transaction.
    ''' </summary>
    Private Sub borrarPicajes(ids As List(Of String))
        ' The same list serves as both the insert columns and the select columns, so their order
        ' always matches. A column added here must exist in historico_picajes, its _borrados table
        ' and both versiones_old tables.
        Dim campos As String = "revision, id_historico_contrato, id_empleado, id_subasunto, f_picaje, observaciones, is_pdte_revisar, id_empleado_creacion, fh_creacion_picaje, id_empleado_mod, fh_mod, origen_picaje, id_parte_hora"
        ' Each row is copied before it is deleted, and children are deleted before their parents.
        ' The old-version breakdown is copied through a join on historico_picajes_versiones_old,
        ' so those versions are deleted only after that copy.
        Dim sentencia As String = "INSERT INTO historico_picajes_borrados (id_hist_picaje, " & campos & ", id_empleado_borra, fh_borrado)
                SELECT id_hist_picaje, " & campos & ", @auth, NOW() FROM historico_picajes WHERE id_hist_picaje = @id;
            INSERT INTO desglose_picaje_borrado (id_desglose_picaje, id_historico_picaje, id_tipo_hora, horas)
                SELECT id_desglose_picaje, id_historico_picaje, id_tipo_hora, horas FROM desglose_picaje WHERE id_historico_picaje = @id;
            INSERT INTO historico_picajes_versiones_old_borradas (id_hist_picaje_versiones_old, id_hist_picaje, " & campos & ")
                SELECT id_hist_picaje_versiones_old, id_hist_picaje, " & campos & " FROM historico_picajes_versiones_old WHERE id_hist_picaje = @id;
            INSERT INTO desglose_picaje_versiones_old_borradas (id_historico_picaje_versiones_old, id_tipo_hora, horas)
                SELECT d.id_historico_picaje_versiones_old, d.id_tipo_hora, d.horas FROM desglose_picaje_versiones_old AS d
                JOIN historico_picajes_versiones_old AS v ON v.id_hist_picaje_versiones_old = d.id_historico_picaje_versiones_old WHERE v.id_hist_picaje = @id;
            DELETE d FROM desglose_picaje_versiones_old AS d
                JOIN historico_picajes_versiones_old AS v ON v.id_hist_picaje_versiones_old = d.id_historico_picaje_versiones_old WHERE v.id_hist_picaje = @id;
            DELETE FROM historico_picajes_versiones_old WHERE id_hist_picaje = @id;
            DELETE FROM desglose_picaje WHERE id_historico_picaje = @id;
            DELETE FROM historico_picajes WHERE id_hist_picaje = @id;"

        Dim bd As New BBDD
        Try
            bd.abrirConexion()
            ' One transaction spans all ids, so a failure on any entry rolls back the ones already
            ' moved.
            bd.myTrans = bd.conexion.BeginTransaction
            For Each id As String In ids
                ' The whole multi-statement text runs once per id, and @id is shared by all its
                ' statements.
                Dim cmd As New MySqlCommand(sentencia, bd.conexion, bd.myTrans)
                cmd.Parameters.AddWithValue("@id", id)
                cmd.Parameters.AddWithValue("@auth", _auth)
                cmd.ExecuteNonQuery()
            Next
            bd.myTrans.Commit()
            ' The log entry is written only after the commit succeeds.
            tool.log(_auth, "", "Info", "Eliminados picajes " & String.Join(",", ids), "", True)
        Catch ex As MySqlException
            ' Only MySqlException is caught here, and the rollback undoes every id handled so far.
            If bd.myTrans IsNot Nothing Then bd.myTrans.Rollback()
            MsgBox(err.getError(_auth, Nothing, "MySqlException", ex.Message, "Eliminar Picajes", Nothing, Nothing, ex.Number), vbCritical)
        End Try
        bd.cerrarConexion()
    End Sub

    Private Sub bt_historial_Click(sender As Object, e As EventArgs) Handles bt_historial.Click
        ' Opens one non-modal history window for each checked entry.
        For Each id As String In seleccionados()
            Dim historico As New HistoricoCambiosPicaje
            historico.id_hist_picaje = id
            historico._id_empresa = _id_empresa
            historico.Show()
        Next
    End Sub

    Private Sub bt_borrados_Click(sender As Object, e As EventArgs) Handles bt_borrados.Click
        Dim borrados As New HistoricoBorrados_form
        ' The logged-in employee's code is passed as id_empleado.
        borrados.id_empleado = _auth
        borrados._id_empresa = _id_empresa
        borrados.Show()
    End Sub

    ''' <summary>
    ''' The Excel export lists the same entries: filtros1 picks them by id in the report's outer
    ''' query and filtros2 narrows its inner query to the date range (unused without a year).
    ''' </summary>
    Private Sub bt_exportar_Click(sender As Object, e As EventArgs) Handles bt_exportar.Click
        ' The 0 keeps the list valid when it is empty.
        Dim ids As New List(Of String) From {"0"}
        ' Every listed entry is exported, not just the checked ones. The totals row is skipped by
        ' its DBNull id.
        For Each fila As DataGridViewRow In grid_resumen.Rows
            If Not IsDBNull(fila.Cells(1).Value) Then ids.Add(fila.Cells(1).Value)
        Next
        Dim exportar As New VentanaExportar
        exportar.grid = grid_resumen
        exportar.f_ini = fecha_inicio
        exportar.f_fin = fecha_fin
        exportar.informe = New GenerarInforme("Resumen Picajes", fecha_inicio, fecha_fin, New ArrayList, New ArrayList, New ArrayList, New ArrayList, New ArrayList, _auth, _id_empresa)
        ' With no rows, the list is just "0", which gives the valid clause IN (0).
        exportar.filtros1 = "s.id_hist_picaje IN (" & String.Join(",", ids) & ")"
        ' The dates are inserted as quoted 'yyyy-MM-dd' text. Without a year, both are "0".
        exportar.filtros2 = "hp.f_picaje BETWEEN '" & fecha_inicio & "' AND '" & fecha_fin & "'"
        exportar.ShowDialog()
    End Sub

    Private Sub ResumenMensual_form_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F1 Then
            Dim ayuda As New VentanaAyuda
            ayuda.indice = 5
            ayuda.Show()
        End If
    End Sub

End Class
