' Builds an Excel workbook listing, for each employee of the current company, their contract
' history with contribution centre, work centre and start and end dates, then saves it under the
' user's Documents folder. Generar_fichaEmpleado gets a file name, queries MySQL, and walks the
' rows in order. It starts a new titled block each time the employee name changes and hands each
' contract row to insertar_contrato, which fills one worksheet line. Both methods share the open
' workbook and the current row number, so the caller must advance the row after each insert.
Imports Microsoft.Office.Interop
Imports MySqlConnector
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.TrackBar
Imports System.Net.Mail
Imports System.Runtime.InteropServices
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates

Partial Public Class GenerarInforme
    Public Function Generar_fichaEmpleado() As String
        Dim toRet As String = ""
        Dim dir As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Cybenor\Informes"
        If Not IO.Directory.Exists(dir) Then
            IO.Directory.CreateDirectory(dir)
        End If
        ' The loop repeats the prompt while comprobarNombre returns an empty string. A return of
        ' "-1" skips generation and makes the function return an empty string.
        Dim name As String = comprobarNombre(dir, nombreFichero, "Nombre del fichero")
        While name = ""
            name = comprobarNombre(dir, nombreFichero, "El fichero ya existe, debes guardarlo con otro nombre")
        End While
        If name <> "" And name <> "-1" Then
            Dim APP As Excel.Application = Nothing
            Dim dbConnection As BBDD = Nothing
            Try
                loader.loader.Style = ProgressBarStyle.Blocks
                loader.loader.Text = "Preparando..."
                loader.Show()
                ' Excel processes already running before the report are not ended below.
                Dim excelPrevios = Process.GetProcessesByName("EXCEL").Select(Function(pe) pe.Id).ToList()
                APP = New Excel.Application
                APP.ScreenUpdating = False
                Dim oLibro As Excel.Workbook
                oLibro = APP.Workbooks.Add()
                dbConnection = New BBDD
                If Not dbConnection.isOpen Then
                    dbConnection.abrirConexion()
                End If
                Dim lector As MySqlDataReader

                Dim empleados As String = ""
                ' Joins empleados_id into a comma list, for example 4, 9 and 12 become "4,9,12"
                ' with no trailing comma, for use inside IN(...). An empty list leaves the string
                ' empty.
                For i As Integer = 0 To empleados_id.Count - 1
                    If i = empleados_id.Count - 1 Then
                        empleados = empleados & empleados_id.Item(i)
                    Else
                        empleados = empleados & empleados_id.Item(i) & ","
                    End If
                Next
                Dim where As String = ""
                ' With no selected employees the report covers every employee of _id_empresa. The
                ' company test on empre also drops rows whose work centre and contribution centre
                ' both resolve to no company.
                If empleados <> "" Then
                    where = where & "WHERE e.cod_empleado IN(" & empleados & ") AND empre.id_empresa = " & _id_empresa
                Else
                    where &= "WHERE empre.id_empresa = " & _id_empresa
                End If
                oLibro.Worksheets("Hoja1").Select()
                oLibro.Worksheets("Hoja1").Range("a1:e1").Merge()
                oLibro.Worksheets("Hoja1").Range("a1").Value = "Fichas empleados"
                oLibro.Worksheets("Hoja1").Range("a1").font.bold = True
                oLibro.Worksheets("Hoja1").Range("a1").font.name = "Arial"
                oLibro.Worksheets("Hoja1").Range("a1").font.size = 14
                ' The work centre join keeps only assignments that start on or before the contract
                ' start and end on or after its end, or are still open. The company comes from the
                ' work centre when there is one, else from the contribution centre. Ordering by
                ' employee code then newest start date keeps each employee's contracts adjacent
                ' and newest first.
                Dim sql As String = "SELECT 
                                CONCAT(e.apellidos, ', ', e.nombre) AS Empleado,
                                hc.id_contrato AS cod_contrato,
                                cc.centro_cotizacion,
                                ct.centro_trabajo,
		                        hc.f_alta,
                                hc.f_baja
                            FROM empleados AS e 
                            LEFT JOIN historico_contratos AS hc ON hc.cod_empleado=e.cod_empleado
                            LEFT JOIN centros_cotizacion AS cc On cc.id_centro_cotizacion = hc.id_centro_cotizacion
                            LEFT JOIN contratos_centros_trabajo As cct ON cct.id_historico_contrato = hc.id_historico_contrato AND cct.f_inicio <= hc.f_alta AND (hc.f_baja <= cct.f_fin OR cct.f_fin IS NULL)
                            LEFT JOIN centros_trabajo As ct ON ct.id_centro_trabajo = cct.id_centro_trabajo
                            LEFT JOIN empresas As empre ON empre.cod_empresa = IFNULL(ct.cod_empresa, cc.cod_empresa)
                            LEFT JOIN contratos AS c ON c.cod_contrato = hc.id_contrato
                            " & where & " ORDER BY e.cod_empleado ASC, hc.f_alta DESC"

                lector = dbConnection.consulta(sql)
                Dim dt As New DataTable
                dt.Load(lector)

                Dim registros As Integer = dt.Rows.Count
                ' Row 1 holds the sheet title, so the first employee block starts at row 3.
                ' empleadoAnt starts at "0" so the first block gets no extra spacing.
                Dim row As Long = 3
                Dim rowTotales As Long = 0
                Dim empleadoAnt As String = "0"
                Dim progress As Double = 0
                ' Each row adds this share to the progress bar. With 6 rows the share is 16.66667,
                ' and six of them sum to 100.00002, which is why the value is capped at 100 below.
                Dim per As Double = Math.Round(100 / registros, 5, MidpointRounding.AwayFromZero)
                loader.loader.Text = "Generando..."
                If registros > 0 Then
                    For Each reg As DataRow In dt.Rows
                        ' A new employee block is opened when the name changes. For example, a
                        ' first employee with two contracts gets the title at row 3, headers at
                        ' row 5 and contracts at rows 6 and 7. That leaves row at 8, so the next
                        ' employee's title goes to 10, headers to 12 and data to 13.
                        If reg.Item("Empleado") <> empleadoAnt Then
                            If empleadoAnt <> "0" Then
                                row += 2
                            End If
                            oLibro.Worksheets("Hoja1").Select()
                            oLibro.Worksheets("Hoja1").Range("a" & row & ":e" & row).Merge()
                            oLibro.Worksheets("Hoja1").Range("a" & row).Value = reg.Item("Empleado")
                            oLibro.Worksheets("Hoja1").Range("a" & row).font.bold = True
                            oLibro.Worksheets("Hoja1").Range("a" & row).font.size = 12
                            Dim contador As Integer = 1
                            ' Skips the first column (Empleado), because the name is already the
                            ' block title. The remaining five column names become headers in
                            ' columns A to E, matching what insertar_contrato writes.
                            For Each col As DataColumn In dt.Columns
                                If contador > 1 Then
                                    oLibro.Worksheets("Hoja1").Cells(row + 2, contador - 1).Value = col.ColumnName
                                    oLibro.Worksheets("Hoja1").Cells(row + 2, contador - 1).font.bold = True
                                    oLibro.Worksheets("Hoja1").Cells(row + 2, contador - 1).font.size = 12
                                    oLibro.Worksheets("Hoja1").Cells(row + 2, contador - 1).EntireColumn.AutoFit()
                                    oLibro.Worksheets("Hoja1").Cells(row + 2, contador - 1).HorizontalAlignment = Excel.Constants.xlCenter
                                    oLibro.Worksheets("Hoja1").Cells(row + 2, contador - 1).VerticalAlignment = Excel.Constants.xlCenter
                                End If
                                contador += 1
                            Next
                            row += 3
                            rowTotales = row
                        End If

                        ' Writes the contract on the current row. The row counter is advanced here
                        ' rather than inside insertar_contrato.
                        insertar_contrato(oLibro, reg, row)

                        row += 1

                        empleadoAnt = reg.Item("Empleado")
                        progress += per
                        If progress > 100 Then
                            loader.loader.Value = 100
                        Else
                            loader.loader.Value = progress
                        End If
                        loader.loader.Text = loader.loader.Value & "%"
                    Next
                    oLibro.Worksheets("Hoja1").select()
                    oLibro.Worksheets("Hoja1").Range("a1").Select()
                    ' Saving uses .xlsx in the folder created above. The name was already checked
                    ' by comprobarNombre.
                    oLibro.SaveAs(dir & "\" & name & ".xlsx")

                    abrirCarpeta(dir)
                    tool.log(_auth_id, "", "Info", "El informe " & name & " se ha generado correctamente", "", True)
                    ' Turning alerts off before closing keeps Excel from prompting about the
                    ' already-saved workbook. Releasing the COM references lets the Excel process
                    ' exit.
                    APP.DisplayAlerts = False
                    oLibro.Close()
                    ReleaseComObject(oLibro)
                    oLibro = Nothing
                    APP.Quit()
                    ReleaseComObject(APP)
                    APP = Nothing
                    lector.Close()
                    cerrarExcelOcultos(excelPrevios)
                Else
                    APP.DisplayAlerts = False
                    oLibro.Close()
                    ReleaseComObject(oLibro)
                    oLibro = Nothing
                    APP.Quit()
                    ReleaseComObject(APP)
                    APP = Nothing
                    lector.Close()

                    cerrarExcelOcultos(excelPrevios)
                    ' With no matching rows nothing is saved, but the function still returns "0"
                    ' like a successful run.
                    MsgBox("No hay datos que mostrar", MsgBoxStyle.Information)
                End If
                loader.loader.Text = "Completado."
                dbConnection.cerrarConexion()
                loader.Close()
                toRet = "0"
            Catch ex As MySqlException
                loader.Close()
                MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Informe Ficha Empleado", Nothing, Nothing, ex.Number), MsgBoxStyle.Critical)
                Exit Function
            Catch ex As Exception
                loader.Close()
                MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Informe Ficha Empleado", Nothing, Nothing), MsgBoxStyle.Critical)
                toRet = ex.Message
            Finally
                ' After an error part-way Excel and the connection are still open; both are
                ' already released on the normal paths.
                If APP IsNot Nothing Then
                    APP.DisplayAlerts = False
                    APP.Quit()
                    ReleaseComObject(APP)
                End If
                If dbConnection IsNot Nothing Then dbConnection.cerrarConexion()
            End Try
        Else
            Dim toRe As String = ""
            If name = "-1" Then
                toRe = ""
            Else
                toRe = "No se ha generado el informe nombre incorrecto"
            End If
            toRet = toRe
        End If
        Return toRet
    End Function
    ''' <summary>
    ''' Copies one query row into worksheet row fila. Item 0 (the employee name) is left out, so
    ''' items 1 to 5 land in columns A to E under the headers written by Generar_fichaEmpleado.
    ''' </summary>
    Public Sub insertar_contrato(oLibro As Excel.Workbook, lect As DataRow, fila As Long)

        For j As Integer = 1 To lect.ItemArray.Length - 1
            oLibro.Worksheets("Hoja1").Cells(fila, j).Value = lect.ItemArray(j)
            ' Only the contract code and contribution centre columns get a fixed row height and
            ' auto-width. Every written cell is vertically centred.
            If j <= 2 Then
                oLibro.Worksheets("Hoja1").Cells(fila, j).RowHeight = 18
                oLibro.Worksheets("Hoja1").Cells(fila, j).EntireColumn.AutoFit()
            End If
            oLibro.Worksheets("Hoja1").Cells(fila, j).VerticalAlignment = Excel.Constants.xlCenter
        Next
    End Sub
End Class
