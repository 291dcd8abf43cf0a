' Builds an Excel hours report for the chosen work centres between fecha_inicio and fecha_fin and
' saves it as an .xlsx file under the user's Documents folder. Generar_horasCentro reads its
' inputs from class members: the centre, account and employee id lists, the option letters, the
' dates and the company and user ids. It refuses to run when a chosen centre has a day with no
' matching agreed hours. Otherwise it runs one multi-statement MySQL batch that returns one row
' per contract, date and hour type, with running totals and alert codes. It walks those rows in
' order, calling insertar_hora for each row, insertar_empleado when the employee or contract
' changes and insertar_centro when the centre changes, on top of a template sheet Hoja1.
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Excel.Constants
Imports System.Runtime.InteropServices.Marshal

Partial Public Class GenerarInforme

    ''' <summary>
    ''' Returns "0" after a file is saved and also when the query returns no rows. It returns the
    ''' exception message when a query or an Excel call throws, and an empty string when
    ''' comprobarNombre gives "-1".
    ''' </summary>
    Public Function Generar_horasCentro() As String
        Dim final As String
        ' CreateDirectory also creates the Cybenor folder if it is missing.
        Dim folder As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Cybenor\Informes"
        If Not System.IO.Directory.Exists(folder) Then
            System.IO.Directory.CreateDirectory(folder)
        End If
        Dim nombre_fichero As String = comprobarNombre(folder, nombreFichero, "Nombre del fichero")
        ' comprobarNombre is asked again, with an "already exists" prompt, for as long as it
        ' returns an empty string. After the loop nombre_fichero is never empty, and "-1" is the
        ' only value that skips the report.
        Do While nombre_fichero = ""
            nombre_fichero = comprobarNombre(folder, nombreFichero, "El fichero ya existe, debes guardarlo con otro nombre")
        Loop

        If nombre_fichero <> "" And nombre_fichero <> "-1" Then
            ' Declared outside the Try so the Finally block can still reach Excel and the
            ' connection when an exception interrupts the work.
            Dim apl_xls As Microsoft.Office.Interop.Excel.Application = Nothing
            Dim conexion As BBDD = Nothing
            Try
                ' Blocks style gives a bar with a definite value, which the row loop raises from 0
                ' to 100.
                loader.loader.Style = ProgressBarStyle.Blocks
                loader.loader.Text = "Preparando..."
                loader.Show()
                ' filtroEmpleado becomes the first WHERE clause of the TMP_informe query.
                ' filtroEmpleadoAux filters only the closing SELECT over TMP_informe3.
                Dim filtroEmpleado As String = ""
                Dim filtroEmpleadoAux As String = ""
                Dim finiquitos As Boolean = False
                Dim pestaña_por_centro As Boolean = False
                Dim detalle_teoricas As Boolean = False
                Dim solo_bajas As Boolean = False
                Dim solo_altas As Boolean = False
                Dim solo_con_alertas As Boolean = False
                conexion = New BBDD
                ' The whole batch below must run on this one connection, because its temporary
                ' tables and session variables exist only for that MySQL session.
                If conexion.isOpen = False Then conexion.abrirConexion()
                Dim r As MySqlConnector.MySqlDataReader
                ' Comprobaciones para que no salgan horas a 0 de un centro por tartar
                Dim aux_cod_centro As String = ""
                ' Joins centros_id into a comma list for SQL IN clauses without a trailing comma,
                ' so ids 3, 7 and 9 give "3,7,9". An empty list leaves the string empty, which
                ' skips both the schedule check and the centre filter.
                For i As Integer = 0 To centros_id.Count - 1
                    If i = centros_id.Count - 1 Then

                        aux_cod_centro = aux_cod_centro & centros_id(i)
                    Else
                        aux_cod_centro = aux_cod_centro & centros_id(i) & ","
                    End If
                Next
                ' Stays empty when every date of every chosen centre has a matching agreed-hours
                ' row.
                Dim centro_sin_horario As String = ""
                If aux_cod_centro <> "" Then
                    ' Crosses every date in the range with every centre, checks the company
                    ' calendar for a holiday on that date and centre, and left-joins the
                    ' horas_convenio rows valid on that date. A holiday needs a row of day type 3.
                    ' Any other day needs a row for its weekday with type 1, or a row with no
                    ' weekday and type 2. The grouping must be Extras on holidays and type-2 days,
                    ' and Convencionales otherwise. A centre-day whose hora_min stays NULL has no
                    ' matching schedule.
                    r = conexion.consulta("SELECT 
		                    ct.centro_trabajo,
		                    h.hora_min AS hora_min
                    FROM fechas AS f 
                    LEFT JOIN centros_trabajo As ct ON 1=1
                    LEFT JOIN calendarios_base As cb On cb.id_empresa = " & _id_empresa & " AND cb.anyo = YEAR(f.fecha)
                    LEFT JOIN festivos_convenio AS fc ON fc.fecha = f.fecha AND (fc.id_centro_trabajo = ct.id_centro_trabajo OR fc.id_centro_trabajo IS NULL) AND fc.id_calendario_base = cb.id_calendario_base
                    LEFT JOIN dias_semana AS d ON d.id_dia_semana = f.id_dia_semana
                    LEFT JOIN tipos_dia AS td On td.id_tipo_dia = d.id_tipo_dia
                    LEFT JOIN (
	                    SELECT
		                    hco.id_centro_trabajo,
		                    hco_d.id_dia_semana,
		                    hco.id_tipo_dia,
		                    hco.tipo_agrupacion,
		                    hco.hora_min,
		                    hco.hora_max,
			                hco.f_ini,
			                hco.f_fin
	                    FROM horas_convenio AS hco
	                    LEFT JOIN horas_convenio_dias AS hco_d ON hco_d.id_hora_conv = hco.id_hora_conv
	                    -- WHERE (hco.f_ini <= '" & fecha_inicio & "' AND (hco.f_fin >= '" & fecha_fin & "' OR hco.f_fin IS NULL))
                    ) AS h ON IF(fc.id_festivo IS NOT NULL, (h.id_dia_semana IS NULL AND h.id_tipo_dia = 3),((h.id_dia_semana = f.id_dia_semana AND h.id_tipo_dia = 1) OR (h.id_dia_semana IS NULL AND h.id_tipo_dia = 2))) AND h.id_centro_trabajo = ct.id_centro_trabajo AND h.tipo_agrupacion = IF( fc.id_festivo IS NOT NULL OR td.id_tipo_dia = 2, 'Extras', 'Convencionales')  AND h.f_ini <= f.fecha AND (h.f_fin >= f.fecha OR h.f_fin IS NULL)
                    WHERE f.fecha >= '" & fecha_inicio & "' AND f.fecha <= '" & fecha_fin & "' AND ct.id_centro_trabajo IN (" & aux_cod_centro & ") And h.hora_min Is NULL")

                    ' Each row overwrites the last, so only the last centre name read reaches the
                    ' message, while any row at all stops the report.
                    Do While r.Read
                        centro_sin_horario = r("centro_trabajo")
                    Loop
                    r.Close()
                End If
                If centro_sin_horario = "" Then
                    ' The letters are tested in the order A, B, C, J, and only the first one found
                    ' applies. A keeps contracts with no leaving date or one on or after
                    ' fecha_fin. B keeps contracts that left by fecha_fin. C only sets finiquitos,
                    ' and J only sets filtroEmpleadoAux.
                    If opciones.Contains("A") Then

                        filtroEmpleado = " WHERE (hc.f_baja IS NULL OR hc.f_baja >= '" & fecha_fin & "')"
                        solo_altas = True
                    ElseIf opciones.Contains("B") Then
                        'muestra empleados que se han dado de baja
                        filtroEmpleado = " WHERE hc.f_baja IS NOT NULL AND hc.f_baja <= '" & fecha_fin & "'"
                        solo_bajas = True
                    ElseIf opciones.Contains("C") Then
                        finiquitos = True
                    ElseIf opciones.Contains("J") Then
                        ' Excludes each employee whose TMP_informe3 rows all have cuenta_alertas =
                        ' 0. The inner query counts, per cod_empleado, the rows with a non-zero
                        ' running alert count, and employees whose count is 0 are dropped.
                        filtroEmpleadoAux = " WHERE z.cod_empleado NOT IN (SELECT DISTINCT xx.cod_empleado FROM (SELECT x.cod_empleado, SUM(IF(x.cuenta_alertas=0, 0, 1)) as cuenta_alertas FROM TMP_informe3 AS x GROUP BY x.cod_empleado) as xx WHERE xx.cuenta_alertas = 0) "
                        solo_con_alertas = True
                    End If
                    ' E and F are read independently of the letters above and can combine with any
                    ' of them.
                    If opciones.Contains("E") Then
                        detalle_teoricas = True
                    End If
                    If opciones.Contains("F") Then
                        pestaña_por_centro = True
                    End If

                    ' obtenemos el tipo de horas que tiene el convenio para crear los campos Totales en el
                    Dim wkb_xls As Workbook
                    ' Excel processes already running before the report are not ended below.
                    Dim excelPrevios = Process.GetProcessesByName("EXCEL").Select(Function(pe) pe.Id).ToList()
                    apl_xls = New Microsoft.Office.Interop.Excel.Application
                    apl_xls.ScreenUpdating = False

                    ' Every template write addresses the new workbook's sheet by the name Hoja1,
                    ' so Workbooks.Add must yield a sheet with that name.
                    wkb_xls = apl_xls.Workbooks.Add()
                    Dim f As Integer

                    ' Returns the hour type descriptions in orden sequence. The reader stays open
                    ' while the header cells are formatted and is then consumed by the loop that
                    ' writes one template row per type.
                    r = conexion.consulta("SELECT t.descripcion AS tipo_hora FROM tipos_horas as t ORDER BY t.orden ASC")

                    '|||||||||||||||||||
                    ' INFORME
                    '|||||||||||||||||||
                    ' Creamos las cabeceras donde estan por un lado los tipos de hora
                    wkb_xls.Worksheets("Hoja1").Select
                    ' Row 1 is a title band: A1:D1 and E1:F1 are merged, and E1 becomes a bold,
                    ' 12-point, centred, light grey heading.
                    wkb_xls.Worksheets("Hoja1").Range("a1:d1").Merge()
                    wkb_xls.Worksheets("Hoja1").Range("e1:f1").Merge()

                    wkb_xls.Worksheets("Hoja1").Range("b:b").font.bold = True

                    wkb_xls.Worksheets("Hoja1").Range("e1:e1").font.bold = True
                    wkb_xls.Worksheets("Hoja1").Range("e1:e1").font.size = 12
                    wkb_xls.Worksheets("Hoja1").Range("e1:e1").HorizontalAlignment = xlCenter
                    wkb_xls.Worksheets("Hoja1").Range("e1:e1").VerticalAlignment = xlCenter
                    wkb_xls.Worksheets("Hoja1").Range("e1:e1").Interior.Color = Color.LightGray

                    ' Con el detalle de horas teóricas, ponemos varias otras cabeceras
                    If detalle_teoricas Then
                        ' The theoretical-hours detail formats E3, left-aligns F4:F7, and adds a
                        ' merged, bold and centred heading at E8:H8 with F9:H12 centred below it.
                        wkb_xls.Worksheets("Hoja1").Range("e3:e3").font.bold = True
                        wkb_xls.Worksheets("Hoja1").Range("f4:f4").HorizontalAlignment = xlLeft
                        wkb_xls.Worksheets("Hoja1").Range("f5:f5").HorizontalAlignment = xlLeft
                        wkb_xls.Worksheets("Hoja1").Range("f6:f6").HorizontalAlignment = xlLeft
                        wkb_xls.Worksheets("Hoja1").Range("f7:f7").HorizontalAlignment = xlLeft
                        wkb_xls.Worksheets("Hoja1").Range("e8:h8").Merge()
                        wkb_xls.Worksheets("Hoja1").Range("e8:e8").HorizontalAlignment = xlCenter
                        wkb_xls.Worksheets("Hoja1").Range("e8:e8").VerticalAlignment = xlCenter
                        wkb_xls.Worksheets("Hoja1").Range("e8:e8").font.bold = True
                        wkb_xls.Worksheets("Hoja1").Range("f9:h9").HorizontalAlignment = xlCenter
                        wkb_xls.Worksheets("Hoja1").Range("f10:h10").HorizontalAlignment = xlCenter
                        wkb_xls.Worksheets("Hoja1").Range("f11:h11").HorizontalAlignment = xlCenter
                        wkb_xls.Worksheets("Hoja1").Range("f12:h12").HorizontalAlignment = xlCenter
                    End If

                    ' Generamos las filas por tipo de hora
                    f = 2
                    ' The block has one row per hour type, starting at row 2. With 5 types they
                    ' fill rows 2 to 6, f ends at 7 and num_tipos_hora is 5.
                    Do While r.Read
                        wkb_xls.Worksheets("Hoja1").Range("b" & f).Value = r("tipo_hora")
                        wkb_xls.Worksheets("Hoja1").Range("c" & f).Value = 0
                        f += 1
                    Loop
                    Dim num_tipos_hora As Integer = f - 2

                    ' Names the template block horas_empleado, title row included, so 5 types give
                    ' A1:P6. Excel grows a named range when whole rows are inserted inside it, and
                    ' that happens at row 4 when extras are split and the block reaches that row.
                    wkb_xls.Worksheets("Hoja1").Range("a1:p" & (f - 1)).Name = "horas_empleado"

                    r.Close()
                    ' The same comma joining is used for contribution account ids here and for
                    ' employee ids below.
                    Dim filtroCuentas As String = ""
                    For i As Integer = 0 To cc_id.Count - 1
                        If i = cc_id.Count - 1 Then
                            filtroCuentas = filtroCuentas & cc_id(i)
                        Else
                            filtroCuentas = filtroCuentas & cc_id(i) & ","
                        End If
                    Next
                    Dim filtroEmpleados As String = ""
                    For i As Integer = 0 To empleados_id.Count - 1
                        If i = empleados_id.Count - 1 Then
                            filtroEmpleados = filtroEmpleados & empleados_id(i)
                        Else
                            filtroEmpleados = filtroEmpleados & empleados_id(i) & ","
                        End If
                    Next
                    ' filtroWheres is placed after filtroEmpleado in the TMP_informe query. For
                    ' that reason each opening clause starts with WHERE only when filtroEmpleado
                    ' is empty, and with AND otherwise.
                    Dim filtroWheres As String = ""
                    Dim filtroWheres2 As String = ""
                    Dim filtroWheres3 As String = ""
                    If aux_cod_centro <> "" Then
                        If filtroEmpleado = "" Then
                            ' The centre clause opens a parenthesis. It closes that parenthesis
                            ' itself only when no accounts are chosen; otherwise the account
                            ' clause closes it with its second ")". Centres 3,7 and account 2,
                            ' with neither A nor B set, give " WHERE (cct.id_centro_trabajo
                            ' IN(3,7)  AND cc.id_cuenta_cotizacion IN(2)) ".
                            filtroWheres = filtroWheres & " WHERE (cct.id_centro_trabajo IN(" & aux_cod_centro & ")" & IIf(filtroCuentas = "", ")", "") & " "
                        Else
                            filtroWheres = filtroWheres & " AND (cct.id_centro_trabajo IN(" & aux_cod_centro & ") " & IIf(filtroCuentas = "", ")", "") & " "
                        End If
                        filtroWheres2 = filtroWheres2 & " AND hc.id_centro_trabajo IN(" & aux_cod_centro & ") "
                        filtroWheres3 = filtroWheres3 & " AND cct.id_centro_trabajo IN(" & aux_cod_centro & ") "
                    End If
                    If filtroCuentas <> "" Then
                        If filtroWheres <> "" Then
                            filtroWheres = filtroWheres & " AND cc.id_cuenta_cotizacion IN(" & filtroCuentas & ")) "
                        Else
                            If filtroEmpleado = "" Then
                                filtroWheres = filtroWheres & " WHERE cc.id_cuenta_cotizacion IN(" & filtroCuentas & ") "
                            Else
                                filtroWheres = filtroWheres & " AND cc.id_cuenta_cotizacion IN(" & filtroCuentas & ") "
                            End If
                        End If
                    End If

                    ' By this point the centre and account group is already closed, so the
                    ' employee clause is ANDed outside it.
                    If filtroEmpleados <> "" Then
                        If filtroWheres <> "" Then
                            filtroWheres = filtroWheres & " AND hc.cod_empleado IN(" & filtroEmpleados & ") "
                        Else
                            If filtroEmpleado = "" Then
                                filtroWheres = filtroWheres & " WHERE hc.cod_empleado IN(" & filtroEmpleados & ") "
                            Else
                                filtroWheres = filtroWheres & " AND hc.cod_empleado IN(" & filtroEmpleados & ") "
                            End If

                        End If
                    End If

                    ' The company and delegation restriction is always appended, so filtroWheres
                    ' never ends empty. Rows must belong to _id_empresa and to a contribution
                    ' account that has no delegation or a delegation linked to _auth_id in
                    ' relacion_empleado_delegacion.
                    If filtroWheres <> "" Then
                        filtroWheres = filtroWheres & " AND empre.id_empresa = " & _id_empresa & " AND (ccc.id_delegacion In (Select id_delegacion FROM relacion_empleado_delegacion WHERE cod_empleado = " & _auth_id & ")  OR ccc.id_delegacion IS NULL) "
                    Else
                        If filtroEmpleado = "" Then
                            filtroWheres = filtroWheres & " WHERE empre.id_empresa = " & _id_empresa & " AND (ccc.id_delegacion In (Select id_delegacion FROM relacion_empleado_delegacion WHERE cod_empleado = " & _auth_id & ")  OR ccc.id_delegacion IS NULL) "
                        Else
                            filtroWheres = filtroWheres & " AND empre.id_empresa = " & _id_empresa & " AND (ccc.id_delegacion In (Select id_delegacion FROM relacion_empleado_delegacion WHERE cod_empleado = " & _auth_id & ")  OR ccc.id_delegacion IS NULL) "
                        End If
                    End If


                    ' The sort order drives both the SQL running totals, which restart when
                    ' id_historico_contrato changes between consecutive rows, and the row loop
                    ' below, which reacts to changes of employee, contract and centre. With F, or
                    ' for any company other than 1, rows are grouped by centre first. Company 1
                    ' without F groups by contribution account instead. The w. prefix is dropped
                    ' for TMP_informe and turned into z. for the later steps.
                    Dim order_by_aux As String = ""
                    If pestaña_por_centro Then
                        If _id_empresa = 1 Then
                            order_by_aux = "w.centro_trabajo ASC, w.centro_cotizacion ASC, w.f_fin_contrato ASC, w.cod_empleado ASC, w.nombre_trabajador ASC, w.fecha ASC, w.fila ASC "
                        Else
                            order_by_aux = "w.centro_trabajo ASC, w.f_fin_contrato ASC, w.cod_RRHH ASC, w.nombre_trabajador ASC, w.cod_empleado ASC, w.fecha ASC, w.fila ASC "
                        End If
                    Else
                        If _id_empresa = 1 Then
                            order_by_aux = "w.cuenta_cotizacion ASC, w.f_fin_contrato ASC, w.cod_empleado ASC, w.nombre_trabajador ASC, w.fecha ASC, w.fila ASC "
                        Else
                            order_by_aux = "w.centro_trabajo ASC, w.f_fin_contrato ASC, w.cod_RRHH ASC, w.nombre_trabajador ASC, w.cod_empleado ASC, w.fecha ASC, w.fila ASC "
                        End If

                    End If

                    ' TMP_informe2 total horas trabajador
                    Dim query As String = "SET collation_connection = 'latin1_spanish_ci'; DROP TABLE IF EXISTS TMP_informe;
CREATE TEMPORARY TABLE TMP_informe
SELECT
IFNULL( ct.id_centro_trabajo, 0 ) AS id_centro_trabajo,
IFNULL( ct.centro_trabajo, 'Sin Centro Trabajo' ) AS centro_trabajo,
IFNULL( cc.id_centro_cotizacion, 0 ) AS id_centro_cotizacion,
IFNULL( cc.centro_cotizacion, 'Desconocida' ) AS centro_cotizacion,
IFNULL( ccc.id_cuenta_cotizacion, 0 ) AS id_cuenta_cotizacion,
IFNULL( ccc.cuenta_cotizacion, 'Desconocida' ) AS cuenta_cotizacion,
hc.id_historico_contrato,
hc.f_alta AS f_alta_contrato,
hc.porcentaje_jornada,
IF(hc.f_baja > '" & fecha_fin & "', NULL, hc.f_baja ) AS f_fin_contrato,
e_p.cod_empleado,
e_p.cod_RRHH,
UPPER( CONCAT( IFNULL( e_p.cod_RRHH, '' ), ' ', e_p.apellidos, ', ', e_p.nombre ) ) AS titulo_trabajador,
UPPER( CONCAT( e_p.apellidos, ', ', e_p.nombre ) ) AS nombre_trabajador,
f.fecha,
f.dia_sem,
GROUP_CONCAT(
DISTINCT CONCAT(
a.asunto,
IF(su.siglas_prev <> '' OR su.subasunto <> 0 OR su.siglas_post <> '',CONCAT( '-', su.siglas_prev, IF ( su.subasunto <> 0, su.subasunto, '' ), su.siglas_post ),'' ))) AS asuntos,
GROUP_CONCAT( DISTINCT IF( a.f_cierre > f.fecha OR a.f_cierre IS NULL, 'Abierto', IF(a.estado_asunto_libro <> 'Cerrado', 'Abierto', 'Cerrado'))) AS estados_asuntos_libro,
th.orden AS fila,
ah.tipo_agrupacion,
th.campo_vista AS tipo_hora,
f.Convencionales_min,
f.Convencionales_max,
f.Extras_min,
f.Extras_max,
f.is_laborable,
f.is_festivo,
f.id_tipo_dia,
GROUP_CONCAT( DISTINCT hp.id_hist_picaje ) AS ids_hist_picaje,
dp.id_tipo_hora,
SUM(IF(ct.dividir_horas_extras = 1 AND dp.id_tipo_hora = 2 AND dp.horas > 2, 2, dp.horas)) AS horas,
SUM(IF(ct.dividir_horas_extras = 1 AND dp.id_tipo_hora = 2 AND dp.horas > 2, dp.horas-2, 0)) AS horas_2,
IFNULL( t.Convencionales, 0 ) AS total_convencionales_empleado,
IFNULL( t.Extras, 0 ) AS total_extras_empleado,
IF(f.is_laborable = 1 AND IFNULL( t.Convencionales, 0 ) = 0 AND IFNULL( t.Extras, 0 ) = 0,'G',
IF(f.is_laborable = 0 AND IFNULL( t.Convencionales, 0 ) > 0,'A',
IF(IFNULL( t.Convencionales, 0 ) < ( f.Convencionales_min * ( hc.porcentaje_jornada / 100 ) ),'D',
IF(ah.tipo_agrupacion = 'Convencionales' AND IFNULL( t.Convencionales, 0 ) > ( f.Convencionales_max * ( hc.porcentaje_jornada / 100 ) ),'C',
IF(ah.tipo_agrupacion = 'Extras' AND IFNULL( t.Extras, 0 ) < f.Extras_min, 'H', IF ( ah.tipo_agrupacion = 'Extras' AND IFNULL( t.Extras, 0 ) > f.Extras_max,'I',
IF(GROUP_CONCAT( DISTINCT hp.id_hist_picaje ) IS NOT NULL AND hc.id_historico_contrato IS NULL,'E',
IF(GROUP_CONCAT( DISTINCT IF ( a.f_cierre > f.fecha OR a.f_cierre IS NULL, 'Abierto', IF(a.estado_asunto_libro <> 'Cerrado', 'Abierto', 'Cerrado') ) ) LIKE '%Cerrado%','B',NULL)))))))) AS cod_alerta,
ct.dividir_horas_extras
FROM(
SELECT
s.fecha,
s.dia_sem,
s.id_centro_trabajo,
s.is_laborable,
s.is_festivo,
s.id_tipo_dia,
SUM( IF ( s.tipo_agrupacion = 'Convencionales', s.hora_min, 0 )) AS Convencionales_min,
SUM( IF ( s.tipo_agrupacion = 'Convencionales', s.hora_max, 0 )) AS Convencionales_max,
SUM( IF ( s.tipo_agrupacion = 'Extras', s.hora_min, 0 )) AS Extras_min,
SUM( IF ( s.tipo_agrupacion = 'Extras', s.hora_max, 0 )) AS Extras_max 
FROM(
SELECT 
		f.fecha,
		d.nombre_corto AS dia_sem,
		IF( fc.id_festivo IS NOT NULL, 0, td.is_laborable) As is_laborable,
		IF( fc.id_festivo IS NOT NULL, 1, 0) AS is_festivo,
		IF( fc.id_festivo IS NOT NULL, 3, td.id_tipo_dia) AS id_tipo_dia,
		ct.id_centro_trabajo,
		h.tipo_agrupacion,
		IFNULL(h.hora_min, s_def.hora_min) AS hora_min,
		IFNULL(h.hora_max, s_def.hora_max)AS hora_max
FROM fechas AS f 
LEFT JOIN centros_trabajo As ct ON 1=1
LEFT JOIN calendarios_base As cb On cb.id_empresa = " & _id_empresa & " AND cb.anyo = YEAR(f.fecha)
LEFT JOIN festivos_convenio AS fc ON fc.fecha = f.fecha AND (fc.id_centro_trabajo = ct.id_centro_trabajo OR fc.id_centro_trabajo IS NULL) AND fc.id_calendario_base = cb.id_calendario_base
LEFT JOIN dias_semana AS d ON d.id_dia_semana = f.id_dia_semana
LEFT JOIN tipos_dia AS td On td.id_tipo_dia = d.id_tipo_dia
LEFT JOIN (
	SELECT
		hco.id_centro_trabajo,
		hco_d.id_dia_semana,
		hco.id_tipo_dia,
		hco.tipo_agrupacion,
		hco.hora_min,
		hco.hora_max,
	    hco.f_ini,
	    hco.f_fin
	FROM horas_convenio AS hco
	LEFT JOIN horas_convenio_dias AS hco_d ON hco_d.id_hora_conv = hco.id_hora_conv
) AS h ON IF(fc.id_festivo IS NOT NULL, (h.id_dia_semana IS NULL AND h.id_tipo_dia = 3),((h.id_dia_semana = f.id_dia_semana AND h.id_tipo_dia = 1) OR (h.id_dia_semana IS NULL AND h.id_tipo_dia = 2))) AND h.id_centro_trabajo = ct.id_centro_trabajo AND h.f_ini <= f.fecha AND (h.f_fin >= f.fecha OR h.f_fin IS NULL)
LEFT JOIN (
	SELECT
		hco_def.id_centro_trabajo,
		hco_def_d.id_dia_semana,
		hco_def.id_tipo_dia,
		hco_def.tipo_agrupacion,
		hco_def.hora_min,
		hco_def.hora_max,
		hco_def.f_ini,
		hco_def.f_fin
	FROM horas_convenio AS hco_def
	INNER JOIN horas_convenio_dias AS hco_def_d ON hco_def_d.id_hora_conv = hco_def.id_hora_conv
) AS s_def ON IF(fc.id_festivo IS NOT NULL, (s_def.id_dia_semana IS NULL AND s_def.id_tipo_dia = 3),((s_def.id_dia_semana = f.id_dia_semana AND s_def.id_tipo_dia = 1) OR (s_def.id_dia_semana IS NULL AND s_def.id_tipo_dia = 2))) AND s_def.id_centro_trabajo IS NULL  AND s_def.f_ini <= f.fecha AND (s_def.f_fin >= f.fecha OR s_def.f_fin IS NULL)
WHERE f.fecha >= '" & fecha_inicio & "' AND f.fecha <= '" & fecha_fin & "'
GROUP BY f.fecha, ct.id_centro_trabajo, h.tipo_agrupacion ) AS s 
GROUP BY s.fecha, s.id_centro_trabajo
 ) AS f
INNER JOIN contratos_centros_trabajo AS cct ON cct.id_centro_trabajo = f.id_centro_trabajo 
AND cct.f_inicio <= f.fecha 
AND ( f.fecha <= cct.f_fin OR cct.f_fin IS NULL )
INNER JOIN historico_contratos AS hc ON hc.id_historico_contrato = cct.id_historico_contrato 
AND hc.f_alta <= f.fecha 
AND ( f.fecha <= hc.f_baja OR hc.f_baja IS NULL )
LEFT JOIN centros_cotizacion AS cc ON cc.id_centro_cotizacion = hc.id_centro_cotizacion
LEFT JOIN cuentas_cotizacion AS ccc ON ccc.id_cuenta_cotizacion = cc.id_cuenta_cotizacion
LEFT JOIN empleados AS ec ON ec.cod_empleado = hc.cod_empleado
LEFT JOIN historico_picajes AS hp ON f.fecha = hp.f_picaje 
AND hp.id_historico_contrato = hc.id_historico_contrato
LEFT JOIN empleados AS e_p ON hc.cod_empleado = e_p.cod_empleado
LEFT JOIN desglose_picaje AS dp ON dp.id_historico_picaje = hp.id_hist_picaje
LEFT JOIN tipos_horas AS th ON dp.id_tipo_hora = th.id_tipo_hora
LEFT JOIN agrupacion_tipos_horas AS ah ON th.id_agrupacion_tipo_hora = ah.id_agrupacion_horas
LEFT JOIN subasuntos AS su ON su.id_subasunto = hp.id_subasunto
LEFT JOIN asuntos AS a ON a.id_asunto = su.id_asunto
LEFT JOIN centros_trabajo AS ct ON ct.id_centro_trabajo = cct.id_centro_trabajo
LEFT JOIN empresas AS empre ON empre.cod_empresa = IFNULL( ct.cod_empresa, cc.cod_empresa )
LEFT JOIN (
SELECT
hp.f_picaje,
cct.id_centro_trabajo,
e_p.cod_RRHH,
SUM( IF ( ah.tipo_agrupacion = 'Convencionales', dp.horas, 0 ) ) AS Convencionales,
SUM( IF ( ah.tipo_agrupacion = 'Extras', dp.horas, 0 ) ) AS Extras 
FROM
historico_picajes AS hp
LEFT JOIN historico_contratos AS hcp ON hp.id_historico_contrato = hcp.id_historico_contrato
LEFT JOIN contratos_centros_trabajo AS cct ON cct.id_historico_contrato = hcp.id_historico_contrato 
AND cct.f_inicio <= hp.f_picaje 
AND ( hp.f_picaje <= cct.f_fin OR cct.f_fin IS NULL )
LEFT JOIN centros_cotizacion AS cc ON cc.id_centro_cotizacion = hcp.id_centro_cotizacion
LEFT JOIN desglose_picaje AS dp ON dp.id_historico_picaje = hp.id_hist_picaje
LEFT JOIN empleados AS e_p ON hcp.cod_empleado = e_p.cod_empleado
LEFT JOIN tipos_horas AS th ON dp.id_tipo_hora = th.id_tipo_hora
LEFT JOIN agrupacion_tipos_horas AS ah ON th.id_agrupacion_tipo_hora = ah.id_agrupacion_horas
-- LEFT JOIN contratos AS c ON c.cod_contrato = hcp.id_contrato 
WHERE hp.f_picaje >= '" & fecha_inicio & "' 
AND hp.f_picaje <= '" & fecha_fin & "' 
GROUP BY hp.f_picaje, e_p.cod_empleado) AS t ON f.id_centro_trabajo = t.id_centro_trabajo AND f.fecha = t.f_picaje AND e_p.cod_RRHH = t.cod_RRHH " & filtroEmpleado & " " & filtroWheres & " GROUP BY ccc.id_cuenta_cotizacion, cc.id_centro_cotizacion, ct.id_centro_trabajo, f.fecha, e_p.cod_RRHH, dp.id_tipo_hora ORDER BY " & order_by_aux.Replace("w.", "") & ";

SET @contrato_ant :=- 1;
SET @dia_ant :=- 1;
SET @dias_lab := 0;
SET @total_horas_conv_emple := 0;
SET @total_horas_ext_emple := 0;
SET @cuenta_alertas := 0;
SET @total_horas_conv_teoricas_min := 0;
SET @total_horas_conv_teoricas_max := 0;
SET @total_horas_ext_teoricas_min := 0;
SET @total_horas_ext_teoricas_max := 0;

DROP TABLE IF EXISTS TMP_informe2;
CREATE TEMPORARY TABLE TMP_informe2
SELECT
w.*,
@total_horas_conv_emple :=
IF(w.id_historico_contrato = @contrato_ant OR @contrato_ant = - 1,
IF(( w.tipo_agrupacion = 'Convencionales' OR w.tipo_agrupacion IS NULL ),
@total_horas_conv_emple + IFNULL( w.horas, 0.0 ),
@total_horas_conv_emple + 0.0),
IF( w.tipo_agrupacion = 'Convencionales', IFNULL( w.horas, 0 ), 0 )) AS total_horas_conv_emple,
@total_horas_ext_emple :=
IF(w.id_historico_contrato = @contrato_ant OR @contrato_ant = - 1,
IF(( w.tipo_agrupacion = 'Extras' OR w.tipo_agrupacion IS NULL ),
@total_horas_ext_emple + IFNULL( w.horas, 0.0 ) + IFNULL( w.horas_2, 0.0 ),
@total_horas_ext_emple + 0.0 ),
IF( w.tipo_agrupacion = 'Extras', IFNULL( w.horas, 0 ), 0 ) ) AS total_horas_ext_emple,
@dias_lab :=
IF(( w.id_historico_contrato = @contrato_ant OR @contrato_ant = - 1 ),
IF(w.is_laborable = 1 AND ( DAY ( w.fecha ) <> @dia_ant ),@dias_lab + 1,@dias_lab + 0 ),
IF(w.is_laborable = 1 AND ( DAY ( w.fecha ) <> @dia_ant ),1,
IF( w.is_laborable = 1, 1, 0 ) ) ) AS total_dias_lab,
@total_horas_conv_teoricas_min :=
IF(w.id_historico_contrato = @contrato_ant OR @contrato_ant = - 1,
IF(( DAY ( w.fecha ) <> @dia_ant ),
@total_horas_conv_teoricas_min + ( IFNULL( w.Convencionales_min, 0.0 ) * ( w.porcentaje_jornada / 100 ) ),
@total_horas_conv_teoricas_min + 0.0 ),
( IFNULL( w.Convencionales_min, 0.0 ) * ( w.porcentaje_jornada / 100 ))) AS total_horas_conv_teoricas_min,
@total_horas_conv_teoricas_max :=
IF(w.id_historico_contrato = @contrato_ant OR @contrato_ant = - 1,
IF(( DAY ( w.fecha ) <> @dia_ant ),
@total_horas_conv_teoricas_max + ( IFNULL( w.Convencionales_max, 0.0 ) * ( w.porcentaje_jornada / 100 ) ),
@total_horas_conv_teoricas_max + 0.0 
),( IFNULL( w.Convencionales_max, 0.0 ) * ( w.porcentaje_jornada / 100 ))) AS total_horas_conv_teoricas_max,
@total_horas_ext_teoricas_min :=
IF(w.id_historico_contrato = @contrato_ant OR @contrato_ant = - 1,
IF(( DAY ( w.fecha ) <> @dia_ant ),
@total_horas_ext_teoricas_min + IFNULL( w.Extras_min, 0.0 ),
@total_horas_ext_teoricas_min + 0.0 ),
IFNULL( w.Extras_min, 0 )) AS total_horas_ext_teoricas_min,
@total_horas_ext_teoricas_max := IF(w.id_historico_contrato = @contrato_ant OR @contrato_ant = - 1, IF(( DAY ( w.fecha ) <> @dia_ant ),@total_horas_ext_teoricas_max + IFNULL( w.Extras_max, 0.0 ),@total_horas_ext_teoricas_max + 0.0 ),IFNULL( w.Extras_max, 0 )) AS total_horas_ext_teoricas_max,
IF( w.cod_alerta IN ( 'G', 'D', 'C', 'H', 'I' ), 1, 0 ) AS dias_alerta_por_horas,
@cuenta_alertas := IF(w.id_historico_contrato = @contrato_ant OR @contrato_ant = - 1,IF(IF( w.cod_alerta IN ( 'A', 'G', 'D', 'C', 'H', 'I' ), 1, 0 ) = 1,@cuenta_alertas + 1,@cuenta_alertas + 0), IF(IF( w.cod_alerta IN ( 'A','G', 'D', 'C', 'H', 'I' ), 1, 0 ) = 1,1,IF(IF( w.cod_alerta IN ( 'A','G', 'D', 'C', 'H', 'I' ), 1, 0 ) = 1,1,0))) AS cuenta_alertas,
@dia_ant := DAY ( w.fecha ) AS fecha2,
@contrato_ant := w.id_historico_contrato AS id_historico_contrato2 
FROM TMP_informe AS w
ORDER BY " & order_by_aux & ";

DROP TABLE IF EXISTS TMP_informe3;
CREATE TEMPORARY TABLE TMP_informe3
SELECT
z.*,
CONCAT( z.fecha, '-', al.descripcion ) AS alerta
FROM
TMP_informe2 AS z
LEFT JOIN alertas_picajes AS al ON al.cod_alerta = z.cod_alerta 
ORDER BY " & order_by_aux.Replace("w.", "z.") & ";

SET @alerta := '';
SET @cont_aux := -1;

SELECT
z.*,
@alerta := IF(z.id_historico_contrato = @cont_aux OR @cont_aux = - 1,
IF(z.alerta IS NOT NULL,
IF(@alerta = '',
IF(INSTR(@alerta, z.alerta ) > 0,CONCAT( @alerta, '' ),CONCAT( @alerta, z.alerta )),
IF(INSTR(@alerta, z.alerta ) > 0,CONCAT( @alerta, '' ),CONCAT( @alerta, ', ', z.alerta ))
), @alerta),
IF( z.alerta IS NOT NULL, z.alerta, '' )) AS alerta_concat,
@cont_aux := z.id_historico_contrato2
FROM TMP_informe3 AS z " & filtroEmpleadoAux & "
ORDER BY " & order_by_aux.Replace("w.", "z.") & ";"

                    ' TMP_informe pairs each date and centre with its agreed minimum and maximum
                    ' hours. These come from the centre's horas_convenio rows, or from rows with
                    ' no centre when the centre has none. It then joins the contracts active in
                    ' that centre on that date and their punches, giving one row per account,
                    ' contribution centre, work centre, date, cod_RRHH and hour type. Where
                    ' dividir_horas_extras = 1, a type-2 entry over 2 hours is split, so 3.5 hours
                    ' give horas 2 and horas_2 1.5. f_fin_contrato is NULL when the leaving date
                    ' falls after fecha_fin.
                    r = conexion.consulta(query)

                    ' TMP_informe3 adds alerta as the date, "-" and the description from
                    ' alertas_picajes. The closing SELECT builds alerta_concat for each contract
                    ' by appending, after ", ", each alert text not already contained in it, so
                    ' the contract's last row holds the whole list. Only that SELECT yields rows,
                    ' and those are the rows the table loads.
                    Dim datos As New DataTable()

                    datos.Load(r)

                    Dim len As Integer = datos.Rows.Count

                    ' fila and fila_finiquitos start at row 3 and are handed to insertar_centro
                    ' and insertar_empleado. centro_act, cod_emp_act and id_contrato start at "0",
                    ' which means no row has been seen yet.
                    Dim fila As Long = 3


                    Dim fila_finiquitos As Long = 3
                    Dim centro_act As String = "0"
                    Dim cod_emp_act As String = "0"

                    Dim id_contrato As String = "0"

                    Dim nombre_hoja_centro As String = ""
                    Dim nombre_hoja_principal As String = ""


                    '|||||||||||||||||||
                    'FILAS DE HORAS
                    '|||||||||||||||||||
                    Dim progreso As Double = 0
                    ' Each row adds 100 / len rounded to 5 decimals, so the sum can overshoot: 6
                    ' rows add 16.66667 each and end at 100.00002, hence the cap below. With no
                    ' rows the division gives infinity, but the loop never runs.
                    Dim incremento As Double = Math.Round(100 / len, 5, MidpointRounding.AwayFromZero)


                    Dim contador_lin As Integer = 0

                    Dim fin_informe As Boolean = False




                    loader.loader.Text = "Generando..."

                    If len > 0 Then
                        For Each x As DataRow In datos.Rows

                            ' Only the first row's dividir_horas_extras decides for the whole
                            ' workbook. When it is not 0, B3, which holds the second hour type, is
                            ' relabelled and a new row 4 is inserted into the template before any
                            ' hours are written.
                            If contador_lin = 0 Then
                                If x.Item("dividir_horas_extras") <> "0" Then
                                    wkb_xls.Worksheets("Hoja1").Range("B3") = "Extras 1 y 2"
                                    wkb_xls.Worksheets("Hoja1").Range("A4").EntireRow.Insert
                                    wkb_xls.Worksheets("Hoja1").Range("B4") = "Extras 3"
                                End If

                            End If

                            ' A change of cod_RRHH, with NULL compared as "-1", or a change of
                            ' contract closes the previous employee. The exception is the first
                            ' row, where cod_emp_act is still "0". The previous row is passed
                            ' because it carries that contract's final running totals. This step
                            ' comes before the centre switch below, so nombre_hoja_centro still
                            ' names that employee's sheet.
                            If (IIf(IsDBNull(x.Item("cod_RRHH")), "-1", x.Item("cod_RRHH")) <> cod_emp_act Or x.Item("id_historico_contrato") <> id_contrato) And cod_emp_act <> "0" Then

                                ' fin_informe is True only when the finished contract left on or
                                ' before fecha_fin, because f_fin_contrato is NULL otherwise.
                                If IsDBNull(datos.Rows(contador_lin - 1).Item("f_fin_contrato")) Then
                                    fin_informe = False
                                Else
                                    fin_informe = True
                                End If
                                insertar_empleado(wkb_xls, nombre_hoja_centro, fila, fila_finiquitos, datos.Rows(contador_lin - 1), num_tipos_hora, detalle_teoricas, finiquitos, fin_informe, pestaña_por_centro)

                                insertar_hora(wkb_xls, x)

                            Else

                                insertar_hora(wkb_xls, x)

                            End If

                            ' A centre sheet is created for the first centre and, only with option
                            ' F, for every later centre. Otherwise all centres go to the first
                            ' sheet, whose name nombre_hoja_principal keeps so it can be made the
                            ' active sheet before saving.
                            If x.Item("id_centro_trabajo") <> centro_act Then
                                ' Before the next centre starts, the previous centre's sheet, and
                                ' with finiquitos its settlement sheet, get A1 as the active cell.
                                If centro_act <> "0" Then
                                    wkb_xls.Worksheets(nombre_hoja_centro).Select
                                    wkb_xls.Worksheets(nombre_hoja_centro).Range("a1").Select

                                    ' With F each centre has its own "Fiq " sheet. Without F, a
                                    ' single Finiquitos sheet is shared.
                                    If finiquitos And pestaña_por_centro Then
                                        wkb_xls.Worksheets("Fiq " & nombre_hoja_centro).Select
                                        wkb_xls.Worksheets("Fiq " & nombre_hoja_centro).Range("a1").Select
                                    ElseIf (finiquitos And Not pestaña_por_centro) Then
                                        wkb_xls.Worksheets("Finiquitos").Select
                                        wkb_xls.Worksheets("Finiquitos").Range("a1").Select

                                    End If

                                End If
                                If centro_act = "0" Then
                                    nombre_hoja_centro = insertar_centro(wkb_xls, x, finiquitos, pestaña_por_centro, fila, fila_finiquitos, solo_bajas)
                                    nombre_hoja_principal = nombre_hoja_centro
                                Else
                                    If pestaña_por_centro Then
                                        nombre_hoja_centro = insertar_centro(wkb_xls, x, finiquitos, pestaña_por_centro, fila, fila_finiquitos, solo_bajas)

                                    End If
                                End If
                            End If




                            ' Stored after the checks so the next row is compared with this one.
                            ' cod_RRHH is stored with NULL mapped to "-1", as in the comparison
                            ' above.
                            centro_act = x.Item("id_centro_trabajo")
                            id_contrato = x.Item("id_historico_contrato")
                            cod_emp_act = IIf(IsDBNull(x.Item("cod_RRHH")), "-1", x.Item("cod_RRHH"))
                            progreso = progreso + incremento
                            If progreso > 100 Then
                                loader.loader.Value = 100
                            Else
                                loader.loader.Value = progreso
                            End If
                            loader.loader.Text = loader.loader.Value & "%"
                            contador_lin = contador_lin + 1
                        Next

                        ' The loop only writes an employee when the next one starts, so the last
                        ' employee is written here from the final row.
                        If IsDBNull(datos.Rows(contador_lin - 1).Item("f_fin_contrato")) Then
                            fin_informe = False
                        Else
                            fin_informe = True

                        End If

                        insertar_empleado(wkb_xls, nombre_hoja_centro, fila, fila_finiquitos, datos.Rows(contador_lin - 1), num_tipos_hora, detalle_teoricas, finiquitos, fin_informe, pestaña_por_centro)

                        ' Hoja1 is only the template. Very hidden keeps it out of view and off
                        ' Excel's Unhide list in the saved file.
                        wkb_xls.Worksheets("Hoja1").Visible = XlSheetVisibility.xlSheetVeryHidden

                        ' Each generated sheet is selected in turn so that A1 is its active cell.
                        ' The first centre's sheet is selected last and is the active sheet when
                        ' the file is saved.
                        wkb_xls.Worksheets(nombre_hoja_centro).Select
                        wkb_xls.Worksheets(nombre_hoja_centro).Range("a1").Select

                        If finiquitos And pestaña_por_centro Then
                            wkb_xls.Worksheets("Fiq " & nombre_hoja_centro).Select
                            wkb_xls.Worksheets("Fiq " & nombre_hoja_centro).Range("a1").Select

                        ElseIf (finiquitos And Not pestaña_por_centro) Then
                            wkb_xls.Worksheets("Finiquitos").Select
                            wkb_xls.Worksheets("Finiquitos").Range("a1").Select

                        End If
                        wkb_xls.Worksheets(nombre_hoja_principal).select
                        wkb_xls.Worksheets(nombre_hoja_principal).Range("a1").Select

                        wkb_xls.SaveAs(folder & "\" & nombre_fichero & ".xlsx")
                        abrirCarpeta(folder)

                        tool.log(_auth_id, "", "Info", "El informe " & nombre_fichero & " se ha generado correctamente", "", True)
                        ' Alerts are switched off before Close so no prompt can block the hidden
                        ' Excel instance.
                        apl_xls.DisplayAlerts = False

                        wkb_xls.Close()

                        ' Setting the references to Nothing keeps the Finally block, which tests
                        ' apl_xls, from quitting Excel a second time.
                        ReleaseComObject(wkb_xls)
                        wkb_xls = Nothing

                        apl_xls.Quit()
                        ReleaseComObject(apl_xls)
                        apl_xls = Nothing

                        r.Close()
                        ' CERRAMOS APLICACIÓN

                        ' CERRAMOS PROCESOS DE APLICACIÓN

                        cerrarExcelOcultos(excelPrevios)

                    Else
                        ' With no rows the workbook is closed unsaved, Excel is shut the same way,
                        ' and the user is told there is nothing to show.
                        apl_xls.DisplayAlerts = False
                        wkb_xls.Close()

                        ReleaseComObject(wkb_xls)
                        wkb_xls = Nothing

                        apl_xls.Quit()
                        ReleaseComObject(apl_xls)
                        apl_xls = Nothing

                        cerrarExcelOcultos(excelPrevios)
                        MsgBox("No hay datos que mostrar", MsgBoxStyle.Information)

                    End If
                    loader.loader.Text = "Completado."
                    conexion.cerrarConexion()
                    loader.Close()
                    final = "0"
                Else
                    ' Excel was never started on this path, so apl_xls is Nothing and the Finally
                    ' block only closes the connection again.
                    MsgBox("No se puede generar informe porque estos centros estan sin horario: " & centro_sin_horario, MsgBoxStyle.Critical)
                    loader.Close()
                    conexion.cerrarConexion()


                End If

            Catch ex As MySqlConnector.MySqlException
                ' MySQL errors go to err.getError with the server error number, while other
                ' exceptions pass 0. In both cases the message is also returned.
                MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Informe Nóminas", Nothing, Nothing, ex.Number), MsgBoxStyle.Critical)
                loader.Close()
                final = ex.Message
            Catch ex As Exception
                loader.Close()
                MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Informe Nóminas", Nothing, Nothing, 0), MsgBoxStyle.Critical)
                final = ex.Message
            Finally
                ' After an error part-way Excel, the connection and its reader are still open;
                ' all are already released on the normal paths.
                If apl_xls IsNot Nothing Then
                    apl_xls.DisplayAlerts = False
                    apl_xls.Quit()
                    ReleaseComObject(apl_xls)
                End If
                If conexion IsNot Nothing Then conexion.cerrarConexion()
            End Try
        Else
            Dim mensaje As String = ""
            If nombre_fichero = "-1" Then
                mensaje = ""
            Else
                mensaje = "No se ha generado el informe nombre incorrecto"
            End If
            final = mensaje
        End If

        Return final


    End Function

End Class
