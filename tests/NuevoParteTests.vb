Imports System.Reflection

''' <summary>
''' Picaje individual, picajes del día, último picaje y edición y cola sin conexión
''' en NuevoParte_form, con empleados, contratos, centro y asunto propios (códigos 96xx).
''' </summary>
Public Class NuevoParteTests

    ''' <summary>
    ''' Only INSERT IGNORE is used, so rows made by earlier runs are kept and only missing ones are
    ''' added. The constructor clears the picajes afterwards.
    ''' </summary>
    Private Const Datos As String =
        "INSERT IGNORE INTO centros_cotizacion (id_centro_cotizacion, centro_cotizacion, cod_empresa) VALUES (9601, 'CC pruebas picaje', '1');
         INSERT IGNORE INTO centros_trabajo (id_centro_trabajo, centro_trabajo, cod_ct_asesoria, cod_empresa, id_delegacion) VALUES (9601, 'Centro pruebas picaje', 'CPP', '1', 1);
         INSERT IGNORE INTO empleados (cod_empleado, nombre, apellidos, email, cod_RRHH, tlf_empleado) VALUES
            (9601, 'Ana', 'Prueba Uno', 'ana.p@empresa.example', 'R9601', '600000961'),
            (9602, 'Luis', 'Prueba Dos', 'luis.p@empresa.example', 'R9602', '600000962'),
            (9603, 'Eva', 'Prueba Jefa', 'eva.p@empresa.example', 'R9603', '600000963');
         INSERT IGNORE INTO historico_contratos (id_historico_contrato, cod_empleado, f_alta, porcentaje_jornada, id_centro_cotizacion, id_contrato, d_i) VALUES
            (9601, 9601, '2020-01-01', 100, 9601, '100', 'D'), (9602, 9602, '2020-01-01', 100, 9601, '100', 'D'), (9603, 9603, '2020-01-01', 100, 9601, '100', 'I');
         INSERT IGNORE INTO contratos_centros_trabajo (id_historico_contrato, id_centro_trabajo, f_inicio) VALUES (9601, 9601, '2020-01-01'), (9602, 9601, '2020-01-01'), (9603, 9601, '2020-01-01');
         INSERT IGNORE INTO asuntos (id_asunto, asunto, estado_asunto_libro, is_permitido_picar_horas, id_delegacion_libro_asuntos) VALUES (9601, 'PT9601', 'Picaje de Horas', 1, 1);
         INSERT IGNORE INTO subasuntos (id_subasunto, id_asunto, subasunto, nombre_subasunto) VALUES (9601, 9601, 0, 'Base'), (9602, 9601, 1, 'Fase uno');"

    Private ReadOnly auth As Long

    Public Sub New()
        Bd.Ejecutar(Datos)
        ' Runs in every test after the inserts. Breakdown rows are deleted before their picajes,
        ' and old-version breakdowns before old versions, because each delete finds its rows
        ' through the parent. The partes of 9601 and 9603 go because tests create partes with
        ' those responsibles.
        Bd.Ejecutar("DELETE d FROM desglose_picaje d JOIN historico_picajes h ON h.id_hist_picaje = d.id_historico_picaje WHERE h.id_historico_contrato IN (9601, 9602, 9603);
                     DELETE FROM historico_picajes WHERE id_historico_contrato IN (9601, 9602, 9603);
                     DELETE FROM partes_horas WHERE id_empleado_parte IN (9601, 9603);
                     DELETE d FROM desglose_picaje_versiones_old d JOIN historico_picajes_versiones_old v ON v.id_hist_picaje_versiones_old = d.id_historico_picaje_versiones_old WHERE v.id_historico_contrato IN (9601, 9602, 9603);
                     DELETE FROM historico_picajes_versiones_old WHERE id_historico_contrato IN (9601, 9602, 9603);")
        ' User code under which the windows and the direct inserts run.
        auth = CLng(Bd.Valor("SELECT cod_empleado FROM empleados WHERE email = 'desarrollo@empresa-ejemplo.example'"))
    End Sub

    ''' <summary>Configuración de alertas con todas en el mismo estado (1 = nada).</summary>
    Friend Shared Function Alertas(estado As String) As Hashtable
        ' Keys "A" to "J" each map to a table with a state and the text "Alerta" plus the letter.
        ' Tests replace one letter with another state to turn its warning on, and then expect that
        ' "Alerta" text as the message.
        Dim cnf As New Hashtable
        For Each letra As Char In "ABCDEFGHIJ"
            cnf(letra.ToString) = New Hashtable From {{"id_estado_alerta", estado}, {"alerta", "Alerta " & letra}}
        Next
        Return cnf
    End Function

    ''' <summary>Deja que terminen los trabajos en segundo plano de la ventana y sus avisos.</summary>
    Friend Shared Sub Esperar(form As NuevoParte_form)
        ' Only these workers are watched. Work the form runs in any other way is not waited for.
        Dim trabajos = {form.cargaInicial_worker, form.cargaDatos_worker, form.tipos_horas_worker, form.festivo_worker, form.ultimo_picaje_worker,
                        form.partes_worker, form.eleccion_empleado_worker, form.recalcularEmpleados_worker, form.cargarPicaje_work}
        Dim quieto As Integer = 0
        ' At most 1000 rounds of 10 ms, about 10 s. DoEvents runs pending completion handlers and
        ' dialogs on this thread. The counter counts consecutive rounds with every worker idle and
        ' resets when any is busy, so the wait ends only after 31 idle rounds (about 310 ms),
        ' enough time for a handler to start another worker. If work never stops, it returns after
        ' the last round without failing.
        For i As Integer = 1 To 1000
            Application.DoEvents()
            Threading.Thread.Sleep(10)
            quieto = If(trabajos.Any(Function(t) t.IsBusy), 0, quieto + 1)
            If quieto > 30 Then Exit For
        Next
    End Sub

    Private Function Abrir(Optional ids As List(Of String) = Nothing, Optional preparar As Action(Of NuevoParte_form) = Nothing) As NuevoParte_form
        ' Como en el programa, los trabajos en segundo plano terminan en el hilo de la ventana.
        Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Dim form As New NuevoParte_form
        form._auth_id = auth
        form._miCnf = Alertas("1")
        form._id_empresa = "1"
        ' A list of picaje ids opens the window in edit mode with those picajes loaded.
        If ids IsNot Nothing Then form._idsModificar = ids
        ' preparar runs before Show, so it can change the alert configuration or hook a worker
        ' before loading starts.
        If preparar IsNot Nothing Then preparar(form)
        form.Show()
        Esperar(form)
        Return form
    End Function

    Friend Shared Sub Escribir(form As NuevoParte_form, campo As Control, texto As String)
        ' Setting Text raises TextChanged, which starts the field's search; the wait lets its
        ' worker finish.
        campo.Text = texto
        Esperar(form)
    End Sub

    Friend Shared Sub Pulsar(control As Control, tecla As Keys)
        ' Raises OnKeyUp as the control would receive it. F12 on the form saves, and Enter on the
        ' subasunto list takes the selected item.
        GetType(Control).GetMethod("OnKeyUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, {New KeyEventArgs(tecla)})
    End Sub

    ''' <summary>Escribe la fecha como el usuario: teclea cada casilla y sale de ella.</summary>
    Friend Shared Sub Fecha(form As NuevoParte_form, f As Date)
        ' Year, month, then day, so the day is set last; the form adjusts the day when the month
        ' changes, which could alter a day set earlier. For each part, the inner TextBox is typed
        ' into and OnLostFocus raised so the NumericUpDown parses the text into Value.
        For Each c In {New With {.campo = form.ano, .v = f.Year}, New With {.campo = form.mes, .v = f.Month}, New With {.campo = form.dia, .v = f.Day}}
            c.campo.Controls.OfType(Of TextBox).Single().Text = c.v.ToString
            GetType(NumericUpDown).GetMethod("OnLostFocus", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c.campo, {EventArgs.Empty})
            Esperar(form)
        Next
    End Sub

    ''' <summary>Elige responsable, empleado y asunto escribiendo en sus buscadores, como el usuario.</summary>
    Private Shared Sub Rellenar(form As NuevoParte_form, dia As Date, empleado As String, asunto As String)
        Fecha(form, dia)
        ' The responsible is always employee 9603, which the tests check as id_empleado_parte.
        Escribir(form, form.responsable, "prueba jefa")
        Escribir(form, form.empleados, empleado)
        Escribir(form, form.asunto, asunto)
    End Sub

    Private Shared Function Picajes(cod_empleado As Integer, dia As String) As DataTable
        Dim t As New DataTable
        ' Left joins keep a picaje with no parte or no breakdown as a row with nulls. There is one
        ' row per breakdown line, and picajes are found through the contract of the employee code.
        Using c = Bd.Conexion(), cmd As New MySqlConnector.MySqlCommand(
            "SELECT h.id_hist_picaje, h.id_subasunto, h.revision, ph.id_empleado_parte, ph.fh_parte_hora, d.id_tipo_hora, d.horas
             FROM historico_picajes h JOIN historico_contratos hc ON hc.id_historico_contrato = h.id_historico_contrato
             LEFT JOIN partes_horas ph ON ph.id_parte_hora = h.id_parte_hora
             LEFT JOIN desglose_picaje d ON d.id_historico_picaje = h.id_hist_picaje
             WHERE hc.cod_empleado = @p0 AND h.f_picaje = @p1", c)
            cmd.Parameters.AddWithValue("@p0", cod_empleado)
            cmd.Parameters.AddWithValue("@p1", dia)
            t.Load(cmd.ExecuteReader())
        End Using
        Return t
    End Function

    <Fact>
    Public Sub GuardarPicajesDeDosEmpleadosEnDosFechas()
        Using d As New Dialogos
            Dim form = Abrir()
            ' "pt9601-1" picks subasunto 1. Enter on "0" in the list then moves to the base
            ' subasunto, id 9601 in the check below.
            Rellenar(form, New Date(2026, 3, 2), "r9601", "pt9601-1")
            ' Se cambia al subasunto base desde su listado.
            form.lista_subasuntos.SelectedItem = "0"
            Pulsar(form.lista_subasuntos, Keys.Enter)
            form.h_normales.Value = 8
            ' F12 saves as the button does. After saving, employee, asunto and hours are cleared
            ' for the next picaje.
            Pulsar(form, Keys.F12)
            Esperar(form)
            ' Guardado, la ventana queda lista para el siguiente picaje.
            Assert.Equal({"", "", ""}, {form.empleados.Text, form.asunto.Text, form.h_normales.Text})
            Rellenar(form, New Date(2026, 3, 3), "r9602", "pt9601-1")
            ' The second picaje uses the button and extra hours, stored as type 2 against type 1
            ' for normal hours.
            form.h_extras.Value = 2
            form.guardar.PerformClick()
            Esperar(form)
            form.Close()
            Assert.Empty(d.Textos)
        End Using

        ' Each employee has one row on their day, with subasunto, hour type, hours and responsible
        ' 9603 as entered.
        Dim ana = Picajes(9601, "2026-03-02")
        Assert.Equal(1, ana.Rows.Count)
        Assert.Equal(9601, CInt(ana.Rows(0)("id_subasunto")))
        Assert.Equal(1, CInt(ana.Rows(0)("id_tipo_hora")))
        Assert.Equal(8D, CDec(ana.Rows(0)("horas")))
        Assert.Equal(9603, CInt(ana.Rows(0)("id_empleado_parte")))
        Dim luis = Picajes(9602, "2026-03-03")
        Assert.Equal(1, luis.Rows.Count)
        Assert.Equal(9602, CInt(luis.Rows(0)("id_subasunto")))
        Assert.Equal(2, CInt(luis.Rows(0)("id_tipo_hora")))
        Assert.Equal(2D, CDec(luis.Rows(0)("horas")))
        ' Cada picaje va al parte del responsable de su propio día.
        Assert.Equal({#2026-03-02#, #2026-03-03#}, {CDate(ana.Rows(0)("fh_parte_hora")), CDate(luis.Rows(0)("fh_parte_hora"))})
    End Sub

    <Fact>
    Public Sub PicajesDelDiaUltimoPicajeYEdicionConVersionAnterior()
        Dim id As String
        Using d As New Dialogos
            Dim form = Abrir()
            Rellenar(form, New Date(2026, 3, 4), "r9601", "pt9601-1")
            form.h_normales.Value = 7
            Pulsar(form, Keys.F12)
            Esperar(form)
            form.Close()

            ' A new window given the same day and employee lists that day's picajes. Cells 0 to 3
            ' are id, asunto-subasunto, hour type and hours, and the latest-picaje grid shows the
            ' same id.
            form = Abrir()
            Fecha(form, New Date(2026, 3, 4))
            Escribir(form, form.empleados, "r9601")
            Assert.Equal(1, form.grid_picaje_dia.Rows.Count)
            Dim dia = form.grid_picaje_dia.Rows(0)
            Assert.Equal({"PT9601-1", "Normales", "7"}, {dia.Cells(1).Value, dia.Cells(2).Value, CDec(dia.Cells(3).Value).ToString("0")})
            Assert.Equal("7", form.total_convencionales.Text)
            Dim ultimo = form.grid_ult_picaje.Rows(0)
            Assert.Equal({dia.Cells(0).Value.ToString, "PRUEBA UNO, ANA", "PT9601-1"}, {ultimo.Cells(0).Value.ToString, ultimo.Cells(2).Value, ultimo.Cells(3).Value})
            id = dia.Cells(0).Value.ToString
            form.Close()

            ' La carga de los tipos de horas acaba después que la del picaje, como cuando su consulta tarda.
            Dim edicion = Abrir(New List(Of String) From {id}, Sub(f) AddHandler f.tipos_horas_worker.DoWork, Sub() Threading.Thread.Sleep(1500))
            ' The extra DoWork handler sleeps 1.5 s on the worker thread, within the 10 s of
            ' Esperar. The edited picaje's employee and hours must still be loaded.
            Assert.Equal("(R9601) PRUEBA UNO, ANA", edicion.empleados.Text)
            Assert.Equal(7D, CDec(edicion.h_normales.Text))
            ' Las casillas cargadas quedan bloqueadas hasta que se pulsa en ellas.
            Assert.True(edicion.h_normales.ReadOnly)
            Dim texto = edicion.h_normales.Controls.OfType(Of TextBox).Single()
            ' Mouse-up on the inner TextBox unlocks the field, as a click would.
            GetType(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(texto, {New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)})
            Assert.False(edicion.h_normales.ReadOnly)
            edicion.h_normales.Text = "5"
            Pulsar(edicion, Keys.F12)
            Esperar(edicion)
            ' Saving in edit mode hides the window instead of clearing it for another picaje.
            Assert.False(edicion.Visible)
            Assert.Empty(d.Textos)
        End Using
        ' Editing raises the revision from 1 to 2 and stores 5 hours. The previous 7 hours are
        ' kept as revision 1 in the old-version tables.
        Assert.Equal(2, CInt(Bd.Valor("SELECT revision FROM historico_picajes WHERE id_hist_picaje = @p0", id)))
        Assert.Equal(5D, CDec(Bd.Valor("SELECT horas FROM desglose_picaje WHERE id_historico_picaje = @p0 AND id_tipo_hora = 1", id)))
        Assert.Equal(7D, CDec(Bd.Valor("SELECT d.horas FROM historico_picajes_versiones_old v JOIN desglose_picaje_versiones_old d ON d.id_historico_picaje_versiones_old = v.id_hist_picaje_versiones_old
                                        WHERE v.id_hist_picaje = @p0 AND v.revision = 1 AND v.f_picaje = '2026-03-04' AND d.id_tipo_hora = 1", id)))
    End Sub

    <Fact>
    Public Sub SinHorasAvisaYNoGuarda()
        Using d As New Dialogos
            Dim form = Abrir()
            Rellenar(form, New Date(2026, 3, 6), "r9601", "pt9601-1")
            ' No hours field has a value, so saving gives only the warning and writes no row.
            Pulsar(form, Keys.F12)
            Esperar(form)
            form.Close()
            Assert.Equal({"No hay horas imputadas"}, d.Textos)
        End Using
        Assert.Equal(0, Picajes(9601, "2026-03-06").Rows.Count)
    End Sub

    <Fact>
    Public Sub EmpleadoSinElegirAlCambiarLaFechaNoSeEncuentra()
        Using d As New Dialogos
            Dim form = Abrir()
            Fecha(form, New Date(2026, 3, 6))
            ' Varios empleados coinciden y no se elige ninguno.
            Escribir(form, form.empleados, "prueba")
            ' Changing the date with three matching employees and none chosen clears the field and
            ' warns.
            Fecha(form, New Date(2026, 3, 9))
            Assert.Equal({"Empleado no encontrado."}, d.Textos)
            Assert.Equal("", form.empleados.Text)
            form.Close()
        End Using
    End Sub

    <Fact>
    Public Sub PicajeEnColaSinConexionSeGuardaAlVolverLaConexion()
        Dim ajustes = Global.ControlDeHoras.My.MySettings.Default
        ' Settings are read here and put back in Finally, because My.Settings.Default is shared by
        ' every test and a changed port or ping server would break the rest.
        Dim puerto = ajustes("PuertoBD"), servidor = ajustes("PingServidor")
        ' La ventana trabaja a través del enlace antes de que se corte, como la del usuario.
        Dim enlace As New Relevo
        ' The form's database connection goes through enlace's port, so stopping enlace cuts the
        ' connection of a window that is already open.
        enlace.Arrancar()
        ajustes("PuertoBD") = enlace.Puerto.ToString
        Try
            Using d As New Dialogos
                Dim form = Abrir()
                Rellenar(form, New Date(2026, 3, 5), "r9602", "pt9601-1")
                form.h_normales.Value = 6
                ' Sin red: el enlace se corta y el servidor no se encuentra.
                enlace.Parar()
                ' A host under the reserved .invalid domain never resolves, so the connection
                ' check fails as it would with no network.
                ajustes("PingServidor") = "servidor.invalid"
                Pulsar(form, Keys.F12)
                Esperar(form)
                ' The failed insert is queued under "insertar" in Tools.arrayErrores: one entry
                ' for one picaje.
                Assert.Equal(1, CType(Tools.arrayErrores("insertar"), ArrayList).Count)
                form.Close()
                ' Se avisa de que no se ha podido guardar por falta de conexión.
                Assert.Equal({"Sin internet, compruebe su conexión (Insertar Partes)"}, d.Textos.Select(Function(t) t.Split(":"c)(0)))
            End Using
            ' Nothing reached the table while the connection was down.
            Assert.Equal(0, Picajes(9602, "2026-03-05").Rows.Count)

            ' La cola se vacía cada 2 s cuando vuelve la conexión.
            ajustes("PingServidor") = servidor
            enlace.Arrancar()
            ' cargarTempo starts the queue timer on a fresh Tools. The loop polls every 200 ms,
            ' for up to 20 s, until the row appears.
            Call New Tools().cargarTempo()
            Dim guardado = Picajes(9602, "2026-03-05")
            For i As Integer = 1 To 100
                If guardado.Rows.Count > 0 Then Exit For
                Threading.Thread.Sleep(200)
                guardado = Picajes(9602, "2026-03-05")
            Next
            Assert.Equal(1, guardado.Rows.Count)
            Assert.Equal(6D, CDec(guardado.Rows(0)("horas")))
            Assert.Equal(9603, CInt(guardado.Rows(0)("id_empleado_parte")))
            ' Once the picaje is stored, the "insertar" key is removed from the queue.
            Assert.False(Tools.arrayErrores.ContainsKey("insertar"))
        Finally
            ' Runs even when an assertion fails, so the shared settings and the enlace are always
            ' restored.
            ajustes("PingServidor") = servidor
            ajustes("PuertoBD") = puerto
            enlace.Parar()
        End Try
    End Sub

    ''' <summary>Un picaje de Ana (contrato 9601) con 8 horas normales, sin pasar por la ventana.</summary>
    Private Sub Picaje(id As Integer, dia As String, subasunto As Object, notas As String, Optional parte As Object = Nothing)
        ' Inserts with a fixed id and revision 1 on contract 9601, with 8 normal hours (type 1).
        ' subasunto can be DBNull for a picaje without subasunto, and parte links it to an
        ' existing parte.
        Bd.Ejecutar("INSERT INTO historico_picajes (id_hist_picaje, id_historico_contrato, revision, id_subasunto, f_picaje, observaciones, id_empleado_creacion, fh_creacion_picaje, is_pdte_revisar, origen_picaje, id_parte_hora)
                     VALUES (@p0, 9601, 1, @p1, @p2, @p3, @p4, '2026-03-01 10:00:00', 0, 'Nobita', @p5);
                     INSERT INTO desglose_picaje (id_historico_picaje, id_tipo_hora, horas) VALUES (@p0, 1, 8);", id, subasunto, dia, notas, auth, parte)
    End Sub

    Private Function Modificar(ids As String(), horas As Hashtable, fecha As Date, asunto As String, subasunto As String, notas As String, responsable As String) As NuevoParte_form
        ' The window is never shown; only _miCnf is set before modificarPicaje is called directly.
        Dim form As New NuevoParte_form With {._miCnf = Alertas("1")}
        ' Asunto table mapping PT9601 to its base subasunto 9601.
        Dim asuntos As New Hashtable From {{"PT9601", New Hashtable From {{"id_subasunto", 9601}}}}
        ' Arguments the tests vary: the ids, hours keyed by hour type with "valor" and "grupo",
        ' the date split into day, month and year, asunto and subasunto, notes, the asunto table,
        ' the user and the responsible code.
        form.modificarPicaje(ids.ToList(), horas, fecha.Day, fecha.Month, fecha.Year, "", asunto, subasunto, asunto, notas, 0, New Hashtable, asuntos, auth, True, responsable, "-1")
        Return form
    End Function

    <Fact>
    Public Sub ModificarVariosPicajesSoloVersionaLosQueCambianYConservaSusNotas()
        Picaje(96011, "2026-03-10", 9602, "nota A")
        Picaje(96012, "2026-03-10", 9601, "nota B")
        ' Pasar los dos al subasunto base solo cambia el primero; las notas vacías no se tocan.
        Modificar({"96011", "96012"}, New Hashtable, #2026-03-10#, "PT9601", "0", "", "")
        ' 96011 moves from subasunto 9602 to 9601 and goes to revision 2. 96012 is already in
        ' 9601, so it keeps revision 1 and gets no old version.
        Assert.Equal({2, 1}, {CInt(Bd.Valor("SELECT revision FROM historico_picajes WHERE id_hist_picaje = 96011")), CInt(Bd.Valor("SELECT revision FROM historico_picajes WHERE id_hist_picaje = 96012"))})
        Assert.Equal(0L, CLng(Bd.Valor("SELECT COUNT(*) FROM historico_picajes_versiones_old WHERE id_hist_picaje = 96012")))
        Assert.Equal({"nota A", "nota B"}, {Bd.Valor("SELECT observaciones FROM historico_picajes WHERE id_hist_picaje = 96011"), Bd.Valor("SELECT observaciones FROM historico_picajes WHERE id_hist_picaje = 96012")})
    End Sub

    <Fact>
    Public Sub EditarPicajeSinSubasuntoHorasACeroYCambioDeFechaYResponsable()
        ' Two partes: 96011 for responsible 9603 on the picaje's day, and 96012 for 9601 on the
        ' next day.
        Bd.Ejecutar("INSERT INTO partes_horas (id_parte_hora, fh_parte_hora, id_empleado_parte) VALUES (96011, '2026-03-10', 9603), (96012, '2026-03-11', 9601)")
        Picaje(96013, "2026-03-10", DBNull.Value, "sin subasunto", 96011)
        ' Las horas puestas a cero se borran y dejan versión.
        Modificar({"96013"}, New Hashtable From {{1, New Hashtable From {{"valor", "0"}, {"grupo", 1}}}}, #2026-03-10#, "", "", "sin subasunto", "")
        Assert.Equal(2, CInt(Bd.Valor("SELECT revision FROM historico_picajes WHERE id_hist_picaje = 96013")))
        ' The breakdown has no hours row left, while the revision 1 old version keeps the 8 hours.
        Assert.Null(Bd.Valor("SELECT horas FROM desglose_picaje WHERE id_historico_picaje = 96013"))
        Assert.Equal(8D, CDec(Bd.Valor("SELECT d.horas FROM historico_picajes_versiones_old v JOIN desglose_picaje_versiones_old d ON d.id_historico_picaje_versiones_old = v.id_hist_picaje_versiones_old WHERE v.id_hist_picaje = 96013 AND v.revision = 1")))
        ' Al día siguiente y con Ana de responsable, va al parte que ella ya tiene ese día; la versión guarda el parte de antes.
        Modificar({"96013"}, New Hashtable, #2026-03-11#, "", "", "sin subasunto", "9601")
        Assert.Equal(96012, CInt(Bd.Valor("SELECT id_parte_hora FROM historico_picajes WHERE id_hist_picaje = 96013")))
        Assert.Equal(96011, CInt(Bd.Valor("SELECT id_parte_hora FROM historico_picajes_versiones_old WHERE id_hist_picaje = 96013 AND revision = 2")))
    End Sub

    <Fact>
    Public Sub EdicionDeUnPicajeSinSubasuntoCargaSusDatos()
        Picaje(96014, "2026-03-12", DBNull.Value, "sin subasunto")
        Using d As New Dialogos
            Dim form = Abrir(New List(Of String) From {"96014"})
            ' Notes and the 8 hours are loaded even with no subasunto.
            Assert.Equal({"sin subasunto", "8"}, {form.notas.Text, CDec(form.h_normales.Text).ToString("0")})
            form.Close()
        End Using
    End Sub

    <Fact>
    Public Sub HorasQueNoSonNumeroAvisanYElBotonSigueActivo()
        Using d As New Dialogos
            Dim form = Abrir()
            Rellenar(form, New Date(2026, 3, 13), "r9601", "pt9601-1")
            ' "-" is typed straight into the inner TextBox and cannot be read as a number. Saving
            ' shows one message, writes nothing and leaves the button enabled for another try.
            form.h_normales.Controls.OfType(Of TextBox).Single().Text = "-"
            form.guardar.PerformClick()
            Esperar(form)
            Assert.True(form.guardar.Enabled)
            Assert.Single(d.Textos)
            form.Close()
        End Using
        Assert.Equal(0, Picajes(9601, "2026-03-13").Rows.Count)
    End Sub

    <Fact>
    Public Sub AlPasarDeEneroAFebreroElDiaSeAjustaAlMes()
        Using d As New Dialogos
            Dim form = Abrir()
            Fecha(form, New Date(2026, 1, 31))
            ' Starting from day 31 of January, moving the month up to February makes the form set
            ' the day to 28, the last day of February in a non-leap year.
            form.mes.UpButton()
            Esperar(form)
            Assert.Equal({"28", "2"}, {form.dia.Text, form.mes.Text})
            form.Close()
        End Using
    End Sub

    <Fact>
    Public Sub TipoDeHoraSinCasillaEnLaVentanaNoImpideCargarLas()
        Dim fallos As New List(Of Exception)
        ' Exceptions not caught on the UI thread, such as in completion handlers run by Esperar,
        ' go to Application.ThreadException. This handler records them so they cannot pass unseen.
        Dim apuntar As Threading.ThreadExceptionEventHandler = Sub(o, ev) fallos.Add(ev.Exception)
        ' An hour type whose campo_vista names no control in the window.
        Bd.Ejecutar("INSERT IGNORE INTO tipos_horas (id_tipo_hora, descripcion, campo_vista, id_agrupacion_tipo_hora, orden) VALUES (9699, 'Sin casilla', 'h_inexistente', 1, 99)")
        AddHandler Application.ThreadException, apuntar
        Try
            Using d As New Dialogos
                Dim form = Abrir()
                Assert.Empty(fallos)
                ' Loading must not fail, and the real hour fields stay empty.
                Assert.All({form.h_normales, form.h_extras, form.h_festivos, form.h_vacaciones}, Sub(c) Assert.Equal("", c.Text))
                form.Close()
            End Using
        Finally
            ' Application.ThreadException is shared, so the handler is removed even if the test
            ' fails.
            RemoveHandler Application.ThreadException, apuntar
            Bd.Ejecutar("DELETE FROM tipos_horas WHERE id_tipo_hora = 9699")
        End Try
    End Sub

    ''' <summary>Mensajes de log_picajes que empiezan por el texto dado, en orden.</summary>
    Private Shared Function Logs(inicio As String, Optional esperados As Integer = 0) As String()
        ' Polls every 200 ms, up to 50 times (10 s), until at least esperados messages are found.
        ' With the default 0 it returns after the first query. Sorting by message text gives a
        ' fixed order, not insertion order.
        Dim mensajes As String() = {}
        For i As Integer = 1 To 50
            Threading.Thread.Sleep(200)
            Using c = Bd.Conexion(), cmd As New MySqlConnector.MySqlCommand("SELECT mensaje FROM log_picajes WHERE mensaje LIKE CONCAT(@p0, '%') ORDER BY mensaje", c)
                cmd.Parameters.AddWithValue("@p0", inicio)
                Dim t As New DataTable
                t.Load(cmd.ExecuteReader())
                mensajes = t.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToArray()
            End Using
            If mensajes.Length >= esperados Then Exit For
        Next
        Return mensajes
    End Function

    <Fact>
    Public Sub DosLogsSeguidosDelMismoToolsSeGuardanLosDos()
        ' Removing leftovers before and after keeps earlier runs from adding to the messages
        ' found.
        Bd.Ejecutar("DELETE FROM log_picajes WHERE mensaje LIKE 'Prueba log seguido%'")
        Try
            Dim t As New Tools
            ' Two calls in a row on the same instance must both be stored.
            t.log(auth, "", "Info", "Prueba log seguido 1", "", False)
            t.log(auth, "", "Info", "Prueba log seguido 2", "", False)
            Assert.Equal({"Prueba log seguido 1", "Prueba log seguido 2"}, Logs("Prueba log seguido", 2))
        Finally
            Bd.Ejecutar("DELETE FROM log_picajes WHERE mensaje LIKE 'Prueba log seguido%'")
        End Try
    End Sub

    <Fact>
    Public Sub LogsEnColaTrasUnoQueFallaSeGuardanEnLaPasadaSiguiente()
        Bd.Ejecutar("DELETE FROM log_picajes WHERE mensaje LIKE 'Prueba cola%'")
        Dim t As New Tools
        Try
            ' El primero no cabe en tipo_mensaje (20 caracteres) y la base de datos lo rechaza.
            SyncLock Tools.arrayErrores
                ' The queue is shared with the Tools timer, so it is set under a lock on the same
                ' object. The first entry is rejected by the database, and the second must still
                ' be stored.
                Tools.arrayErrores("logs") = New ArrayList From {
                    "INSERT INTO log_picajes (id_empleado, fh_log, tipo_mensaje, mensaje) VALUES (" & auth & ", NOW(), 'Informacion demasiado larga', 'Prueba cola 1');",
                    "INSERT INTO log_picajes (id_empleado, fh_log, tipo_mensaje, mensaje) VALUES (" & auth & ", NOW(), 'Info', 'Prueba cola 2');"}
            End SyncLock
            ' cargarTempo starts the timer that runs the queue; Logs then waits for one message.
            t.cargarTempo()
            Assert.Equal({"Prueba cola 2"}, Logs("Prueba cola", 1))
        Finally
            ' Reads the private tempo field through reflection and disposes it, stopping the timer
            ' so it does not keep running the queue after the test.
            CType(GetType(Tools).GetField("tempo", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(t), IDisposable).Dispose()
            Bd.Ejecutar("DELETE FROM log_picajes WHERE mensaje LIKE 'Prueba cola%'")
        End Try
    End Sub

    <Fact>
    Public Sub EdicionPreguntaAntesDeBorrarHorasQueLaNuevaFechaNoPermite()
        Picaje(96015, "2026-03-10", 9602, "")
        Using d As New Dialogos
            ' Con la alerta A activa, en fin de semana no se admiten horas normales.
            Dim form = Abrir(New List(Of String) From {"96015"}, Sub(f) f._miCnf("A") = New Hashtable From {{"id_estado_alerta", "2"}, {"alerta", "Alerta A"}})
            ' Moving the picaje to a weekend day makes its 8 normal hours disallowed while alert A
            ' is in state 2, so the window asks before removing them. Contains is used because
            ' other messages may appear too.
            Fecha(form, New Date(2026, 3, 14))
            Assert.Contains("Tienes horas cargadas en tipos de horas no permitidas. Si continuas se borraran. ¿Quieres continuar?", d.Textos)
            form.Close()
        End Using
    End Sub

    ''' <summary>Guarda con F12 el mismo picaje en varias fechas y devuelve los avisos.</summary>
    Private Function GuardarEnFechas(alerta As String, fechas As String(), campo As Func(Of NuevoParte_form, NumericUpDown)) As List(Of String)
        Using d As New Dialogos
            ' Only the chosen alert letter is set to state 4; the others stay at 1.
            Dim form = Abrir(Nothing, Sub(f) f._miCnf(alerta) = New Hashtable From {{"id_estado_alerta", "4"}, {"alerta", "Alerta " & alerta}})
            ' The first date goes through the date fields. All dates are added to listado_fechas
            ' as day/month/year strings, so F12 saves the same picaje on each.
            Rellenar(form, CDate(fechas(0)), "r9601", "pt9601-1")
            form.listado_fechas.Items.AddRange(fechas)
            campo(form).Value = 2
            Pulsar(form, Keys.F12)
            Esperar(form)
            form.Close()
            ' Returning inside Using still disposes the dialog helper, and gives back the messages
            ' shown.
            Return d.Textos
        End Using
    End Function

    <Fact>
    Public Sub AvisosDeHorasAlGuardarEnVariasFechas()
        ' El 10 pasa del máximo del convenio (8 + 2 > 8) y el 11 queda bajo el mínimo (2 < 4): se avisa del exceso.
        Picaje(96016, "2026-03-10", 9602, "")
        ' Convention for centre 9601, day type 1: conventional hours between 4 and 8 on week days
        ' 1 to 5. It is removed in Finally so other tests meet no limits.
        Bd.Ejecutar("INSERT INTO horas_convenio (id_hora_conv, id_centro_trabajo, id_tipo_dia, tipo_agrupacion, hora_min, hora_max, f_ini) VALUES (96011, 9601, 1, 'Convencionales', 4, 8, '2026-01-01');
                     INSERT INTO horas_convenio_dias (id_hora_conv, id_dia_semana) VALUES (96011, 1), (96011, 2), (96011, 3), (96011, 4), (96011, 5)")
        Try
            ' The first date already has 8 hours, so 8 + 2 = 10 passes the maximum of 8. The
            ' second date would have only 2, under the minimum of 4. Only alert C's text is
            ' expected.
            Assert.Equal({"Alerta C"}, GuardarEnFechas("C", {"10/03/2026", "11/03/2026"}, Function(f) f.h_normales))
        Finally
            Bd.Ejecutar("DELETE FROM horas_convenio_dias WHERE id_hora_conv = 96011; DELETE FROM horas_convenio WHERE id_hora_conv = 96011")
        End Try
        ' El sábado 14 ya tiene horas nocturnas en el subasunto: se avisa aunque quede otra fecha por mirar.
        Picaje(96017, "2026-03-14", 9602, "")
        ' Adds a breakdown row of type 6 with 2 hours to the existing picaje.
        Bd.Ejecutar("INSERT INTO desglose_picaje (id_historico_picaje, id_tipo_hora, horas) VALUES (96017, 6, 2)")
        ' Alert F is expected from the first date even though the second date remains to be
        ' checked.
        Assert.Equal({"Alerta F"}, GuardarEnFechas("F", {"14/03/2026", "15/03/2026"}, Function(f) f.h_festivos))
        ' Neither call stored anything on its second date.
        Assert.Equal(0, Picajes(9601, "2026-03-11").Rows.Count + Picajes(9601, "2026-03-15").Rows.Count)
    End Sub
End Class
