' Sets up the part-entry form when it opens, then keeps a pending-errors counter current while it
' stays open. The Load handler reads the user's permissions and builds the data objects. It then
' starts background workers that configure the controls and fill the employee, matter, centre and
' delegation lists. Finally it either prepares edit mode for the ids in _idsModificar or restarts
' the last-entry worker. Order matters: permisos must be read before cargaInicial_worker checks
' it, and fechaSelect plus the data objects must exist before cargaDatos_worker uses them.
Imports MySqlConnector
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Threading
Imports System.Net.Mail
Imports System.DirectoryServices.ActiveDirectory
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Runtime.InteropServices

Partial Public Class NuevoParte_form
    Inherits System.Windows.Forms.Form

    Private Sub NuevoParte_form_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            permisos = tool.getPermisos(_auth_id)
            inicializarFecha()
            ' The workers below read and set controls from their own threads, and this turns off
            ' the cross-thread exception WinForms would otherwise raise.
            CheckForIllegalCrossThreadCalls = False
            Me.cargaInicial_worker.RunWorkerAsync()

            ToolTip_block_dia.SetToolTip(lock_day, "Bloquear/Desbloquear (F2)")
            ToolTip_block_mes.SetToolTip(lock_month, "Bloquear/Desbloquear (F3)")
            ToolTip_block_ano.SetToolTip(lock_year, "Bloquear/Desbloquear (F4)")
            ToolTip_block_empleado.SetToolTip(lock_empleado, "Bloquear/Desbloquear (F5)")
            ToolTip_block_asunto.SetToolTip(lock_asunto, "Bloquear/Desbloquear (F6)")
            ToolTip_resumen.SetToolTip(ver_total, "Resumen Picajes")
            ToolTip_nuevo_asunto.SetToolTip(new_subasunto, "Nuevo Subasunto")
            ToolTip_guardar.SetToolTip(guardar, "Guardar (F12)")
            ToolTip_cancelar.SetToolTip(cancelar, "Cancelar (ESC)")
            ToolTip_guardar.SetToolTip(guardar_mult, "Guardar (F12)")
            ToolTip_cancelar.SetToolTip(cancel_mult, "Cancelar (ESC)")
            ToolTip_new_calendario.SetToolTip(new_calendario, "Nuevo calendario")
            ToolTip_limpiar_lista.SetToolTip(limpiar_empleados, "Limpiar listado empleados")
            ToolTip_limpiar_lista.SetToolTip(limpiar_horas, "Limpiar listado fechas")
            ToolTip_borrar_subasunto.SetToolTip(btn_borrar_subasunto, "Borrar subasunto")
            ToolTip_renombrar_subasunto.SetToolTip(bt_renombrar_subasunto, "Renombrar subasunto")
            ToolTip1_asignar_delegacion.SetToolTip(bt_asignar_delegacion, "Autorizar a picar en un subasunto concreto a una delegacion proxima")
            ToolTip_btn_subasuntoEmpl.SetToolTip(cargar_emple_subasunto, "Cargar empleados con 5 ultimos picajes en el subasunto seleccionado")
            ToolTip_todosSubasuntosEmpl.SetToolTip(cargar_emple_todos_subasuntos, "Cargar empleados con 5 ultimos picajes en todos los subasuntos del asunto seleccionado")
            empl = New Empleados(_id_empresa)
            asunt = New Asuntos(_id_empresa, _auth_id)
            cent = New Centros(_id_empresa, _auth_id)
            deleg = New Delegaciones(_id_empresa, _auth_id)

            tipos_horas_worker.RunWorkerAsync()

            ' Composed as year-month-day from the current text of the three date fields, and read
            ' by cargaDatos_worker as the date passed to getEmpleados.
            fechaSelect = ano.Text & "-" & mes.Text & "-" & dia.Text

            Me.cargaDatos_worker.RunWorkerAsync()


            ' Edit mode: the date fields are blanked and left editable, the lock buttons are
            ' hidden, and the multiple-entry tab is disabled.
            If _idsModificar.Count > 0 Then
                guardar.Text = " Mod (F12)"
                cod_parte.Enabled = True
                asunto.Enabled = True
                lock_asunto.Visible = False
                lock_asunto.Image = My.Resources.candadoAbierto
                empleados.Enabled = True
                lock_empleado.Visible = False
                dia.Text = ""
                mes.Text = ""
                ano.Text = ""
                mes.Enabled = True
                ano.Enabled = True
                ver_total.Visible = False
                TabPage_multiple.Enabled = False
                lock_day.Visible = False
                lock_month.Visible = False
                lock_year.Visible = False
                lock_empleado.Visible = False
                new_subasunto.Visible = True
                Importar.Visible = False
                btn_borrar_subasunto.Hide()

                ' Joining and re-splitting flattens _idsModificar into a string array, so an
                ' element that itself holds commas becomes several ids. A record is loaded only
                ' when exactly one id results; with several ids the loop loads nothing.
                Dim lista_modificar() As String = String.Join(",", _idsModificar).Split(",")
                For Each id In lista_modificar
                    If lista_modificar.Count = 1 Then
                        ' The hour fields are blanked when tipos_horas_worker completes, so the
                        ' record is loaded after that.
                        Do While tipos_horas_worker.IsBusy
                            ' IsBusy clears only after the worker's completion is posted back to
                            ' this UI thread, so the loop must pump messages or it would never
                            ' exit.
                            Application.DoEvents()
                        Loop
                        Me.cargarPicaje_work.RunWorkerAsync(id)
                    End If

                Next
            Else
                ' RunWorkerAsync throws on a worker that is still busy, so a running worker is
                ' asked to cancel and waited out before being started again.
                If Me.ultimo_picaje_worker.IsBusy Then
                    Me.ultimo_picaje_worker.CancelAsync()
                    Do While Me.ultimo_picaje_worker.IsBusy
                        Application.DoEvents()
                    Loop
                    Me.ultimo_picaje_worker.RunWorkerAsync()
                Else
                    Me.ultimo_picaje_worker.RunWorkerAsync()
                End If

            End If
            ' Starts the periodic ticks that refresh the pending-errors label through
            ' BackgroundWorkerCola.
            Me.Timer1.Enabled = True
            Me.BringToFront()
            tool.cerrarLoad()
        Catch ex As MySqlException
            Call err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Carga Inicial Partes", Nothing, Nothing, ex.Number)
            MsgBox("No se pueden cargar datos", vbCritical)
            Me.Close()
        Catch ex As Exception
            Call err.getError(_auth_id, Nothing, "Exception", ex.Message, "Carga Inicial Partes", Nothing, Nothing, 0)
            MsgBox("No se pueden cargar datos", vbCritical)
            Me.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Each call replaces cts with a fresh token source. cerrarAsincronas cancels the current one
    ''' before dropping it, while liberarAsincrona drops it without cancelling.
    ''' </summary>
    Private Sub abrirAsincrona()
        cts = New System.Threading.CancellationTokenSource
    End Sub

    Private Sub cerrarAsincronas()
        If Not cts Is Nothing Then
            cts.Cancel()
        End If
        cts = Nothing
    End Sub

    Private Sub liberarAsincrona()
        cts = Nothing
    End Sub

    ''' <summary>
    ''' Runs on BackgroundWorkerCola's thread and writes the label directly. If reading the error
    ''' count throws, the label shows 0 instead.
    ''' </summary>
    Private Sub estadoArrayError() Handles BackgroundWorkerCola.DoWork
        If Not IsNothing(pdteError) Then
            Try
                pdteError.Text = "Pendientes: " & tool.getElementosArrayErrores()
            Catch ex As Exception
                pdteError.Text = "Pendientes: 0"
            End Try
        End If
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' A tick that arrives while the previous count is still running is skipped, which avoids
        ' starting a busy worker.
        If Not BackgroundWorkerCola.IsBusy Then
            BackgroundWorkerCola.RunWorkerAsync()
        End If
    End Sub

    Private Sub NuevoParte_form_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Timer1.Stop()
        tempo.Dispose()
    End Sub

    Private Sub cargainicial_worker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles cargaInicial_worker.DoWork
        Try
            lista_subasuntos.Sorted = True
            lista_asuntos.Sorted = True
            lista_autocomplete.Sorted = True
            lista_responsables.Sorted = True
            tool.CenterForm(Me, Me.ParentForm)
            ' meses maps month number to day count. February follows the Gregorian rule, read as
            ' (divisible by 4 And not by 100) Or divisible by 400, since And binds tighter than
            ' Or. For example, 1900 gives 28 and 2000 gives 29. Add throws on a repeated key, so
            ' this block can run only once per form.
            meses.Add(1, 31)
            If (ano.Value) Mod 4 = 0 And ano.Value Mod 100 <> 0 Or ano.Value Mod 400 = 0 Then
                meses.Add(2, 29)
            Else
                meses.Add(2, 28)
            End If
            meses.Add(3, 31)
            meses.Add(4, 30)
            meses.Add(5, 31)
            meses.Add(6, 30)
            meses.Add(7, 31)
            meses.Add(8, 31)
            meses.Add(9, 30)
            meses.Add(10, 31)
            meses.Add(11, 30)
            meses.Add(12, 31)

            ' Permissions are matched by dictionary value. Each optional button shows only when
            ' its permission is present, and all four stay hidden when the user has none.
            If permisos.Count > 0 Then
                If permisos.ContainsValue("_borrar_subasuntos") Then
                    btn_borrar_subasunto.Show()
                Else
                    btn_borrar_subasunto.Hide()
                End If
                If permisos.ContainsValue("_crear_asuntos") Then
                    nuevo_asunto.Show()
                Else
                    nuevo_asunto.Hide()
                End If
                If permisos.ContainsValue("_renombrar_subasuntos") Then
                    bt_renombrar_subasunto.Show()
                Else
                    bt_renombrar_subasunto.Hide()
                End If
                If permisos.ContainsValue("_asignar_delegacion") Then
                    bt_asignar_delegacion.Show()
                Else
                    bt_asignar_delegacion.Hide()
                End If
            Else
                btn_borrar_subasunto.Hide()
                nuevo_asunto.Hide()
                bt_renombrar_subasunto.Hide()
                bt_asignar_delegacion.Hide()
            End If

            lista_responsables.Hide()
            lista_autocomplete.Hide()
            lista_asuntos.Hide()
            lista_subasuntos.Hide()
            subasunto.Enabled = False
            lock_asunto.Image = My.Resources.candadoAbierto
            listado_fechas.Hide()
            total_fechas.Hide()
            limpiar_horas.Hide()
            calendario.Hide()
            Label25.Hide()
            Importar.Hide()
            Dim fecha As Date = Date.Today
            ' The calendar spans from the first day of last year to the last day of next year and
            ' opens on January of the current year.
            calendario.MaxDate = New Date(fecha.Year + 1, 12, 31)
            calendario.MinDate = New Date(fecha.Year - 1, 1, 1)
            calendario.ViewStart = New Date(fecha.Year, 1, 1)
            new_calendario.Hide()
        Catch ex As MySqlException
            Call err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Carga Vista Partes", Nothing, Nothing, ex.Number)
        Catch ex As Exception
            Call err.getError(_auth_id, Nothing, "Exception", ex.Message, "Carga Vista Partes", Nothing, Nothing, 0)
        End Try
    End Sub

    Private Sub calendario_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles calendario.MouseDown
        Dim mouseX As Integer = e.X
        Dim mouseY As Integer = e.Y
        Dim fecha As Date = Date.Today

        ' Both branches set 12, so one scroll click moves the calendar a full year either way.
        If calendario.ViewStart.Year = fecha.Year - 1 Then
            calendario.ScrollChange = 12
        Else
            calendario.ScrollChange = 12
        End If
    End Sub

    Private Sub cargaDatos_worker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles cargaDatos_worker.DoWork
        Try
            ' The configured alert state picks the second argument to getEmpleados: 0 when it
            ' equals 4, otherwise 1.
            If _miCnf("E")("id_estado_alerta") = 4 Then
                todosEmpleados = empl.getEmpleados(fechaSelect, 0, False)
            Else
                todosEmpleados = empl.getEmpleados(fechaSelect, 1, False)
            End If
            ' Each id list is read from the same object right after its list is loaded.
            empleados_ids = empl.getIds()
            todosAsuntos = asunt.getAsuntos(buscarAsuntosCerrados)
            asuntos_ids = asunt.getIds()
            todosCentros = cent.getCentros()
            centros_ids = cent.getCIds()
            todosDelegaciones = deleg.getDelegaciones()
        Catch ex As MySqlException
            ' A load failure here is logged under "Carga datos Partes", reported to the user, and
            ' the form is closed.
            Call err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Carga datos Partes", Nothing, Nothing, ex.Number)
            MsgBox("No se pueden cargar datos", vbCritical)
            Me.Close()
        Catch ex As Exception
            Call err.getError(_auth_id, Nothing, "Exception", ex.Message, "Carga datos Partes", Nothing, Nothing, 0)
            MsgBox("No se pueden cargar datos", vbCritical)
            Me.Close()
        End Try

    End Sub

    Private Sub ultimo_picaje_worker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles ultimo_picaje_worker.DoWork
        ' Passes the DoWork arguments on to getUltimoPicaje, which runs on this worker's thread.
        getUltimoPicaje(e)
    End Sub

End Class
