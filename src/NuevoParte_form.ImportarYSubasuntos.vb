Imports System.DirectoryServices.ActiveDirectory
Imports System.IO
Imports ControlDeHoras.NuevoParte_form
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Partial Public Class NuevoParte_form
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Expected sheet layout: the date in AA1, sub-item headers in row 5 from column F onward, and
    ''' employee names in column B from row 7 down. Any failed check turns the offending cell light
    ''' coral and clears correcto, so one run marks every problem instead of stopping at the first.
    ''' </summary>
    Private Sub Importar_Click(sender As Object, e As EventArgs) Handles Importar.Click
        Dim xlApp As Application = Nothing
        Dim xlWorkBooks As Workbooks = Nothing
        Dim xlWorkBook As Workbook = Nothing
        Dim xlWorkSheet As Worksheet = Nothing
        Dim xlSheets As Sheets = Nothing

        Dim correcto As Boolean = True
        Dim eliminar_excel_erroneo As Boolean = False
        ' Workbooks that fail validation are saved here, so the user can open the coloured copy,
        ' correct it and import it again.
        Dim ruta_error As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\Nobita\Importaciones Erroneas"

        Dim RutaExcel As String = ""
        ' Maps each matched employee name to its own Hashtable of "fecha" and "subasunto". Adding
        ' the same employee twice throws, and the outer Catch handles it.
        Dim importacion_excel As New Hashtable
        Dim fecha_picaje = ""

        OpenFileDialog1.Filter = "Excel files (*.xlsx)|*.xlsx|All files (*.*)|*.*"
        OpenFileDialog1.Multiselect = False
        Dim resultado As DialogResult = OpenFileDialog1.ShowDialog()
        If resultado = Windows.Forms.DialogResult.OK Then
            RutaExcel = OpenFileDialog1.FileName

            Try
                ' The interop objects are released in the Finally block, so Excel is closed even
                ' when validation or saving throws.
                xlApp = New Application()
                xlApp.Visible = True
                xlWorkBooks = xlApp.Workbooks
                xlWorkBook = xlWorkBooks.Open(RutaExcel)
                xlSheets = xlWorkBook.Sheets

                xlWorkSheet = xlSheets(1)
                If IsDate(xlWorkSheet.Range("AA1").Text) Then
                    fecha_picaje = xlWorkSheet.Range("AA1").Text
                    ' Reorders day/month/year text into year-month-day for the SQL date literal,
                    ' e.g. DD/MM/YYYY becomes YYYY-MM-DD. It relies on the cell text using "/"
                    ' with the day first.
                    fecha_picaje = fecha_picaje.Split("/")(2) & "-" & fecha_picaje.Split("/")(1) & "-" & fecha_picaje.Split("/")(0)
                Else
                    xlWorkSheet.Cells(1, "AA").Interior.Color = Color.LightCoral
                    correcto = False
                End If


                ' End(xlToLeft) from the sheet's last column returns the rightmost filled header
                ' in row 5. End(xlUp) from the bottom of column B returns the last named row, so
                ' blank rows below the data are skipped.
                Dim nColumnas As Long = xlWorkSheet.Cells(5, xlWorkSheet.Cells.Columns.Count).End(Excel.XlDirection.xlToLeft).Column 'Para obtener la última columna utilizada
                Dim nFilas As Long = xlWorkSheet.Cells(xlWorkSheet.Cells.Rows.Count, "B").End(Excel.XlDirection.xlUp).Row 'Para obtener la última fila utilizada

                For fila = 7 To nFilas Step 1
                    Dim empleado = ""
                    Dim datos = New Hashtable

                    datos.Add("fecha", fecha_picaje)

                    Dim asuntos = New Hashtable
                    ' The header row is matched again for every employee row, so each employee
                    ' gets its own copy of the same sub-item set. A header that fails to match is
                    ' marked once per row.
                    For columna = 6 To nColumnas
                        If Not IsNothing(xlWorkSheet.Cells(5, columna)) Then
                            Dim asunto = xlWorkSheet.Cells(5, columna).Text.ToString.ToLower
                            ' Matching is by case-insensitive prefix, and after sorting the
                            ' alphabetically first match wins. For example, a header "lim"
                            ' matching "limpieza" and "limpieza-2" resolves to "limpieza". An
                            ' empty header matches every entry.
                            Dim asuntos_bd = (From s In todosAsuntos Where s.ToLower.StartsWith(asunto)).Distinct().ToArray()
                            Array.Sort(asuntos_bd)
                            If asuntos_bd.Count > 0 Then
                                ' If two headers resolve to the same entry, Add throws, and the
                                ' outer Catch handles it.
                                asuntos.Add(asuntos_bd(0), Nothing)
                            Else
                                xlWorkSheet.Cells(5, columna).Interior.Color = Color.LightCoral
                                correcto = False
                            End If
                        End If
                    Next
                    datos.Add("subasunto", asuntos)

                    empleado = xlWorkSheet.Cells(fila, 2).Text.ToString.ToLower
                    ' Uses the same prefix-and-sort rule as the headers, so a partial name picks
                    ' the alphabetically first employee that starts with it.
                    Dim empleados_bd = (From s In todosEmpleados Where s.ToLower.StartsWith(empleado)).Distinct().ToArray()
                    Array.Sort(empleados_bd)

                    ' A blank name cell matches no employee.
                    If empleados_bd.Count > 0 And empleado <> "" Then
                        importacion_excel.Add(empleados_bd(0), datos)
                    Else
                        xlWorkSheet.Cells(fila, 2).Interior.Color = Color.LightCoral
                        correcto = False
                    End If
                Next

                ' Nothing is written to the database unless every cell passed, so a bad workbook
                ' never leaves a partial import behind.
                If correcto Then
                    Try
                        importarDatosExcel(importacion_excel)
                    Catch ex As Exception
                        MsgBox("Error al importar fichero " & RutaExcel, MsgBoxStyle.Exclamation)
                    End Try
                Else
                    importacion_excel.Clear()
                    If Not IO.Directory.Exists(ruta_error) Then
                        IO.Directory.CreateDirectory(ruta_error)
                    End If
                    ' SaveAs writes the marked workbook under the error folder with "_Erroneo"
                    ' added to its name, e.g. "horas.xlsx" becomes "horas_Erroneo.xlsx". The
                    ' chosen file keeps its original contents.
                    xlWorkBook.SaveAs(ruta_error & "\" & IO.Path.GetFileNameWithoutExtension(RutaExcel) & "_Erroneo.xlsx")
                End If
            Catch ex As Exception
                MsgBox("Fichero no importable. Accede a " & ruta_error & " para solucionar los errores marcados e importalo de nuevo.", MsgBoxStyle.Exclamation)
            Finally
                If xlWorkBook IsNot Nothing Then
                    xlWorkBook.Close()
                End If
                xlWorkBook = Nothing

                If xlApp IsNot Nothing Then
                    xlApp.Quit()
                End If
                xlApp = Nothing

                If eliminar_excel_erroneo Then
                    Try
                        eliminarExcel(RutaExcel)
                    Catch ex As Exception
                        MsgBox("Error al eliminar fichero " & RutaExcel, MsgBoxStyle.Exclamation)
                    End Try
                End If
            End Try
        End If
    End Sub

    Private Sub eliminarExcel(ruta As String)
        If IO.File.Exists(ruta) Then
            My.Computer.FileSystem.DeleteFile(ruta)
        End If
    End Sub

    ''' <summary>
    ''' For each employee, inserts one row into historico_picajes and then its hour rows into
    ''' desglose_picaje. The id read through ultimo_id straight after the first insert links the
    ''' two.
    ''' </summary>
    Private Sub importarDatosExcel(datos As Hashtable)
        Dim bd As New BBDD
        If Not bd.isOpen Then bd.abrirConexion()

        Dim datos_excel = datos.GetEnumerator()
        While datos_excel.MoveNext()
            Dim dato_excel As DictionaryEntry = datos_excel.Current
            Dim id_his_contrato = ""
            Dim cod_empleado = ""

            ' Only employees in the "Alta" state are recorded against their contract id. Any other
            ' state is recorded against the employee code, and the unused column gets a literal
            ' null.
            If empleados_ids(dato_excel.Key)("estado_empleado") <> "Alta" Then
                id_his_contrato = "null"
                cod_empleado = empleados_ids(dato_excel.Key)("cod_empleado")
            Else
                id_his_contrato = empleados_ids(dato_excel.Key)("id_historico_contrato")
                cod_empleado = "null"
            End If

            Dim id_subasunto As String = asuntos_ids(dato_excel.Value("subasunto"))("id_subasunto")
            Dim fecha As String = dato_excel.Value("fecha")

            Dim query_insert As String = "INSERT INTO historico_picajes (id_historico_contrato, id_empleado, revision, id_subasunto, f_picaje, observaciones, id_empleado_creacion, fh_creacion_picaje, is_pdte_revisar)" &
                " VALUES (" & id_his_contrato & ", " & cod_empleado & ", 1, " & IIf(id_subasunto = "", "NULL", id_subasunto) & ", '" & MySqlConnector.MySqlHelper.EscapeString(fecha) & "', Null, " & _auth_id & ", NOW(), 0);"
            bd.manipuladorDatos(query_insert)

            Dim id_his_picaje As Long = 0
            ' Must run before the next employee's insert, or the detail rows would link to the
            ' wrong header row.
            id_his_picaje = bd.ultimo_id("historico_picajes")
            query_insert = ""

            For Each dato As DictionaryEntry In dato_excel.Value("horas")
                ' All detail inserts for one header are joined into a single batch and sent in one
                ' manipuladorDatos call. Replacing the comma turns a culture-formatted 7,5 into
                ' the SQL decimal 7.5.
                query_insert &= " INSERT INTO desglose_picaje (id_historico_picaje, id_tipo_hora, horas)" &
                    " VALUES (" & id_his_picaje & ", " & dato.Key & ", " & Double.Parse(dato.Value).ToString.Replace(",", ".") & "); "

            Next
            bd.manipuladorDatos(query_insert)

        End While
        bd.cerrarConexion()
    End Sub

    ''' <summary>
    ''' Bolds every Saturday and Sunday in the calendar's range, then the holidays that apply to
    ''' every centre, then those of the selected employee's centre or of the chosen centre.
    ''' </summary>
    Private Sub cargarCalendarioFechasNacionales()
        Dim bd As New BBDD
        Try
            calendario.BoldedDates.Clear()

            Dim fecha = calendario.MinDate
            Do Until fecha > calendario.MaxDate
                ' With Monday as the first day, Weekday gives 6 for Saturday and 7 for Sunday, so
                ' only weekends pass the "> 5" test.
                If Weekday(fecha, FirstDayOfWeek.Monday) > 5 Then
                    calendario.BoldedDates.Add(fecha)
                End If
                fecha = fecha.AddDays(1)
            Loop

            If Not bd.isOpen Then bd.abrirConexion()

            Dim data = bd.consulta("SELECT fecha FROM festivos_convenio WHERE id_centro_trabajo IS NULL")
            While data.Read
                calendario.BoldedDates.Add(DateTime.Parse(CStr(data("fecha"))))
            End While
            data.Close()

            ' "-1" means no centre is known, which skips the second query. A chosen employee takes
            ' precedence over the centre box.
            Dim condicion_centro = "-1"
            If empleados.Text = "" Then
                If centro.Text <> "" Then
                    ' Takes the centre name that comes before its bracketed suffix, e.g. "Norte
                    ' (3)" gives "Norte". If the text has no "(", Substring throws, and the
                    ' generic Catch logs it.
                    Dim index As Integer = centro.Text.IndexOf("(") - 1
                    Dim nombre_centro As String = centro.Text.Substring(0, index)
                    condicion_centro = IIf(centro.Text = "", "-1", "c.centro_trabajo = '" & MySqlConnector.MySqlHelper.EscapeString(nombre_centro) & "'")
                End If
            Else
                condicion_centro = "c.id_centro_trabajo = " & empleados_ids(empleados.Text)("id_centro_trabajo")
            End If

            If condicion_centro <> "-1" Then
                data = bd.consulta("SELECT f.fecha FROM festivos_convenio AS f" &
                                   " LEFT JOIN centros_trabajo AS c ON c.id_centro_trabajo = f.id_centro_trabajo" &
                                   " WHERE " & condicion_centro)
                While data.Read
                    calendario.BoldedDates.Add(DateTime.Parse(CStr(data("fecha"))))
                End While
                data.Close()
            End If

            bd.cerrarConexion()
        Catch ex As MySqlConnector.MySqlException
            err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Carga Fechas Nacionales", Nothing, Nothing, ex.Number)
        Catch ex As Exception
            err.getError(_auth_id, Nothing, "Exception", ex.Message, "Carga Carga Fechas Nacionales", Nothing, Nothing, 0)
        End Try
    End Sub

    ''' <summary>
    ''' Whenever either save button receives focus, focus goes back to the first enabled field of
    ''' the active tab: the day, else the employee, else the sub-item on the first tab, and the
    ''' centre on the others.
    ''' </summary>
    Private Sub resetIndex_Enter(sender As Object, e As EventArgs) Handles guardar_mult.Enter, guardar.Enter
        If TabPicaje.SelectedIndex = 0 Then
            If dia.Enabled = False Then
                If empleados.Enabled = False Then
                    asunto.Select()
                Else
                    empleados.Select()
                End If
            Else
                dia.Select()
            End If
        Else
            centro.Select()
        End If
    End Sub

    Private Sub dia_Leave(sender As Object, e As EventArgs) Handles dia.Leave
    End Sub

    ' Aumentamos o decrementamos el valor de un numericupdown en 0.25
    Private Sub h_noct_KeyUp(sender As Object, e As KeyEventArgs) Handles h_normales.KeyUp, h_extras.KeyUp, h_permNoRet.KeyUp, h_permRet.KeyUp, h_vacaciones.KeyUp, h_incapac.KeyUp, h_noct.KeyUp, h_festivos.KeyUp, h_extras_nocturnas.KeyUp, h_extras_mantenimiento.KeyUp, h_extra_fest_mant.KeyUp, h_extra_noct_mant.KeyUp, h_huelga.KeyUp, h_sindicales.KeyUp, h_faltaInjust.KeyUp, h_altaPrev.KeyUp, h_medico.KeyUp, h_compensado.KeyUp, h_sanciones.KeyUp
        If e.Modifiers = Keys.Control AndAlso e.KeyCode = Keys.Up Then
            ' sender is typed as Object, so value is resolved through late binding on the control
            ' that raised the event.
            sender.value += 0.25
        ElseIf e.Modifiers = Keys.Control AndAlso e.KeyCode = Keys.Down Then
            ' The check stops the value from going below zero. A value of 0.1 is left unchanged.
            If sender.value >= 0.25 Then
                sender.value -= 0.25
            End If
        End If
    End Sub

    Private Sub btn_borrar_subasunto_Click(sender As Object, e As EventArgs) Handles btn_borrar_subasunto.Click
        ' Detaching the handler and disabling the button stops a second click from starting
        ' another delete while this one runs. Both are restored at the end.
        RemoveHandler btn_borrar_subasunto.Click, AddressOf btn_borrar_subasunto_Click
        btn_borrar_subasunto.Enabled = False
        Dim bd As New BBDD
        ' Stays "-1" when the count below fails, so the sub-item is then kept as if in use.
        Dim total = "-1"
        Dim id_subasunto = asuntos_ids(AsuntoSel)("id_subasunto")

        Try
            If Not bd.isOpen Then bd.abrirConexion()

            ' Adds the usage counts from both history tables. When neither table has rows, the
            ' grouped subqueries return nothing and SUM yields NULL, which the concatenation below
            ' turns into "". UNION drops equal rows, so two equal counts are summed once, but any
            ' use still gives a nonzero total.
            Dim query_cont As String = "SELECT
	                                    SUM(s.total) AS total
                                    FROM(
                                    Select 
		                                    COUNT(h.id_hist_picaje) As total
                                    FROM historico_picajes AS h
                                    WHERE h.id_subasunto = " & id_subasunto & "
                                    GROUP BY h.id_subasunto
                                    UNION 
                                    Select 
		                                    COUNT(h.id_historico_tarea) As total
                                    FROM historico_tareas AS h
                                    WHERE h.id_subasunto = " & id_subasunto & "
                                    GROUP BY h.id_subasunto) AS s"
            Dim data As MySqlConnector.MySqlDataReader = bd.consulta(query_cont)

            While data.Read
                total = data("total") & ""
            End While
            data.Close()
        Catch ex As MySqlConnector.MySqlException
            err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Borrar Subasunto Total", Nothing, Nothing, ex.Number)
        Catch ex As Exception
            err.getError(_auth_id, Nothing, "Exception", ex.Message, "Borrar Subasunto Total", Nothing, Nothing, 0)
        End Try

        ' An empty total means no rows in either table, so the sub-item is treated as unused.
        If total = "" Then
            total = "0"
        End If

        If Integer.Parse(total) = 0 Then
            If subasunto.Text <> "0" Then
                Dim query As String = "DELETE FROM subasuntos WHERE id_subasunto = " & id_subasunto
                Try
                    bd.manipuladorDatos(query)

                    todosAsuntos.RemoveAt(todosAsuntos.IndexOf(asuntos_ids(asunto.Text & "-" & subasunto.Text)("subasunto")))
                    asuntos_ids.Remove(AsuntoSel)

                    lista_asuntos.Items.Clear()
                    lista_asuntos.Items.AddRange(todosAsuntos.ToArray())

                    ' After the delete, the view falls back to the item's base sub-item, and
                    ' AsuntoSel is reset to match it.
                    cargarInformacionExtra(asuntos_ids(asunto.Text)("id_subasunto"), asunto.Text)
                    subasunto.Text = "0"
                    AsuntoSel = asunto.Text
                    MsgBox("Subasunto eliminado correctamente.")
                    tool.log(_auth_id, "", "Info", "Subasunto" & id_subasunto & " eliminado correctamente", "", True)
                Catch ex As MySqlConnector.MySqlException
                    err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Borrar Subasunto", Nothing, Nothing, ex.Number)
                Catch ex As Exception
                    err.getError(_auth_id, Nothing, "Exception", ex.Message, "Borrar Subasunto", Nothing, Nothing, 0)
                End Try
            Else
                MsgBox("No se puede eliminar este subasunto porque es el base.", MsgBoxStyle.Critical)
            End If
        Else
            MsgBox("No se puede eliminar este subasunto porque esta en uso.", MsgBoxStyle.Critical)
        End If

        ' The connection is closed and the button re-enabled on every path, including when the
        ' delete was refused.
        bd.cerrarConexion()
        btn_borrar_subasunto.Enabled = True
        AddHandler btn_borrar_subasunto.Click, AddressOf btn_borrar_subasunto_Click
    End Sub

    ''' <summary>
    ''' Bound to both Click and KeyUp, so typing in the box also opens the list to choose from.
    ''' </summary>
    Private Sub subasunto_Click(sender As Object, e As EventArgs) Handles subasunto.Click, subasunto.KeyUp
        subasunto.ReadOnly = False
        lista_subasuntos.Show()
    End Sub

    Private Sub lista_subasuntos_Click(sender As Object, e As EventArgs) Handles lista_subasuntos.Click
        lista_subasuntos.Hide()
        ' With no selection, the first entry is used, so a click on empty space still yields a
        ' value.
        If lista_subasuntos.SelectedItem = Nothing Then
            lista_subasuntos.SelectedIndex = 0
        End If
        subasunto.Text = lista_subasuntos.SelectedItem.ToString
        ' The delete button reads the sub-item id through this key. The base sub-item "0" is
        ' keyed by the item alone.
        AsuntoSel = asunto.Text & IIf(lista_subasuntos.SelectedItem.ToString = "0", "", "-" & lista_subasuntos.SelectedItem.ToString)
    End Sub

    Private Sub lista_subasuntos_KeyUp(sender As Object, e As KeyEventArgs) Handles lista_subasuntos.KeyUp
        ' Enter in the list confirms the choice the same way as a click.
        If e.KeyCode = Keys.Enter Then
            lista_subasuntos_Click(sender, e)
        End If
    End Sub

    'AL SALIR DEL SUBASUNTO SE ELIGE EL ESCRITO SI ESTA EN EL LISTADO
    Private Sub subasunto_Leave(sender As Object, e As EventArgs) Handles subasunto.Leave
        ' Skipped while the list has focus, so a click inside the list is not overridden by the
        ' typed text. IndexOf returns -1 for text not in the list, which clears the selection and
        ' only hides the list, leaving AsuntoSel unchanged.
        If Not lista_subasuntos.Focused Then
            lista_subasuntos.SelectedIndex = lista_subasuntos.Items.IndexOf(subasunto.Text)
            If lista_subasuntos.SelectedIndex >= 0 Then
                lista_subasuntos_Click(lista_subasuntos, e)
            Else
                lista_subasuntos.Hide()
            End If
        End If
    End Sub

End Class
