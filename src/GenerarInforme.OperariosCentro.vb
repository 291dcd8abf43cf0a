' Builds an Excel workbook that totals each employee's hours by hour type and phase over a date
' range, grouped by work centre. Generar_operariosCentro asks for a file name, runs one grouped
' query and loads the result into a DataTable. It then walks the rows in order, calling
' insertar_centro_operariosCentro whenever the centre changes and
' insertar_empleado_operariosCentro for every row. The write position fila is shared between these
' calls and is moved ByRef by the header method. The date fields feed both the query parameters
' and the sheet titles.
Imports Microsoft.Office.Interop.Excel

Partial Public Class GenerarInforme
    ''' <summary>
    ''' Both bounds are inclusive in the query (&gt;= and &lt;=) and are also printed verbatim in
    ''' row 2 of every header block, so they must hold text MySQL can compare with f_picaje.
    ''' </summary>
    Private fecha_inicio As String
    Private fecha_fin As String

    ''' <summary>
    ''' "Total horas operarios por centro": each employee's hours by hour type for every fase
    ''' (subasunto) in the range, grouped by the work centre of the contract. With option F each
    ''' centre gets its own sheet. Returns "0" once done, with or without data, "" when the name
    ''' prompt is cancelled, and the error text on failure.
    ''' </summary>
    Public Function Generar_operariosCentro() As String
        Dim res As String = ""
        ' The folder is created up front so that comprobarNombre can check for clashes there and
        ' SaveAs has a target.
        Dim carpeta As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Cybenor\Informes"
        If Not IO.Directory.Exists(carpeta) Then IO.Directory.CreateDirectory(carpeta)
        Dim nombre As String = comprobarNombre(carpeta, nombreFichero, "Nombre del fichero")
        ' The prompt repeats for as long as comprobarNombre returns an empty string. A result of
        ' "-1" skips the whole report and leaves res as "".
        While nombre = ""
            nombre = comprobarNombre(carpeta, nombreFichero, "El fichero ya existe, debes guardarlo con otro nombre")
        End While
        If nombre <> "-1" Then
            Try
                loader.loader.Style = ProgressBarStyle.Blocks
                loader.loader.Text = "Preparando..."
                loader.Show()

                Dim oExcel As New Microsoft.Office.Interop.Excel.Application
                ' Excel does not redraw while cells are written, which keeps the cell-by-cell
                ' writes below from repainting the screen each time.
                oExcel.ScreenUpdating = False
                Dim oLibro As Microsoft.Office.Interop.Excel.Workbook = oExcel.Workbooks.Add()

                Dim con As New BBDD
                If Not con.isOpen Then
                    con.abrirConexion()
                End If
                ' The SQL text is assembled later, because the IN filters need parameter names
                ' that are only created in the loop below.
                Dim cmd As New MySqlConnector.MySqlCommand("", con.conexion)
                cmd.Parameters.AddWithValue("@f_ini", fecha_inicio)
                cmd.Parameters.AddWithValue("@f_fin", fecha_fin)
                cmd.Parameters.AddWithValue("@id_empresa", _id_empresa)
                cmd.Parameters.AddWithValue("@auth_id", _auth_id)
                ' Each chosen list adds "column IN (@p0,@p1,...)"; an empty list adds no filter.
                Dim filtros As String = ""
                ' Each pair is a column expression and its id collection, and each collection must
                ' be enumerable. For example, if centros_id holds two ids, l is 0 and the loop
                ' adds " AND ct.id_centro_trabajo IN (@l0_0,@l0_1)".
                Dim listas As Object(,) = {{"ct.id_centro_trabajo", centros_id}, {"cc.id_cuenta_cotizacion", cc_id},
                                           {"IFNULL(hc.cod_empleado, hp.id_empleado)", empleados_id}, {"hp.id_subasunto", asuntos_id}}
                For l As Integer = 0 To 3
                    Dim nombresParam As New List(Of String)
                    For Each id As Object In listas(l, 1)
                        ' The count read before Add gives indexes 0, 1, 2 and so on. The list
                        ' index l keeps names unique across the four lists.
                        nombresParam.Add("@l" & l & "_" & nombresParam.Count)
                        cmd.Parameters.AddWithValue(nombresParam(nombresParam.Count - 1), id)
                    Next
                    If nombresParam.Count > 0 Then
                        filtros &= " AND " & listas(l, 0) & " IN (" & String.Join(",", nombresParam) & ")"
                    End If
                Next
                ' The first column is the centre, which names each block; the rest is written per row.
                cmd.CommandText = "SELECT IFNULL(ct.centro_trabajo, '') AS centro,
                        e.cod_RRHH,
                        CONCAT(e.apellidos, ', ', e.nombre) AS Empleado,
                        CONCAT(a.asunto, IF(su.siglas_prev <> '' OR su.subasunto <> 0 OR su.siglas_post <> '',
                            CONCAT('-', su.siglas_prev, IF(su.subasunto <> 0, su.subasunto, ''), su.siglas_post), '')) AS Fase,
                        SUM(IF(dp.id_tipo_hora = 1, dp.horas, 0)) AS `H.Normales`,
                        SUM(IF(dp.id_tipo_hora = 2, dp.horas, 0)) AS `H.Extras`,
                        SUM(IF(dp.id_tipo_hora = 3, dp.horas, 0)) AS `H.Festivos`,
                        SUM(IF(dp.id_tipo_hora = 4, dp.horas, 0)) AS `H.Extras Mantenimiento`,
                        SUM(IF(dp.id_tipo_hora = 5, dp.horas, 0)) AS `H.Extras Nocturnas`,
                        SUM(IF(dp.id_tipo_hora = 6, dp.horas, 0)) AS `H.Nocturnas`,
                        SUM(IF(dp.id_tipo_hora = 7, dp.horas, 0)) AS `H.Incapacidad Temporal`,
                        SUM(IF(dp.id_tipo_hora = 8, dp.horas, 0)) AS `H.Vacaciones`,
                        SUM(IF(dp.id_tipo_hora = 9, dp.horas, 0)) AS `H.Descanso Compensado`,
                        SUM(IF(dp.id_tipo_hora = 10, dp.horas, 0)) AS `H.Consulta Medica`,
                        SUM(IF(dp.id_tipo_hora = 11, dp.horas, 0)) AS `H.Alta Previa`,
                        SUM(IF(dp.id_tipo_hora = 12, dp.horas, 0)) AS `H.Falta Injustificada`,
                        SUM(IF(dp.id_tipo_hora = 13, dp.horas, 0)) AS `H.Sindicales`,
                        SUM(IF(dp.id_tipo_hora = 14, dp.horas, 0)) AS `H.Permiso Retribuido`,
                        SUM(IF(dp.id_tipo_hora = 15, dp.horas, 0)) AS `H.Permiso No Retribuido`,
                        SUM(IF(dp.id_tipo_hora = 16, dp.horas, 0)) AS `H.Extras Festivos Mantenimiento`,
                        SUM(IF(dp.id_tipo_hora = 17, dp.horas, 0)) AS `H.Extras Nocturnas Mantenimiento`,
                        SUM(IF(dp.id_tipo_hora = 18, dp.horas, 0)) AS `H.Huelga`,
                        SUM(IF(dp.id_tipo_hora = 19, dp.horas, 0)) AS `H.Sanciones`,
                        SUM(IFNULL(dp.horas, 0)) AS `Total`
                    FROM historico_picajes AS hp
                    LEFT JOIN desglose_picaje AS dp ON dp.id_historico_picaje = hp.id_hist_picaje
                    LEFT JOIN historico_contratos AS hc ON hc.id_historico_contrato = hp.id_historico_contrato
                    LEFT JOIN centros_cotizacion AS cc ON cc.id_centro_cotizacion = hc.id_centro_cotizacion
                    LEFT JOIN cuentas_cotizacion AS ccc ON ccc.id_cuenta_cotizacion = cc.id_cuenta_cotizacion
                    LEFT JOIN contratos_centros_trabajo AS cct ON cct.id_historico_contrato = hc.id_historico_contrato AND cct.f_inicio <= hp.f_picaje AND (hp.f_picaje <= cct.f_fin OR cct.f_fin IS NULL)
                    LEFT JOIN centros_trabajo AS ct ON ct.id_centro_trabajo = cct.id_centro_trabajo
                    LEFT JOIN empleados AS e ON e.cod_empleado = IFNULL(hc.cod_empleado, hp.id_empleado)
                    LEFT JOIN subasuntos AS su ON su.id_subasunto = hp.id_subasunto
                    LEFT JOIN asuntos AS a ON a.id_asunto = su.id_asunto
                    LEFT JOIN delegaciones AS dlg ON dlg.id_delegacion = a.id_delegacion_libro_asuntos
                    WHERE hp.f_picaje >= @f_ini AND hp.f_picaje <= @f_fin
                    AND (dlg.id_empresa IN (SELECT id_empresa FROM empresas WHERE id_empresa = @id_empresa OR id_empresa_padre = @id_empresa) OR dlg.id_empresa IS NULL)
                    AND (ccc.id_delegacion IN (SELECT id_delegacion FROM relacion_empleado_delegacion WHERE cod_empleado = @auth_id) OR ccc.id_delegacion IS NULL)" & filtros & "
                    GROUP BY ct.id_centro_trabajo, e.cod_empleado, hp.id_subasunto
                    ORDER BY centro, Empleado, Fase"
                Dim dr As MySqlConnector.MySqlDataReader = cmd.ExecuteReader
                Dim dt As New System.Data.DataTable
                ' The reader is fully loaded and closed before any Excel work, so the row count is
                ' known for the progress bar.
                dt.Load(dr)
                dr.Close()
                Dim total As Integer = dt.Rows.Count
                loader.loader.Text = "Generando..."
                If total > 0 Then
                    ' The distinct phase list of the whole result is built once and printed in row
                    ' 3 of every header block. Appending "" turns a DBNull phase into an empty
                    ' string.
                    Dim fases As String = String.Join(", ", (From r As DataRow In dt.Rows Select CStr(r("Fase") & "")).Distinct())
                    Dim centro As String = Nothing
                    Dim hoja As String = ""
                    Dim primeraHoja As String = ""
                    Dim fila As Long = 0
                    Dim n As Integer = 0
                    For Each row As DataRow In dt.Rows
                        ' An empty hoja forces a header block for the first row. After that, a new
                        ' block starts only when the centre changes, so each centre gets exactly
                        ' one block because the rows are sorted.
                        If hoja = "" OrElse row("centro") <> centro Then
                            ' With option F each block goes on a new sheet. Otherwise blocks are
                            ' stacked on one sheet, and fila comes back as the first data row.
                            hoja = insertar_centro_operariosCentro(oLibro, dt, "Fases: " & fases, row("centro"), opciones.Contains("F"), fila)
                            If primeraHoja = "" Then primeraHoja = hoja
                            centro = row("centro")
                        End If
                        insertar_empleado_operariosCentro(oLibro, row, fila, hoja)
                        ' After a centre's last employee, fila points one row past it. The next
                        ' stacked block therefore leaves rows fila to fila+2 empty before its
                        ' title.
                        fila += 1
                        n += 1
                        ' For example, after the 3rd of 4 rows the bar shows 75.
                        loader.loader.Value = CInt(100 * n / total)
                        loader.loader.Text = loader.loader.Value & "%"
                    Next
                    ' The report sheets exist now, so the blank first sheet can go.
                    oLibro.Worksheets("Hoja1").Delete()
                    ' The first report sheet is selected so the saved file opens on it, with the
                    ' cursor at A1.
                    oLibro.Worksheets(primeraHoja).Select()
                    oLibro.Worksheets(primeraHoja).Range("a1").Select()
                    oLibro.SaveAs(carpeta & "\" & nombre & ".xlsx")
                    abrirCarpeta(carpeta)
                    tool.log(_auth_id, "", "Info", "El informe " & nombre & " se ha generado correctamente", "", True)
                Else
                    MsgBox("No hay datos que mostrar", MsgBoxStyle.Information)
                End If
                ' Alerts are turned off so that closing the workbook, which is unsaved when there
                ' was no data, does not prompt.
                oExcel.DisplayAlerts = False
                oLibro.Close()
                oExcel.Quit()
                con.cerrarConexion()
                loader.loader.Text = "Completado."
                loader.Close()
                res = "0"
            Catch ex As MySqlConnector.MySqlException
                loader.Close()
                MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Informe Operarios por Centro", Nothing, Nothing, ex.Number), MsgBoxStyle.Critical)
                res = ex.Message
            Catch ex As Exception
                loader.Close()
                MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Informe Operarios por Centro", Nothing, Nothing, 0), MsgBoxStyle.Critical)
                res = ex.Message
            End Try
        End If
        Return res
    End Function

    ''' <summary>
    ''' Writes the sheet title block and the column header row for one centre, and returns the
    ''' sheet name. On return, fila is the first row for employee data.
    ''' </summary>
    Public Function insertar_centro_operariosCentro(oLibro As Microsoft.Office.Interop.Excel.Workbook, lect As DataTable, fases As String, centro As String, centrosPestaña As Boolean, ByRef fila As Long) As String
        Dim oSheet As Microsoft.Office.Interop.Excel.Worksheet
        Dim columna As Integer
        Dim nombreHoja As String

        If centrosPestaña Then
            'Pestañas por centros
            nombreHoja = Microsoft.VisualBasic.Left(IIf(centro.Equals(""), "Sin contrato", centro), 30)
            ' The new sheet is added after the current last sheet, so centre sheets keep the
            ' order in which this method is called.
            oSheet = oLibro.Worksheets.Add(System.Reflection.Missing.Value, oLibro.Worksheets.Item(oLibro.Worksheets.Count), System.Reflection.Missing.Value, System.Reflection.Missing.Value)
            ' The name is cut to 30 characters because Excel rejects sheet names longer than 31.
            ' Two centres with the same first 30 characters would clash here.
            oSheet.Name = nombreHoja

            'Creamos la cabecera
            oLibro.Worksheets(oSheet.Name).Select()
            ' The title block uses rows 1 to 4, and fila = 6 leaves row 5 blank. Headers then go
            ' in row 6 and the first employee in row 7.
            oLibro.Worksheets(oSheet.Name).Range("a1:d1").Merge()
            oLibro.Worksheets(oSheet.Name).Range("a1").Value = "Resumen de operarios por centro"
            oLibro.Worksheets(oSheet.Name).Range("a1").font.bold = True
            oLibro.Worksheets(oSheet.Name).Range("a1").font.name = "Arial"
            oLibro.Worksheets(oSheet.Name).Range("a1").font.size = 14

            oLibro.Worksheets(oSheet.Name).Range("a2:d2").Merge()
            oLibro.Worksheets(oSheet.Name).Range("a2").Value = "Desde " & fecha_inicio & " hasta " & fecha_fin
            oLibro.Worksheets(oSheet.Name).Range("a2").font.size = 12

            ' The phase list can be long, so its merge spans columns A to R instead of A to D like
            ' the other title rows.
            oLibro.Worksheets(oSheet.Name).Range("a3:r3").Merge()
            oLibro.Worksheets(oSheet.Name).Range("a3").Value = fases
            oLibro.Worksheets(oSheet.Name).Range("a3").font.size = 12

            oLibro.Worksheets(oSheet.Name).Range("a4:d4").Merge()
            oLibro.Worksheets(oSheet.Name).Range("a4").Value = nombreHoja
            oLibro.Worksheets(oSheet.Name).Range("a4").font.bold = True
            oLibro.Worksheets(oSheet.Name).Range("a4").font.size = 13

            fila = 6
        Else
            'Pestañas generales
            nombreHoja = Microsoft.VisualBasic.Left("Horas operarios por centro", 30)
            ' The shared sheet is reused for every later centre. The incoming fila is where this
            ' centre's block starts.
            If BuscarHoja(oLibro, nombreHoja) Then
                ' When BuscarHoja reports the shared sheet already exists, only a centre title is
                ' written below the previous block, not the full title block.
                oSheet = oLibro.Worksheets(nombreHoja)
                ' The centre title goes three rows below fila and the headers five rows below.
                ' For example, fila 20 puts the title in row 23, the headers in row 25 and the
                ' first employee in row 26.
                oLibro.Worksheets(oSheet.Name).Range("a" & fila + 3 & ":d" & fila + 3).Merge()
                oLibro.Worksheets(oSheet.Name).Range("a" & fila + 3).Value = IIf(centro.Equals(""), "Sin contrato", centro)
                oLibro.Worksheets(oSheet.Name).Range("a" & fila + 3).font.bold = True
                oLibro.Worksheets(oSheet.Name).Range("a" & fila + 3).font.size = 13

                fila = fila + 5
            Else
                ' Only the first centre reaches this branch when option F is off, and it creates
                ' the shared sheet with the full title block.
                oSheet = oLibro.Worksheets.Add(System.Reflection.Missing.Value, oLibro.Worksheets.Item(oLibro.Worksheets.Count), System.Reflection.Missing.Value, System.Reflection.Missing.Value)
                oSheet.Name = nombreHoja

                'Creamos la cabecera
                oLibro.Worksheets(oSheet.Name).Select()
                oLibro.Worksheets(oSheet.Name).Range("a1:d1").Merge()
                oLibro.Worksheets(oSheet.Name).Range("a1").Value = "Resumen de operarios por centro"
                oLibro.Worksheets(oSheet.Name).Range("a1").font.bold = True
                oLibro.Worksheets(oSheet.Name).Range("a1").font.name = "Arial"
                oLibro.Worksheets(oSheet.Name).Range("a1").font.size = 14

                oLibro.Worksheets(oSheet.Name).Range("a2:d2").Merge()
                oLibro.Worksheets(oSheet.Name).Range("a2").Value = "Desde " & fecha_inicio & " hasta " & fecha_fin
                oLibro.Worksheets(oSheet.Name).Range("a2").font.size = 12

                oLibro.Worksheets(oSheet.Name).Range("a3:r3").Merge()
                oLibro.Worksheets(oSheet.Name).Range("a3").Value = fases
                oLibro.Worksheets(oSheet.Name).Range("a3").font.size = 12

                oLibro.Worksheets(oSheet.Name).Range("a4:d4").Merge()
                oLibro.Worksheets(oSheet.Name).Range("a4").Value = IIf(centro.Equals(""), "Sin contrato", centro)
                oLibro.Worksheets(oSheet.Name).Range("a4").font.bold = True
                oLibro.Worksheets(oSheet.Name).Range("a4").font.size = 13

                fila = 6
            End If
        End If



            'Insertar los datos que contiene la tabla
        columna = 1
        ' columna starts at 1 and the first DataTable column (the centre) is skipped. Column k of
        ' the table is therefore written to sheet column k, with k counted from 0, so the headers
        ' line up with the values written by insertar_empleado_operariosCentro.
        For Each c As DataColumn In lect.Columns
            If columna > 1 Then
                'Insertamos la cabecera
                oLibro.Worksheets(oSheet.Name).Cells(fila, columna - 1).Value = c.ColumnName
                oLibro.Worksheets(oSheet.Name).Cells(fila, columna - 1).font.bold = True
                oLibro.Worksheets(oSheet.Name).Cells(fila, columna - 1).font.size = 12
                ' AutoFit here sizes each column to its header text. Column A is refitted later as
                ' employee codes are written.
                oLibro.Worksheets(oSheet.Name).Cells(fila, columna - 1).EntireColumn.AutoFit()
                oLibro.Worksheets(oSheet.Name).Cells(fila, columna - 1).HorizontalAlignment = Constants.xlCenter
                oLibro.Worksheets(oSheet.Name).Cells(fila, columna - 1).VerticalAlignment = Constants.xlCenter
            End If
            columna = columna + 1
        Next
        ' On return, fila points at the first employee row just below the header row.
        fila = fila + 1

        Return oSheet.Name
    End Function
    ''' <summary>
    ''' Writes one result row, skipping ItemArray(0) (the centre), so that item j goes to sheet
    ''' column j. fila is passed ByVal, so the caller must advance it after each call.
    ''' </summary>
    Public Sub insertar_empleado_operariosCentro(oLibro As Microsoft.Office.Interop.Excel.Workbook, lect As DataRow, ByVal fila As Long, ByVal nombreHoja As String)
        For j As Integer = 1 To lect.ItemArray.Length - 1
            oLibro.Worksheets(nombreHoja).Cells(fila, j).Value = lect.ItemArray(j)
            If j = 1 Then
                ' Row height and column A width are set once per row, on the first written cell,
                ' rather than once per cell.
                oLibro.Worksheets(nombreHoja).Cells(fila, j).RowHeight = 18 'Altura de cada linea
                oLibro.Worksheets(nombreHoja).Cells(fila, j).EntireColumn.AutoFit()
            End If
            ' Vertical centring matches the headers, which are also centred vertically.
            oLibro.Worksheets(nombreHoja).Cells(fila, j).VerticalAlignment = Constants.xlCenter
        Next
    End Sub

End Class
