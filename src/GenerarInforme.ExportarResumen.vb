Imports System.Deployment.Application
Imports ControlDeHoras.GestionBD
Imports Microsoft.Office.Interop
Imports MySqlConnector
Imports System.Runtime.Remoting.Messaging
Imports ControlDeHoras.TratarNumero
Imports System.Windows.Documents
Imports ControlDeHoras.EventosAuditoria

Partial Public Class GenerarInforme

#Region "EXPORTAR TABLA RESUMEN"


    ''' <summary>
    ''' Builds the summary hours workbook. It asks for a file name, queries one row per time entry
    ''' with the hours split by type, writes the rows to Excel and saves the file in the reports
    ''' folder. filtros1 is spliced after the outer WHERE and can refer to the result aliases
    ''' (Empleado, Fecha, Asunto and so on). filtros2 goes into the inner query and is used only
    ''' when fecha_inicio is not "0". Returns "0" when the run finishes (with or without rows), the
    ''' exception text on a general error, and an empty string when the name step yields "-1".
    ''' </summary>
    Public Function exportarTablaResumen(filtros1 As String, filtros2 As String) As String

        Dim informe As String
        ' Reports go in an Informes subfolder of the user's Documents folder. CreateDirectory also
        ' builds any missing intermediate folders.
        Dim carpeta As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\Cybenor\Informes"

        If Not IO.Directory.Exists(carpeta) Then
            IO.Directory.CreateDirectory(carpeta)
        End If

        ' comprobarNombre receives the folder, the suggested name in nombreFichero and a prompt.
        ' The code treats "" as "ask again" and "-1" as the signal to stop without generating.
        Dim nombre As String = comprobarNombre(carpeta, nombreFichero, "Nombre del fichero")

        ' Keeps asking with the "already exists" prompt until a non-empty answer comes back, so
        ' after this loop nombre is either a usable name or "-1".
        While nombre = ""
            nombre = comprobarNombre(carpeta, nombreFichero, "El fichero ya existe, debes guardarlo con otro nombre")
        End While

        If nombre <> "" And nombre <> "-1" Then
            Try

                loader.loader.Style = ProgressBarStyle.Blocks
                loader.loader.Text = "Preparando..."
                loader.Show()

                ' Excel processes already running before the report are not ended below.
                Dim excelPrevios = Process.GetProcessesByName("EXCEL").Select(Function(pe) pe.Id).ToList()
                ' A new Excel instance is started through COM for this report. Its process is not
                ' in excelPrevios, which lets cerrarExcelOcultos tell it apart from Excel
                ' processes that were already running.
                Dim appxls As New Excel.Application
                appxls.ScreenUpdating = False
                Dim libro As Excel.Workbook = appxls.Workbooks().Add(Type.Missing)

                Dim bd As New BBDD
                ' Opens the connection only if BBDD has not already done so. It is closed near the
                ' end of the Try block.
                If Not bd.isOpen Then
                    bd.abrirConexion()
                End If

                '1.- CONSTRUCCIÓN Y CARGA DE DATOS DEL INFORME
                libro.Worksheets().Item("Hoja1").Select()
                ' Layout: the title spans A1:G1 and the date-range line spans A2:D2. Row 3 stays
                ' empty, headers go in row 4 and data starts in row 5.
                libro.Worksheets().Item("Hoja1").Range("a1:g1").Merge
                libro.Worksheets().Item("Hoja1").Range("a1").Value() = "Resumen horas"
                libro.Worksheets().Item("Hoja1").Range("a1").font.bold = True
                libro.Worksheets().Item("Hoja1").Range("a1").font.name = "Arial"
                libro.Worksheets().Item("Hoja1").Range("a1").font.size = 14
                libro.Worksheets().Item("Hoja1").Range("a2:d2").Merge
                libro.Worksheets().Item("Hoja1").Range("a2").Value() = "Desde " & fecha_inicio & " hasta " & fecha_fin

                Dim Reader As MySqlConnector.MySqlDataReader

                ' The inner query returns one row per hp.id_hist_picaje. The GROUP BY collapses
                ' its desglose_picaje rows, and each SUM(IF(...)) moves the hours of one
                ' id_tipo_hora into its own column, rounded to 2 decimals. Wrapping the query as
                ' derived table s lets filtros1 filter on the column aliases. A row stays in scope
                ' when its delegation belongs to _id_empresa, belongs to one of its child
                ' companies (FIND_IN_SET over the comma list built in emp2), or is missing. The
                ' employee name comes from the contract's employee, or from hp.id_empleado when
                ' there is no contract.
                Dim query As String = "Select * FROM " &
                                      "(Select hp.id_hist_picaje, " &
                                      "hp.revision As Rev, " &
                                      "hp.f_picaje As Fecha, " &
                                      "IFNULL(UPPER(CONCAT(e_hist.apellidos, ', ', e_hist.nombre)), UPPER(CONCAT(e_empl.apellidos, ', ', e_empl.nombre))) AS Empleado, " &
                                      "IF(ct.centro_trabajo IS NOT NULL, CONCAT(ct.centro_trabajo, ' (', emp.empresa, ')'),NULL) AS Centro, " &
                                      "CONCAT(a.asunto, IF(s.siglas_prev <> '' OR s.subasunto <> 0 OR s.siglas_post <> '', 
                                           CONCAT('-', s.siglas_prev, IF(s.subasunto <> 0, s.subasunto, ''), s.siglas_post), '')) AS Asunto, " &
                                      "ROUND(SUM(If(dp.id_tipo_hora = 1, dp.horas, 0)), 2) As Normales, " &
                                      "ROUND(SUM(if(dp.id_tipo_hora = 2, dp.horas, 0)), 2) AS Extras, " &
                                      "ROUND(SUM(if(dp.id_tipo_hora = 4, dp.horas, 0)), 2) AS `Extras Mant`, " &
                                      "ROUND(SUM(If(dp.id_tipo_hora = 5, dp.horas, 0)), 2) As `Extras Nocturnas`, " &
                                      "ROUND(SUM(If(dp.id_tipo_hora = 17, dp.horas, 0)), 2) As `Extras Nocturnas Mant`, " &
                                      "ROUND(SUM(If(dp.id_tipo_hora = 3, dp.horas, 0)), 2) As `Festivos`, " &
                                      "ROUND(SUM(If(dp.id_tipo_hora = 16, dp.horas, 0)), 2) AS `Extras Festivas Mant`, " &
                                      "ROUND(SUM(if(dp.id_tipo_hora = 6, dp.horas, 0)), 2) AS `Nocturnas`, " &
                                      "ROUND(SUM(If(dp.id_tipo_hora = 7, dp.horas, 0)), 2) As `Incapacidad Temporal`, " &
                                      "ROUND(SUM(if(dp.id_tipo_hora = 8, dp.horas, 0)), 2) AS `Vacaciones`, " &
                                      "ROUND(SUM(If(dp.id_tipo_hora = 9, dp.horas, 0)), 2) As `Desc Compensado`, " &
                                      "ROUND(SUM(if(dp.id_tipo_hora = 10, dp.horas, 0)), 2) AS `Médico`, " &
                                      "ROUND(SUM(If(dp.id_tipo_hora = 11, dp.horas, 0)), 2) As `Alta Previa`, " &
                                      "ROUND(SUM(if(dp.id_tipo_hora = 12, dp.horas, 0)), 2) AS `Falta Injustificada`, " &
                                      "ROUND(SUM(If(dp.id_tipo_hora = 13, dp.horas, 0)), 2) As `Sindicales`, " &
                                      "ROUND(SUM(if(dp.id_tipo_hora = 14, dp.horas, 0)), 2) AS `Permiso Retribuido`, " &
                                      "ROUND(SUM(If(dp.id_tipo_hora = 15, dp.horas, 0)), 2) AS `Permiso No Retribuido`, " &
                                      "ROUND(SUM(If(dp.id_tipo_hora = 18, dp.horas, 0)), 2) AS `Huelga`, " &
                                      "ROUND(SUM(If(dp.id_tipo_hora = 19, dp.horas, 0)), 2) AS `Sanciones`, " &
                                      "hp.observaciones AS Observaciones, " &
                                      "hp.is_pdte_revisar AS `Pdte.Rev`, " &
                                      "ph.id_parte_hora AS `Cod.Parte`, " &
                                      "UPPER(CONCAT(eph.apellidos, ', ', eph.nombre)) AS `Responsable`, " &
                                      "UPPER(CONCAT(ec.apellidos, ', ', ec.nombre)) AS `Empleado Creación`, " &
                                      "hp.fh_creacion_picaje AS `Fh Creación`, " &
                                      "UPPER(CONCAT(em.apellidos, ', ', em.nombre)) As `Empleado Modifica`, " &
                                      "hp.fh_mod AS `Fh Modificación` " &
                                      "FROM historico_picajes AS hp " &
                                      "LEFT JOIN historico_contratos AS hc ON hc.id_historico_contrato = hp.id_historico_contrato " &
                                      "LEFT JOIN desglose_picaje AS dp ON dp.id_historico_picaje = hp.id_hist_picaje " &
                                      "Left JOIN empleados As e_hist On e_hist.cod_empleado = hc.cod_empleado " &
                                      "Left JOIN empleados AS e_empl ON e_empl.cod_empleado = hp.id_empleado " &
                                      "Left JOIN contratos_centros_trabajo As cct On cct.id_historico_contrato = hc.id_historico_contrato And cct.f_inicio <= hc.f_alta And (hc.f_baja <= cct.f_fin Or cct.f_fin Is NULL) " &
                                      "Left JOIN centros_trabajo As ct ON ct.id_centro_trabajo = cct.id_centro_trabajo " &
                                      "LEFT JOIN subasuntos As s ON s.id_subasunto = hp.id_subasunto LEFT JOIN asuntos As a ON a.id_asunto = s.id_asunto " &
                                      "LEFT JOIN delegaciones AS dlg ON dlg.id_delegacion = a.id_delegacion_libro_asuntos " &
                                      "LEFT JOIN empresas AS emp ON emp.id_empresa = dlg.id_empresa " &
                                      "Left JOIN empleados As ec On ec.cod_empleado = hp.id_empleado_creacion " &
                                      "Left JOIN empleados As em On em.cod_empleado = hp.id_empleado_mod " &
                                      "Left JOIN partes_horas As ph On ph.id_parte_hora = hp.id_parte_hora " &
                                      "Left JOIN empleados As eph On eph.cod_empleado = ph.id_empleado_parte " &
                                      "LEFT JOIN (
                                                    SELECT 
                                                        e2.id_empresa_padre,
                                                        IFNULL(GROUP_CONCAT(e2.id_empresa), 0) AS ids_empresa
                                                    FROM empresas AS e2
                                                    WHERE e2.id_empresa_padre = " & _id_empresa & "
                                                    GROUP BY e2.id_empresa_padre
                                                ) AS emp2 ON emp2.id_empresa_padre = " & _id_empresa & "  WHERE " & IIf(fecha_inicio <> "0", filtros2 + " AND ", "") &
                                      " (dlg.id_empresa = " & _id_empresa & " OR FIND_IN_SET(dlg.id_empresa, emp2.ids_empresa) OR dlg.id_empresa IS NULL) " &
                                      " GROUP BY hp.id_hist_picaje ) AS s " &
                                      " WHERE " & filtros1 & " ORDER BY s.Empleado ASC, s.Fecha ASC"

                ' consulta returns a data reader. DataTable.Load reads every row into memory, so
                ' the row count is known before anything is written to Excel.
                Reader = bd.consulta(query)

                Dim table As New DataTable
                table.Load(Reader)

                Dim total As Integer = table.Rows.Count
                Dim porcentaje As Double = 0
                ' Each row moves the progress bar forward by an equal share. Rounding to 5
                ' decimals can overshoot: with 6 rows each step is 16.66667 and six steps give
                ' 100.00002, hence the cap at 100 below. With 0 rows this value is Infinity, but
                ' it is only used inside the total > 0 branch.
                Dim incremento As Double = Math.Round(100 / total, 5, MidpointRounding.AwayFromZero)
                loader.loader.Text = "Generando..."

                If total > 0 Then

                    Dim col As Integer = 0
                    Dim row As Integer = 3
                    Dim row_informe As Integer = 0

                    Dim datos(,) As Object = Nothing
                    ' ReDim Preserve on a Nothing array just allocates it: total rows by
                    ' column-count columns, zero-based, in the order of table.Columns.
                    ReDim Preserve datos(total - 1, table.Columns.Count - 1)

                    ' Column names become bold headers in row 4. Excel cells are 1-based, so col
                    ' is incremented before each write.
                    For Each dc As DataColumn In table.Columns
                        col = col + 1
                        libro.Worksheets().Item("Hoja1").Cells(4, col) = dc.ColumnName
                        libro.Worksheets().Item("Hoja1").Cells(4, col).font.bold = True
                    Next

                    ' Rows are copied into datos, not into cells, and row_informe is the
                    ' zero-based array row. col is reset for each row and ends equal to the column
                    ' count, which the column-letter step below relies on.
                    For Each dr As Data.DataRow In table.Rows
                        row = row + 1
                        col = 0

                        For Each dc As Data.DataColumn In table.Columns
                            datos(row_informe, col) = dr(dc.ColumnName)
                            col = col + 1
                        Next

                        porcentaje += incremento

                        If porcentaje > 100 Then
                            loader.loader.Value = 100
                        Else
                            ' ProgressBar.Value is an Integer, so the running Double is rounded
                            ' when it is assigned.
                            loader.loader.Value = porcentaje
                        End If

                        loader.loader.Text = loader.loader.Value & "%"
                        row_informe += 1
                    Next

                    ' col now holds the column count: 33 for this query, spanning A through AG.
                    ' Its letter closes the target range.
                    Dim letraColumna As String = ExcelColName(col)

                    ' Data starts at row 5, so the last row is row_informe + 4. For example, 10
                    ' rows make the range end on row 14.
                    Dim range = String.Format("A5:{0}{1}", letraColumna, row_informe + 4)

                    With libro.Worksheets().Item("Hoja1").Range(range, Type.Missing)
                        ' Assigning the whole 2D array to Value2 makes a single COM call instead
                        ' of one per cell. The array shape must match the range exactly.
                        .Value2 = datos
                    End With

                    ' These letters follow the query's column order: C is Fecha, AE is Fh Creación
                    ' and AG is Fh Modificación. Adding or removing a column in the SELECT shifts
                    ' them.
                    libro.Worksheets().Item("Hoja1").Range("C:C", Type.Missing).NumberFormat = "YYYY-MM-DD"
                    libro.Worksheets().Item("Hoja1").Range("AE:AE", Type.Missing).NumberFormat = "YYYY-MM-DD"
                    libro.Worksheets().Item("Hoja1").Range("AG:AG", Type.Missing).NumberFormat = "YYYY-MM-DD"

                    libro.Worksheets().Item("Hoja1").Range(range, Type.Missing).EntireColumn.AutoFit

                    libro.Worksheets().Item("Hoja1").select()
                    libro.Worksheets().Item("Hoja1").Range("a1").Select()

                    libro.SaveAs((carpeta + "\" & nombre & ".xlsx"))

                    abrirCarpeta(carpeta)
                    tool.log(Me._auth_id, "", "Info", "El informe " & nombre & " se ha generado correctamente", "", True)

                    ' Alerts are turned off before closing so Close and Quit show no prompts. In
                    ' the empty branch below, this discards the unsaved workbook.
                    appxls.DisplayAlerts = False

                    libro.Close(Type.Missing, Type.Missing, Type.Missing)
                    ' The workbook is closed and released before the application quits, and the
                    ' application is released last.
                    ReleaseComObject(libro)
                    libro = Nothing

                    appxls.Quit
                    ReleaseComObject(appxls)
                    appxls = Nothing

                    Reader.Close()

                    ' Receives the process ids captured before Excel was started, so processes
                    ' that already existed are left out.
                    cerrarExcelOcultos(excelPrevios)
                Else

                    appxls.DisplayAlerts = False

                    libro.Close(Type.Missing, Type.Missing, Type.Missing)
                    ReleaseComObject(libro)
                    libro = Nothing

                    appxls.Quit
                    ReleaseComObject(appxls)
                    appxls = Nothing

                    Reader.Close()

                    cerrarExcelOcultos(excelPrevios)

                    ' Nothing is saved when the query returns no rows, and the method still
                    ' returns "0".
                    MsgBox("No hay datos que mostrar", vbInformation)
                End If
                loader.loader.Text = "Completado."
                bd.cerrarConexion()
                loader.Close()
                informe = "0"
            Catch ex As MySqlException
                ' MySQL errors are shown together with their error number.
                MsgBox(err.getError(Me._auth_id, Nothing, "MySqlException", ex.Message, "Informe Tabla Resumen", Nothing, Nothing, ex.Number), vbCritical)
            Catch ex As Exception
                loader.Close()
                ' Any other failure closes the loader and returns the exception message to the
                ' caller.
                MsgBox(err.getError(Me._auth_id, Nothing, "Exception", ex.Message, "Informe Tabla Resumen", Nothing, Nothing, 0), vbCritical)
                informe = ex.Message
            End Try
        Else
            Dim mensaje As String = ""
            ' A "-1" from the name step produces an empty message.
            If nombre = "-1" Then mensaje = "" Else mensaje = "No se ha generado el informe nombre incorrecto"
            Return mensaje

        End If

        Return informe
    End Function

#End Region
End Class
