Imports System.Reflection
Imports ControlDeHoras.Tests.NuevoParteTests

''' <summary>
''' Picaje múltiple, crear y borrar subasuntos y los otros botones de NuevoParte_form
''' con centro, empleados, delegación y asuntos propios (códigos 55xx).
''' </summary>
Public Class NuevoParteMultipleTests

    ''' <summary>
    ''' Runs before every test from the constructor. The deletes clear what earlier runs left:
    ''' picajes of contracts 5501 to 5503 (breakdown rows first, since they are found through their
    ''' picaje), the partes of responsible 5503, asunto PN5599 and any subasunto of asunto 5501
    ''' above id 5503. They also undo the rename and delegation of subasunto 5502. The INSERT IGNORE
    ''' rows then add only what is missing, so a subasunto deleted by a test, such as 5503, returns
    ''' on the next run. Asunto 5504 is closed, for the closed-asunto search.
    ''' </summary>
    Private Const Datos As String =
        "DELETE d FROM desglose_picaje d JOIN historico_picajes h ON h.id_hist_picaje = d.id_historico_picaje WHERE h.id_historico_contrato IN (5501, 5502, 5503);
         DELETE FROM historico_picajes WHERE id_historico_contrato IN (5501, 5502, 5503);
         DELETE FROM partes_horas WHERE id_empleado_parte = 5503;
         DELETE s FROM subasuntos s JOIN asuntos a ON a.id_asunto = s.id_asunto WHERE a.asunto = 'PN5599' OR (a.id_asunto = 5501 AND s.id_subasunto > 5503);
         DELETE FROM asuntos WHERE asunto = 'PN5599';
         UPDATE subasuntos SET nombre_subasunto = 'Fase uno', id_delegacion = NULL WHERE id_subasunto = 5502;
         INSERT IGNORE INTO delegaciones (id_delegacion, delegacion, id_empresa, is_permitido_crear_asuntos) VALUES (5501, 'Delegación pruebas 55', 1, 1);
         INSERT IGNORE INTO centros_cotizacion (id_centro_cotizacion, centro_cotizacion, cod_empresa) VALUES (5501, 'CC pruebas multiple', '1');
         INSERT IGNORE INTO centros_trabajo (id_centro_trabajo, centro_trabajo, cod_ct_asesoria, cod_empresa, id_delegacion) VALUES (5501, 'Centro pruebas multiple', 'CM55', '1', 1);
         INSERT IGNORE INTO empleados (cod_empleado, nombre, apellidos, email, cod_RRHH, tlf_empleado) VALUES
            (5501, 'Marta', 'Multiple Uno', 'marta.m@empresa.example', 'M5501', '600000551'),
            (5502, 'Pedro', 'Multiple Dos', 'pedro.m@empresa.example', 'M5502', '600000552'),
            (5503, 'Rosa', 'Multiple Jefa', 'rosa.m@empresa.example', 'M5503', '600000553');
         INSERT IGNORE INTO historico_contratos (id_historico_contrato, cod_empleado, f_alta, porcentaje_jornada, id_centro_cotizacion, id_contrato, d_i) VALUES
            (5501, 5501, '2020-01-01', 100, 5501, '100', 'D'), (5502, 5502, '2020-01-01', 100, 5501, '100', 'D'), (5503, 5503, '2020-01-01', 100, 5501, '100', 'I');
         INSERT IGNORE INTO contratos_centros_trabajo (id_historico_contrato, id_centro_trabajo, f_inicio) VALUES (5501, 5501, '2020-01-01'), (5502, 5501, '2020-01-01'), (5503, 5501, '2020-01-01');
         INSERT IGNORE INTO asuntos (id_asunto, asunto, estado_asunto_libro, is_permitido_picar_horas, id_delegacion_libro_asuntos) VALUES
            (5501, 'PM5501', 'Picaje de Horas', 1, 1), (5504, 'PC5504', 'Cerrado', 1, 1);
         INSERT IGNORE INTO subasuntos (id_subasunto, id_asunto, subasunto, nombre_subasunto) VALUES
            (5501, 5501, 0, 'Base'), (5502, 5501, 1, 'Fase uno'), (5503, 5501, 2, 'Fase dos'), (5504, 5504, 0, 'Base cerrado');"

    ''' <summary>
    ''' Employee code looked up in the constructor and given to every window as _auth_id.
    ''' </summary>
    Private ReadOnly auth As Long

    Public Sub New()
        ' xUnit builds a new instance of the class for each test, so every test starts from the
        ' reset data above.
        Bd.Ejecutar(Datos)
        auth = CLng(Bd.Valor("SELECT cod_empleado FROM empleados WHERE email = 'desarrollo@empresa-ejemplo.example'"))
    End Sub

    Private Function Abrir() As NuevoParte_form
        ' BackgroundWorker completion handlers are posted to the current synchronization context.
        ' With a WindowsFormsSynchronizationContext they run on this test thread when Esperar
        ' pumps messages, as they would in the running program.
        Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        ' Alertas("1") comes from NuevoParteTests through the Imports and leaves every alert in
        ' state 1. Company "1" is the company of the test centres.
        Dim form As New NuevoParte_form With {._auth_id = auth, ._miCnf = Alertas("1"), ._id_empresa = "1"}
        form.Show()
        ' Showing the form starts its loading workers. Waiting here lets the initial lists fill
        ' before the test types into the searchers.
        Esperar(form)
        Return form
    End Function

    ''' <summary>Atiende con accion cada ventana modal nueva que no es un MsgBox (esos los contesta Dialogos).</summary>
    Private Class Ventanas
        Implements IDisposable
        ''' <summary>
        ''' Forms already handed to accion. The timer sees an open dialog again on every 50 ms tick,
        ''' and without this list the action would run once per tick.
        ''' </summary>
        Private ReadOnly vistas As New List(Of Form)
        Private ReadOnly accion As Action(Of Form)
        ''' <summary>
        ''' A Windows Forms timer ticks on the UI thread while ShowDialog runs its own message loop.
        ''' That lets the test fill in and close a modal window that blocks the call that opened it.
        ''' </summary>
        Private WithEvents temporizador As New Timer With {.Interval = 50}

        Public Sub New(accion As Action(Of Form))
            Me.accion = accion
            ' Started in the constructor so the watcher is already running when the test clicks
            ' the button that opens the dialog.
            temporizador.Start()
        End Sub

        Private Sub temporizador_Tick(sender As Object, e As EventArgs) Handles temporizador.Tick
            ' ToList takes a snapshot because accion may close forms, which changes
            ' Application.OpenForms while it is being walked.
            For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                ' MessageBoxForm is excluded by type name, so message boxes are not handled here.
                ' Only visible modal forms not seen before pass.
                If f.Visible AndAlso f.Modal AndAlso f.GetType().Name <> "MessageBoxForm" AndAlso Not vistas.Contains(f) Then
                    vistas.Add(f)
                    accion(f)
                End If
            Next
        End Sub

        ''' <summary>Las ventanas de ShowDialog no se liberan al cerrarse; sin esto las liberaría el finalizador.</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Stopping the timer first keeps a late tick from handing a form to accion during
            ' cleanup.
            temporizador.Dispose()
            vistas.ForEach(Sub(f) f.Dispose())
        End Sub
    End Class

    ''' <summary>Contesta un InputBox con el texto dado, o elige la delegación de ese número.</summary>
    Private Shared Sub Contestar(f As Form, texto As String)
        ' For the delegation chooser, FindString returns the first item starting with "(" plus the
        ' answer, so "5501" picks the item beginning "(5501)". With no match the index is -1 and
        ' no delegation is selected before Aceptar is pressed.
        If TypeOf f Is ElegirDelegacion_form Then
            Dim eleccion = CType(f, ElegirDelegacion_form)
            eleccion.delegacion.SelectedIndex = eleccion.delegacion.FindString("(" & texto & ")")
            eleccion.aceptar.PerformClick()
        Else
            ' Any other dialog is treated as an input box. The first TextBox among its direct
            ' controls gets the answer, then setting DialogResult on the modal form closes it, so
            ' the text must be set first.
            f.Controls.OfType(Of TextBox).First().Text = texto
            f.DialogResult = DialogResult.OK
        End If
    End Sub

    Private Shared Sub Raton(control As Control, evento As String, p As Point)
        ' Calls a protected Control.OnMouse* method by name through reflection, with the left
        ' button, one click and point p. The control's handlers run as for a real mouse event
        ' without moving the cursor.
        GetType(Control).GetMethod(evento, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, {New MouseEventArgs(MouseButtons.Left, 1, p.X, p.Y, 0)})
    End Sub

    ''' <summary>Arrastra el ratón en el calendario del primer día al último, como el usuario.</summary>
    Private Shared Sub ElegirFechas(form As NuevoParte_form, desde As Date, hasta As Date)
        ' Showing the month of the first day puts its cell in view before the private Celda method
        ' is asked for cell positions.
        form.calendario.ViewStart = desde
        Dim celda = GetType(CustomControls.MonthCalendar).GetMethod("Celda", BindingFlags.NonPublic Or BindingFlags.Instance)
        ' Celda returns the cell rectangle of a date in view 0. The 3 by 3 offset moves the point
        ' off the cell border into the cell itself.
        Dim centro = Function(f As Date) CType(celda.Invoke(form.calendario, {0, f}), Rectangle).Location + New Size(3, 3)
        ' Down on the first day, then move and up on the last day, then click, in the order a real
        ' drag produces. The form fills listado_fechas from these events, and Esperar lets the
        ' resulting work finish.
        Raton(form.calendario, "OnMouseDown", centro(desde))
        Raton(form.calendario, "OnMouseMove", centro(hasta))
        Raton(form.calendario, "OnMouseUp", centro(hasta))
        Raton(form.calendario, "OnMouseClick", centro(hasta))
        Esperar(form)
    End Sub

    Private Shared Sub DobleClick(lista As ListBox, item As String)
        ' The form's double-click handler acts on the selected item, so the item is selected
        ' before OnDoubleClick is raised. In these tests a double-click removes that item from its
        ' list.
        lista.SelectedItem = item
        GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(lista, {EventArgs.Empty})
    End Sub

    Private Shared Function Picajes(contrato As Integer) As String()
        ' Each row becomes date, subasunto, hours and responsible separated by spaces, and rows
        ' are joined by commas in date order. IFNULL turns no rows into an empty string, which
        ' RemoveEmptyEntries turns into an empty array. The inner joins leave out picajes with no
        ' breakdown or no parte.
        Return Bd.Valor("SELECT IFNULL(GROUP_CONCAT(CONCAT(h.f_picaje, ' ', h.id_subasunto, ' ', d.horas, ' ', ph.id_empleado_parte) ORDER BY h.f_picaje), '')
                         FROM historico_picajes h JOIN desglose_picaje d ON d.id_historico_picaje = h.id_hist_picaje
                         JOIN partes_horas ph ON ph.id_parte_hora = h.id_parte_hora WHERE h.id_historico_contrato = @p0", contrato).ToString.Split({","c}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    <Fact>
    Public Sub PicajeMultipleDeLosEmpleadosDelCentroEnLasFechasDelCalendario()
        Using d As New Dialogos
            Dim form = Abrir()
            ' The responsible is employee 5503, the last field of every expected row. "pm5501-1"
            ' selects subasunto 1 of PM5501, which is id 5502 in the rows.
            Escribir(form, form.responsable, "multiple jefa")
            Escribir(form, form.asunto, "pm5501-1")
            form.h_normales.Value = 8
            ' The calendar only shows on the multiple tab, so the tab is switched and the form
            ' allowed to settle before the check.
            form.TabPicaje.SelectedTab = form.TabPage_multiple
            Esperar(form)
            Assert.True(form.calendario.Visible)

            ' The centre is found by its code CM55, and its employees are listed sorted by
            ' surname.
            Escribir(form, form.centro, "cm55")
            Assert.Equal("Centro pruebas multiple (Empresa principal)", form.centro.Text)
            Assert.Equal({"(M5502) MULTIPLE DOS, PEDRO", "(M5503) MULTIPLE JEFA, ROSA", "(M5501) MULTIPLE UNO, MARTA"}, form.listado_empleados.Items.Cast(Of String))
            For i As Integer = 0 To 2
                ' Checking an employee in the centre list adds it to emple_select.
                form.listado_empleados.SetItemChecked(i, True)
            Next
            ' Removing 5503 from the selection also unchecks it in the centre list, so both counts
            ' drop from 3 to 2.
            DobleClick(form.emple_select, "(M5503) MULTIPLE JEFA, ROSA")
            Assert.Equal("2", form.total_empleados.Text)
            Assert.Equal(2, form.listado_empleados.CheckedItems.Count)

            ' Dragging over three days lists three dates. Double-clicking the last one removes it,
            ' leaving two.
            ElegirFechas(form, New Date(2026, 11, 9), New Date(2026, 11, 11))
            DobleClick(form.listado_fechas, "11/11/2026")
            Assert.Equal({"09/11/2026", "10/11/2026"}, form.listado_fechas.Items.Cast(Of String))
            Assert.Equal("2", form.total_fechas.Text)

            form.guardar_mult.PerformClick()
            Esperar(form)
            ' A successful save shows no message and empties both selection lists.
            Assert.Empty(d.Textos)
            Assert.Equal(0, form.emple_select.Items.Count + form.listado_fechas.Items.Count)
            form.Close()
        End Using
        ' Two employees times two dates: each of contracts 5501 and 5502 gets one picaje per
        ' remaining date, with 8 normal hours in subasunto 5502 under a parte of 5503.
        For Each contrato In {5501, 5502}
            Assert.Equal({"2026-11-09 5502 8 5503", "2026-11-10 5502 8 5503"}, Picajes(contrato))
        Next
        ' 5503 was taken out of the selection, so its contract gets nothing even though it was
        ' checked first.
        Assert.Empty(Picajes(5503))
    End Sub

    <Fact>
    Public Sub PicajeMultipleSinResponsableAvisaYNoGuarda()
        Using d As New Dialogos
            Dim form = Abrir()
            Escribir(form, form.asunto, "pm5501-1")
            form.h_normales.Value = 8
            form.TabPicaje.SelectedTab = form.TabPage_multiple
            ' The employee search narrows the centre list to one match, so index 0 is that
            ' employee. The single-day drag uses the same day as start and end.
            Escribir(form, form.empleado_mult, "marta")
            form.listado_empleados.SetItemChecked(0, True)
            ElegirFechas(form, New Date(2026, 11, 12), New Date(2026, 11, 12))
            form.guardar_mult.PerformClick()
            Esperar(form)
            form.Close()
            Assert.Equal({"No se ha añadido un responsable"}, d.Textos)
        End Using
        ' The warning stops the save, so contract 5501 has no picaje.
        Assert.Empty(Picajes(5501))
    End Sub

    <Fact>
    Public Sub NuevoSubasuntoDelAsuntoElegido()
        ' The watcher fills in the new-subasunto window with number 7 and presses Crear. It only
        ' sees a window once an asunto has been chosen.
        Using d As New Dialogos, v As New Ventanas(Sub(f)
                                                       Dim nuevo = CType(f, NuevoSubasunto_form)
                                                       nuevo.subasunto.Text = "7"
                                                       nuevo.nombre.Text = "Fase siete"
                                                       nuevo.crear.PerformClick()
                                                   End Sub)
            Dim form = Abrir()
            ' Pressing before any asunto is chosen gives the first expected message and opens no
            ' window.
            form.new_subasunto.PerformClick()
            Escribir(form, form.asunto, "pm5501")
            form.lista_asuntos.SelectedItem = "PM5501"
            ' Selecting PM5501 in the suggestion list and raising OnClick through reflection
            ' chooses it as a user's click would.
            GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form.lista_asuntos, {EventArgs.Empty})
            Esperar(form)
            form.new_subasunto.PerformClick()
            Esperar(form)
            ' After creation the form shows the new number and adds it to its subasunto list.
            Assert.Equal("7", form.subasunto.Text)
            Assert.Contains("7", form.lista_subasuntos.Items.Cast(Of String))
            form.Close()
            Assert.Equal({"No has seleccionado el asunto", "Creado subasunto 7 correctamente"}, d.Textos)
        End Using
        ' The row stays in the table. The next constructor run deletes it as long as its id is
        ' above 5503.
        Assert.Equal("Fase siete", Bd.Valor("SELECT nombre_subasunto FROM subasuntos WHERE id_asunto = 5501 AND subasunto = 7"))
    End Sub

    <Fact>
    Public Sub BorrarSubasuntoYNoElBase()
        Using d As New Dialogos
            Dim form = Abrir()
            ' Subasunto 2 of PM5501 is id 5503, the one deleted. The constructor's INSERT IGNORE
            ' brings it back for later tests.
            Escribir(form, form.asunto, "pm5501-2")
            form.btn_borrar_subasunto.PerformClick()
            Esperar(form)
            ' After deletion the form falls back to the base subasunto 0, which is refused on the
            ' second press.
            Assert.Equal("0", form.subasunto.Text)
            Assert.DoesNotContain("2", form.lista_subasuntos.Items.Cast(Of String))
            ' Queda en el base, que no se borra.
            form.btn_borrar_subasunto.PerformClick()
            Esperar(form)
            form.Close()
            Assert.Equal({"Subasunto eliminado correctamente.", "No se puede eliminar este subasunto porque es el base."}, d.Textos)
        End Using
        Assert.Equal(0, CInt(Bd.Valor("SELECT COUNT(*) FROM subasuntos WHERE id_subasunto = 5503")))
        Assert.Equal(1, CInt(Bd.Valor("SELECT COUNT(*) FROM subasuntos WHERE id_subasunto = 5501")))
    End Sub

    <Fact>
    Public Sub NuevoAsuntoYAsuntosCerrados()
        ' Answers are taken in the order the dialogs appear: the new asunto code for the input
        ' box, then "1" for the delegation chooser. A third dialog would make Dequeue throw on the
        ' empty queue.
        Dim respuestas As New Queue(Of String)({"PN5599", "1"})
        Using d As New Dialogos, v As New Ventanas(Sub(f) Contestar(f, respuestas.Dequeue()))
            Dim form = Abrir()
            form.nuevo_asunto.PerformClick()
            Esperar(form)
            ' The new asunto is shown with base subasunto 0 and the open state.
            Assert.Equal({"PN5599", "0", "Picaje de Horas"}, {form.asunto.Text, form.subasunto.Text, form.estado_asunto.Text})

            ' Clearing first makes the next assignment a real change. Setting Text to its current
            ' value raises no TextChanged, so no new search would start.
            Escribir(form, form.asunto, "")
            Escribir(form, form.asunto, "pc5504")
            ' Closed asuntos are left out of the search until buscarCerrados is checked.
            Assert.NotEqual("PC5504", form.asunto.Text)
            form.buscarCerrados.Checked = True
            Escribir(form, form.asunto, "")
            Escribir(form, form.asunto, "pc5504")
            Assert.Equal({"PC5504", "Cerrado"}, {form.asunto.Text, form.estado_asunto.Text})
            form.Close()
            Assert.Equal({"Creado asunto PN5599 correctamente"}, d.Textos)
        End Using
        ' The new asunto gets the chosen delegation 1, the open state and a base subasunto 0. The
        ' constructor deletes it on the next run.
        Assert.Equal(1, CInt(Bd.Valor("SELECT COUNT(*) FROM asuntos a JOIN subasuntos s ON s.id_asunto = a.id_asunto AND s.subasunto = 0
                                       WHERE a.asunto = 'PN5599' AND a.id_delegacion_libro_asuntos = 1 AND a.estado_asunto_libro = 'Picaje de Horas'")))
    End Sub

    <Fact>
    Public Sub RenombrarSubasuntoYAutorizarDelegacion()
        ' The first answer renames the subasunto in the input box. The second picks delegation
        ' 5501, created with permission to create asuntos, in the chooser.
        Dim respuestas As New Queue(Of String)({"Fase uno renombrada", "5501"})
        Using d As New Dialogos, v As New Ventanas(Sub(f) Contestar(f, respuestas.Dequeue()))
            Dim form = Abrir()
            Escribir(form, form.asunto, "pm5501-1")
            form.bt_renombrar_subasunto.PerformClick()
            Esperar(form)
            Assert.Equal("Fase uno renombrada", form.nombre_asunto.Text)
            form.bt_asignar_delegacion.PerformClick()
            Esperar(form)
            form.Close()
            Assert.Equal({"Subasunto PM5501-1 autorizado a la delegación 5501"}, d.Textos)
        End Using
        ' Both the new name and the delegation are stored. The constructor restores the name and
        ' clears the delegation for the next run.
        Assert.Equal("Fase uno renombrada 5501", Bd.Valor("SELECT CONCAT(nombre_subasunto, ' ', id_delegacion) FROM subasuntos WHERE id_subasunto = 5502"))
    End Sub

    <Fact>
    Public Sub CargarEmpleadosConSusUltimosPicajesEnElSubasuntoOElAsunto()
        ' Marta picó en el subasunto 1, Pedro en el 2; Rosa picó en el 1 pero después tiene cinco picajes en otro asunto.
        Bd.Ejecutar("INSERT INTO historico_picajes (id_historico_contrato, id_subasunto, f_picaje, id_empleado_creacion, fh_creacion_picaje) VALUES
                        (5501, 5502, '2026-10-01', 1, NOW()), (5502, 5503, '2026-10-01', 1, NOW()), (5503, 5502, '2026-10-01', 1, NOW()),
                        (5503, 5504, '2026-10-02', 1, NOW()), (5503, 5504, '2026-10-05', 1, NOW()), (5503, 5504, '2026-10-06', 1, NOW()),
                        (5503, 5504, '2026-10-07', 1, NOW()), (5503, 5504, '2026-10-08', 1, NOW())")
        Using d As New Dialogos
            Dim form = Abrir()
            Escribir(form, form.asunto, "pm5501-1")
            ' Loading from the subasunto switches to the multiple tab. 5503 is not expected,
            ' although it has a picaje in subasunto 5502.
            form.cargar_emple_subasunto.PerformClick()
            Esperar(form)
            Assert.Same(form.TabPage_multiple, form.TabPicaje.SelectedTab)
            Assert.Equal({"(M5501) MULTIPLE UNO, MARTA"}, form.emple_select.Items.Cast(Of String))
            ' The list is emptied and the tab changed back, so the second load starts from nothing
            ' and from the data tab.
            form.limpiar_empleados.PerformClick()
            form.TabPicaje.SelectedTab = form.TabPage_datos
            form.cargar_emple_todos_subasuntos.PerformClick()
            Esperar(form)
            ' The whole asunto also includes 5502's picaje in subasunto 5503. Order is not fixed,
            ' so the list is sorted before comparing.
            Assert.Equal({"(M5501) MULTIPLE UNO, MARTA", "(M5502) MULTIPLE DOS, PEDRO"}, form.emple_select.Items.Cast(Of String).OrderBy(Function(s) s))
            Assert.Equal("2", form.total_empleados.Text)
            form.Close()
            Assert.Empty(d.Textos)
        End Using
    End Sub
End Class
