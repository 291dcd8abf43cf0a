' Handles the form's date spinners, its employee refresh and its list and grid clicks. The day,
' month and year spinners roll over into each other and keep the day inside the month's length,
' and the February length in meses(2) follows leap years. Each date change calls cerrarAsincronas,
' then restarts festivo_worker, recalcularEmpleados_worker and, when a responsable is chosen,
' partes_worker. recalcularEmpleados runs on the worker thread and rebuilds the employee list and
' lookup for the chosen date, or drops the selected employee when the date is outside their
' contract. Its completion handler then refills the form. Clicking the actions column of the day's
' grid opens another instance of the form modally, and Enter in either autocomplete list commits
' the highlighted choice.
Imports MySqlConnector

Partial Public Class NuevoParte_form
    Inherits System.Windows.Forms.Form

    Private Sub grid_picaje_dia_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles grid_picaje_dia.CellClick
        ' Column index -1 is the row header, and row index -1 the column header.
        If e.ColumnIndex > -1 And e.RowIndex > -1 Then
            If grid_picaje_dia.Columns(e.ColumnIndex).Name = "acciones" Then
                Dim idsModificar As New List(Of String)
                ' The first cell holds the id_hist_picaje of the entry that the new form edits.
                idsModificar.Add(grid_picaje_dia.Rows(e.RowIndex).Cells(0).Value)
                If idsModificar.Count > 0 Then
                    ' The editor is a fresh instance of this class that gets the session state it
                    ' needs through its fields, and ShowDialog keeps this form blocked until the
                    ' editor is closed.
                    Dim nuevaForm As New NuevoParte_form
                    nuevaForm._idsModificar = idsModificar
                    nuevaForm._auth_id = _auth_id
                    nuevaForm._miCnf = _miCnf
                    nuevaForm._id_empresa = _id_empresa
                    nuevaForm.formResumen = Nothing
                    nuevaForm.ShowDialog()
                Else
                    MsgBox("no has seleccionado ningún parte")
                End If
            End If
        End If
    End Sub
    Private Sub ano_ValueChanged(sender As Object, e As EventArgs) Handles ano.ValueChanged
        cerrarAsincronas()
        ' Years below 2000 are pushed back up to 2000 through Text.
        If Convert.ToInt32(sender.Value) < 2000 Then
            ano.Text = 2000
        End If
        ' Gregorian leap rule: 2024 and 2000 give a 29-day February, while 2100 and 2023 give 28.
        ' The day and month handlers read meses(2) when they clamp a day, so it must match the
        ' current year before they run.
        If (sender.Value Mod 4 = 0 And sender.Value Mod 100 <> 0) Or sender.Value Mod 400 = 0 Then
            'cambiamos el ultimo dia (29 febrero) si es valido
            meses(2) = 29
        Else
            meses(2) = 28
        End If
        ' RunWorkerAsync throws while a BackgroundWorker is busy, and IsBusy only turns false once
        ' its completion is delivered on the UI thread. The loop therefore pumps messages with
        ' DoEvents after the cancel request until the old run ends, then starts a fresh one for
        ' the new date.
        If festivo_worker.IsBusy Then
            festivo_worker.CancelAsync()
            Do While festivo_worker.IsBusy
                Application.DoEvents()
            Loop
            festivo_worker.RunWorkerAsync()
        Else
            festivo_worker.RunWorkerAsync()
        End If

        If recalcularEmpleados_worker.IsBusy Then
            recalcularEmpleados_worker.CancelAsync()
            Do While recalcularEmpleados_worker.IsBusy
                Application.DoEvents()
            Loop
            recalcularEmpleados_worker.RunWorkerAsync()
        Else
            recalcularEmpleados_worker.RunWorkerAsync()
        End If

        ' Parts are reloaded only when a responsable is chosen, and cod_parteSelect is reset to -1
        ' first so that no part from the previous date stays selected.
        If responsable.Text <> "" Then
            cod_parteSelect = -1
            If partes_worker.IsBusy Then
                partes_worker.CancelAsync()
                Do While partes_worker.IsBusy
                    Application.DoEvents()
                Loop
                partes_worker.RunWorkerAsync()
            Else
                partes_worker.RunWorkerAsync()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Without a full date it reloads every employee, and with a date but no employee chosen it
    ''' reloads the list for that date. With an employee chosen it keeps the current lists and only
    ''' checks that employee's contract, removing whoever actualizarContrato puts in borrar. Errors
    ''' are logged with err.getError and swallowed, so the completion handler does not see them in
    ''' e.Error.
    ''' </summary>
    Private Sub recalcularEmpleados()
        Dim f_baja As String = ""
        Dim f_alta As String = ""
        Dim borrar As New ArrayList
        Try
            If dia.Text <> "" And mes.Text <> "" And ano.Text <> "" Then
                ' Only the day is zero-padded: year 2024, month 3 and day 5 give "2024-3-05".
                fechaSelect = ano.Text + "-" + mes.Text + "-" + dia.Text.PadLeft(2, "0")


            Else
                fechaSelect = Nothing
            End If
            If IsNothing(fechaSelect) Then
                ' The second getEmpleados argument is 0 when id_estado_alerta is 4 and 1
                ' otherwise, and getIds is called afterwards to fetch the matching name lookup.
                If _miCnf("E")("id_estado_alerta") = 4 Then
                    todosEmpleados = empl.getEmpleados(fechaSelect, 0, False)
                Else
                    todosEmpleados = empl.getEmpleados(fechaSelect, 1, False)
                End If
                empleados_ids = empl.getIds()
            Else
                Dim borradoAutomatico As Boolean = False
                If (empleados.Text <> "") Then
                    If (empleados_ids(empleados.Text)("f_baja") <> "") Then
                        ' f_baja and f_alta are stored as day/month/year and are reordered to
                        ' year-month-day so they parse like fechaSelect: "15/06/2023" becomes
                        ' "2023-06-15".
                        f_baja = empleados_ids(empleados.Text)("f_baja").split("/")(2) & "-" & empleados_ids(empleados.Text)("f_baja").split("/")(1) & "-" & empleados_ids(empleados.Text)("f_baja").split("/")(0)
                    Else
                        f_baja = empleados_ids(empleados.Text)("f_baja")
                    End If
                    If (empleados_ids(empleados.Text)("f_alta") <> "") Then
                        f_alta = empleados_ids(empleados.Text)("f_alta").split("/")(2) & "-" & empleados_ids(empleados.Text)("f_alta").split("/")(1) & "-" & empleados_ids(empleados.Text)("f_alta").split("/")(0)
                    Else
                        f_alta = empleados_ids(empleados.Text)("f_alta")
                    End If
                    If f_baja <> "" Then
                        ' The test is true when the chosen date falls outside the f_alta to f_baja range.
                        Dim fselect As DateTime = Convert.ToDateTime(fechaSelect)
                        Dim fbaja As DateTime = Convert.ToDateTime(f_baja)
                        Dim falta As DateTime = Convert.ToDateTime(f_alta)
                        ' Example: with f_alta 2023-01-10 and f_baja 2023-06-15, a chosen date of
                        ' 2023-07-01 is after the leave date, so actualizarContrato is called. Its
                        ' return value marks that the selection must be cleared.
                        If fselect > fbaja Or fselect < falta Then
                            borradoAutomatico = empl.actualizarContrato(todosEmpleados, empleados_ids, _miCnf("E")("id_estado_alerta"), fechaSelect, empleados_ids(empleados.Text)("cod_empleado"), empleados.Text, borrar)

                        End If
                    End If
                    If _miCnf("E")("id_estado_alerta") = 4 Then
                        empl.traerNuevos(todosEmpleados, empleados_ids, fechaSelect)
                    End If
                    If borrar.Count > 0 Then
                        For Each value In borrar
                            If todosEmpleados.IndexOf("(" & empleados_ids(value)("cod_empleado") & ") " & value) > (-1) Then
                                todosEmpleados.RemoveAt(todosEmpleados.IndexOf("(" & empleados_ids(value)("cod_empleado") & ") " & value))
                            End If
                            empleados_ids.Remove(value)
                        Next
                        borrar.Clear()
                    End If
                    ' This method runs off the UI thread, so the control changes go through
                    ' Me.Invoke. The employee field is unlocked through lock_empleado_Click before
                    ' its text is cleared.
                    If borradoAutomatico Then
                        Me.Invoke(New MethodInvoker(Sub()
                                                        If empleados.Enabled = False Then
                                                            lock_empleado_Click(lock_empleado, New EventArgs)
                                                        End If
                                                        empleados.Text = ""
                                                    End Sub))
                    End If

                Else
                    If _miCnf("E")("id_estado_alerta") = 4 Then
                        todosEmpleados = empl.getEmpleados(fechaSelect, 0, False)
                    Else
                        todosEmpleados = empl.getEmpleados(fechaSelect, 1, False)
                    End If
                    empleados_ids = empl.getIds()
                End If
            End If

        Catch ex As MySqlException
            err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Recalcular Empleados", Nothing, Nothing, ex.Number)
            Return
        Catch ex As Exception
            err.getError(_auth_id, Nothing, "Exception", ex.Message, "Recalcular Empleados", Nothing, Nothing, 0)
            Return
        End Try

    End Sub
    Private Sub mes_ValueChanged(sender As Object, e As EventArgs) Handles mes.ValueChanged
        Dim sendField As NumericUpDown = sender
        cerrarAsincronas()
        If dia.Text <> "" And mes.Text <> "" Then
            ' The handler treats Text as the value before the change and Value as the new one, so
            ' Text greater than Value means a step down. Value 0 wraps to December of the previous
            ' year, and a value above 12 wraps to January of the next year.
            If Convert.ToInt32(sendField.Text) > sendField.Value Then
                If Int32.Parse(sendField.Value) = 0 Then
                    mes.Text = 12
                    ano.Text = Int32.Parse(ano.Text) - 1
                    If Int32.Parse(dia.Text) > meses(Int32.Parse(mes.Text)) Then
                        dia.Text = meses(Int32.Parse(mes.Text))
                    End If


                End If
            Else
                If Int32.Parse(sendField.Value) > 12 Then
                    mes.Text = 1
                    ano.Text = Int32.Parse(ano.Text) + 1
                    If Int32.Parse(dia.Text) > meses(Int32.Parse(mes.Text)) Then
                        dia.Text = meses(Int32.Parse(mes.Text))
                    End If
                End If

            End If
            ' A step within the year also keeps the day within the new month: 31 January +1 gives 28 February.
            If sendField.Value >= 1 And sendField.Value <= 12 AndAlso Int32.Parse(dia.Text) > meses(CInt(sendField.Value)) Then
                dia.Text = meses(CInt(sendField.Value))
            End If
            If festivo_worker.IsBusy Then
                festivo_worker.CancelAsync()
                Do While festivo_worker.IsBusy
                    Application.DoEvents()
                Loop
                festivo_worker.RunWorkerAsync()
            Else
                festivo_worker.RunWorkerAsync()
            End If
        Else
            ' With the day field empty only the month and year wrap, no holiday lookup is started,
            ' and the holiday label and is_festivo are cleared.
            If sendField.Value = 13 Then
                mes.Text = "1"
                ano.Text = Int32.Parse(ano.Text) + 1
            ElseIf sendField.Value = 0 Then
                mes.Text = "12"
                ano.Text = Int32.Parse(ano.Text) - 1
            End If
            festivo.Text = ""
            is_festivo = 0
        End If
        If recalcularEmpleados_worker.IsBusy Then
            recalcularEmpleados_worker.CancelAsync()
            Do While recalcularEmpleados_worker.IsBusy
                Application.DoEvents()
            Loop
            recalcularEmpleados_worker.RunWorkerAsync()
        Else
            recalcularEmpleados_worker.RunWorkerAsync()
        End If

        If responsable.Text <> "" Then
            cod_parteSelect = -1
            If partes_worker.IsBusy Then
                partes_worker.CancelAsync()
                Do While partes_worker.IsBusy
                    Application.DoEvents()
                Loop
                partes_worker.RunWorkerAsync()
            Else
                partes_worker.RunWorkerAsync()
            End If
        End If

    End Sub
    Public Sub dia_ValueChanged(sender As Object, e As EventArgs) Handles dia.ValueChanged
        Dim sendField As NumericUpDown = sender
        cerrarAsincronas()
        If sendField.Text <> "" And mes.Text <> "" And ano.Text <> "" Then

            ' As in the month handler, Text above Value marks a step down. Day 0 moves to the last
            ' day of the previous month, or from January to 31 December of the year before. A day
            ' past the month's length moves to day 1 of the next month, or from December to 1
            ' January. Example: stepping down from 1 March 2024 gives 29 February when meses(2)
            ' was set for 2024.
            If Convert.ToInt32(sendField.Text) > sendField.Value Then
                If Int32.Parse(sendField.Value) = 0 Then
                    mes.Text = Int32.Parse(mes.Text) - 1
                    If Int32.Parse(mes.Text) = 0 Then
                        mes.Text = 12
                        dia.Text = meses(Int32.Parse(mes.Text))
                        ano.Text = Int32.Parse(ano.Text) - 1
                    Else
                        dia.Text = meses(Int32.Parse(mes.Text))
                    End If


                End If
            Else

                If Int32.Parse(sendField.Value) > meses(Int32.Parse(mes.Text)) Then
                    dia.Text = 1
                    If Int32.Parse(mes.Text) = 12 Then
                        mes.Text = 1
                        ano.Text = Int32.Parse(ano.Text) + 1
                    Else
                        mes.Text = Int32.Parse(mes.Text) + 1

                    End If

                End If

            End If

            If festivo_worker.IsBusy Then
                festivo_worker.CancelAsync()
                Do While festivo_worker.IsBusy
                    Application.DoEvents()
                Loop
                festivo_worker.RunWorkerAsync()
            Else
                festivo_worker.RunWorkerAsync()
            End If

        Else
            ' When the month or year is empty, a day of 0 or 2 is set to 1, and a day one above or
            ' below the month's length is set to that length. The day's grid, the holiday label
            ' and is_festivo are then cleared.
            If sendField.Text <> "" And mes.Text <> "" Then
                If sendField.Value = 0 Or sendField.Value = 2 Then
                    sendField.Text = "1"
                ElseIf sendField.Value = meses(Int32.Parse(mes.Text)) - 1 Or sendField.Value = meses(Int32.Parse(mes.Text)) + 1 Then
                    sendField.Text = meses(Int32.Parse(mes.Text))
                End If
            End If
            grid_picaje_dia.DataSource = Nothing
            grid_picaje_dia.Refresh()
            festivo.Text = ""
            is_festivo = 0

        End If
        If recalcularEmpleados_worker.IsBusy Then
            recalcularEmpleados_worker.CancelAsync()
            Do While recalcularEmpleados_worker.IsBusy
                Application.DoEvents()
            Loop
            recalcularEmpleados_worker.RunWorkerAsync()
        Else
            recalcularEmpleados_worker.RunWorkerAsync()
        End If

        If responsable.Text <> "" Then
            cod_parteSelect = -1
            If partes_worker.IsBusy Then
                partes_worker.CancelAsync()
                Do While partes_worker.IsBusy
                    Application.DoEvents()
                Loop
                partes_worker.RunWorkerAsync()
            Else
                partes_worker.RunWorkerAsync()
            End If
        End If

    End Sub

    Private Sub recalcularEmpleados_worker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles recalcularEmpleados_worker.DoWork
        ' abrirAsincrona runs before the cancellation check, so it is called even for a run that
        ' stops at once.
        abrirAsincrona()

        If recalcularEmpleados_worker.CancellationPending Then
            e.Cancel = True
            Return
        End If
        recalcularEmpleados()

    End Sub
    Private Sub recalcularEmpleados_worker_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles recalcularEmpleados_worker.RunWorkerCompleted

        ' This runs on the UI thread. recalcularEmpleados catches its own errors, so e.Error only
        ' carries failures raised outside it, and a cancelled run still goes on to refill the
        ' form.
        If e.Error IsNot Nothing Then
            Return
        End If


        If empleados.Text <> "" Then
            ' An empty lookup means the employee data did not load, so the user is asked to pick
            ' the employee again instead of having the fields filled.
            If empleados_ids.Count > 0 Then
                rellenarCampos()
            Else
                MsgBox("No se ha podido cargar la información del empleado seleccionado, vuelva a seleccionarlo.")
            End If
        End If
    End Sub
    Private Sub lista_autocomplete_KeyUp(sender As Object, e As KeyEventArgs) Handles lista_autocomplete.KeyUp
        ' Enter with nothing highlighted takes the first suggestion, and the text is copied into
        ' empleados before elegirEmpleado runs so that it sees the chosen name.
        If e.KeyCode = Keys.Enter Then
            If lista_autocomplete.SelectedItem = Nothing Then
                lista_autocomplete.SelectedIndex = 0
            End If
            empleados.Text = lista_autocomplete.SelectedItem.ToString
            lista_autocomplete.Hide()
            elegirEmpleado()
        End If
    End Sub

    Private Sub lista_responsables_KeyUp(sender As Object, e As KeyEventArgs) Handles lista_responsables.KeyUp
        ' Enter with nothing highlighted takes the first responsable, and the text is copied into
        ' responsable before elegirResponsable runs.
        If e.KeyCode = Keys.Enter Then
            If lista_responsables.SelectedItem = Nothing Then
                lista_responsables.SelectedIndex = 0
            End If
            responsable.Text = lista_responsables.SelectedItem.ToString
            lista_responsables.Hide()
            elegirResponsable()
        End If
    End Sub

End Class
