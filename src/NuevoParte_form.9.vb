Imports MySqlConnector
Imports System.DirectoryServices.AccountManagement
Imports System.ComponentModel

Partial Public Class NuevoParte_form
    Inherits System.Windows.Forms.Form

    Private Sub asunto_TextChanged(sender As Object, e As EventArgs) Handles asunto.TextChanged
        ' Any edit of the subject invalidates the chosen sub-subject.
        subasunto.Text = ""
        lista_subasuntos.Items.Clear()
        lista_subasuntos.Hide()

        ' With one character or fewer, no filtering is done and the dependent fields are cleared
        ' instead.
        If sender.Text.ToString.Count > 1 Then

            Dim filtros_array() = asunto.Text.ToLower.Split(" ")


            lista_asuntos.Items.Clear()

            Dim test_array = todosAsuntos.ToArray

            For Each item_filtro In filtros_array
                If item_filtro <> "" Then
                    ' Filters are combined, so a subject must contain every typed word,
                    ' case-insensitively. Empty words from repeated spaces are skipped.
                    test_array = test_array.Where(Function(s) s.ToLower.Contains(item_filtro)).Select(Function(s) s).ToArray
                End If
            Next

            ' A single match is chosen automatically through the list click handler, and the field
            ' becomes read-only.
            If test_array.Count = 1 Then
                lista_asuntos.Items.AddRange(test_array)
                lista_asuntos.SetSelected(0, True)
                lista_asuntos_Click(sender, e)
                lista_asuntos.Hide()
                asunto.ReadOnly = True
                asunto.BackColor = Color.White
            Else
                If test_array.Count = 0 Then
                    ' Zero matches: the last typed character is dropped, which raises TextChanged
                    ' again with the shorter text, and the caret is moved back to the end.
                    asunto.Text = asunto.Text.Remove(asunto.Text.Length - 1)
                    asunto.Select(asunto.Text.Length, 0)
                Else
                    lista_asuntos.Items.AddRange(test_array)
                    lista_asuntos.Show()
                    lista_asuntos.BringToFront()
                End If
            End If

            ' Leaves room for one extra row. For example, 3 items at 15 px each give 60 px.
            lista_asuntos.Height = lista_asuntos.ItemHeight * (lista_asuntos.Items.Count + 1)
        Else
            limpiarCamposAsuntosRelacionados()


        End If

    End Sub

    'VACIA LOS CAMPOS QUE DEPENDEN DEL ASUNTO ELEGIDO
    Private Sub limpiarCamposAsuntosRelacionados()
        AsuntoSel = ""
        asunto.ReadOnly = False
        lista_asuntos.Items.Clear()
        lista_asuntos.Hide()
        subasunto.Enabled = False
        estado_asunto.Text = ""
        nombre_asunto.Text = "-"
        responsable_asunto.Text = "-"
        tlf_responsable.Text = "-"
        email_responsable.Text = "-"
        tipo_asunto_label.Text = "-"
        tipos_horas_asunto = {}
    End Sub

    Private Sub new_subasunto_Click(sender As Object, e As EventArgs) Handles new_subasunto.Click
        If asunto.Text <> "" And asunto.Text <> Nothing Then
            Dim nuevoSubasunto = New NuevoSubasunto_form
            nuevoSubasunto._auth_id = _auth_id
            nuevoSubasunto._id_empresa = _id_empresa
            nuevoSubasunto._asuntoSel = asunto.Text

            ' The parent id comes from the entry stored under the exact subject text.
            nuevoSubasunto._id_padre = asuntos_ids(asunto.Text).Item("id_asunto_padre")

            AddHandler nuevoSubasunto.FormClosed, AddressOf ChildFormClosed
            ' ChildFormClosed runs when the dialog closes, before ShowDialog returns.
            nuevoSubasunto.ShowDialog()
            asunto.Select()
        Else
            MsgBox("No has seleccionado el asunto", vbExclamation)
            Exit Sub
        End If
    End Sub




    Private Sub ChildFormClosed(sender As Object, e As EventArgs)
        ' New entries are keyed as "subject-subsubject"; nothing is added when the dialog is closed
        ' without creating one.
        If Not IsNothing(sender._creado) Then
            todosAsuntos.Add(asunto.Text + "-" & sender._creado)
            asuntos_ids.Add(asunto.Text + "-" & sender._creado, sender._datos_creado)

            lista_asuntos.Items.Clear()
            lista_asuntos.Items.AddRange(todosAsuntos.ToArray)

            subasunto.Text = sender._creado
            lista_subasuntos.Items.Add(sender._creado)
            AsuntoSel = asunto.Text + "-" & sender._creado
        Else
            subasunto.Text = "0"
            AsuntoSel = asunto.Text
        End If

        lista_subasuntos.Hide()
        ' Resets the child's result after it has been copied here.
        sender._creado = ""
        sender._datos_creado = New Hashtable
    End Sub

    Private Sub ChildFormClosedAsunto(sender As Object, e As EventArgs)
        If Not IsNothing(sender._creado) Then
            todosAsuntos.Add(sender._creado)
            asuntos_ids.Add(sender._creado, sender._datos_creado)

            lista_asuntos.Items.Clear()
            lista_asuntos.Items.AddRange(todosAsuntos.ToArray)
            sender._creado = ""
            sender._datos_creado = New Hashtable
        End If
    End Sub

    Private Sub ver_total_Click(sender As Object, e As EventArgs) Handles ver_total.Click
        ' A day without a month is rejected.
        If (dia.Text <> Nothing And mes.Text = Nothing And ano.Text = Nothing) Or (dia.Text <> Nothing And mes.Text = Nothing And ano.Text <> Nothing) Then
            If mes.Text = Nothing And ano.Text <> Nothing Then
                MsgBox("Fecha incorrecta debes poner el mes", vbExclamation)
            Else
                MsgBox("Fecha incorrecta debes poner al menos el mes y el año", vbExclamation)
            End If
            Exit Sub
        End If

        resumen_worker.RunWorkerAsync()

        frml.timer_act = True
        frml.ShowDialog()

    End Sub

    Private Sub resumen_worker_DoWork(sender As Object, e As DoWorkEventArgs) Handles resumen_worker.DoWork
        ' The summary and the windows it opens are made on this window's thread.
        Me.Invoke(New MethodInvoker(AddressOf abrirResumen))
    End Sub

    Private Sub abrirResumen()
        Dim obj = New ResumenMensual_form
        obj.miCnf = Me._miCnf
        obj._id_empresa = Me._id_empresa
        ' Empty date fields are passed as "0". Empty employee, subject and supervisor are passed
        ' as 0.
        If ano.Text = "" Then
            obj._ano = "0"
        Else
            obj._ano = ano.Text
        End If

        If mes.Text = "" Then
            obj._mes = "0"
        Else
            obj._mes = mes.Text
        End If
        If dia.Text = "" Then
            obj._dia = "0"
        Else
            obj._dia = dia.Text
        End If

        If empleados.Text = "" Then
            obj._emple = 0
        Else
            obj._emple = empleados_ids(empleados.Text).Item("cod_empleado")
        End If

        If asunto.Text <> "" Then
            ' Looks up the subject by AsuntoSel, the combined subject and sub-subject key, not by
            ' the field text.
            obj._asuntoV = asuntos_ids(AsuntoSel).Item("id_subasunto")
        Else
            obj._asuntoV = 0
        End If

        If responsable.Text <> "" Then
            obj._responsable = empleados_ids(responsable.Text).Item("cod_empleado")
        Else
            obj._responsable = 0
        End If

        obj._pdte = pendiente_rev.Checked
        obj._auth = _auth_id
        obj._diaObj = dia

        obj.ShowDialog()
    End Sub

    ''' <summary>
    ''' One handler serves every hour field and replaces a typed dot with a comma before it reaches
    ''' the box.
    ''' </summary>
    Private Sub h_normales_KeyPress(sender As Object, e As KeyPressEventArgs) Handles h_normales.KeyPress, h_extras.KeyPress, h_permNoRet.KeyPress, h_permRet.KeyPress, h_sindicales.KeyPress, h_faltaInjust.KeyPress, h_altaPrev.KeyPress, h_medico.KeyPress, h_compensado.KeyPress, h_vacaciones.KeyPress, h_incapac.KeyPress, h_noct.KeyPress, h_festivos.KeyPress, h_extras_nocturnas.KeyPress, h_extras_mantenimiento.KeyPress, h_extra_fest_mant.KeyPress, h_extra_noct_mant.KeyPress, h_huelga.KeyPress, h_sanciones.KeyPress
        If e.KeyChar = "."c Then
            e.KeyChar = ","c
        End If
    End Sub

    Private Sub lock_asunto_Click(sender As Object, e As EventArgs) Handles lock_asunto.Click
        ' The subject field's Enabled state is the lock state, and the sub-subject field follows
        ' it.
        If asunto.Enabled Then
            asunto.Enabled = False
            subasunto.Enabled = False
            lock_asunto.Image = My.Resources.candadoCerrado
        Else
            asunto.Enabled = True
            subasunto.Enabled = True
            lock_asunto.Image = My.Resources.candadoAbierto
        End If
    End Sub

End Class
