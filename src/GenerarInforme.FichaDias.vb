Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.Logging

Partial Public Class GenerarInforme
    ''' <summary>
    ''' Progress window used by both report methods. Its loader member is the bar whose Style, Value
    ''' and Text are updated while a report is generated.
    ''' </summary>
    Private loader As ventanaLoad
    ''' <summary>
    ''' Employee ids that Generar_fichaDias joins into its SQL IN list. An empty list means no
    ''' employee filter.
    ''' </summary>
    Private empleados_id As ArrayList
    ''' <summary>
    ''' Report options. When it contains "G", Generar_fichaDias uses the grouped layout with one
    ''' block per employee.
    ''' </summary>
    Private opciones As ArrayList
    ''' <summary>
    ''' Suggested file name passed to comprobarNombre by both reports.
    ''' </summary>
    Private nombreFichero As String
    Private tool As Tools
    ''' <summary>
    ''' User id passed to tool.log and err.getError. It is also spliced into SQL so that only rows
    ''' whose delegation is linked to it in relacion_empleado_delegacion are kept.
    ''' </summary>
    Private _auth_id As String
    ''' <summary>
    ''' Company id spliced into both reports' SQL. Rows qualify when their delegation belongs to
    ''' this company or to a company whose id_empresa_padre is this id.
    ''' </summary>
    Private _id_empresa As String
    ''' <summary>
    ''' Writes a totals row on row fila of nombreHoja. Column cIni gets the label "Total", and each
    ''' later column up to totalColumnas - 1 gets a SUM from row FIni down to fila - 2. Callers pass
    ''' fila as one past the next free row, which leaves a blank row between data and totals; that
    ''' is why the sum stops two rows above.
    ''' </summary>
    Public Sub insertar_total(ByVal oLibro As Microsoft.Office.Interop.Excel.Workbook, ByVal totalColumnas As Integer, ByVal fila As Long, ByVal cIni As Long, ByVal FIni As Long, ByVal nombreHoja As String)
        ' Columna empresa (dejamos blanco
        For c As Integer = cIni To totalColumnas - 1
            If c = cIni Then
                oLibro.Worksheets(nombreHoja).Cells(fila, c).Value = "Total"
            Else
                ' Address(False, False) gives a relative address such as "F20", and its first
                ' character is the column letter used in the formula.
                Dim letraCol As String = oLibro.Worksheets(nombreHoja).Cells(fila, c).Address(False, False)
                letraCol = Left(letraCol, 1)
                ' For example, fila 20, FIni 7 and column F give =SUM(F7:F18).
                oLibro.Worksheets(nombreHoja).Cells(fila, c).Formula = "=SUM(" & letraCol & FIni & ":" & letraCol & (fila - 2) & ")"
            End If
            oLibro.Worksheets(nombreHoja).Cells(fila, c).font.bold = True
            oLibro.Worksheets(nombreHoja).Cells(fila, c).font.size = 12
        Next
    End Sub
    ''' <summary>
    ''' Builds the workbook of hours per employee per day for the employees in empleados_id, between
    ''' fecha_inicio and fecha_fin. It follows the same name prompt, Excel lifecycle and cleanup as
    ''' exportarTablaResumen. Returns "0" when the run finishes, the exception text if it fails, and
    ''' an empty string when no usable name was obtained.
    ''' </summary>
    Public Function Generar_fichaDias() As String
        Dim res As String = ""
        Dim nombreInforme As String = ""
        Dim carpeta As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Cybenor\Informes"
        If Not IO.Directory.Exists(carpeta) Then IO.Directory.CreateDirectory(carpeta)
        ' Same name loop as the summary export: "" asks again with the "already exists" prompt,
        ' and "-1" ends without generating.
        Dim nombreAux As String = Me.comprobarNombre(carpeta, nombreFichero, "Nombre del fichero")
        While nombreAux = ""
            nombreAux = Me.comprobarNombre(carpeta, nombreFichero, "El fichero ya existe, debes guardarlo con otro nombre")
        End While
        If nombreAux <> "" And nombreAux <> "-1" Then
            Try
                loader.loader.Style = ProgressBarStyle.Blocks
                loader.loader.Text = "Preparando..."
                loader.Show()

                ' Excel processes already running before the report are not ended below.
                Dim excelPrevios = Process.GetProcessesByName("EXCEL").Select(Function(pe) pe.Id).ToList()
                ' A new Excel instance that is absent from excelPrevios, so the cleanup at the end
                ' can target it.
                Dim oExcel As New Microsoft.Office.Interop.Excel.Application
                oExcel.ScreenUpdating = False
                Dim oLibro As Microsoft.Office.Interop.Excel.Workbook
                ' Workbooks.Add creates a workbook from the default template. The code below
                ' relies on it containing a sheet named "Hoja1".
                oLibro = oExcel.Workbooks.Add

                Dim con As New BBDD
                If Not con.isOpen Then
                    con.abrirConexion()
                End If
                Dim condicionEmp As String = ""

                ' Joins the ids with commas and no trailing comma: ids 4, 7 and 9 give "4,7,9".
                For i = 0 To empleados_id.Count - 1
                    If i = empleados_id.Count - 1 Then
                        condicionEmp = condicionEmp & empleados_id(i)
                    Else
                        condicionEmp = condicionEmp & (empleados_id(i) & ",")
                    End If
                Next
                Dim queryWhere As String = ""
                ' When no ids are selected, no WHERE clause is added and every employee in range
                ' is listed.
                If condicionEmp <> "" Then
                    queryWhere = queryWhere & "WHERE s.id_empleado IN(" & condicionEmp & ")"
                End If

                oLibro.Worksheets("Hoja1").Select
                oLibro.Worksheets("Hoja1").Range("a1:e1").Merge
                oLibro.Worksheets("Hoja1").Range("a1").Value = "Resumen horas empleado por día"
                oLibro.Worksheets("Hoja1").Range("a1").font.bold = True
                oLibro.Worksheets("Hoja1").Range("a1").font.name = "Arial"
                oLibro.Worksheets("Hoja1").Range("a1").font.size = 14
                ' The inner query s yields one row per desglose_picaje line in the inclusive date
                ' range. It takes the employee from hp.id_empleado when the entry has no contract,
                ' and from the contract otherwise. It matches the work centre whose validity
                ' covers the entry date. Rows must fall in the company scope and have a
                ' contribution-account delegation linked to _auth_id, or no delegation. The outer
                ' query marks the day as tipo 3 when a holiday of the company's base calendar for
                ' that year applies (globally or for that centre); otherwise it uses the weekday's
                ' type. It then groups by date, employee and subasunto.
                Dim sql As String = "SELECT
                                    e.cod_RRHH,
                                    CONCAT(IFNULL(e.cod_RRHH, ''), ' ', e.apellidos, ', ', e.nombre) AS Empleado,
	                                s.f_picaje AS Fecha,
                                    td.descripcion AS `Tipo Dia`,
                                    CONCAT(a.asunto, IF(su.siglas_prev <> '' OR su.subasunto <> 0 OR su.siglas_post <> '', 
                                         CONCAT('-', su.siglas_prev, IF(su.subasunto <> 0, su.subasunto, ''), su.siglas_post), '')) AS Subasunto,
	                                SUM(IF(s.id_tipo_hora = 1, s.horas, 0)) AS `H.Normales`,
	                                SUM(IF(s.id_tipo_hora = 2, s.horas, 0)) AS `H.Extras`,
	                                SUM(IF(s.id_tipo_hora = 3, s.horas, 0)) AS `H.Festivos`,
	                                SUM(IF(s.id_tipo_hora = 4, s.horas, 0)) AS `H.Extras Mantenimiento`,
	                                SUM(IF(s.id_tipo_hora = 5, s.horas, 0)) AS `H.Extras Nocturnas`,
	                                SUM(IF(s.id_tipo_hora = 6, s.horas, 0)) AS `H.Nocturnas`,
	                                SUM(IF(s.id_tipo_hora = 7, s.horas, 0)) AS `H.Incapacidad Temporal`,
	                                SUM(IF(s.id_tipo_hora = 8, s.horas, 0)) AS `H.Vacaciones`,
	                                SUM(IF(s.id_tipo_hora = 9, s.horas, 0)) AS `H.Descanso Compensado`,
	                                SUM(IF(s.id_tipo_hora = 10, s.horas, 0)) AS `H.Consulta Medica`,
	                                SUM(IF(s.id_tipo_hora = 11, s.horas, 0)) AS `H.Alta Previa`,
	                                SUM(IF(s.id_tipo_hora = 12, s.horas, 0)) AS `H.Falta Injustificada`,
	                                SUM(IF(s.id_tipo_hora = 13, s.horas, 0)) AS `H.Sindicales`,
	                                SUM(IF(s.id_tipo_hora = 14, s.horas, 0)) AS `H.Permiso Retribuido`,
	                                SUM(IF(s.id_tipo_hora = 15, s.horas, 0)) AS `H.Permiso No Retribuido`,
	                                SUM(IF(s.id_tipo_hora = 16, s.horas, 0)) AS `H.Extras Festivos Mantenimiento`,
	                                SUM(IF(s.id_tipo_hora = 17, s.horas, 0)) AS `H.Extras Nocturnas Mantenimiento`
                                FROM(
	                                SELECT
                                        hc.id_centro_cotizacion,
                                        cct.id_centro_trabajo,
		                                hp.id_hist_picaje,
		                                IF(hp.id_historico_contrato IS NULL,hp.id_empleado,hc.cod_empleado) As id_empleado,
                                        hp.id_subasunto,
		                                hp.f_picaje,
		                                dp.id_tipo_hora,
		                                dp.horas
	                                FROM historico_picajes AS hp
	                                LEFT JOIN desglose_picaje AS dp ON dp.id_historico_picaje = hp.id_hist_picaje
	                                LEFT JOIN historico_contratos AS hc On hc.id_historico_contrato = hp.id_historico_contrato
                                    LEFT JOIN centros_cotizacion AS cc On cc.id_centro_cotizacion = hc.id_centro_cotizacion
                                    LEFT JOIN cuentas_cotizacion AS ccc ON ccc.id_cuenta_cotizacion = cc.id_cuenta_cotizacion
                                    LEFT JOIN contratos_centros_trabajo As cct ON cct.id_historico_contrato = hc.id_historico_contrato AND cct.f_inicio <= hp.f_picaje AND (hp.f_picaje <= cct.f_fin OR cct.f_fin IS NULL)
                                    LEFT JOIN subasuntos As su ON su.id_subasunto = hp.id_subasunto
                                    LEFT JOIN asuntos As a ON a.id_asunto = su.id_asunto
                                    LEFT JOIN delegaciones AS dlg ON dlg.id_delegacion = a.id_delegacion_libro_asuntos
                                    LEFT JOIN (
                                        SELECT 
                                            e2.id_empresa_padre,
                                            IFNULL(GROUP_CONCAT(e2.id_empresa), 0) AS ids_empresa
                                        FROM empresas AS e2
                                        WHERE e2.id_empresa_padre = " & _id_empresa & "
                                        GROUP BY e2.id_empresa_padre
                                    ) AS emp ON emp.id_empresa_padre = " & _id_empresa & "
	                                WHERE hp.f_picaje >= '" & fecha_inicio & "' AND hp.f_picaje <= '" & fecha_fin & "' AND (dlg.id_empresa = " & _id_empresa & " OR FIND_IN_SET(dlg.id_empresa, emp.ids_empresa) OR dlg.id_empresa IS NULL) AND (ccc.id_delegacion In (Select id_delegacion FROM relacion_empleado_delegacion WHERE cod_empleado = " & _auth_id & ") OR ccc.id_delegacion IS NULL)) AS s
	                                LEFT JOIN empleados As e On e.cod_empleado = s.id_empleado
	                                LEFT JOIN fechas AS f ON f.fecha = s.f_picaje
                                    LEFT JOIN calendarios_base As cb On cb.id_empresa = " & _id_empresa & " AND cb.anyo = YEAR(f.fecha)
	                                LEFT JOIN festivos_convenio As fc On fc.fecha = s.f_picaje AND (fc.id_centro_trabajo IS NULL OR s.id_centro_trabajo = fc.id_centro_trabajo) AND fc.id_calendario_base = cb.id_calendario_base
	                                LEFT JOIN dias_semana AS ds ON ds.id_dia_semana = f.id_dia_semana
                                    LEFT JOIN subasuntos AS su ON su.id_subasunto = s.id_subasunto
                                    LEFT JOIN asuntos AS a ON a.id_asunto = su.id_asunto
	                                LEFT JOIN tipos_dia AS td On td.id_tipo_dia = IF(fc.id_festivo IS NOT NULL, 3, ds.id_tipo_dia) " & queryWhere & " GROUP BY s.f_picaje, s.id_empleado, s.id_subasunto ORDER By s.id_empleado, f_picaje"

                Dim dr As MySqlConnector.MySqlDataReader = con.consulta(sql)
                Dim dt As New System.Data.DataTable
                ' Loading the whole result gives the row count used for progress and for the empty
                ' check.
                dt.Load(dr)
                Dim total As Integer = dt.Rows.Count
                ' Row cursor. The title occupies row 1, so content starts at row 2.
                Dim fila As Long = 2
                ' First data row of the current employee's block, used as the start of that
                ' block's totals range.
                Dim filaGrupo As Long = 0

                ' "0" means no employee has been processed yet, so the first row opens a block
                ' without writing totals.
                Dim empleado As String = "0"
                Dim porcentaje As Double = 0.0
                ' Same progress step as the summary export. With 0 rows this is Infinity, but it
                ' is only used when total > 0.
                Dim incremento As Double = Math.Round((100 / total), 5, MidpointRounding.AwayFromZero)
                loader.loader.Text = "Generando..."
                If total > 0 Then
                    ' recorremos todas las filas
                    If opciones.Contains("G") Then
                        For Each row As DataRow In dt.Rows
                            ' si el empleado cambia insertamos una fila de totales
                            If row("Empleado") <> empleado Then
                                If empleado <> "0" Then
                                    ' Trace: if the previous block's last data row is 15, fila is
                                    ' 16. Totals go on row 17 summing filaGrupo to 15, and fila
                                    ' becomes 19, leaving a blank row before the next header.
                                    Me.insertar_total(oLibro, dt.Columns.Count, fila + 1, 2, filaGrupo, "Hoja1")
                                    fila = fila + 3
                                End If

                                ' insertar_Emp writes the employee header at fila and four rows
                                ' are reserved for it. With fila 2 the first day row is 6, which
                                ' filaGrupo records.
                                Me.insertar_Emp(oLibro, dt, row("Empleado"), fila)
                                fila = fila + 4
                                filaGrupo = fila
                            End If


                            ' insertar_dia writes this row's values on row fila.
                            Me.insertar_dia(oLibro, row, fila)
                            fila = fila + 1
                            ' nos preparamos para el siguiente ciclo
                            empleado = row("Empleado")
                            porcentaje = porcentaje + incremento
                            If porcentaje > 100 Then
                                loader.loader.Value = 100
                            Else
                                ' CInt rounds the running percentage to the Integer that the
                                ' progress bar needs.
                                loader.loader.Value = CInt(porcentaje)
                            End If

                            loader.loader.Text = loader.loader.Value & "%"
                        Next
                        ' The loop writes totals only when the employee changes, so the last
                        ' block's totals are written here.
                        Me.insertar_total(oLibro, dt.Columns.Count, fila + 1, 2, filaGrupo, "Hoja1")
                    Else
                        Me.insertarTodo(oLibro, dt, fila, filaGrupo)
                        ' Uses fila and filaGrupo as they stand after insertarTodo returns. The
                        ' query returns 22 columns, so here totals cover columns 3 through 22,
                        ' compared with 2 through 21 in the grouped layout.
                        Me.insertar_total(oLibro, dt.Columns.Count + 1, fila + 1, 3, filaGrupo, "Hoja1")
                    End If

                    oLibro.Worksheets("Hoja1").select()
                    oLibro.Worksheets("Hoja1").Range("a1").Select()
                    oLibro.SaveAs(carpeta & "\" & nombreAux & ".xlsx")

                    abrirCarpeta(carpeta)
                    tool.log(_auth_id, "", "Info", "El informe " & nombreAux & " se ha generado correctamente", "", True)

                    ' Alerts are turned off so Close and Quit show no prompts. The workbook is
                    ' released before the application.
                    oExcel.DisplayAlerts = False
                    oLibro.Close
                    ReleaseComObject(oLibro)
                    oLibro = Nothing

                    oExcel.Quit
                    ReleaseComObject(oExcel)
                    oExcel = Nothing
                    dr.Close()
                    ' Leaves out the processes recorded before this report started Excel.
                    cerrarExcelOcultos(excelPrevios)

                Else
                    oExcel.DisplayAlerts = False
                    oLibro.Close
                    ReleaseComObject(oLibro)
                    oLibro = Nothing

                    oExcel.Quit
                    ReleaseComObject(oExcel)
                    oExcel = Nothing
                    dr.Close()
                    cerrarExcelOcultos(excelPrevios)
                    ' No file is written, and the method still returns "0".
                    MsgBox("No hay datos que mostrar", MsgBoxStyle.Information)
                End If
                loader.loader.Text = "Completado."
                con.cerrarConexion()
                loader.Close()
                res = "0"
            Catch ex As Exception
                ' A failure closes the loader, is logged with the exception message, and that
                ' message is returned.
                loader.Close()
                tool.log(_auth_id, "", "Error", "No se ha generado el informe " & nombreInforme, ex.Message, True)
                res = ex.Message
            End Try
        Else
            ' Logs an error whenever no usable name was obtained, including the "-1" case, which
            ' then returns an empty string.
            tool.log(_auth_id, "", "Error", "No se ha generado el informe " & nombreInforme, "", True)
            Dim textoError As String = ""
            If nombreAux = "-1" Then
                textoError = ""
            Else
                textoError = "No se ha generado el informe nombre incorrecto"
            End If
            res = textoError
        End If
        ' Assigning to the function name sets its return value.
        Generar_fichaDias = res
    End Function
End Class
