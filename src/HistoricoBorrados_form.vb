' A Windows Forms window that lists deleted records and deleted old versions of records for one
' company in a read-only grid. On load it sizes and centers itself, runs a single MySQL query that
' unions both history sources, fills a DataTable and binds it to grid_borrados. It then sets
' header text, width and alignment for each column by position. The CellFormatting handler later
' reads the hidden last column to draw some rows in bold. The caller must set _id_empresa before
' the form loads, because the load handler sends it as the only query parameter.
Imports System.Globalization
Imports MySqlConnector

Public Class HistoricoBorrados_form

    Public id_empleado As Integer
    Public _id_empresa As String

    ''' <summary>
    ''' Builds the message text for the error dialogs shown by the load handler's two Catch blocks.
    ''' </summary>
    Private err As New ControlErrores


    ''' <summary>
    ''' Does all the data work for the form, in this order: layout, query, fill, bind, then column
    ''' setup. Column setup must run after binding because it loops over the columns the grid
    ''' generates from the table. Any failure ends the handler and shows a critical message box,
    ''' leaving the grid empty or partly formatted.
    ''' </summary>
    Private Sub HistoricoBorrados_form_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim tools As New Tools
        Me.Size = New System.Drawing.Size(1240, 780)
        Me.MaximizeBox = False
        grid_borrados.Width = 1222
        grid_borrados.Height = 739
        tools.CenterForm(Me, Me.ParentForm())
        Me.BringToFront()
        ' Clearing the data source first drops any columns generated earlier, so the loop below
        ' sees only the columns of the new table.
        grid_borrados.DataSource = Nothing
        grid_borrados.Refresh()

        Dim bbdd As BBDD
        Dim consulta As String
        Dim query As String
        Dim cadena As String
        Dim bbddAdapt As MySqlDataAdapter
        Dim origen_de_datos As BindingSource
        Dim bbddComBuilder As MySqlCommandBuilder
        Dim table As DataTable
        Dim columnas As String()


        Try

            bbdd = New BBDD
            ' The adapter below builds its own connection from the connection string, and Fill
            ' opens and closes that connection by itself.
            If bbdd.isOpen = False Then
                bbdd.abrirConexion()
            End If

            consulta = "SELECT	
	                                s.revision,
	                                s.f_picaje,
	                                s.empleado,
	                                s.centro_trabajo, 
	                                s.asunto,
	                                s.h_normales,
	                                s.h_extras,
	                                s.h_extras_mantenimiento,
	                                s.h_extras_nocturnas,
                                    s.h_extras_noct_mantenimiento,
	                                s.h_festivos,
                                    s.h_extras_fest_mantenimiento,
	                                s.h_nocturnas,
	                                s.h_incapac_temporal,
	                                s.h_vacaciones,
	                                s.h_desc_compensado,
	                                s.h_medico, 
	                                s.h_alta_prev, 
	                                s.h_falta_injustificada,
	                                s.h_sindicales, 
	                                s.h_permiso_retrib, 
	                                s.h_permiso_no_retrib,
                                    s.h_huelga,
                                    s.h_sanciones,
	                                s.observaciones,
	                                s.is_pdte_revisar,
	                                s.empleado_crea,
	                                s.fh_creacion_picaje,
	                                s.empleado_mod,
	                                s.fh_mod,
	                                s.nombre_completo,
	                                s.fh_borrado,
		                            s.pintada
                                FROM
                                (SELECT
	                                hb.id_hist_picaje,
	                                hb.revision,
	                                hb.f_picaje,
	                                UPPER(CONCAT(e.apellidos, ', ', e.nombre)) AS empleado,
	                                ct.centro_trabajo, 
	                                CONCAT(a.asunto, IF(s.siglas_prev <> '' OR s.subasunto <> 0 OR s.siglas_post <> '', 
                                        CONCAT('-', s.siglas_prev, IF(s.subasunto <> 0, s.subasunto, ''), s.siglas_post), '')) AS asunto,
	                                ROUND(SUM(If(db.id_tipo_hora = 1, db.horas, 0)), 2) As h_normales,
	                                ROUND(SUM(if(db.id_tipo_hora = 2, db.horas, 0)), 2) AS h_extras,
	                                ROUND(SUM(if(db.id_tipo_hora = 4, db.horas, 0)), 2) AS h_extras_mantenimiento,
	                                ROUND(SUM(If(db.id_tipo_hora = 5, db.horas, 0)), 2) As h_extras_nocturnas,
                                    ROUND(SUM(If(db.id_tipo_hora = 17, db.horas, 0)), 2) AS h_extras_noct_mantenimiento,
	                                ROUND(SUM(If(db.id_tipo_hora = 3, db.horas, 0)), 2) As h_festivos,
                                    ROUND(SUM(If(db.id_tipo_hora = 16, db.horas, 0)), 2) AS h_extras_fest_mantenimiento,
	                                ROUND(SUM(if(db.id_tipo_hora = 6, db.horas, 0)), 2) AS h_nocturnas,
	                                ROUND(SUM(If(db.id_tipo_hora = 7, db.horas, 0)), 2) As h_incapac_temporal,
	                                ROUND(SUM(if(db.id_tipo_hora = 8, db.horas, 0)), 2) AS h_vacaciones,
	                                ROUND(SUM(If(db.id_tipo_hora = 9, db.horas, 0)), 2) As h_desc_compensado,
	                                ROUND(SUM(if(db.id_tipo_hora = 10, db.horas, 0)), 2) AS h_medico, 
	                                ROUND(SUM(If(db.id_tipo_hora = 11, db.horas, 0)), 2) As h_alta_prev, 
	                                ROUND(SUM(if(db.id_tipo_hora = 12, db.horas, 0)), 2) AS h_falta_injustificada,
	                                ROUND(SUM(If(db.id_tipo_hora = 13, db.horas, 0)), 2) As h_sindicales, 
	                                ROUND(SUM(if(db.id_tipo_hora = 14, db.horas, 0)), 2) AS h_permiso_retrib, 
	                                ROUND(SUM(If(db.id_tipo_hora = 15, db.horas, 0)), 2) AS h_permiso_no_retrib,
	                                ROUND(SUM(If(db.id_tipo_hora = 18, db.horas, 0)), 2) AS h_huelga,
	                                ROUND(SUM(If(db.id_tipo_hora = 19, db.horas, 0)), 2) AS h_sanciones,
	                                hb.observaciones,
	                                hb.is_pdte_revisar,
	                                ec.nombre_completo AS empleado_crea,
	                                hb.fh_creacion_picaje,
	                                em.nombre_completo AS empleado_mod,
	                                hb.fh_mod,
	                                eb.nombre_completo,
	                                hb.fh_borrado,
		                                1 As pintada
                                FROM historico_picajes_borrados AS hb
                                LEFT JOIN desglose_picaje_borrado AS db ON db.id_historico_picaje = hb.id_hist_picaje
                                LEFT JOIN historico_contratos AS hc On hc.id_historico_contrato = hb.id_historico_contrato 
                                LEFT JOIN empleados AS e ON e.cod_empleado = hc.cod_empleado
                                LEFT JOIN contratos_centros_trabajo As cct ON cct.id_historico_contrato = hc.id_historico_contrato AND cct.f_inicio <= hc.f_alta AND (hc.f_baja <= cct.f_fin OR cct.f_fin IS NULL)
                                LEFT JOIN centros_trabajo As ct ON ct.id_centro_trabajo = cct.id_centro_trabajo
                                LEFT JOIN subasuntos As s ON s.id_subasunto = hb.id_subasunto
                                LEFT JOIN asuntos As a ON a.id_asunto = s.id_asunto
                                LEFT JOIN delegaciones AS dlg ON dlg.id_delegacion = a.id_delegacion_libro_asuntos
                                LEFT JOIN empleados AS ec ON ec.cod_empleado = hb.id_empleado_creacion
                                LEFT JOIN empleados AS em ON em.cod_empleado = hb.id_empleado_mod
                                LEFT JOIN empleados AS eb ON eb.cod_empleado = hb.id_empleado_borra
                                LEFT JOIN (
                                                    SELECT 
                                                        e2.id_empresa_padre,
                                                        IFNULL(GROUP_CONCAT(e2.id_empresa), 0) AS ids_empresa
                                                    FROM empresas AS e2
                                                    WHERE e2.id_empresa_padre = @id_empresa
                                                    GROUP BY e2.id_empresa_padre
                                                ) AS emp ON emp.id_empresa_padre = @id_empresa
                                WHERE (dlg.id_empresa = @id_empresa OR FIND_IN_SET(dlg.id_empresa, emp.ids_empresa) OR dlg.id_empresa IS NULL)  GROUP BY hb.id_hist_picaje
                                UNION
                                SELECT
	                                hvb.id_hist_picaje,
	                                hvb.revision,
	                                hvb.f_picaje,
	                                UPPER(CONCAT(e.apellidos, ', ', e.nombre)) AS empleado,
	                                ct.centro_trabajo, 
	                                CONCAT(a.asunto, IF(s.siglas_prev <> '' OR s.subasunto <> 0 OR s.siglas_post <> '', 
                                         CONCAT('-', s.siglas_prev, IF(s.subasunto <> 0, s.subasunto, ''), s.siglas_post), '')) AS asunto,
	                                ROUND(SUM(If(dvb.id_tipo_hora = 1, dvb.horas, 0)), 2) As h_normales,
	                                ROUND(SUM(if(dvb.id_tipo_hora = 2, dvb.horas, 0)), 2) AS h_extras,
	                                ROUND(SUM(if(dvb.id_tipo_hora = 4, dvb.horas, 0)), 2) AS h_extras_mantenimiento,
	                                ROUND(SUM(If(dvb.id_tipo_hora = 5, dvb.horas, 0)), 2) As h_extras_nocturnas,
                                    ROUND(SUM(If(dvb.id_tipo_hora = 17, dvb.horas, 0)), 2) AS h_extras_noct_mantenimiento,
	                                ROUND(SUM(If(dvb.id_tipo_hora = 3, dvb.horas, 0)), 2) As h_festivos,
                                    ROUND(SUM(If(dvb.id_tipo_hora = 16, dvb.horas, 0)), 2) AS h_extras_fest_mantenimiento,
	                                ROUND(SUM(if(dvb.id_tipo_hora = 6, dvb.horas, 0)), 2) AS h_nocturnas,
	                                ROUND(SUM(If(dvb.id_tipo_hora = 7, dvb.horas, 0)), 2) As h_incapac_temporal,
	                                ROUND(SUM(if(dvb.id_tipo_hora = 8, dvb.horas, 0)), 2) AS h_vacaciones,
	                                ROUND(SUM(If(dvb.id_tipo_hora = 9, dvb.horas, 0)), 2) As h_desc_compensado,
	                                ROUND(SUM(if(dvb.id_tipo_hora = 10, dvb.horas, 0)), 2) AS h_medico, 
	                                ROUND(SUM(If(dvb.id_tipo_hora = 11, dvb.horas, 0)), 2) As h_alta_prev, 
	                                ROUND(SUM(if(dvb.id_tipo_hora = 12, dvb.horas, 0)), 2) AS h_falta_injustificada,
	                                ROUND(SUM(If(dvb.id_tipo_hora = 13, dvb.horas, 0)), 2) As h_sindicales, 
	                                ROUND(SUM(if(dvb.id_tipo_hora = 14, dvb.horas, 0)), 2) AS h_permiso_retrib, 
	                                ROUND(SUM(If(dvb.id_tipo_hora = 15, dvb.horas, 0)), 2) AS h_permiso_no_retrib,
                                    ROUND(SUM(If(dvb.id_tipo_hora = 18, dvb.horas, 0)), 2) AS h_huelga,
	                                ROUND(SUM(If(dvb.id_tipo_hora = 19, dvb.horas, 0)), 2) AS h_sanciones,
	                                hvb.observaciones,
	                                hvb.is_pdte_revisar,
	                                ec.nombre_completo AS empleado_crea,
	                                hvb.fh_creacion_picaje,
	                                em.nombre_completo AS empleado_mod,
	                                hvb.fh_mod,
	                                null AS nombre_completo,
	                                null AS fh_borrado,
		                                0 As pintada
                                FROM historico_picajes_versiones_old_borradas AS hvb
                                LEFT JOIN historico_contratos AS hc On hc.id_historico_contrato = hvb.id_historico_contrato 
                                LEFT JOIN desglose_picaje_versiones_old_borradas AS dvb ON dvb.id_historico_picaje_versiones_old = hvb.id_hist_picaje_versiones_old
                                LEFT JOIN empleados AS e ON e.cod_empleado = hc.cod_empleado
                                LEFT JOIN contratos_centros_trabajo As cct ON cct.id_historico_contrato = hc.id_historico_contrato AND cct.f_inicio <= hc.f_alta AND (hc.f_baja <= cct.f_fin OR cct.f_fin IS NULL)
                                LEFT JOIN centros_trabajo As ct ON ct.id_centro_trabajo = cct.id_centro_trabajo
                                LEFT JOIN subasuntos As s ON s.id_subasunto = hvb.id_subasunto
                                LEFT JOIN asuntos As a ON a.id_asunto = s.id_asunto
                                LEFT JOIN delegaciones AS dlg ON dlg.id_delegacion = a.id_delegacion_libro_asuntos
                                LEFT JOIN empleados AS ec ON ec.cod_empleado = hvb.id_empleado_creacion
                                LEFT JOIN empleados AS em ON em.cod_empleado = hvb.id_empleado_mod
                                LEFT JOIN (
                                                SELECT 
                                                    e2.id_empresa_padre,
                                                    IFNULL(GROUP_CONCAT(e2.id_empresa), 0) AS ids_empresa
                                                FROM empresas AS e2
                                                WHERE e2.id_empresa_padre = @id_empresa
                                                GROUP BY e2.id_empresa_padre
                                            ) AS emp ON emp.id_empresa_padre = @id_empresa
                                WHERE (dlg.id_empresa = @id_empresa OR FIND_IN_SET(dlg.id_empresa, emp.ids_empresa) OR dlg.id_empresa IS NULL) GROUP BY hvb.id_hist_picaje_versiones_old) AS s
                                ORDER BY s.id_hist_picaje, s.f_picaje"

            cadena = bbdd.conectionString

            origen_de_datos = New BindingSource

            ' The query text and connection string go straight to the adapter, so Fill runs on a
            ' connection the adapter owns, not on bbdd's connection.
            bbddAdapt = New MySqlDataAdapter(consulta, cadena)
            ' The value is sent as a string, and MySQL converts it when comparing it with the
            ' numeric id columns.
            bbddAdapt.SelectCommand.Parameters.AddWithValue("@id_empresa", _id_empresa)
            bbddComBuilder = New MySqlCommandBuilder(bbddAdapt)

            bbdd.cerrarConexion()

            table = New DataTable()
            ' Sets the table's locale to the invariant culture for its sorting and string
            ' comparisons, whatever the culture of the machine it runs on.
            table.Locale = CultureInfo.InvariantCulture
            ' Fill opens the connection, loads one DataTable row per grouped history record and
            ' closes the connection.
            bbddAdapt.Fill(table)

            origen_de_datos.DataSource = table

            ' The grid generates its columns in table order through the BindingSource. Each
            ' column's position therefore matches its place in the outer select list.
            grid_borrados.DataSource = origen_de_datos

            ' There is one header per selected column, in select order, 33 in total. If a column
            ' is added to the query without adding a header here, columnas(contador) throws. The
            ' general Catch then reports the error, and the remaining columns keep their default
            ' formatting.
            columnas = {"Rev", "Fecha", "Empleado", "Centro", "Asunto", "Normales", "Extras", "Extras Mant", "Extras Nocturnas", "Extras Nocturnas Mant",
                "Festivos", "Extras Festivas Mant", "Nocturnas", "Incapacidad Temporal", "Vacaciones", "Desc Compensado", "Médico", "Alta Previa",
                "Falta Injustificada", "Sindicales", "Permiso Retribuido", "Permiso No Retribuido",
                "Huelga", "Sanciones", "Observaciones", "Pdte.Rev", "Empleado Creación", "Fh Creación",
                "Empleado Modifica", "Fh Modificación", "Empleado Borra", "Fh Borrado", "pintada"}

            ' contador is the column's position, so each width below refers to a fixed column of
            ' the query.
            Dim contador As Integer = 0
            For Each columna As DataGridViewColumn In grid_borrados.Columns
                columna.HeaderText = columnas(contador)
                columna.SortMode = DataGridViewColumnSortMode.Automatic

                ' The last column is pintada. It is only used to decide the row style, so it stays
                ' hidden.
                If contador = grid_borrados.Columns.Count - 1 Then
                    columna.Visible = False
                ElseIf contador = 0 Then
                    columna.Width = 30
                ElseIf contador = 1 Or contador = 27 Or contador = 29 Or contador = 25 Or contador = 31 Then
                    columna.Width = 75
                ElseIf contador = 2 Or contador = 26 Or contador = 28 Or contador = 30 Then
                    columna.Width = 250
                ElseIf contador = 3 Then
                    columna.Width = 100
                ElseIf contador = 4 Then
                    columna.Width = 85
                ElseIf contador >= 5 And contador <= 23 Then
                    columna.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    columna.Width = 80
                ElseIf contador = 24 Then
                    columna.Width = 300
                End If

                contador += 1
            Next

            grid_borrados.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            ' A small 7-point bold header font keeps the long headers readable at widths of 75 to
            ' 80 pixels.
            grid_borrados.ColumnHeadersDefaultCellStyle.Font = New Font(Me.grid_borrados.Font.FontFamily, 7, FontStyle.Bold)

        Catch ex As MySqlException
            ' The MySqlException catch must come before the general one so that the server error
            ' number reaches the message. Catch blocks are tried in order, so a general Exception
            ' catch placed first would take these errors too.
            MsgBox(err.getError(, , "MySqlException", ex.Message, "Picajes Borrados",,, ex.Number), MsgBoxStyle.Critical)
        Catch ex As Exception
            MsgBox(err.getError(, , "Exception", ex.Message, "Picajes Borrados"), MsgBoxStyle.Critical)
        End Try

    End Sub


    ''' <summary>
    ''' Runs for each cell as it is painted. It reads the hidden pintada column, position 32, of the
    ''' same row. Rows from the deleted-records part of the query carry 1 and are drawn bold; rows
    ''' from the deleted-old-versions part carry 0 and stay regular. The query never returns null
    ''' for pintada, so ToString does not meet a null there.
    ''' </summary>
    Private Sub grid_borrados_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles grid_borrados.CellFormatting
        Try
            Dim row As DataGridViewRow = grid_borrados.Rows(e.RowIndex)
            If row.Cells(32).Value.ToString() = "1" Then
                e.CellStyle.Font = New Font(grid_borrados.Font, FontStyle.Bold)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "vb.net", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub HistoricoBorrados_form_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        ' Keys.Return has the value 13, the character code of Enter. Marking the event handled
        ' stops further default processing of Enter for the form.
        If Asc(e.KeyChar) = Keys.Return Then
            e.Handled = True
        End If
    End Sub
End Class
