' Builds an Excel report of time entries still flagged for review between fecha_inicio and
' fecha_fin, saves it under the user's Documents folder and opens that folder. The function first
' gets a file name from comprobarNombre, then queries MySQL through BBDD and loads the rows into a
' DataTable. It copies them into a two-dimensional array, which is written to the sheet in one
' Range assignment. The loader form shows progress during the copy. Excel runs through COM
' interop: the workbook and application are closed and released, then cerrarExcelOcultos ends
' hidden Excel processes that were not in the list taken at the start.
Imports System.Data.OleDb
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices
Imports MySqlConnector

Partial Public Class GenerarInforme
    Public Function Generar_observaciones() As String
        Dim path As String
        path = ""

        Dim fichero As String
        Dim mydocs As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments
        Dim carpetaNobita As String = mydocs + "\Nobita"
        Dim carpetaInformes As String = carpetaNobita + "\Informes"

        ' The Informes folder must exist before comprobarNombre checks it and before SaveAs writes
        ' into it.
        If Not System.IO.Directory.Exists(carpetaInformes) Then
            System.IO.Directory.CreateDirectory(carpetaInformes)
        End If

        ' An empty result keeps the prompt looping with the "already exists" message, while "-1"
        ' ends the loop and is rejected by the check below.
        fichero = comprobarNombre(carpetaInformes, nombreFichero, "Nombre del fichero")
        While fichero = ""
            fichero = comprobarNombre(carpetaInformes, nombreFichero, "El fichero ya existe, debes guardarlo con otro nombre")
        End While

        ' Both values are excluded, so an accepted name is any other string; "-1" goes to the Else
        ' branch and produces the failure message.
        If (fichero <> "" And fichero <> "-1") Then
            Try
                ' The control is cast to ProgressBar so that its Style and Value can be set;
                ' Blocks style shows the percentage reached as rows are copied.
                CType(loader.loader, ProgressBar).Style = ProgressBarStyle.Blocks
                loader.loader.Text = "Preparando..."

                loader.Show()

                ' Excel processes already running before the report are not ended below.
                Dim excelPrevios = Process.GetProcessesByName("EXCEL").Select(Function(pe) pe.Id).ToList()
                Dim oexcel As Excel.Application
                oexcel = New Excel.Application()
                ' Turning off screen updates spares Excel from redrawing for every cell write
                ' while the sheet is built.
                oexcel.ScreenUpdating = False
                Dim obook As Excel.Workbook
                obook = oexcel.Workbooks.Add()

                Dim bd As BBDD = New BBDD()
                If Not bd.isOpen Then
                    bd.abrirConexion()
                End If
                ' Every sheet access looks up "Hoja1" by name, so the new workbook must contain a
                ' sheet with that name; if it does not, the lookup throws and the general catch
                ' handles it.
                obook.Worksheets("Hoja1").Select
                obook.Worksheets("Hoja1").Range("a1:g1").Merge
                obook.Worksheets("Hoja1").Range("a1").Value = "Resumen partes pendientes de revisar"
                obook.Worksheets("Hoja1").Range("a1").font.bold = True
                obook.Worksheets("Hoja1").Range("A1").font.name = "Arial"
                obook.Worksheets("Hoja1").Range("A1").font.size = 14

                ' Layout: row 1 holds the title, row 2 the date range, row 3 stays empty, row 4
                ' holds the headers and data starts at row 5.
                obook.Worksheets("Hoja1").Range("a2:d2").Merge
                obook.Worksheets("Hoja1").Range("a2").value = "Desde " & fecha_inicio & " hasta " & fecha_fin


                Dim reader As MySqlDataReader

                ' Each value placed into the SQL text, including both dates, passes through
                ' EscapeString first, because the query is built by concatenation.
                Dim idEmpresaSeguro As String = MySqlHelper.EscapeString(_id_empresa)
                Dim authIdSeguro As String = MySqlHelper.EscapeString(_auth_id)

                ' The inner query keeps entries with is_pdte_revisar = 1 in the date range whose
                ' delegation belongs to the company, to one of its child companies (emp lists
                ' their ids for FIND_IN_SET), or to none. It also keeps only entries whose account
                ' delegation is linked to the user, or that have no such delegation. Each
                ' desglose_picaje row carries one hour type, and the outer GROUP BY pivots them
                ' into one column per id_tipo_hora from 1 to 17. Asunto 120 with siglas_prev 'A',
                ' subasunto 3 and no suffix yields "120-A3".
                Dim sql As String = "SELECT
	                                s.revision AS `Revision`,
	                                s.f_picaje AS `F.Picaje`,
	                                CONCAT(e.apellidos,', ', e.nombre) AS `Empleado`,
	                                CONCAT(a.asunto, IF(su.siglas_prev <> '' OR su.subasunto <> 0 OR su.siglas_post <> '', 
                                                                CONCAT('-', su.siglas_prev, IF(su.subasunto <> 0, su.subasunto, ''), su.siglas_post), '')) AS `Asunto`,
	                                s.observaciones AS `Observaciones`,
	                                s.id_empleado_creacion AS `Creador`,
	                                s.fh_creacion_picaje AS `F.Creacion`,
	                                s.id_empleado_mod AS` Modificador`,
	                                s.fh_mod AS `F.Modificacion`,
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
                                FROM (
                                SELECT
	                                hp.id_hist_picaje,
	                                hp.revision,
	                                hp.f_picaje,
	                                if(hc.id_historico_contrato IS NULL, hp.id_empleado, hc.cod_empleado) AS cod_empleado,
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
                                LEFT JOIN centros_cotizacion AS cc ON cc.id_centro_cotizacion = hc.id_centro_cotizacion
                                LEFT JOIN cuentas_cotizacion AS ccc ON ccc.id_cuenta_cotizacion = cc.id_cuenta_cotizacion
                                LEFT JOIN subasuntos As su ON su.id_subasunto = hp.id_subasunto 
                                LEFT JOIN asuntos As a ON a.id_asunto = su.id_asunto 
                                LEFT JOIN delegaciones AS dlg ON dlg.id_delegacion = a.id_delegacion_libro_asuntos
                                LEFT JOIN desglose_picaje as d ON d.id_historico_picaje = hp.id_hist_picaje
                                LEFT JOIN (
                                        SELECT 
                                            e2.id_empresa_padre,
                                            IFNULL(GROUP_CONCAT(e2.id_empresa), 0) AS ids_empresa
                                        FROM empresas AS e2
                                        WHERE e2.id_empresa_padre = '" & idEmpresaSeguro & "'
                                        GROUP BY e2.id_empresa_padre
                                    ) AS emp ON emp.id_empresa_padre = '" & idEmpresaSeguro & "'
                                WHERE hp.is_pdte_revisar = 1 
                                AND (hp.f_picaje >= '" & MySqlHelper.EscapeString(fecha_inicio) & "' AND hp.f_picaje <= '" & MySqlHelper.EscapeString(fecha_fin) & "' AND (dlg.id_empresa = '" & idEmpresaSeguro & "' OR FIND_IN_SET(dlg.id_empresa, emp.ids_empresa) OR dlg.id_empresa IS NULL) AND (ccc.id_delegacion In (Select id_delegacion FROM relacion_empleado_delegacion WHERE cod_empleado = '" & authIdSeguro & "') OR ccc.id_delegacion IS NULL))) AS s
                                LEFT JOIN empleados AS e ON e.cod_empleado = s.cod_empleado
                                LEFT JOIN subasuntos As su ON su.id_subasunto = s.id_subasunto
                                LEFT JOIN asuntos As a ON a.id_asunto = su.id_asunto
                                GROUP BY s.id_hist_picaje
                                ORDER BY s.f_picaje, empleado, asunto"

                reader = bd.consulta(sql)

                Dim resultados As DataTable = New DataTable
                ' Load consumes the whole reader, so the rows are counted and copied from the
                ' DataTable afterwards.
                resultados.Load(reader)

                Dim nRows As Integer = resultados.Rows.Count
                Dim progreso As Double = 0.0
                ' Each row adds this share of 100 to the progress. With 6 rows the step is
                ' 16.66667, and six steps give 100.00002, which is why progress is capped at 100
                ' below.
                Dim incremento As Double = Math.Round(100 / nRows, 5, MidpointRounding.AwayFromZero)

                loader.loader.Text = "Generando..."

                If nRows > 0 Then
                    Dim nCols As Integer = 0
                    Dim ini As Integer = 3
                    Dim rec As Integer = 0
                    Dim valores As Object(,) = Nothing
                    ' ReDim on a Nothing array only allocates it: the array gets one zero-based
                    ' row per result row and one column per result column, the shape Excel needs
                    ' for a single block assignment.
                    ReDim Preserve valores(nRows - 1, resultados.Columns.Count - 1)

                    ' Headers go in row 4, and nCols counts from 1 here because Excel Cells
                    ' indexes are 1-based.
                    For Each col In resultados.Columns
                        nCols = nCols + 1
                        obook.Worksheets("Hoja1").Cells(4, nCols) = col.ColumnName
                        obook.Worksheets("Hoja1").Cells(4, nCols).font.bold = True
                    Next

                    For Each fila In resultados.Rows
                        ini = ini + 1
                        nCols = 0

                        For Each col In resultados.Columns
                            ' Here nCols is a zero-based array index. After the last row it equals
                            ' the column count, which is later used to pick the last Excel column.
                            valores(rec, nCols) = fila(col.ColumnName)
                            nCols = nCols + 1
                        Next
                        ' ProgressBar.Value takes an integer, so the accumulated Double is
                        ' converted on assignment.
                        progreso = progreso + incremento
                        If progreso > 100 Then
                            CType(loader.loader, ProgressBar).Value = 100
                        Else
                            CType(loader.loader, ProgressBar).Value = progreso
                        End If
                        loader.loader.Text = CType(loader.loader, ProgressBar).Value & "%"
                        rec = rec + 1
                    Next

                    Dim excelCol As String = ExcelColName(nCols)

                    ' The range spans exactly the array: with 10 rows rec is 10, so the range runs
                    ' from row 5 to row 14.
                    Dim rango As String = String.Format("A5:{0}{1}", excelCol, rec + 4)

                    obook.Worksheets("Hoja1").Range(rango).Value2 = valores
                    obook.Worksheets("Hoja1").Range("B:B").NumberFormat = "YYYY-MM-DD"
                    obook.Worksheets("Hoja1").Range("G:G").NumberFormat = "YYYY-MM-DD"
                    obook.Worksheets("Hoja1").Range("I:I").NumberFormat = "YYYY-MM-DD"
                    ' AutoFit runs after the values and formats are in place, so widths fit the
                    ' final content.
                    obook.Worksheets("Hoja1").Range(rango).EntireColumn.AutoFit

                    obook.Worksheets("Hoja1").select()
                    obook.Worksheets("Hoja1").Range("a1").Select
                    obook.SaveAs(carpetaInformes & "\" & fichero & ".xlsx")
                    abrirCarpeta(carpetaInformes)

                    tool.log(_auth_id, "", "Info", "El informe " + fichero + " se ha generado correctamente", "", True)
                    ' With alerts off, Close does not prompt about the workbook. The workbook is
                    ' released before the application quits, and each reference is set to Nothing
                    ' so that no COM reference is held afterwards.
                    oexcel.DisplayAlerts = False
                    obook.Close()
                    ReleaseComObject(obook)
                    obook = Nothing
                    oexcel.Quit()
                    ReleaseComObject(oexcel)
                    oexcel = Nothing

                    ' The reader is closed only after the workbook and Excel are released.
                    reader.Close()

                    ' Every Excel process without a main window title that started during this
                    ' method is ended; those running before it are left.
                    cerrarExcelOcultos(excelPrevios)
                Else
                    ' When no rows match, the workbook is closed without SaveAs, so no file is
                    ' written and the folder is not opened.
                    oexcel.DisplayAlerts = False
                    obook.Close()
                    ReleaseComObject(obook)
                    obook = Nothing
                    oexcel.Quit()
                    ReleaseComObject(oexcel)
                    oexcel = Nothing

                    reader.Close()

                    ' The cleanup runs before the message box, so no hidden Excel process stays
                    ' alive while the user reads it.
                    cerrarExcelOcultos(excelPrevios)
                    MsgBox("No hay datos que mostrar", MsgBoxStyle.Information)
                End If


                loader.loader.Text = "Completado."
                bd.cerrarConexion()
                loader.Close()
                ' "0" is the success value; the other paths return an error text instead.
                Generar_observaciones = "0"

            Catch ex As MySqlException
                ' The MySQL error number is passed on with the message so that the caller's error
                ' text can include it.
                MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Informe Observaciones", Nothing, Nothing, ex.Number), MsgBoxStyle.Critical)

            Catch ex As Exception
                loader.Close()
                MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Informe Observaciones", Nothing, Nothing, 0), MsgBoxStyle.Critical)
                ' For any other failure, the exception message itself becomes the function's
                ' result.
                Generar_observaciones = ex.Message
            End Try
        Else
            ' This path is reached only when comprobarNombre returned "-1".
            Generar_observaciones = "No se ha generado el informe nombre incorrecto"
        End If
    End Function


End Class
