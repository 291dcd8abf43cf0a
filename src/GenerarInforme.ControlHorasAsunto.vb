Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Partial Public Class GenerarInforme
    ''' <summary>
    ''' Returns "0" after saving the workbook or after finding no data, "" when the name prompt
    ''' gives "-1", and the message of a general exception. A MySqlException is shown and then
    ''' leaves the Try without a Return, so the caller gets Nothing.
    ''' </summary>
    Public Function Generar_control_horas_asunto() As String
        Dim path As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Cybenor\Informes"

        If Not System.IO.Directory.Exists(path) Then
            System.IO.Directory.CreateDirectory(path)
        End If

        Dim fichero As String = comprobarNombre(path, nombreFichero, "Nombre del fichero")

        While fichero = ""
            ' The prompt repeats while comprobarNombre returns "", so once this loop ends fichero
            ' is never "" and the Else branch at the end runs only for "-1".
            fichero = comprobarNombre(path, nombreFichero, "El fichero ya existe, debes guardarlo con otro nombre")
        End While

        If fichero <> "" And fichero <> "-1" Then
            Try
                ' Blocks style is needed so the percentage values set during row copying are drawn
                ' on the bar.
                loader.loader.Style = ProgressBarStyle.Blocks
                loader.loader.Text = "Preparando..."
                loader.Show()

                Dim lista_asuntos As String = ""

                ' Joins the selected ids with commas and no trailing comma, so ids 4, 7 and 9 give
                ' "4,7,9". An empty list leaves lista_asuntos as "", and no matter filter is
                ' added.
                For a = 0 To asuntos_id.Count - 1
                    If a = asuntos_id.Count - 1 Then
                        lista_asuntos = lista_asuntos & asuntos_id.Item(a)
                    Else
                        lista_asuntos = lista_asuntos & asuntos_id.Item(a) & ","
                    End If
                Next

                Dim where As String = ""

                ' With no matters selected this block adds nothing, and the Else branch further
                ' down opens the WHERE clause itself. Either way the date, company and delegation
                ' conditions below are always present.
                If lista_asuntos <> "" Then
                    If where <> "" Then
                        where = where & " And hp.id_subasunto In(" & lista_asuntos & ") "
                    Else
                        where = where & " WHERE hp.id_subasunto In(" & lista_asuntos & ") "
                    End If
                End If

                ' Both ends of the date range are inclusive. The work centre must belong to a
                ' delegation of the current company. The matter must also be visible to the user
                ' in one of three ways: its ledger delegation or its next delegation is one of the
                ' user's delegations, or it is in one of the three internal states and its account
                ' delegation is one of the user's or NULL. The outer parentheses keep the ORs from
                ' escaping the AND chain.
                If where <> "" Then
                    where = where & " And (hp.f_picaje >= '" & EscaparValorSql(fecha_inicio) & "' AND  hp.f_picaje <= '" & EscaparValorSql(fecha_fin) & "') AND (ct.id_centro_trabajo IN(SELECT c.id_centro_trabajo FROM centros_trabajo AS c LEFT JOIN delegaciones AS dlg ON dlg.id_delegacion = c.id_delegacion WHERE dlg.id_empresa = " & _id_empresa & ")) " &
                    " AND (a.id_delegacion_libro_asuntos IN ( SELECT id_delegacion FROM relacion_empleado_delegacion WHERE cod_empleado = " & _auth_id & " )" &
                    " OR a.id_delegacion_proxima IN ( SELECT id_delegacion FROM relacion_empleado_delegacion WHERE cod_empleado = " & _auth_id & " )" &
                    " OR (a.estado_asunto_libro IN ('Picaje de Horas', 'Gastos Delegación', 'Gastos generales') AND (ccc.id_delegacion IN ( SELECT id_delegacion FROM relacion_empleado_delegacion WHERE cod_empleado = " & _auth_id & " ) OR ccc.id_delegacion IS NULL))) "
                Else
                    where = where & " WHERE (hp.f_picaje >= '" & EscaparValorSql(fecha_inicio) & "' AND  hp.f_picaje <= '" & EscaparValorSql(fecha_fin) & "') AND (ct.id_centro_trabajo IN(SELECT c.id_centro_trabajo FROM centros_trabajo AS c LEFT JOIN delegaciones AS dlg ON dlg.id_delegacion = c.id_delegacion WHERE dlg.id_empresa = " & _id_empresa & ")) " &
                    " AND (a.id_delegacion_libro_asuntos IN ( SELECT id_delegacion FROM relacion_empleado_delegacion WHERE cod_empleado = " & _auth_id & " )" &
                    " OR a.id_delegacion_proxima IN ( SELECT id_delegacion FROM relacion_empleado_delegacion WHERE cod_empleado = " & _auth_id & " )" &
                    " OR (a.estado_asunto_libro IN ('Picaje de Horas', 'Gastos Delegación', 'Gastos generales') AND (ccc.id_delegacion IN ( SELECT id_delegacion FROM relacion_empleado_delegacion WHERE cod_empleado = " & _auth_id & " ) OR ccc.id_delegacion IS NULL))) "
                End If

                ' Excel processes already running before the report are not ended below.
                Dim excelPrevios = Process.GetProcessesByName("EXCEL").Select(Function(pe) pe.Id).ToList()
                ' Starts a separate Excel instance through COM interop. Screen updating is
                ' switched off while the sheet is filled.
                Dim xlsApp = New Microsoft.Office.Interop.Excel.Application
                xlsApp.ScreenUpdating = False

                Dim xlsWorkBook As Microsoft.Office.Interop.Excel.Workbook = xlsApp.Workbooks.Add
                Dim db As BBDD = New BBDD()
                ' The connection is opened only if the new BBDD object is not already open, and it
                ' is closed after the report finishes.
                If Not db.isOpen Then
                    db.abrirConexion()
                End If

                ' All writing targets the sheet named Hoja1, so this depends on a new workbook's
                ' first sheet having that name.
                xlsWorkBook.Worksheets("Hoja1").Select
                xlsWorkBook.Worksheets("Hoja1").Range("a1:g1").Merge
                xlsWorkBook.Worksheets("Hoja1").Range("a1").Value = "Resumen horas por asunto" 'set value
                xlsWorkBook.Worksheets("Hoja1").Range("a1").font.bold = True
                xlsWorkBook.Worksheets("Hoja1").Range("a1").font.name = "Arial"
                xlsWorkBook.Worksheets("Hoja1").Range("a1").font.size = 14
                xlsWorkBook.Worksheets("Hoja1").Range("a2:d2").Merge
                ' Row 2 shows the period. Row 3 is left empty, headers go in row 4, and data
                ' starts in row 5.
                xlsWorkBook.Worksheets("Hoja1").Range("a2").Value = "Desde " & fecha_inicio & " hasta " & fecha_fin


                ' The inner query groups by hp.id_hist_picaje, so each time entry yields one row.
                ' Its hour lines are pivoted into one column per id_tipo_hora, each summed and
                ' rounded to two decimals. The employee name comes from the contract's employee
                ' and falls back to the entry's own employee. The asunto label appends "-", the
                ' prefix, the number when it is nonzero and the suffix; for example, matter A1
                ' with subasunto 3 and empty sigils gives "A1-3". The outer SELECT only reorders
                ' the rows by asunto, employee and date.
                Dim Query As String = "SELECT * FROM (" &
                                        "Select" &
                                        " hp.id_hist_picaje," &
                                        " hp.revision," &
                                        " hp.f_picaje," &
                                        " IFNULL(e_hist.cod_RRHH, e_empl.cod_RRHH) AS cod_RRHH," &
                                        " IFNULL(UPPER(CONCAT(e_hist.apellidos, ', ', e_hist.nombre)), UPPER(CONCAT(e_empl.apellidos, ', ', e_empl.nombre))) AS empleado," &
                                        " ct.centro_trabajo," &
                                        " cc.centro_cotizacion," &
                                        " CONCAT(a.asunto, IF(s.siglas_prev <> '' OR s.subasunto <> 0 OR s.siglas_post <> '', " & vbCrLf &
                                        "                                                CONCAT('-', s.siglas_prev, IF(s.subasunto <> 0, s.subasunto, ''), s.siglas_post), '')) AS asunto," &
                                        " ROUND(SUM(If(dp.id_tipo_hora = 1, dp.horas, 0)), 2) As h_normales," &
                                        " ROUND(SUM(if(dp.id_tipo_hora = 2, dp.horas, 0)), 2) AS h_extras," &
                                        " ROUND(SUM(if(dp.id_tipo_hora = 4, dp.horas, 0)), 2) AS h_extras_mantenimiento," &
                                        " ROUND(SUM(If(dp.id_tipo_hora = 5, dp.horas, 0)), 2) As h_extras_nocturnas," &
                                        " ROUND(SUM(If(dp.id_tipo_hora = 17, dp.horas, 0)), 2) As h_extras_noct_mantenimiento," &
                                        " ROUND(SUM(If(dp.id_tipo_hora = 3, dp.horas, 0)), 2) As h_festivos," &
                                        " ROUND(SUM(If(dp.id_tipo_hora = 16, dp.horas, 0)), 2) AS h_extras_fest_mantenimiento," &
                                        " ROUND(SUM(if(dp.id_tipo_hora = 6, dp.horas, 0)), 2) AS h_nocturnas," &
                                        " ROUND(SUM(If(dp.id_tipo_hora = 7, dp.horas, 0)), 2) As h_incapac_temporal," &
                                        " ROUND(SUM(if(dp.id_tipo_hora = 8, dp.horas, 0)), 2) AS h_vacaciones," &
                                        " ROUND(SUM(If(dp.id_tipo_hora = 9, dp.horas, 0)), 2) As h_desc_compensado," &
                                        " ROUND(SUM(if(dp.id_tipo_hora = 10, dp.horas, 0)), 2) AS h_medico," &
                                        " ROUND(SUM(If(dp.id_tipo_hora = 11, dp.horas, 0)), 2) As h_alta_prev," &
                                        " ROUND(SUM(if(dp.id_tipo_hora = 12, dp.horas, 0)), 2) AS h_falta_injustificada," &
                                        " ROUND(SUM(If(dp.id_tipo_hora = 13, dp.horas, 0)), 2) As h_sindicales," &
                                        " ROUND(SUM(if(dp.id_tipo_hora = 14, dp.horas, 0)), 2) AS h_permiso_retrib," &
                                        " ROUND(SUM(If(dp.id_tipo_hora = 15, dp.horas, 0)), 2) AS h_permiso_no_retrib," &
                                        " ROUND(SUM(If(dp.id_tipo_hora = 18, dp.horas, 0)), 2) AS h_huelga," &
                                        " ROUND(SUM(If(dp.id_tipo_hora = 19, dp.horas, 0)), 2) AS h_sanciones," &
                                        " hp.observaciones," &
                                        " hp.is_pdte_revisar," &
                                        " ph.id_parte_hora AS cod_parte," &
                                        " UPPER(CONCAT(eph.apellidos, ', ', eph.nombre)) AS responsable," &
                                        " UPPER(CONCAT(ec.apellidos, ', ', ec.nombre)) AS empleado_crea," &
                                        " hp.fh_creacion_picaje," &
                                        " UPPER(CONCAT(em.apellidos, ', ', em.nombre)) As empleado_mod," &
                                        " hp.fh_mod" &
                                        "" &
                                        " FROM historico_picajes AS hp" &
                                        " LEFT JOIN historico_contratos AS hc ON hc.id_historico_contrato = hp.id_historico_contrato" &
                                        " LEFT JOIN desglose_picaje AS dp ON dp.id_historico_picaje = hp.id_hist_picaje" &
                                        " Left JOIN empleados As e_hist On e_hist.cod_empleado = hc.cod_empleado" &
                                        " Left JOIN empleados AS e_empl ON e_empl.cod_empleado = hp.id_empleado" &
                                        " LEFT JOIN centros_cotizacion AS cc ON cc.id_centro_cotizacion = hc.id_centro_cotizacion" &
                                        " LEFT JOIN cuentas_cotizacion AS ccc ON ccc.id_cuenta_cotizacion = cc.id_cuenta_cotizacion" &
                                        " Left JOIN contratos_centros_trabajo As cct On cct.id_historico_contrato = hc.id_historico_contrato And cct.f_inicio <= hp.f_picaje And (hp.f_picaje <= cct.f_fin Or cct.f_fin Is NULL)" &
                                        " Left JOIN centros_trabajo As ct ON ct.id_centro_trabajo = cct.id_centro_trabajo" &
                                        " LEFT JOIN subasuntos As s ON s.id_subasunto = hp.id_subasunto" &
                                        " LEFT JOIN asuntos As a ON a.id_asunto = s.id_asunto" &
                                        " LEFT JOIN delegaciones AS dlg ON dlg.id_delegacion = a.id_delegacion_libro_asuntos" &
                                        " Left JOIN empleados As ec On ec.cod_empleado = hp.id_empleado_creacion" &
                                        " Left JOIN empleados As em On em.cod_empleado = hp.id_empleado_mod" &
                                        " Left JOIN partes_horas As ph On ph.id_parte_hora = hp.id_parte_hora" &
                                        " Left JOIN empleados As eph On eph.cod_empleado = ph.id_empleado_parte" &
                                        " LEFT JOIN (" & vbCrLf &
                                        "                                        Select" & vbCrLf &
                                        "                                            e2.id_empresa_padre," & vbCrLf &
                                        "                                            IFNULL(GROUP_CONCAT(e2.id_empresa), 0) AS ids_empresa" & vbCrLf &
                                        "                                        From empresas As e2" & vbCrLf &
                                        "                                        Where e2.id_empresa_padre = " & _id_empresa & vbCrLf &
                                        "                                        Group By e2.id_empresa_padre" & vbCrLf &
                                        "                                    ) AS emp ON emp.id_empresa_padre = " & _id_empresa &
                                        " " & where &
                                        " GROUP BY hp.id_hist_picaje ) AS s ORDER BY s.asunto ASC, s.empleado ASC, s.f_picaje ASC"
                Dim lector As MySqlConnector.MySqlDataReader = db.consulta(Query)

                Dim dt As DataTable = New DataTable()
                ' Load consumes the reader fully, so the row count is known before anything is
                ' written to the sheet.
                dt.Load(lector)
                Dim totalRows As Integer = dt.Rows.Count

                Dim totalProgress = 0.0
                ' With 3 rows each step is 33.33333. With no rows the Double division gives
                ' Infinity instead of an error, and that value is never used because of the check
                ' below.
                Dim progressStep = Math.Round(100 / totalRows, 5, MidpointRounding.AwayFromZero)
                loader.loader.Text = "Generando..."
                If totalRows > 0 Then

                    Dim totalCols As Integer = 0
                    Dim currentRow As Integer = 3 'Empieza en la fila 3 del Excel porque en el 1 y 2 hay datos del excel
                    Dim currentReg As Integer = 0

                    Dim datos(,) As Object
                    ' ReDim on the still-unallocated array simply allocates it as a zero-based
                    ' rows-by-columns block that matches the DataTable.
                    ReDim Preserve datos(totalRows - 1, dt.Columns.Count - 1)

                    ' Header names are written one cell at a time in row 4, in the order of the
                    ' query's SELECT columns.
                    For Each col In dt.Columns
                        totalCols += 1
                        xlsWorkBook.Worksheets("Hoja1").Cells(4, totalCols) = col.ColumnName()
                        xlsWorkBook.Worksheets("Hoja1").Cells(4, totalCols).font.bold = True
                    Next

                    ' Values are gathered in memory rather than written cell by cell. When the
                    ' loop ends, totalCols equals the column count because it is reset and counted
                    ' again for every row.
                    For Each row In dt.Rows
                        currentRow += 1
                        totalCols = 0
                        For Each col In dt.Columns
                            datos(currentReg, totalCols) = row(col.ColumnName())
                            totalCols += 1
                        Next

                        totalProgress = totalProgress + progressStep

                        ' Rounding each step can overshoot; 6 rows give 16.66667 each, which sums
                        ' to 100.00002, so the bar is capped at 100.
                        If totalProgress > 100 Then
                            loader.loader.Value = 100
                        Else
                            loader.loader.Value = Math.Round(totalProgress)
                        End If
                        loader.loader.Text = loader.loader.Value & "%"

                        currentReg = currentReg + 1
                    Next

                    ' ExcelColName supplies the letter of the last column used in the range. With
                    ' 10 rows the range becomes A5:<letter>14, since currentReg is 10 and data
                    ' starts in row 5.
                    Dim letter As String = ExcelColName(totalCols)
                    Dim range As String = String.Format("A5:{0}{1}", letter, currentReg + 4)

                    ' Assigning the 2D array to Value2 writes the whole block in a single COM
                    ' call.
                    xlsWorkBook.Worksheets("Hoja1").Range(range).Value2 = datos

                    ' Column C holds f_picaje. These formats are tied to column position, so
                    ' adding, removing or reordering SELECT columns shifts which data each one
                    ' formats.
                    xlsWorkBook.Worksheets("Hoja1").Range("C:C").NumberFormat = "YYYY-MM-DD"
                    xlsWorkBook.Worksheets("Hoja1").Range("AE:AE").NumberFormat = "YYYY-MM-DD"
                    ' Column AG holds fh_creacion_picaje under the current column order.
                    xlsWorkBook.Worksheets("Hoja1").Range("AG:AG").NumberFormat = "YYYY-MM-DD"

                    xlsWorkBook.Worksheets("Hoja1").Range(range).EntireColumn.AutoFit()

                    xlsWorkBook.Worksheets("Hoja1").select 'Seleccionamos la primera hoja del Excel generado
                    xlsWorkBook.Worksheets("Hoja1").Range("a1").Select

                    xlsWorkBook.SaveAs(path & "\" & fichero & ".xlsx")
                    abrirCarpeta(path)
                    tool.log(_auth_id, "", "Info", "El informe " & fichero & " se ha generado correctamente", "", True)

                    ' Alerts are turned off so Close discards or closes the workbook without a
                    ' save prompt.
                    xlsApp.DisplayAlerts = False
                    xlsWorkBook.Close()
                    ' The workbook is released before Quit, and Excel itself is released after it.
                    ' The local variables are set to Nothing so no reference stays alive.
                    ReleaseComObject(xlsWorkBook)
                    xlsWorkBook = Nothing
                    xlsApp.Quit()
                    ReleaseComObject(xlsApp)
                    xlsApp = Nothing
                    lector.Close()
                    ' Only Excel processes that did not exist before this report started are
                    ' candidates for closing here.
                    cerrarExcelOcultos(excelPrevios)
                Else
                    ' The workbook was never saved, so with alerts off it is discarded silently.
                    xlsApp.DisplayAlerts = False
                    xlsWorkBook.Close()
                    ReleaseComObject(xlsWorkBook)
                    xlsWorkBook = Nothing
                    xlsApp.Quit()
                    ReleaseComObject(xlsApp)
                    xlsApp = Nothing
                    lector.Close()
                    cerrarExcelOcultos(excelPrevios)
                    MsgBox("No hay datos que mostrar", MsgBoxStyle.Information)
                End If

                loader.loader.Text = "Completado."
                ' The connection is closed only on these success paths. The Catch branches do not
                ' close it.
                db.cerrarConexion()
                loader.Close()

                ' "0" is returned both after saving and after the no-data message.
                Return "0"
            Catch ex As MySqlConnector.MySqlException
                ' Logs and shows the database error with its MySQL error number. This path has no
                ' Return.
                MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Informe Control de horas por asunto", Nothing, Nothing, ex.Number), MsgBoxStyle.Critical)
            Catch ex As Exception
                loader.Close()
                ' Other failures close the progress form, log and show the error, and return its
                ' message to the caller.
                MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Informe Control de horas por asunto", Nothing, Nothing, 0), MsgBoxStyle.Critical)
                Return ex.Message
            End Try
        Else
            Dim msg As String = ""
            ' Because of the earlier loop, fichero reaching here can only be "-1", and that yields
            ' "".
            If fichero = "-1" Then
                msg = ""
            Else
                msg = "No se ha generado el informe nombre incorrecto"
            End If
            Return msg

        End If
    End Function

    ''' <summary>
    ''' Backslashes are doubled before quotes, so a backslash in the input cannot escape the closing
    ''' quote. For example, O'Brien becomes O''Brien. A Nothing value becomes "".
    ''' </summary>
    Private Function EscaparValorSql(valor As String) As String
        If valor Is Nothing Then Return ""
        Return valor.Replace("\", "\\").Replace("'", "''")
    End Function


    Friend Sub ReleaseComObject(obj As Object)
        If obj Is Nothing Then Return
        Try
            ' Marshal.ReleaseComObject returns the remaining reference count, so the loop runs
            ' until the runtime wrapper holds none.
            While Marshal.ReleaseComObject(obj) > 0
            End While
        Catch e As System.Exception
            ' Do this to avoid the program crashing if the COM reference is destroyed by other means.  
            ' This cannot happen if your code doesn't set COM references to Nothing, but it
            ' does not hurt to have the extra protection.
        Finally
            ' obj is a ByVal parameter, so this clears only the local copy. Callers must set their
            ' own variables to Nothing, as the report code does.
            obj = Nothing
            ' Forcing a collection lets any remaining runtime wrappers be finalised promptly,
            ' which helps the Excel process exit.
            GC.Collect()
        End Try
    End Sub


End Class
