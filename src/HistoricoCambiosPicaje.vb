' Shows every saved revision of one clock-in record, newest first, in a read-only grid: archived
' versions and the current row are merged into one result. The caller must set id_hist_picaje
' before the form loads, because the Load handler reads it once into the query parameter. On load
' the form fixes its size, places itself over its parent, fills a DataTable through a
' MySqlDataAdapter and binds it via a BindingSource. It then relabels, sizes and aligns the grid
' columns purely by their position in the result. Errors are reported in a message box, and Enter
' key presses are swallowed.
Imports MySqlConnector

Public Class HistoricoCambiosPicaje

    ''' <summary>
    ''' Key of the record whose history is listed. It is read only in the Load handler, so changing
    ''' it after the form has loaded has no effect on the grid. One value feeds both branches of the
    ''' UNION.
    ''' </summary>
    Public id_hist_picaje As Integer
    Public _id_empresa As String
    ''' <summary>
    ''' Used only in the two Catch blocks; its getError result becomes the message box text.
    ''' </summary>
    Private err As ControlErrores = New ControlErrores
    Private Sub HistoricoCambiosPicaje_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim t As Tools = New Tools

        ' Fixed window of 1240x780 with no maximize button; the grid size set next is sized to
        ' fill roughly that client area.
        Me.Size = New Size(1240, 780)
        Me.MaximizeBox = False

        grid_hist_cambios.Width = 1222
        grid_hist_cambios.Height = 739

        t.CenterForm(Me, ParentForm)
        Me.BringToFront()

        ' Clearing the old binding first means no columns from an earlier DataSource survive into
        ' the positional formatting loop.
        grid_hist_cambios.DataSource = Nothing
        grid_hist_cambios.Refresh()

        Dim bd As BBDD = New BBDD

        Try
            ' The adapter builds its own connection from the connection string, so this connection
            ' is closed again before Fill runs.
            If Not bd.isOpen Then
                bd.abrirConexion()
            End If

            ' The inner UNION joins two branches. The first reads the archived version tables and
            ' groups by version id, giving one row per old revision. The second reads the live
            ' row; it has no GROUP BY, so its aggregates collapse it to a single row. Each branch
            ' pivots the detail rows into one column per id_tipo_hora, summed and rounded to 2
            ' places. For example, detail rows of type 1 with 4.5 and 3.25 hours give h_normales
            ' 7.75. When there are no detail rows, IF returns 0, so the totals read 0 rather than
            ' NULL. UNION also drops exact duplicate rows. The column order here must match the
            ' cabeceras array below.
            Dim query As String = "SELECT 
	                                    s.*
                                    FROM(
                                    SELECT
                                            hv.id_hist_picaje,
		                                    hv.revision,
                                            hv.f_picaje,
		                                    UPPER(CONCAT(e.apellidos, ', ', e.nombre)) AS empleado,
		                                    ct.centro_trabajo, 
		                                    CONCAT(a.asunto, IF(s.siglas_prev <> '' OR s.subasunto <> 0 OR s.siglas_post <> '', 
                                                CONCAT('-', s.siglas_prev, IF(s.subasunto <> 0, s.subasunto, ''), s.siglas_post), '')) AS asunto,
		                                    ROUND(SUM(If(dv.id_tipo_hora = 1, dv.horas, 0)), 2) As h_normales,
		                                    ROUND(SUM(if(dv.id_tipo_hora = 2, dv.horas, 0)), 2) AS h_extras,
		                                    ROUND(SUM(if(dv.id_tipo_hora = 4, dv.horas, 0)), 2) AS h_extras_mantenimiento,
		                                    ROUND(SUM(If(dv.id_tipo_hora = 5, dv.horas, 0)), 2) As h_extras_nocturnas,
                                            ROUND(SUM(If(dv.id_tipo_hora = 17, dv.horas, 0)), 2) AS h_extras_noct_mant,
		                                    ROUND(SUM(If(dv.id_tipo_hora = 3, dv.horas, 0)), 2) As h_festivos,
                                            ROUND(SUM(If(dv.id_tipo_hora = 16, dv.horas, 0)), 2) AS h_extras_fest_mantenimiento,
		                                    ROUND(SUM(if(dv.id_tipo_hora = 6, dv.horas, 0)), 2) AS h_nocturnas,
		                                    ROUND(SUM(If(dv.id_tipo_hora = 7, dv.horas, 0)), 2) As h_incapac_temporal,
		                                    ROUND(SUM(if(dv.id_tipo_hora = 8, dv.horas, 0)), 2) AS h_vacaciones,
		                                    ROUND(SUM(If(dv.id_tipo_hora = 9, dv.horas, 0)), 2) As h_desc_compensado,
		                                    ROUND(SUM(if(dv.id_tipo_hora = 10, dv.horas, 0)), 2) AS h_medico, 
		                                    ROUND(SUM(If(dv.id_tipo_hora = 11, dv.horas, 0)), 2) As h_alta_prev, 
		                                    ROUND(SUM(if(dv.id_tipo_hora = 12, dv.horas, 0)), 2) AS h_falta_injustificada,
		                                    ROUND(SUM(If(dv.id_tipo_hora = 13, dv.horas, 0)), 2) As h_sindicales, 
		                                    ROUND(SUM(if(dv.id_tipo_hora = 14, dv.horas, 0)), 2) AS h_permiso_retrib, 
		                                    ROUND(SUM(If(dv.id_tipo_hora = 15, dv.horas, 0)), 2) AS h_permiso_no_retrib,
                                            ROUND(SUM(If(dv.id_tipo_hora = 18, dv.horas, 0)), 2) AS h_huelga,
	                                        ROUND(SUM(If(dv.id_tipo_hora = 19, dv.horas, 0)), 2) AS h_sanciones,
                                            hv.observaciones,
		                                    hv.is_pdte_revisar,
		                                    ec.nombre_completo AS empleado_crea,
		                                    hv.fh_creacion_picaje,
		                                    em.nombre_completo AS empleado_mod,
		                                    hv.fh_mod
                                    FROM historico_picajes_versiones_old AS hv
                                    LEFT JOIN desglose_picaje_versiones_old AS dv ON dv.id_historico_picaje_versiones_old = hv.id_hist_picaje_versiones_old
                                    LEFT JOIN historico_contratos AS hc ON hc.id_historico_contrato = hv.id_historico_contrato
                                    LEFT JOIN empleados AS e ON e.cod_empleado = hc.cod_empleado 
                                    LEFT JOIN contratos_centros_trabajo As cct ON cct.id_historico_contrato = hc.id_historico_contrato AND cct.f_inicio <= hc.f_alta AND (hc.f_baja <= cct.f_fin OR cct.f_fin IS NULL)
                                    LEFT JOIN centros_trabajo As ct ON ct.id_centro_trabajo = cct.id_centro_trabajo
                                    LEFT JOIN subasuntos As s ON s.id_subasunto = hv.id_subasunto
                                    LEFT JOIN asuntos As a ON a.id_asunto = s.id_asunto
                                    LEFT JOIN empleados AS ec ON ec.cod_empleado = hv.id_empleado_creacion
                                    LEFT JOIN empleados AS em ON em.cod_empleado = hv.id_empleado_mod
                                    WHERE hv.id_hist_picaje = @id_hist_picaje
                                    GROUP BY hv.id_hist_picaje_versiones_old
                                    UNION
                                    SELECT
                                            h.id_hist_picaje,
		                                    h.revision,
                                            h.f_picaje,
		                                    UPPER(CONCAT(e.apellidos, ', ', e.nombre)) AS empleado,
		                                    ct.centro_trabajo, 
		                                    CONCAT(a.asunto, IF(s.siglas_prev <> '' OR s.subasunto <> 0 OR s.siglas_post <> '', 
                                                 CONCAT('-', s.siglas_prev, IF(s.subasunto <> 0, s.subasunto, ''), s.siglas_post), '')) AS asunto, 
		                                    ROUND(SUM(If(d.id_tipo_hora = 1, d.horas, 0)), 2) As h_normales,
		                                    ROUND(SUM(if(d.id_tipo_hora = 2, d.horas, 0)), 2) AS h_extras,
		                                    ROUND(SUM(if(d.id_tipo_hora = 4, d.horas, 0)), 2) AS h_extras_mantenimiento,
		                                    ROUND(SUM(If(d.id_tipo_hora = 5, d.horas, 0)), 2) As h_extras_nocturnas,
                                            ROUND(SUM(If(d.id_tipo_hora = 17, d.horas, 0)), 2) AS h_extras_noct_mant,
		                                    ROUND(SUM(If(d.id_tipo_hora = 3, d.horas, 0)), 2) As h_festivos,
                                            ROUND(SUM(If(d.id_tipo_hora = 16, d.horas, 0)), 2) AS h_extras_fest_mantenimiento,
		                                    ROUND(SUM(if(d.id_tipo_hora = 6, d.horas, 0)), 2) AS h_nocturnas,
		                                    ROUND(SUM(If(d.id_tipo_hora = 7, d.horas, 0)), 2) As h_incapac_temporal,
		                                    ROUND(SUM(if(d.id_tipo_hora = 8, d.horas, 0)), 2) AS h_vacaciones,
		                                    ROUND(SUM(If(d.id_tipo_hora = 9, d.horas, 0)), 2) As h_desc_compensado,
		                                    ROUND(SUM(if(d.id_tipo_hora = 10, d.horas, 0)), 2) AS h_medico, 
		                                    ROUND(SUM(If(d.id_tipo_hora = 11, d.horas, 0)), 2) As h_alta_prev, 
		                                    ROUND(SUM(if(d.id_tipo_hora = 12, d.horas, 0)), 2) AS h_falta_injustificada,
		                                    ROUND(SUM(If(d.id_tipo_hora = 13, d.horas, 0)), 2) As h_sindicales, 
		                                    ROUND(SUM(if(d.id_tipo_hora = 14, d.horas, 0)), 2) AS h_permiso_retrib, 
		                                    ROUND(SUM(If(d.id_tipo_hora = 15, d.horas, 0)), 2) AS h_permiso_no_retrib,
                                            ROUND(SUM(If(d.id_tipo_hora = 18, d.horas, 0)), 2) AS h_huelga,
	                                        ROUND(SUM(If(d.id_tipo_hora = 19, d.horas, 0)), 2) AS h_sanciones,
                                            h.observaciones,
		                                    h.is_pdte_revisar,
		                                    ec.nombre_completo AS empleado_crea,
		                                    h.fh_creacion_picaje,
		                                    em.nombre_completo AS empleado_mod,
		                                    h.fh_mod
                                    FROM historico_picajes AS h
                                    LEFT JOIN desglose_picaje AS d ON d.id_historico_picaje = h.id_hist_picaje
                                    LEFT JOIN historico_contratos AS hc ON hc.id_historico_contrato = h.id_historico_contrato
                                    LEFT JOIN empleados AS e ON e.cod_empleado = hc.cod_empleado 
                                    LEFT JOIN contratos_centros_trabajo As cct ON cct.id_historico_contrato = hc.id_historico_contrato AND cct.f_inicio <= hc.f_alta AND (hc.f_baja <= cct.f_fin OR cct.f_fin IS NULL)
                                    LEFT JOIN centros_trabajo As ct ON ct.id_centro_trabajo = cct.id_centro_trabajo
                                    LEFT JOIN subasuntos As s ON s.id_subasunto = h.id_subasunto
                                    LEFT JOIN asuntos As a ON a.id_asunto = s.id_asunto
                                    LEFT JOIN empleados AS ec ON ec.cod_empleado = h.id_empleado_creacion
                                    LEFT JOIN empleados AS em ON em.cod_empleado = h.id_empleado_mod
                                    WHERE h.id_hist_picaje = @id_hist_picaje) AS s
                                    ORDER BY s.revision DESC"

            Dim connectString As String = bd.conectionString
            Dim da As MySqlDataAdapter
            Dim bs As BindingSource = New BindingSource()
            da = New MySqlDataAdapter(query, connectString)
            ' A single named parameter serves both WHERE clauses, so the archived and live rows
            ' always refer to the same record.
            da.SelectCommand.Parameters.AddWithValue("@id_hist_picaje", id_hist_picaje)
            Dim commandBuilder = New MySqlCommandBuilder(da)

            bd.cerrarConexion()
            Dim dt As DataTable = New DataTable()
            ' An invariant locale makes the table's culture-sensitive operations, such as sorting,
            ' comparing and filtering, independent of the user's regional settings.
            dt.Locale = System.Globalization.CultureInfo.InvariantCulture
            ' Fill opens the adapter's connection, runs the query and closes the connection again,
            ' because the connection was not open beforehand. An empty result leaves the grid with
            ' headers but no rows.
            da.Fill(dt)
            bs.DataSource = dt
            grid_hist_cambios.DataSource = bs

            ' Header labels are matched to columns strictly by index: 31 entries for the 31 query
            ' columns. Adding a column to the SQL without adding a label here would make
            ' cabeceras(contador - 1) throw IndexOutOfRangeException inside the Try block.
            Dim cabeceras() As String = {"id_hist_picaje", "Rev", "Fecha", "Empleado", "Centro",
                                         "Asunto", "Normales", "Extras", "Extras Mant", "Extras Nocturnas",
                                         "Extras Nocturnas Mant", "Festivos", "Extras Festivas Mant",
                                         "Nocturnas", "Incapacidad Temporal", "Vacaciones",
                                         "Desc Compensado", "Médico", "Alta Previa",
                                         "Falta Injustificada", "Sindicales",
                                         "Permiso Retribuido", "Permiso No Retribuido", "Huelga", "Sanciones",
                                         "Observaciones", "Pdte.Rev", "Empleado Creación",
                                         "Fh Creación", "Empleado Modifica",
                                         "Fh Modificación"}
            ' One-based position of the current column; every width rule below is keyed on it.
            Dim contador As Integer = 1

            ' The columns are visited in DataTable order, which is the SELECT order of the query.
            For Each columna As DataGridViewColumn In grid_hist_cambios.Columns
                columna.HeaderText = cabeceras(contador - 1)
                ' Automatic sort mode lets the user re-sort by clicking a header, overriding the
                ' revision-descending order that comes from the query.
                columna.SortMode = DataGridViewColumnSortMode.Automatic

                ' Column 1 is the record id. It is the same on every row, so it is hidden.
                If contador = 1 Then
                    columna.Visible = False
                ElseIf contador = 2 Then
                    columna.Width = 30
                ElseIf contador = 3 Or contador = 29 Or contador = 31 Or contador = 27 Then
                    columna.Width = 75
                ElseIf contador = 4 Or contador = 28 Or contador = 30 Then
                    ' Wide columns for the three names: the employee (4), the creator (28) and the
                    ' modifier (30).
                    columna.Width = 250
                ElseIf contador = 5 Then
                    columna.Width = 100
                ElseIf contador = 6 Then
                    columna.Width = 85
                ElseIf contador >= 7 And contador <= 25 Then
                    columna.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    columna.Width = 80
                ElseIf contador = 26 Then
                    ' The observations column gets the most width. Columns not matched by any
                    ' branch keep the grid's default width.
                    columna.Width = 300
                End If
                contador += 1
            Next

            grid_hist_cambios.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            ' A 7-point bold header font keeps the long labels, such as "Extras Festivas Mant",
            ' readable in 80-pixel columns.
            grid_hist_cambios.ColumnHeadersDefaultCellStyle.Font = New Font(grid_hist_cambios.Font.FontFamily, 7, FontStyle.Bold)

        Catch ex As MySqlException
            ' Only the MySqlException branch has a server error number to pass on. The generic
            ' branch passes 0.
            MsgBox(err.getError(Nothing, Nothing, "MySqlException", ex.Message, "Picajes Modificados", Nothing, Nothing, ex.Number), vbCritical)
        Catch ex As Exception
            MsgBox(err.getError(Nothing, Nothing, "Exception", ex.Message, "Picajes Modificados", Nothing, Nothing, 0), vbCritical)
        End Try
    End Sub

    ''' <summary>
    ''' Asc of the key character equals Keys.Enter (13) for a carriage return. Marking the event
    ''' handled stops any further default processing of the Enter key.
    ''' </summary>
    Private Sub HistoricoCambiosPicaje_form_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MyBase.KeyPress
        If Asc(e.KeyChar) = Keys.Enter Then
            e.Handled = True
        End If
    End Sub
End Class
