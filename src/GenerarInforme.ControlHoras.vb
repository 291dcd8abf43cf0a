' Builds an hours-control Excel report. It first asks for a file name, then turns the selected
' centre, account, employee and subject ids into quoted SQL lists. It then queries one row per
' clock-in record, with that record's hours summed by hour type, and writes the rows to a hidden
' Excel workbook grouped by contribution centre and work centre. Rows are buffered in a large
' object array and handed to insertar_centro_control_horas one group at a time; each call returns
' the sheet name used by the next call. A progress form is shown throughout, and afterwards the
' workbook is saved, Excel is closed and its hidden processes are ended.
Imports System.IO
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices
Imports MySqlConnector
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Partial Public Class GenerarInforme

#Region "Generar Excel Con el control de horas"

    ''' <summary>
    ''' Returns "0" when the report ran, including when there was no data. It returns the exception
    ''' message after a general error, and "" when the name prompt returns "-1". After a
    ''' MySqlException respuesta is never assigned, so the result is Nothing.
    ''' </summary>
    Public Function Generar_control_horas() As String

        Dim respuesta As String
        ' Set from option "F". It means one sheet per centre, and it also restarts the row counter
        ' on each new sheet.
        Dim pestaña_por_centro As Boolean = False
        ' "0" means no group has been seen yet. Afterwards it holds the
        ' "centro_cotizacion#centro_trabajo" key of the group being buffered.
        Dim clave_centro As String = "0"

        ' Se crea la carpeta Informes en Documentos
        Dim ruta As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Cybenor\Informes"
        ' CreateDirectory also creates the intermediate folder if it is missing.
        If Not Directory.Exists(ruta) Then
            Directory.CreateDirectory(ruta)
        End If

        Dim nombre As String

        ' comprobarNombre returns "" when the file already exists, so the prompt repeats with a
        ' different message until it returns a new name or "-1".
        nombre = comprobarNombre(ruta, nombreFichero, "Nombre del fichero")
        While nombre = ""
            nombre = comprobarNombre(ruta, nombreFichero, "El fichero ya existe, debes guardarlo con otro nombre")
        End While
        ' "-1" is treated as a cancelled prompt: no report is built and "" is returned.
        If nombre <> "" And nombre <> "-1" Then
            Try

                'Iniciar cargando
                loader.loader.Style = ProgressBarStyle.Blocks
                loader.loader.Text = "Preparando..."
                loader.Show()

                If opciones.Contains("F") Then
                    pestaña_por_centro = True
                End If

                Dim centros As String = ""
                ' Each id list is built the same way: every value is quoted and escaped by
                ' TextoSql and joined by commas, with no comma after the last. For example, ids 4
                ' and 7 give '4','7'. An empty list stays "" and its filter is left out.
                For i As Integer = 0 To centros_id.Count - 1
                    If i = centros_id.Count - 1 Then
                        centros &= TextoSql(centros_id(i))
                    Else
                        centros &= TextoSql(centros_id(i)) & ","
                    End If
                Next
                Dim cc As String = ""
                For i As Integer = 0 To cc_id.Count - 1
                    If i = cc_id.Count - 1 Then
                        cc &= TextoSql(cc_id(i))
                    Else
                        cc &= TextoSql(cc_id(i)) & ","
                    End If
                Next
                Dim empleados As String = ""
                For i As Integer = 0 To empleados_id.Count - 1
                    If i = empleados_id.Count - 1 Then
                        empleados &= TextoSql(empleados_id(i))
                    Else
                        empleados &= TextoSql(empleados_id(i)) & ","
                    End If
                Next
                Dim asuntos As String = ""
                For i As Integer = 0 To asuntos_id.Count - 1
                    If i = asuntos_id.Count - 1 Then
                        asuntos &= TextoSql(asuntos_id(i))
                    Else
                        asuntos &= TextoSql(asuntos_id(i)) & ","
                    End If
                Next


                Dim app As Excel.Application
                Dim wb As Excel.Workbook

                Dim where As String = ""
                ' With no centres selected, the filter falls back to every centre whose delegation
                ' belongs to _id_empresa.
                If centros <> "" Then
                    where &= " WHERE ct.id_centro_trabajo IN(" & centros & ") "
                Else
                    where &= " WHERE ct.id_centro_trabajo IN(SELECT c.id_centro_trabajo FROM centros_trabajo AS c LEFT JOIN delegaciones AS dlg ON dlg.id_delegacion = c.id_delegacion WHERE dlg.id_empresa = " & TextoSql(_id_empresa) & ") "
                End If
                If cc <> "" Then
                    If where <> "" Then
                        where &= " AND cc.id_cuenta_cotizacion IN(" & cc & ") "
                    Else
                        where &= " WHERE cc.id_cuenta_cotizacion IN(" & cc & ") "
                    End If

                End If
                If empleados <> "" Then
                    If where <> "" Then
                        where &= " AND hc.cod_empleado IN(" & empleados & ") "
                    Else
                        where &= " WHERE hc.cod_empleado IN(" & empleados & ") "
                    End If

                End If
                If asuntos <> "" Then
                    If where <> "" Then
                        where &= " AND hp.id_subasunto IN(" & asuntos & ") "
                    Else
                        where &= " WHERE hp.id_subasunto IN(" & asuntos & ") "
                    End If

                End If
                ' Always added: the picaje date lies between fecha_inicio and fecha_fin,
                ' inclusive. The subject's delegation must belong to _id_empresa, to a child
                ' company listed in emp2.ids_empresa, or to no company at all.
                If where <> "" Then
                    where &= " AND (hp.f_picaje >= " & TextoSql(fecha_inicio) & " AND  hp.f_picaje <= " & TextoSql(fecha_fin) & ") AND (dlg.id_empresa = " & TextoSql(_id_empresa) & " OR FIND_IN_SET(dlg.id_empresa, emp2.ids_empresa) OR dlg.id_empresa IS NULL) "
                Else
                    where &= " WHERE (hp.f_picaje >= " & TextoSql(fecha_inicio) & " AND  hp.f_picaje <= " & TextoSql(fecha_fin) & ") AND (dlg.id_empresa = " & TextoSql(_id_empresa) & " OR FIND_IN_SET(dlg.id_empresa, emp2.ids_empresa) OR dlg.id_empresa IS NULL) "
                End If
                where &= " AND (ccc.id_delegacion In (Select id_delegacion FROM relacion_empleado_delegacion WHERE cod_empleado = " & TextoSql(_auth_id) & ") OR ccc.id_delegacion IS NULL)"
                ' Excel processes already running before the report are not ended below.
                Dim excelPrevios = Process.GetProcessesByName("EXCEL").Select(Function(pe) pe.Id).ToList()
                ' Excel runs hidden with screen updating off while the workbook is filled.
                app = New Excel.Application
                app.ScreenUpdating = False
                ' Workbooks.Add creates a default sheet, which is deleted by its name "Hoja1"
                ' before saving.
                wb = app.Workbooks.Add()


                Dim conex As BBDD = New BBDD

                If Not conex.isOpen Then
                    conex.abrirConexion()
                End If

                ' The inner SELECT groups by hp.id_hist_picaje, giving one row per picaje. Each
                ' hour column is the sum of desglose_picaje hours for one id_tipo_hora, rounded to
                ' 2 decimals. Name and cod_RRHH come from the contract's employee, falling back to
                ' the picaje's own employee. The outer ORDER BY keeps each
                ' centro_cotizacion/centro_trabajo together, which the grouping loop below depends
                ' on.
                Dim consulta As String = "SELECT * FROM (Select hp.id_hist_picaje, hp.revision, hp.f_picaje, IFNULL(e_hist.cod_RRHH, e_empl.cod_RRHH) AS cod_RRHH, IFNULL(UPPER(CONCAT(e_hist.apellidos, ', ', e_hist.nombre)), UPPER(CONCAT(e_empl.apellidos, ', ', e_empl.nombre))) AS empleado, hc.d_i AS `D/I`, CONCAT(IFNULL(IF(hc.h <> 'H','S',hc.h), ''),IFNULL(hc.id_contrato, '')) AS retribucion, ct.centro_trabajo, cc.centro_cotizacion, CONCAT(a.asunto, IF(s.siglas_prev <> '' OR s.subasunto <> 0 OR s.siglas_post <> '', 
                                                CONCAT('-', s.siglas_prev, IF(s.subasunto <> 0, s.subasunto, ''), s.siglas_post), '')) AS asunto, ROUND(SUM(If(dp.id_tipo_hora = 1, dp.horas, 0)), 2) As h_normales, ROUND(SUM(if(dp.id_tipo_hora = 2, dp.horas, 0)), 2) AS h_extras, ROUND(SUM(if(dp.id_tipo_hora = 4, dp.horas, 0)), 2) AS h_extras_mantenimiento, ROUND(SUM(If(dp.id_tipo_hora = 5, dp.horas, 0)), 2) As h_extras_nocturnas, ROUND(SUM(If(dp.id_tipo_hora = 17, dp.horas, 0)), 2) As h_extras_noct_mantenimiento, ROUND(SUM(If(dp.id_tipo_hora = 3, dp.horas, 0)), 2) As h_festivos, ROUND(SUM(If(dp.id_tipo_hora = 16, dp.horas, 0)), 2) AS h_extras_fest_mantenimiento, ROUND(SUM(if(dp.id_tipo_hora = 6, dp.horas, 0)), 2) AS h_nocturnas, ROUND(SUM(If(dp.id_tipo_hora = 7, dp.horas, 0)), 2) As h_incapac_temporal, ROUND(SUM(if(dp.id_tipo_hora = 8, dp.horas, 0)), 2) AS h_vacaciones, ROUND(SUM(If(dp.id_tipo_hora = 9, dp.horas, 0)), 2) As h_desc_compensado, ROUND(SUM(if(dp.id_tipo_hora = 10, dp.horas, 0)), 2) AS h_medico, ROUND(SUM(If(dp.id_tipo_hora = 11, dp.horas, 0)), 2) As h_alta_prev, ROUND(SUM(if(dp.id_tipo_hora = 12, dp.horas, 0)), 2) AS h_falta_injustificada, ROUND(SUM(If(dp.id_tipo_hora = 13, dp.horas, 0)), 2) As h_sindicales, ROUND(SUM(if(dp.id_tipo_hora = 14, dp.horas, 0)), 2) AS h_permiso_retrib, ROUND(SUM(If(dp.id_tipo_hora = 15, dp.horas, 0)), 2) AS h_permiso_no_retrib, ROUND(SUM(If(dp.id_tipo_hora = 18, dp.horas, 0)), 2) AS h_huelga, ROUND(SUM(If(dp.id_tipo_hora = 19, dp.horas, 0)), 2) AS h_sanciones, hp.observaciones, hp.is_pdte_revisar, ph.id_parte_hora AS cod_parte, UPPER(CONCAT(eph.apellidos, ', ', eph.nombre)) AS responsable, UPPER(CONCAT(ec.apellidos, ', ', ec.nombre)) AS empleado_crea, hp.fh_creacion_picaje, UPPER(CONCAT(em.apellidos, ', ', em.nombre)) As empleado_mod, hp.fh_mod FROM historico_picajes AS hp LEFT JOIN historico_contratos AS hc ON hc.id_historico_contrato = hp.id_historico_contrato LEFT JOIN desglose_picaje AS dp ON dp.id_historico_picaje = hp.id_hist_picaje Left JOIN empleados As e_hist On e_hist.cod_empleado = hc.cod_empleado Left JOIN empleados AS e_empl ON e_empl.cod_empleado = hp.id_empleado LEFT JOIN centros_cotizacion AS cc ON cc.id_centro_cotizacion = hc.id_centro_cotizacion LEFT JOIN cuentas_cotizacion AS ccc ON ccc.id_cuenta_cotizacion = cc.id_cuenta_cotizacion LEFT JOIN contratos_centros_trabajo As cct On cct.id_historico_contrato = hc.id_historico_contrato And cct.f_inicio <= hp.f_picaje And (hp.f_picaje <= cct.f_fin Or cct.f_fin Is NULL) LEFT JOIN centros_trabajo As ct ON ct.id_centro_trabajo = cct.id_centro_trabajo LEFT JOIN subasuntos As s ON s.id_subasunto = hp.id_subasunto LEFT JOIN asuntos As a ON a.id_asunto = s.id_asunto LEFT JOIN delegaciones AS dlg ON dlg.id_delegacion = a.id_delegacion_libro_asuntos LEFT JOIN empleados As ec On ec.cod_empleado = hp.id_empleado_creacion LEFT JOIN empleados As em On em.cod_empleado = hp.id_empleado_mod LEFT JOIN partes_horas As ph On ph.id_parte_hora = hp.id_parte_hora LEFT JOIN empleados As eph On eph.cod_empleado = ph.id_empleado_parte LEFT JOIN (
                                                    SELECT 
                                                        e2.id_empresa_padre,
                                                        IFNULL(GROUP_CONCAT(e2.id_empresa), 0) AS ids_empresa
                                                    FROM empresas AS e2
                                                    WHERE e2.id_empresa_padre = " & TextoSql(_id_empresa) & "
                                                    GROUP BY e2.id_empresa_padre
                                                ) AS emp2 ON emp2.id_empresa_padre = " & TextoSql(_id_empresa) & " " & where & " GROUP BY hp.id_hist_picaje ) AS s ORDER BY s.centro_cotizacion ASC, s.centro_trabajo ASC, s.empleado ASC, s.f_picaje ASC"

                Dim rs As MySqlDataReader = conex.consulta(consulta)
                Dim tabla As New DataTable
                'ALERTA NUEVO GENERACION TABLA DIRECTA
                tabla.Load(rs)

                Dim filasDatareader As Integer = tabla.Rows.Count()
                Dim progreso As Double = 0
                ' Each row's share of the progress bar. For example, 3 rows give 33.33333 each and
                ' 99.99999 after the last. With 0 rows the Double division gives infinity, but the
                ' loop never runs.
                Dim incremento As Double = Math.Round((100 / filasDatareader), 5, MidpointRounding.AwayFromZero)
                loader.loader.Text = "Generando..."



                If filasDatareader > 0 Then
                    Dim col As Integer = 0
                    Dim ultima_hoja As String = ""

                    Dim hoja As String = ""

                    ' Sheet row counter. It starts at 3 and is incremented before each row is
                    ' buffered, so the first row of a sheet counts as 4.
                    Dim cont As Long = 3

                    Dim cont_filas As Integer = 0

                    Dim array_principal_centro(,) As Object = Nothing
                    Dim filaBloque As Integer = 5

                    ' Reused buffer for one group, holding up to 500,001 rows (indexes 0 to
                    ' 500000). cont_filas counts how many of its rows are filled.
                    ReDim array_principal_centro(500000, tabla.Columns.Count - 1)
                    For Each data As DataRow In tabla.Rows
                        ' Rows with a null centro_cotizacion get the key "", so they form one
                        ' group. A key change closes the group buffered so far.
                        If IIf(IsDBNull(data("centro_cotizacion")), "", data("centro_cotizacion") & "#" & data("centro_trabajo")) <> clave_centro Then
                            If clave_centro <> "0" Then

                                ' The previous group's sheet is selected again before the next
                                ' group is written.
                                wb.Worksheets(hoja).Select()
                                wb.Worksheets(hoja).Range("a1").Select()
                                ' The row counter goes back to 3 on a new sheet only with one sheet per
                                ' centre. Otherwise it keeps growing across sheets.
                                If pestaña_por_centro Then
                                    cont = 3
                                End If
                            End If


                            ' VB bounds are upper limits, so array_centro has cont_filas+1 rows.
                            ' Array.Copy follows the row-major layout, so copying cont_filas times
                            ' the column count moves exactly the filled rows. For example, 2 rows
                            ' of 40 columns copy 80 elements, and the extra last row stays
                            ' Nothing.
                            Dim array_centro(cont_filas, tabla.Columns.Count - 1) As Object
                            Array.Copy(array_principal_centro, array_centro, cont_filas * tabla.Columns.Count)

                            ' Passed the row that opens the new group and the rows buffered for
                            ' the previous group. On the first group the buffer is empty
                            ' (cont_filas 0). The returned sheet name becomes hoja for the next
                            ' call.
                            hoja = insertar_centro_control_horas(wb, data, pestaña_por_centro, cont, tabla, array_principal_centro, col, filaBloque, cont_filas, array_centro, hoja)
                            ' The first sheet name is kept so it can be selected before saving.
                            If clave_centro = "0" Then
                                ultima_hoja = hoja
                            End If
                            ' The buffer restarts for the new group. Older values left past
                            ' cont_filas are never copied.
                            cont_filas = 0
                        End If

                        clave_centro = IIf(IsDBNull(data("centro_cotizacion")), "", data("centro_cotizacion") & "#" & data("centro_trabajo"))
                        col = 0
                        cont = cont + 1



                        ' Values are stored in DataTable column order, which is the SELECT order.
                        For Each column In tabla.Columns
                            array_principal_centro(cont_filas, col) = data(column.ColumnName)

                            col = col + 1
                        Next

                        progreso = progreso + incremento
                        ' The rounded increments can add up past 100, so the bar is capped there.
                        If progreso > 100 Then
                            loader.loader.Value = 100

                        Else
                            loader.loader.Value = progreso
                        End If


                        loader.loader.Text = loader.loader.Value & "%"
                        cont_filas = cont_filas + 1
                    Next data
                    ' After the loop, the last group is still only buffered. This call, with
                    ' Nothing as the row, writes it out.
                    Dim array_ultimo_centro(cont_filas, tabla.Columns.Count - 1) As Object
                    Array.Copy(array_principal_centro, array_ultimo_centro, cont_filas * tabla.Columns.Count)
                    hoja = insertar_centro_control_horas(wb, Nothing, pestaña_por_centro, cont, tabla, array_principal_centro, col, filaBloque, cont_filas, array_ultimo_centro, hoja)


                    app.Worksheets("Hoja1").Delete()
                    wb.Worksheets(ultima_hoja).select()
                    wb.Worksheets(ultima_hoja).Range("a1").Select()
                    ' Saves to the name comprobarNombre accepted, with the .xlsx extension added.
                    wb.SaveAs(ruta & "\" & nombre & ".xlsx")
                    abrirCarpeta(ruta)
                    tool.log(_auth_id, "", "Info", "El informe " & nombre & " se ha generado correctamente", "", True)


                    ' DisplayAlerts is turned off so Close does not prompt. The workbook is
                    ' released before Quit and the application after it.
                    app.DisplayAlerts = False
                    wb.Close()
                    ReleaseComObject(wb)
                    wb = Nothing
                    app.Quit()
                    ReleaseComObject(app)
                    app = Nothing
                    ' The reader is closed only after Excel has shut down; the DataTable already
                    ' holds every row.
                    rs.Close()


                    ' Any Excel process without a window title that started during the report is
                    ' ended, which catches the hidden instance started here. Excel windows that
                    ' show a title, and those running before the report, are left running.
                    cerrarExcelOcultos(excelPrevios)
                Else
                    ' With no rows, the workbook is closed without saving and Excel is shut down
                    ' the same way.
                    app.DisplayAlerts = False
                    wb.Close()
                    ReleaseComObject(wb)
                    wb = Nothing
                    app.Quit()
                    ReleaseComObject(app)
                    app = Nothing
                    rs.Close()


                    cerrarExcelOcultos(excelPrevios)
                    ' The message appears only after Excel has been closed.
                    MsgBox("No hay datos que mostrar", MsgBoxStyle.Information)
                End If
                loader.loader.Text = "Completado."

                ' The connection and loader are closed only when no exception was raised.
                conex.cerrarConexion()

                loader.Close()
                respuesta = "0"

            Catch ex As MySqlException
                ' The MySQL error number is passed on to err.getError together with the message.
                MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Informe Control de horas", Nothing, Nothing, ex.Number), MsgBoxStyle.Critical)
            Catch ex As Exception
                loader.Close()
                MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Informe Control de Horas", Nothing, Nothing, 0), MsgBoxStyle.Critical)
                respuesta = ex.Message
            End Try
        Else
            Dim txt As String = ""
            If nombre = "-1" Then
                txt = ""
            Else
                ' Set when nombre is neither a name nor "-1".
                txt = "No se ha generado el informe nombre incorrecto"
            End If
            respuesta = txt
        End If
        Return respuesta
    End Function

#End Region

    ''' <summary>
    ''' Maps a 1-based column number to letters. 1 gives "A" and 26 gives "Z". Above 26, j is Col
    ''' Mod 26 and i is the whole quotient; a remainder of 0 stands for Z and takes one from i. For
    ''' example, 28 gives i 1 and j 2, so "AB"; 52 gives j 26 and i 1, so "AZ". Letters result for 1
    ''' to 702 ("ZZ").
    ''' </summary>
    Public Function ExcelColName(ByVal Col As Integer) As String

        Dim i As Short, j As Short
        If Col < 0 And Col > 256 Then
            MsgBox("Invalid Argument", MsgBoxStyle.Critical)
            ExcelColName = Nothing
            Exit Function
        End If
        If Col <= 26 Then
            ExcelColName = Chr(Col + 64)
        Else
            j = Col Mod 26
            i = Int(Col / 26)
            If j = 0 Then
                j = 26
                i = i - 1
            End If
            ExcelColName = Chr(i + 64) & Chr(j + 64)
        End If

    End Function

    ''' <summary>
    ''' Converts the value to text, where Nothing becomes "". It escapes the text with
    ''' MySqlHelper.EscapeString and wraps it in single quotes, so each id or date sits inside the
    ''' built SQL as a string literal.
    ''' </summary>
    Private Shared Function TextoSql(ByVal valor As Object) As String
        Return "'" & MySqlHelper.EscapeString(Convert.ToString(valor)) & "'"
    End Function
End Class
