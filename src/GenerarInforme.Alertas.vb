Imports System.IO
Imports System.Reflection
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices
Imports MySqlConnector
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Data
Imports System.Text.RegularExpressions
Imports System.Windows.Forms

Partial Public Class GenerarInforme

    ''' <summary>
    ''' Builds an Excel report of daily time-entry alerts for the selected employees, work centres
    ''' and contribution accounts between fecha_inicio and fecha_fin; returns "0" on success, the
    ''' exception message on a general error, or a message (empty for "-1") when no name is used.
    ''' </summary>
    Public Function Generar_alertas() As String
        Dim return_ As String
        Dim alertas As String = ""

        ' Reports go to Cybenor\Informes under the user's Documents folder, created on first use
        ' so SaveAs has a target.
        Dim ruta As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\Cybenor\Informes"
        If Not Directory.Exists(ruta) Then
            Directory.CreateDirectory(ruta)
        End If
        Dim nombre As String = comprobarNombre(ruta, nombreFichero, "Nombre del fichero")
        ' comprobarNombre is asked again for as long as it returns an empty string, each time with
        ' a prompt saying the file already exists.
        While nombre = ""
            nombre = comprobarNombre(ruta, nombreFichero, "El fichero ya existe, debes guardarlo con otro nombre")
        End While

        ' A name of "-1" skips the report and yields an empty return message.
        If nombre <> "" And nombre <> "-1" Then
            Try
                ' Block style so the bar can show the 0–100 progress set per row below.
                loader.loader.Style = ProgressBarStyle.Blocks
                loader.loader.Text = "Preparando..."
                'Instanciar progressBar
                loader.Show()

                ' Excel processes already running before the report are not ended below.
                Dim excelPrevios = Process.GetProcessesByName("EXCEL").Select(Function(pe) pe.Id).ToList()
                ' A new Excel instance; screen updating stays off while the sheet is filled.
                Dim excell As New Excel.Application
                excell.ScreenUpdating = False
                ' The new workbook's first sheet is addressed below by the name "Hoja1".
                Dim libros_trabajo As Excel.Workbook = excell.Workbooks.Add

                Dim DB_ As New BBDD
                ' An open connection is reused, otherwise one is opened; it is closed after the
                ' report on the success path.
                If Not DB_.isOpen() Then
                    DB_.abrirConexion()
                End If
                Dim objeto_reader_partes As MySqlDataReader
                Dim alertas_sql As String
                Dim empleados_sql As String = ""

                ' Joins the ids with commas for an SQL IN list: ids 3, 7 and 9 give "3,7,9"; an
                ' empty list gives "" and then no employee filter is added.
                For i As Integer = 0 To empleados_id.Count - 1
                    If i = empleados_id.Count - 1 Then
                        empleados_sql = empleados_sql & empleados_id(i)
                    Else
                        empleados_sql = empleados_sql & empleados_id(i) & ","
                    End If
                Next

                Dim centros_sql As String = ""
                ' Same comma list for work centres, matched against ct.id_centro_trabajo.
                For i As Integer = 0 To centros_id.Count - 1
                    If i = centros_id.Count - 1 Then
                        centros_sql = centros_sql & centros_id(i)
                    Else
                        centros_sql = centros_sql & centros_id(i) & ","
                    End If
                Next

                Dim cc_sql As String = ""
                ' Same comma list for contribution accounts, matched against
                ' cc.id_cuenta_cotizacion.
                For i As Integer = 0 To cc_id.Count - 1
                    If i = cc_id.Count - 1 Then
                        cc_sql = cc_sql & cc_id(i)
                    Else
                        cc_sql = cc_sql & cc_id(i) & ","
                    End If
                Next

                Dim and_centros_cuentas_alerta As String = ""
                Dim and_empleados_alerta As String = ""

                If centros_sql <> "" Then
                    and_centros_cuentas_alerta = and_centros_cuentas_alerta &
                    " AND ct.id_centro_trabajo IN(" & centros_sql & ")"
                End If
                ' Both branches append the same clause, so the account filter follows any centre
                ' filter either way.
                If cc_sql <> "" Then
                    If and_centros_cuentas_alerta <> "" Then
                        and_centros_cuentas_alerta = and_centros_cuentas_alerta &
                        " AND cc.id_cuenta_cotizacion IN(" & cc_sql & ")"
                    Else
                        and_centros_cuentas_alerta = and_centros_cuentas_alerta &
                        " AND cc.id_cuenta_cotizacion IN(" & cc_sql & ")"
                    End If
                End If

                ' The query puts a space before this fragment, so none is needed here.
                If empleados_sql <> "" Then
                    and_empleados_alerta = and_empleados_alerta &
                    "AND e.cod_empleado IN(" & empleados_sql & ")"
                End If
                ' Always added: a row is kept only when its contribution account has a delegation
                ' linked to the user _auth_id in relacion_empleado_delegacion, or has no
                ' delegation.
                and_empleados_alerta = and_empleados_alerta & " AND (ccc.id_delegacion In (Select id_delegacion FROM relacion_empleado_delegacion WHERE cod_empleado = " & _auth_id & ") OR ccc.id_delegacion IS NULL) "

                ' Rows 1 and 2 hold the title and date range, row 4 the headers and rows from 5
                ' the data.
                libros_trabajo.Worksheets("Hoja1").Select()
                libros_trabajo.Worksheets("Hoja1").Range("a1:g1").Merge

                libros_trabajo.Worksheets("Hoja1").Range("a1").Value = "Partes con alertas"
                libros_trabajo.Worksheets("Hoja1").Range("a1").font.bold = True
                libros_trabajo.Worksheets("Hoja1").Range("a1").font.name = "Arial"
                libros_trabajo.Worksheets("Hoja1").Range("a1").font.size = 14

                libros_trabajo.Worksheets("Hoja1").Range("a2:d2").Merge
                ' Shows the range with the raw fecha_inicio and fecha_fin strings, the same
                ' strings placed in the query.
                libros_trabajo.Worksheets("Hoja1").Range("a2").Value = "Desde " & fecha_inicio & " hasta " & fecha_fin

                ' Every date in fechas within the range is joined with each contract active on it,
                ' so a working day with no entries still yields a row; entries and their hour
                ' breakdown are summed per date, employee, hour grouping and contract; each group
                ' takes the first matching alert code in the order G, E, D, C, H, I, A, B; HAVING
                ' drops rows without one. For D: hora_min 8 with porcentaje_jornada 50 gives a
                ' floor of 4, so 3 normal hours raise D.
                alertas_sql = "SELECT
	                                t.cod_alerta,
	                                al.descripcion AS alerta,
	                                t.fecha,
	                                t.dia,
	                                t.tipo_dia,
	                                t.is_laborable,
	                                t.id_historico_contrato,
	                                t.centro_trabajo,
	                                t.ids_hist_picaje,
	                                t.cod_empleado,
	                                t.empleado,
	                                t.asuntos,
	                                t.total_normales,
	                                t.total_extra,
	                                t.h_normales,
	                                t.h_extras,
	                                t.h_festivas,
	                                t.h_extras_mant,
	                                t.h_extras_nocturnas,
	                                t.h_nocturnas,
	                                t.h_incap,
	                                t.h_vacaciones,
	                                t.h_descanso,
	                                t.h_medico,
	                                t.h_alta_prev,
	                                t.h_falta_injus,
	                                t.h_sindical,
	                                t.h_perm_retrib,
	                                t.h_perm_noretrib,
	                                t.h_extra_fest_mant,
	                                t.h_extra_noct_mant,
                                    t.h_huelga,
                                    t.h_sanciones,
	                                t.observaciones,
	                                t.creador,
	                                t.f_creacion,
	                                t.modificador,
	                                t.f_modificacion
                                FROM(
		                                SELECT 
			                                r.*,
			                                IF(r.is_laborable = 1 AND r.total_normales = 0 AND r.total_extra = 0,'G',
				                                IF(r.ids_hist_picaje IS NOT NULL AND r.id_historico_contrato IS NULL,'E',
                                                IF(r.tipo_agrupacion = 'Convencionales' AND r.total_normales < (r.hora_min * (r.porcentaje_jornada / 100)),'D',
				                                IF(r.tipo_agrupacion = 'Convencionales' AND r.total_normales > (r.hora_max * (r.porcentaje_jornada / 100)),'C',
				                                IF(r.tipo_agrupacion = 'Extras' AND r.total_extra < r.hora_min, 'H',
				                                IF(r.tipo_agrupacion = 'Extras' AND r.total_extra > r.hora_max, 'I',
                                                IF(r.is_laborable = 0 AND r.total_normales > 0, 'A',
				                                IF(r.estados_asuntos_libro LIKE '%Cerrado%', 'B',
                                            NULL)))))))) AS cod_alerta
		                                FROM(
			                                SELECT
				                                f.fecha,
				                                ds.nombre_corto AS dia,
				                                td.descripcion AS tipo_dia,
				                                td.is_laborable,
				                                hc.id_historico_contrato,
				                                hc.f_baja AS f_fin_contrato,
                                                hc.porcentaje_jornada,
				                                ct.centro_trabajo,
                                                cc.centro_cotizacion,
				                                h.tipo_agrupacion,
				                                h.hora_max,
				                                h.hora_min,
				                                GROUP_CONCAT(DISTINCT s.id_hist_picaje) AS ids_hist_picaje,
				                                hc.cod_empleado,
				                                CONCAT(e.apellidos,', ', e.nombre) AS `empleado`,
				                                GROUP_CONCAT(DISTINCT CONCAT(a.asunto, IF(su.siglas_prev <> '' OR su.subasunto <> 0 OR su.siglas_post <> '', 
                                                                CONCAT('-', su.siglas_prev, IF(su.subasunto <> 0, su.subasunto, ''), su.siglas_post), ''))) AS `asuntos`,
				                                GROUP_CONCAT(DISTINCT IF(a.f_cierre > f.fecha OR a.f_cierre IS NULL, 'Abierto', IF(a.estado_asunto_libro <> 'Cerrado', 'Abierto', 'Cerrado'))) AS estados_asuntos_libro,
				                                SUM(IF(agh.tipo_agrupacion = 'Convencionales', s.horas, 0)) AS total_normales,
				                                SUM(IF(agh.tipo_agrupacion = 'Extras', s.horas, 0)) AS total_extra,
				                                SUM(IF(s.id_tipo_hora = 1, s.horas, 0)) AS h_normales,
				                                SUM(IF(s.id_tipo_hora = 2, s.horas, 0)) AS h_extras,
				                                SUM(IF(s.id_tipo_hora = 3, s.horas, 0)) AS h_festivas,
				                                SUM(IF(s.id_tipo_hora = 4, s.horas, 0)) AS h_extras_mant,
				                                SUM(IF(s.id_tipo_hora = 5, s.horas, 0)) AS h_extras_nocturnas,
				                                SUM(IF(s.id_tipo_hora = 6, s.horas, 0)) AS h_nocturnas,
				                                SUM(IF(s.id_tipo_hora = 7, s.horas, 0)) AS h_incap,
				                                SUM(IF(s.id_tipo_hora = 8, s.horas, 0)) AS h_vacaciones,
				                                SUM(IF(s.id_tipo_hora = 9, s.horas, 0)) AS h_descanso,
				                                SUM(IF(s.id_tipo_hora = 10, s.horas, 0)) AS h_medico,
				                                SUM(IF(s.id_tipo_hora = 11, s.horas, 0)) AS h_alta_prev,
				                                SUM(IF(s.id_tipo_hora = 12, s.horas, 0)) AS h_falta_injus,
				                                SUM(IF(s.id_tipo_hora = 13, s.horas, 0)) AS h_sindical,
				                                SUM(IF(s.id_tipo_hora = 14, s.horas, 0)) AS h_perm_retrib,
				                                SUM(IF(s.id_tipo_hora = 15, s.horas, 0)) AS h_perm_noretrib,
				                                SUM(IF(s.id_tipo_hora = 16, s.horas, 0)) AS h_extra_fest_mant,
				                                SUM(IF(s.id_tipo_hora = 17, s.horas, 0)) AS h_extra_noct_mant,
				                                SUM(IF(s.id_tipo_hora = 18, s.horas, 0)) AS h_huelga,
				                                SUM(IF(s.id_tipo_hora = 19, s.horas, 0)) AS h_sanciones,
				                                s.observaciones,
				                                CONCAT(ec.apellidos,', ', ec.nombre) AS creador,
				                                s.fh_creacion_picaje AS f_creacion,
				                                CONCAT(em.apellidos,', ', em.nombre) AS modificador,
				                                s.fh_mod AS f_modificacion
			                                FROM fechas AS f
			                                LEFT JOIN historico_contratos AS hc ON hc.f_alta <= f.fecha AND (f.fecha <= hc.f_baja OR hc.f_baja IS NULL)
			                                LEFT JOIN (
				                                SELECT
					                                hp.id_hist_picaje,
					                                hp.revision,
					                                hp.f_picaje,
					                                hc.id_historico_contrato,
					                                hp.id_empleado AS cod_empleado,
					                                hp.id_subasunto,
					                                hp.observaciones,
					                                hp.is_pdte_revisar,
					                                hp.id_empleado_creacion,
					                                hp.fh_creacion_picaje,
					                                hp.id_empleado_mod,
					                                hp.fh_mod,
					                                d.id_tipo_hora,
					                                d.horas
				                                FROM historico_picajes AS hp
				                                LEFT JOIN historico_contratos AS hc ON hc.id_historico_contrato = hp.id_historico_contrato
				                                LEFT JOIN desglose_picaje as d ON d.id_historico_picaje = hp.id_hist_picaje
			                                ) AS s ON s.f_picaje = f.fecha AND (s.id_historico_contrato = hc.id_historico_contrato OR s.cod_empleado = hc.cod_empleado) 
			                                LEFT JOIN empleados AS e ON e.cod_empleado = hc.cod_empleado
			                                LEFT JOIN empleados AS ec ON ec.cod_empleado = s.id_empleado_creacion
			                                LEFT JOIN empleados AS em ON em.cod_empleado = s.id_empleado_mod
			                                LEFT JOIN subasuntos As su ON su.id_subasunto = s.id_subasunto
			                                LEFT JOIN asuntos As a ON a.id_asunto = su.id_asunto
			                                LEFT JOIN dias_semana AS ds On ds.id_dia_semana = f.id_dia_semana
                                            LEFT JOIN contratos_centros_trabajo As cct ON cct.id_historico_contrato = hc.id_historico_contrato AND cct.f_inicio <= f.fecha AND (f.fecha <= cct.f_fin OR cct.f_fin IS NULL)
                                            LEFT JOIN calendarios_base As cb On cb.id_empresa = " & _id_empresa & " AND cb.anyo = YEAR(f.fecha)
			                                LEFT JOIN festivos_convenio AS fc ON fc.fecha = f.fecha AND (fc.id_centro_trabajo = cct.id_centro_trabajo OR fc.id_centro_trabajo IS NULL) AND fc.id_calendario_base = cb.id_calendario_base
                                            LEFT JOIN tipos_dia AS td ON td.id_tipo_dia = IF(fc.id_festivo IS NOT NULL, 3, ds.id_tipo_dia)
			                                LEFT JOIN tipos_horas AS th ON th.id_tipo_hora = s.id_tipo_hora
			                                LEFT JOIN agrupacion_tipos_horas AS agh ON agh.id_agrupacion_horas = th.id_agrupacion_tipo_hora
			                               LEFT JOIN (
	                                            SELECT
		                                            hco.id_centro_trabajo,
		                                            hco_d.id_dia_semana,
		                                            hco.id_tipo_dia,
		                                            hco.tipo_agrupacion,
		                                            hco.hora_min,
		                                            hco.hora_max
	                                            FROM horas_convenio AS hco
	                                            LEFT JOIN horas_convenio_dias AS hco_d ON hco_d.id_hora_conv = hco.id_hora_conv
	                                            WHERE (hco.f_ini <= '" & fecha_inicio & "' AND (hco.f_fin >= '" & fecha_fin & "' OR hco.f_fin IS NULL))
                                            ) AS h ON IF(fc.id_festivo IS NOT NULL, (h.id_dia_semana IS NULL AND h.id_tipo_dia = 3),((h.id_dia_semana = f.id_dia_semana AND h.id_tipo_dia = 1) OR (h.id_dia_semana IS NULL AND h.id_tipo_dia = 2))) AND h.id_centro_trabajo = cct.id_centro_trabajo AND h.tipo_agrupacion = IF( fc.id_festivo IS NOT NULL OR td.id_tipo_dia = 2, 'Extras', 'Convencionales')
			                                LEFT JOIN centros_cotizacion AS cc ON cc.id_centro_cotizacion = hc.id_centro_cotizacion
                                            LEFT JOIN cuentas_cotizacion AS ccc ON ccc.id_cuenta_cotizacion = cc.id_cuenta_cotizacion
                                            LEFT JOIN centros_trabajo As ct ON ct.id_centro_trabajo = cct.id_centro_trabajo
                                            LEFT JOIN empresas As empre ON empre.cod_empresa = IFNULL(ct.cod_empresa, cc.cod_empresa)
			                                WHERE empre.id_empresa = " & _id_empresa & " AND (f.fecha >= '" & fecha_inicio & "' AND f.fecha <= '" & fecha_fin & "') " & and_centros_cuentas_alerta & " " & and_empleados_alerta & " GROUP BY f.fecha , hc.cod_empleado, h.tipo_agrupacion, hc.id_historico_contrato
		                                ) as r
                                ) AS t
                                LEFT JOIN alertas_picajes AS al On al.cod_alerta = t.cod_alerta
                                GROUP BY t.centro_cotizacion, t.centro_trabajo, t.fecha, t.cod_empleado, t.id_historico_contrato, t.cod_alerta
                                HAVING alerta IS NOT NULL
                                ORDER BY t.centro_cotizacion, t.centro_trabajo, t.empleado"
                ' Only agreement limits valid over the whole range (f_ini on or before
                ' fecha_inicio, f_fin on or after fecha_fin or open) take part; a festive day uses
                ' the rules with tipo_dia 3 and no weekday, other days the rules for their weekday
                ' with tipo_dia 1 or for no weekday with tipo_dia 2, and the grouping is Extras on
                ' festive or tipo_dia 2 days, Convencionales otherwise.
                objeto_reader_partes = DB_.consulta(alertas_sql)

                Dim dt As New DataTable
                ' The whole reader is loaded first, so the row count and column names are known
                ' before any cell is written.
                dt.Load(objeto_reader_partes)
                Dim filascomp As Integer = dt.Rows.Count
                Dim posicion As Double = 0
                ' Each row advances the bar by 100 / rows rounded to five decimals: 6 rows give a
                ' step of 16.66667 and six steps reach 100.00002, hence the cap below; with no
                ' rows the step is infinite but never used.
                Dim incremento As Double = Math.Round((100 / filascomp), 5, MidpointRounding.AwayFromZero)
                loader.loader.Text = "Generando..."

                ' Headers, data and the saved file appear only when some row carries an alert.
                If filascomp > 0 Then
                    Dim colIndex As Integer = 0
                    Dim rowIndex As Integer = 3
                    Dim count As Integer = 0
                    Dim values(,) As Object = Nothing
                    ' All rows are gathered in one rows-by-columns array and written to the sheet
                    ' in a single Value2 assignment instead of cell by cell.
                    ReDim Preserve values(filascomp - 1, dt.Columns.Count - 1)
                    For Each column In dt.Columns
                        colIndex += 1
                        ' Headers go on row 4 in DataTable column order, starting at column A.
                        libros_trabajo.Worksheets("Hoja1").Cells(4, colIndex) = column.ColumnName
                        libros_trabajo.Worksheets("Hoja1").Cells(4, colIndex).font.bold = True
                    Next
                    For Each row In dt.Rows
                        rowIndex += 1
                        colIndex = 0
                        For Each column In dt.Columns
                            ' count is the zero-based output row and colIndex the zero-based
                            ' column, matching the bounds of values.
                            values(count, colIndex) = row(column.ColumnName)
                            colIndex += 1
                        Next
                        posicion = posicion + incremento
                        ' Keeps the bar at 100 when the rounded steps overshoot.
                        If posicion > 100 Then
                            loader.loader.Value = 100
                        Else
                            loader.loader.Value = posicion
                        End If
                        loader.loader.Text = loader.loader.Value & "%"
                        count += 1
                    Next

                    ' colIndex now equals the column count, passed to ExcelColName for the last
                    ' column; data runs from row 5 to count + 4, so 10 rows end on row 14.
                    Dim ExcelLastColumnName As String = ExcelColName(colIndex)
                    Dim ExcelRangeToCopy As String = String.Format("A5:{0}{1}", ExcelLastColumnName, count + 4)
                    libros_trabajo.Worksheets("Hoja1").Range(ExcelRangeToCopy, Type.Missing).Value2 = values
                    ' Column C holds fecha, third in the select list, shown as a date.
                    libros_trabajo.Worksheets("Hoja1").Range("C:C", Type.Missing).NumberFormat = "YYYY-MM-DD"
                    libros_trabajo.Worksheets("Hoja1").Range("AH:AH", Type.Missing).NumberFormat = "YYYY-MM-DD"
                    libros_trabajo.Worksheets("Hoja1").Range("AJ:AJ", Type.Missing).NumberFormat = "YYYY-MM-DD"
                    ' AutoFit widens the whole columns of the data range to their content.
                    libros_trabajo.Worksheets("Hoja1").Range(ExcelRangeToCopy, Type.Missing).EntireColumn.AutoFit()

                    libros_trabajo.Worksheets("Hoja1").select()
                    libros_trabajo.Worksheets("Hoja1").Range("a1").Select()

                    ' Saved as .xlsx under the chosen name; the folder then goes to abrirCarpeta
                    ' and the success is logged for _auth_id.
                    libros_trabajo.SaveAs(ruta & "\" & nombre & ".xlsx")
                    abrirCarpeta(ruta)
                    tool.log(_auth_id, "", "Info", "El informe " & nombre & " se ha generado correctamente", "", True)

                    ' With alerts off, Close raises no prompt; the COM references are then
                    ' released around Quit, and cerrarExcelOcultos receives the process ids
                    ' captured before the report.
                    excell.DisplayAlerts = False
                    libros_trabajo.Close()
                    ReleaseComObject(libros_trabajo)
                    libros_trabajo = Nothing
                    excell.Quit()
                    ReleaseComObject(excell)
                    excell = Nothing
                    ' The reader is closed only after the DataTable has loaded it.
                    objeto_reader_partes.Close()
                    cerrarExcelOcultos(excelPrevios)
                Else
                    ' No rows: the same teardown runs with no file saved, then the user is told
                    ' there is nothing to show.
                    excell.DisplayAlerts = False
                    libros_trabajo.Close()
                    ReleaseComObject(libros_trabajo)
                    libros_trabajo = Nothing
                    excell.Quit()
                    ReleaseComObject(excell)
                    excell = Nothing
                    objeto_reader_partes.Close()
                    cerrarExcelOcultos(excelPrevios)
                    MsgBox("No hay datos que mostrar", MsgBoxStyle.Information)
                End If

                ' "0" is the success result; the connection and progress window are closed only on
                ' this path.
                loader.loader.Text = "Completado."
                DB_.cerrarConexion()
                loader.Close()
                return_ = "0"
            Catch ex As MySqlException
                ' Database errors are shown with their MySQL error number, built by err.getError.
                MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Informe Alertas", Nothing, Nothing, ex.Number), MsgBoxStyle.Critical)
            Catch ex As Exception
                ' Any other error closes the progress window and returns its message to the
                ' caller.
                loader.Close()
                MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Informe Alertas", Nothing, Nothing, 0), MsgBoxStyle.Critical)
                return_ = ex.Message
            End Try
        Else
            Dim mensaje As String = ""
            If nombre = "-1" Then
                mensaje = ""
            Else
                mensaje = "No se ha generado el informe nombre incorrecto"
            End If
            return_ = mensaje
        End If
        Return return_
    End Function

End Class
