Imports System.Reflection
Imports System.Runtime.ExceptionServices

''' <summary>
''' Configuración de alertas y calendarios sobre la empresa 77, su delegación 770
''' y sus centros 7701 y 7702, con el empleado 77001.
''' </summary>
Public Class CalendariosTests
    ''' <summary>
    ''' Employee 77001 is the _auth_id in every window here. It is also expected as the validator
    ''' and as the last modifier in the stored rows.
    ''' </summary>
    Private Const Usuario As Long = 77001
    ''' <summary>
    ''' Every test works on the current year, read once per instance. The calendars window is only
    ''' used after its own year has reached this value.
    ''' </summary>
    Private ReadOnly anyo As Integer = Date.Today.Year
    ''' <summary>
    ''' Holds the first exception thrown by an action run from AlAbrir's timer. The Tick handler
    ''' cannot throw into the test, so SinFallos rethrows it later.
    ''' </summary>
    Private fallo As Exception

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this runs before every test. Children are
    ''' deleted before their parents because the subqueries find holidays and day rows through
    ''' calendarios_base and horas_convenio; deleting a parent first would leave its children
    ''' unreachable. REPLACE then recreates company 77, delegation 770, centres 7701 and 7702 and
    ''' the employee, whatever was there before.
    ''' </summary>
    Public Sub New()
        Bd.Ejecutar("DELETE FROM festivos_convenio WHERE id_centro_trabajo IN (7701, 7702) OR id_calendario_base IN (SELECT id_calendario_base FROM calendarios_base WHERE id_empresa = 77);
            DELETE FROM calendarios_base WHERE id_empresa = 77;
            DELETE FROM horas_convenio_dias WHERE id_hora_conv IN (SELECT id_hora_conv FROM horas_convenio WHERE id_centro_trabajo IN (7701, 7702));
            DELETE FROM horas_convenio WHERE id_centro_trabajo IN (7701, 7702);
            DELETE FROM calendarios_validaciones WHERE id_centro_trabajo IN (7701, 7702);
            REPLACE INTO empresas (id_empresa, empresa, cod_empresa) VALUES (77, 'Empresa calendarios', '77');
            REPLACE INTO delegaciones (id_delegacion, delegacion, id_empresa) VALUES (770, 'Delegación calendarios', 77);
            REPLACE INTO centros_trabajo (id_centro_trabajo, centro_trabajo, cod_empresa, id_delegacion) VALUES (7701, 'Centro origen', '77', 770), (7702, 'Centro destino', '77', 770);
            REPLACE INTO empleados (cod_empleado, nombre, apellidos, nombre_completo) VALUES (@p0, 'Carmen', 'Calendarios', 'CALENDARIOS, CARMEN');", Usuario)
    End Sub

    ''' <summary>Ejecuta accion en el diálogo de tipo T en cuanto el código bajo prueba lo muestra.</summary>
    Private Sub AlAbrir(Of T As Form)(accion As Action(Of T))
        ' The action must run while the code under test is still inside the call that showed the
        ' form, so it is scheduled ahead on a Windows Forms timer. That timer ticks every 50 ms on
        ' the UI thread whenever a message loop runs, such as a dialog's own loop or the DoEvents
        ' in Esperar.
        Dim temporizador As New Timer With {.Interval = 50}
        AddHandler temporizador.Tick,
            Sub()
                Dim f = Application.OpenForms.OfType(Of T).FirstOrDefault(Function(x) x.Visible)
                ' A tick that finds no visible form of type T does nothing and waits for the next
                ' one.
                If f Is Nothing Then Return
                ' The timer is disposed before the action, so the action runs only once even if it
                ' takes longer than a tick or the form stays open.
                temporizador.Dispose()
                Try
                    accion(f)
                Catch ex As Exception
                    ' Only the first failure is kept. Closing the form lets the code that opened
                    ' it go on instead of waiting on a form the action left open.
                    fallo = If(fallo, ex)
                    f.Close()
                End Try
            End Sub
        temporizador.Start()
    End Sub

    Private Sub SinFallos()
        ' Capture keeps the original stack trace when the exception is thrown again on the test's
        ' thread.
        If fallo IsNot Nothing Then ExceptionDispatchInfo.Capture(fallo).Throw()
    End Sub

    ''' <summary>
    ''' Pumps messages while waiting so timers and background-worker completions can run. After 30
    ''' seconds it gives up and fails by asserting the condition once more.
    ''' </summary>
    Private Shared Sub Esperar(condicion As Func(Of Boolean))
        Dim fin = Now.AddSeconds(30)
        While Not condicion() AndAlso Now < fin
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Assert.True(condicion(), "No se cumplió la condición esperada")
    End Sub

    Private Shared Sub Invocar(objeto As Object, metodo As String, argumento As EventArgs)
        Dim tipo = objeto.GetType()
        ' DeclaredOnly looks at one type at a time, so the search climbs from the runtime type to
        ' the first type that declares the non-public method. Invoking that MethodInfo still runs
        ' the most derived override.
        While tipo.GetMethod(metodo, BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.DeclaredOnly) Is Nothing
            tipo = tipo.BaseType
        End While
        tipo.GetMethod(metodo, BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.DeclaredOnly).Invoke(objeto, {argumento})
    End Sub

    Private Shared Sub PulsarDia(calendario As Pabo.Calendar.MonthCalendar, dia As Date)
        ' Reads the private field VB keeps for the DayClick event and calls its delegate directly,
        ' so the form's handler receives the day without hit-testing a real click. The date is
        ' sent as a short date string, as OnMouseClick sends it.
        Dim evento = CType(GetType(Pabo.Calendar.MonthCalendar).GetField("DayClickEvent", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(calendario), [Delegate])
        evento.DynamicInvoke(calendario, New Pabo.Calendar.DayClickEventArgs(dia.ToShortDateString()))
    End Sub

    Private Shared Function Fila(grid As DataGridView, columna As Integer, valor As Object) As Integer
        ' Compares as text, so an Integer such as 7701 matches a cell holding 7701 as a String or
        ' a Long. First throws when no row matches.
        Return grid.Rows.Cast(Of DataGridViewRow).First(Function(r) r.Cells(columna).Value.ToString() = valor.ToString()).Index
    End Function

    ''' <summary>Abre la ventana de calendarios desde la ventana principal y ejecuta accion en ella.</summary>
    Private Sub EnCalendarios(accion As Action(Of ReformaCalendario_form))
        ' The main window is never shown; its calendars button is clicked through OnClick. AlAbrir
        ' is armed before the click, so the timer is already waiting when ReformaCalendario_form
        ' appears.
        Dim inicio As New Inicio_form With {._auth_id = Usuario, .empresa_sel = "77"}
        AlAbrir(Of ReformaCalendario_form)(
            Sub(f)
                ' The window counts as loaded once its year is the current one and the centres
                ' grid has its 13 columns.
                Esperar(Function() f.anyo_sel = anyo.ToString() AndAlso f.grid_calendarios_centros.Columns.Count = 13)
                accion(f)
                f.Close()
            End Sub)
        Invocar(inicio.bt_calendarios, "OnClick", EventArgs.Empty)
        inicio.Dispose()
        ' Failures caught inside the action are rethrown only here, after the window has closed
        ' and the main window has been disposed.
        SinFallos()
    End Sub

    ''' <summary>Color con el que el calendario pinta el día.</summary>
    Private Shared Function ColorDia(calendario As Pabo.Calendar.MonthCalendar, dia As Date) As Color
        ' Raises DayQueryInfo with a fresh DateItem, as painting does, and returns the background
        ' the form's handler set. It returns Color.Empty if the handler set none; OwnerDraw is not
        ' checked.
        Dim evento = CType(GetType(Pabo.Calendar.MonthCalendar).GetField("DayQueryInfoEvent", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(calendario), [Delegate])
        Dim args As New Pabo.Calendar.DayQueryInfoEventArgs(dia, New Pabo.Calendar.DateItem)
        evento.DynamicInvoke(calendario, args)
        Return args.Info.BackColor1
    End Function

    Private Function Detalles(centro As String, id_base As Object, base_text As String) As ReformaCalendarioDetalles
        ' Sets on the details window the fields the calendars window would pass. A centre without
        ' a base is opened with id_base 0 and base text "0".
        Dim det As New ReformaCalendarioDetalles With {._auth_id = Usuario, ._id_empresa = "77", ._centro_sel_title = "Calendario " & centro,
            ._centro_sel_id = centro, ._anyo_sel = anyo, ._id_base = id_base, ._is_base = 0, ._base_text = base_text}
        det.Show()
        ' The details window is used only after both of its background workers have finished.
        Esperar(Function() Not det.BackgroundWorker1.IsBusy AndAlso Not det.BackgroundWorker2.IsBusy)
        Return det
    End Function

    ''' <summary>
    ''' Adds one period from 1 January with equal minimum and maximum hours. For example,
    ''' Periodo(det, 1, "Convencionales", 8) is later stored as type 1, Convencionales, 8.00,
    ''' starting 1 January, with five linked days.
    ''' </summary>
    Private Sub Periodo(det As ReformaCalendarioDetalles, tipoDia As Integer, tipoHora As String, horas As Decimal)
        det.combo_tipos_dias.SelectedValue = tipoDia
        det.combo_tipos_horas.SelectedValue = tipoHora
        det.f_ini_periodo.Value = New Date(anyo, 1, 1)
        det.min.Value = horas
        det.max.Value = horas
        det.anadir_periodo.PerformClick()
    End Sub

    <Fact>
    Public Sub ConfiguracionGuardaElNivelDeAlertaYLaVentanaPrincipalLoRecarga()
        ' Gives the user the three permissions, delegation 770 as default and delegation 780 of
        ' company 78 as a second one. Asunto 7700 starts with mtto_nobita 1.
        Bd.Ejecutar("DELETE FROM empleados_estados_alertas_picajes WHERE cod_empleado = @p0;
            DELETE FROM permission_user WHERE user_id = @p0;
            INSERT INTO permission_user (permission_id, user_id) SELECT id, @p0 FROM permissions WHERE slug IN ('_modificar_estado_alertas', 'a1', 'a4');
            DELETE FROM relacion_empleado_delegacion WHERE cod_empleado = @p0;
            REPLACE INTO empresas (id_empresa, empresa, cod_empresa) VALUES (78, 'Otra empresa', '78');
            REPLACE INTO delegaciones (id_delegacion, delegacion, id_empresa) VALUES (780, 'Otra delegación', 78);
            INSERT INTO relacion_empleado_delegacion (cod_empleado, id_delegacion, is_predeterminada) VALUES (@p0, 770, 1), (@p0, 780, 0);
            DELETE FROM subasuntos WHERE id_asunto = 7700;
            REPLACE INTO asuntos (id_asunto, asunto, estado_asunto_libro, mtto_nobita, id_delegacion_libro_asuntos) VALUES (7700, 'CAL-7700', 'Picaje de Horas', 1, 770);
            INSERT INTO subasuntos (id_asunto, subasunto, nombre_subasunto) VALUES (7700, 0, 'Base');", Usuario)
        Dim inicio As New Inicio_form With {._auth_id = Usuario}
        Dim d As New Dialogos
        inicio.getAlertas()
        ' Opening configuration must select company 77, the one of the default delegation, and
        ' leave no loading window open.
        Invocar(inicio.bt_configuracion, "OnClick", EventArgs.Empty)
        Dim cnf = Application.OpenForms.OfType(Of configuracion_form).Last()
        Assert.Empty(Application.OpenForms.OfType(Of ventanaLoad))
        Assert.Equal("77", inicio.empresa_sel)

        Esperar(Function() cnf.asuntos_mtto.Rows.Count > 0)
        cnf.TabControl1.SelectedIndex = 1
        ' The checkbox cell in column 0 of the row whose column 4 holds asunto 7700.
        Dim mtto = cnf.asuntos_mtto(0, Fila(cnf.asuntos_mtto, 4, 7700))
        ' Cada pulsación en la casilla, que muestra lo guardado, guarda lo contrario.
        For Each guardado In {1, 0, 1}
            Assert.Equal(guardado = 1, mtto.EditedFormattedValue)
            ' A point 25 by 10 pixels inside the cell's displayed rectangle, used for the whole
            ' down, up and click sequence.
            Dim centro = cnf.asuntos_mtto.GetCellDisplayRectangle(0, mtto.RowIndex, False).Location + New Size(25, 10)
            For Each evento In {"OnMouseDown", "OnMouseUp", "OnMouseClick"}
                Invocar(cnf.asuntos_mtto, evento, New MouseEventArgs(MouseButtons.Left, 1, centro.X, centro.Y, 0))
            Next
            ' Worked through the loop: the box shows 1 and a click stores 0, then it shows 0 and a
            ' click stores 1, then it shows 1 and a click stores 0.
            Assert.Equal(1 - guardado, CInt(Bd.Valor("SELECT mtto_nobita FROM asuntos WHERE id_asunto = 7700")))
        Next

        ' The configuration window's company combo writes straight to the main window's
        ' empresa_sel. The calendars window opened from here must then use company 78.
        cnf.empresa_combo.SelectedValue = "78"
        Assert.Equal("78", inicio.empresa_sel)
        AlAbrir(Of ReformaCalendario_form)(
            Sub(f)
                Esperar(Function() f.anyo_sel = anyo.ToString())
                Assert.Equal("78", f._id_empresa)
                f.Close()
            End Sub)
        Invocar(cnf.ir_calendarios, "OnClick", EventArgs.Empty)
        SinFallos()

        ' Column 3 of alert A's row takes state 4. F12 must save it to the database, update the
        ' main window's _miCnf and hide the configuration window.
        cnf.grid_alertas.Rows(Fila(cnf.grid_alertas, 4, "A")).Cells(3).Value = 4
        Invocar(cnf, "OnKeyDown", New KeyEventArgs(Keys.F12))
        Assert.Equal(4, CInt(Bd.Valor("SELECT id_estado_alerta FROM empleados_estados_alertas_picajes WHERE cod_empleado = @p0 AND cod_alerta = 'A'", Usuario)))
        Assert.Equal("4", inicio._miCnf("A")("id_estado_alerta"))
        Assert.False(cnf.Visible)
        inicio.Dispose()
        d.Dispose()
        ' If the assertion fails, its message lists the texts joined by "|".
        Assert.True(d.Textos.Count = 0, String.Join("|", d.Textos))
    End Sub

    <Fact>
    Public Sub ComprobarAlertasYValidarUnCentro()
        ' La validación del año anterior no cuenta para este.
        Bd.Ejecutar("INSERT INTO calendarios_validaciones (id_centro_trabajo, anyo, cod_empleado_valida, fh_validacion) VALUES (7701, @p0, @p1, NOW())", anyo - 1, Usuario)
        Using d As New Dialogos
            EnCalendarios(
                Sub(f)
                    Dim g = f.grid_calendarios_centros
                    ' Before any check, column 8 of centre 7701 shows "..." and column 9 is empty.
                    Assert.Equal({"...", ""}, {g.Rows(Fila(g, 0, 7701)).Cells(8).Value, g.Rows(Fila(g, 0, 7701)).Cells(9).Value})
                    f.comprobarAlertas.PerformClick()
                    ' Sin calendario base (1), sin festivos del centro ni de exceso de jornada (2), sin ninguno
                    ' de los cinco tipos de horas (5), días sin horario (1).
                    Assert.Equal("9", g.Rows(Fila(g, 0, 7701)).Cells(8).Value)
                    ' The first click on column 12 validates the centre and puts the validator's
                    ' name in column 9. The second click only gives "Ya está validado" and adds no
                    ' row, so one validation remains for this year.
                    Invocar(g, "OnCellContentClick", New DataGridViewCellEventArgs(12, Fila(g, 0, 7701)))
                    Assert.Equal("CALENDARIOS, CARMEN", g.Rows(Fila(g, 0, 7701)).Cells(9).Value)
                    Invocar(g, "OnCellContentClick", New DataGridViewCellEventArgs(12, Fila(g, 0, 7701)))
                End Sub)
            Assert.Equal({"Ya está validado"}, d.Textos)
        End Using
        Assert.Equal(1, CInt(Bd.Valor("SELECT COUNT(*) FROM calendarios_validaciones WHERE id_centro_trabajo = 7701 AND anyo = @p0 AND cod_empleado_valida = @p1", anyo, Usuario)))
    End Sub

    <Fact>
    Public Sub CalendarioBaseYDeCentroConFestivosYPeriodos()
        Using d As New Dialogos
            EnCalendarios(
                Sub(f)
                    ' Nested AlAbrir: the base details window opens from inside the calendars
                    ' window's action, through the click on column 4 of the base grid's first row,
                    ' and is armed before that click.
                    AlAbrir(Of ReformaCalendarioDetalles)(
                        Sub(det)
                            PulsarDia(det.MonthCalendar1, New Date(anyo, 1, 1))
                            PulsarDia(det.MonthCalendar12, New Date(anyo, 12, 25))
                            det.guardar_calendario.PerformClick()
                        End Sub)
                    Invocar(f.grid_calendario_base, "OnCellContentClick", New DataGridViewCellEventArgs(4, 0))
                    ' With 1 January and 25 December saved, column 2 of the base row reads "2".
                    Assert.Equal("2", f.grid_calendario_base.Rows(0).Cells(2).Value.ToString())

                    AlAbrir(Of ReformaCalendarioDetalles)(
                        Sub(det)
                            ' This details window comes from column 10 of centre 7701 and is used
                            ' only after its workers are done.
                            Esperar(Function() Not det.BackgroundWorker1.IsBusy AndAlso Not det.BackgroundWorker2.IsBusy)
                            det.combo_bases.SelectedIndex = det.combo_bases.FindStringExact("Empresa calendarios")
                            PulsarDia(det.MonthCalendar3, New Date(anyo, 3, 19))
                            ' With radio_exceso checked, the next marked day is stored as type 3
                            ' instead of type 2, as the checks below expect for 14 August and 19
                            ' March.
                            det.radio_exceso.Checked = True
                            PulsarDia(det.MonthCalendar8, New Date(anyo, 8, 14))
                            Periodo(det, 1, "Convencionales", 8)
                            Periodo(det, 2, "Extras", 4)
                            Assert.Equal(2, det.grid_horario.Rows.Count)
                            ' Column 7 on the weekend period removes it, leaving only the weekday
                            ' period to save.
                            Invocar(det.grid_horario, "OnCellContentClick", New DataGridViewCellEventArgs(7, Fila(det.grid_horario, 2, "Fin de semana")))
                            Assert.Equal(1, det.grid_horario.Rows.Count)
                            det.guardar_calendario.PerformClick()
                        End Sub)
                    Dim g = f.grid_calendarios_centros
                    Invocar(g, "OnCellContentClick", New DataGridViewCellEventArgs(10, Fila(g, 0, 7701)))
                    Dim r = g.Rows(Fila(g, 0, 7701))
                    ' After the save, columns 4 to 6 of centre 7701 must show the chosen base,
                    ' then 1 and 1.
                    Assert.Equal({"Empresa calendarios", "1", "1"}, {r.Cells(4).Value.ToString(), r.Cells(5).Value.ToString(), r.Cells(6).Value.ToString()})
                End Sub)
            Assert.True(d.Textos.Count = 0, String.Join("|", d.Textos))
        End Using
        Dim id_base = Bd.Valor("SELECT id_calendario_base FROM calendarios_base WHERE id_empresa = 77 AND anyo = @p0", anyo)
        ' Base holidays are type 1 with no centre, while the centre's own days point to the same
        ' base id.
        Assert.Equal(2, CInt(Bd.Valor("SELECT COUNT(*) FROM festivos_convenio WHERE id_calendario_base = @p0 AND id_tipo_festivo = 1 AND id_centro_trabajo IS NULL AND fecha IN (@p1, @p2)", id_base, New Date(anyo, 1, 1), New Date(anyo, 12, 25))))
        Assert.Equal(New Date(anyo, 3, 19), CDate(Bd.Valor("SELECT fecha FROM festivos_convenio WHERE id_centro_trabajo = 7701 AND id_tipo_festivo = 2 AND id_calendario_base = @p0", id_base)))
        Assert.Equal(New Date(anyo, 8, 14), CDate(Bd.Valor("SELECT fecha FROM festivos_convenio WHERE id_centro_trabajo = 7701 AND id_tipo_festivo = 3 AND id_calendario_base = @p0", id_base)))
        ' Only one period is expected, linked to five week days; each period gives its own row
        ' through GROUP BY.
        Assert.Equal("1|Convencionales|8.00|" & anyo & "-01-01|5", Bd.Valor("SELECT CONCAT_WS('|', h.id_tipo_dia, h.tipo_agrupacion, h.hora_max, h.f_ini, COUNT(*)) FROM horas_convenio h JOIN horas_convenio_dias d ON d.id_hora_conv = h.id_hora_conv WHERE h.id_centro_trabajo = 7701 GROUP BY h.id_hora_conv"))
    End Sub

    <Fact>
    Public Sub FinalizarUnPeriodoDesdeLaColumnaFinalizar()
        ' An Extras period for weekend days from 1 January with no end; column 8 of its row later
        ' ends it.
        Bd.Ejecutar("INSERT INTO horas_convenio (id_centro_trabajo, id_tipo_dia, tipo_agrupacion, hora_min, hora_max, f_ini) VALUES (7701, 2, 'Extras', 0, 4, @p0)", New Date(anyo, 1, 1))
        Dim det As New ReformaCalendarioDetalles With {._auth_id = Usuario, ._id_empresa = "77", ._centro_sel_title = "Calendario Centro origen",
            ._centro_sel_id = "7701", ._anyo_sel = anyo, ._id_base = 0, ._is_base = 0, ._base_text = "0"}
        Using d As New Dialogos
            det.Show()
            Esperar(Function() Not det.BackgroundWorker1.IsBusy AndAlso Not det.BackgroundWorker2.IsBusy)
            AlAbrir(Of ventanaFinalizarPeriodo)(
                Sub(v)
                    v.fecha.Value = New Date(anyo, 6, 30)
                    v.aceptar.PerformClick()
                End Sub)
            ' Column 8 opens ventanaFinalizarPeriodo, where 30 June is set as the end. The grid's
            ' column 1 then shows that date, and the stored row names the user as its modifier.
            Invocar(det.grid_horario, "OnCellContentClick", New DataGridViewCellEventArgs(8, 0))
            SinFallos()
            Assert.Equal(New Date(anyo, 6, 30), CDate(det.grid_horario.Rows(0).Cells(1).Value))
            det.Close()
            Assert.True(d.Textos.Count = 0, String.Join("|", d.Textos))
        End Using
        Assert.Equal(CStr(Usuario), Bd.Valor("SELECT cod_empleado_mod FROM horas_convenio WHERE id_centro_trabajo = 7701").ToString())
    End Sub

    <Fact>
    Public Sub CopiarElCalendarioDeUnCentroAOtroDeLaEmpresa()
        ' Centre 7701 gets 15 May as type 2, 8 September as type 3 and a weekday period. Centre
        ' 7702 starts with only 1 April, so equal rows after the copy show that copying replaces
        ' what the target had.
        Bd.Ejecutar("INSERT INTO calendarios_base (id_empresa, anyo) VALUES (77, @p0);
            INSERT INTO festivos_convenio (fecha, id_centro_trabajo, id_calendario_base, id_tipo_festivo) VALUES
                (@p1, 7701, LAST_INSERT_ID(), 2), (@p2, 7701, LAST_INSERT_ID(), 3), (@p3, 7702, LAST_INSERT_ID(), 2);
            INSERT INTO horas_convenio (id_centro_trabajo, id_tipo_dia, tipo_agrupacion, hora_min, hora_max, f_ini) VALUES (7701, 1, 'Convencionales', 8, 8, @p1);
            INSERT INTO horas_convenio_dias (id_hora_conv, id_dia_semana) SELECT LAST_INSERT_ID(), id_dia_semana FROM dias_semana WHERE id_tipo_dia = 1;",
            anyo, New Date(anyo, 5, 15), New Date(anyo, 9, 8), New Date(anyo, 4, 1))
        Using d As New Dialogos
            EnCalendarios(
                Sub(f)
                    AlAbrir(Of ventanaCopiarcalendario)(
                        Sub(v)
                            ' The copy dialog, opened from column 11 of centre 7701, names the
                            ' source centre and year; 7702 is chosen as the target.
                            Assert.Equal("Calendario Centro origen " & anyo, v.titulo.Text)
                            v.combo_centros.SelectedValue = 7702
                            v.aceptar.PerformClick()
                        End Sub)
                    Dim g = f.grid_calendarios_centros
                    Invocar(g, "OnCellContentClick", New DataGridViewCellEventArgs(11, Fila(g, 0, 7701)))
                    Dim r = g.Rows(Fila(g, 0, 7702))
                    Assert.Equal({"Empresa calendarios", "1", "1"}, {r.Cells(4).Value.ToString(), r.Cells(5).Value.ToString(), r.Cells(6).Value.ToString()})
                End Sub)
            Assert.True(d.Textos.Count = 0, String.Join("|", d.Textos))
        End Using
        Dim festivos = "SELECT GROUP_CONCAT(fecha, id_tipo_festivo, id_calendario_base ORDER BY fecha) FROM festivos_convenio WHERE id_centro_trabajo = @p0"
        ' GROUP_CONCAT joins each centre's dates, types and base ids in date order, so equal
        ' strings mean the same days under the same base.
        Assert.Equal(Bd.Valor(festivos, 7701), Bd.Valor(festivos, 7702))
        Dim periodos = "SELECT GROUP_CONCAT(h.id_tipo_dia, h.tipo_agrupacion, h.hora_min, h.f_ini, d.id_dia_semana ORDER BY d.id_dia_semana) FROM horas_convenio h JOIN horas_convenio_dias d ON d.id_hora_conv = h.id_hora_conv WHERE h.id_centro_trabajo = @p0"
        Assert.Equal(Bd.Valor(periodos, 7701), Bd.Valor(periodos, 7702))
    End Sub

    <Fact>
    Public Sub TotalDeHorasDelCentroConHorasExtrasDeFinDeSemana()
        ' A one-hour Extras period on weekend days from 1 January, so column 7's total must equal
        ' the number of weekend dates in fechas for the year. With 104 such dates, the total is
        ' 104.
        Bd.Ejecutar("INSERT INTO horas_convenio (id_centro_trabajo, id_tipo_dia, tipo_agrupacion, hora_min, hora_max, f_ini) VALUES (7701, 2, 'Extras', 1, 1, @p0)", New Date(anyo, 1, 1))
        Dim findes = CInt(Bd.Valor("SELECT COUNT(*) FROM fechas f JOIN dias_semana d ON d.id_dia_semana = f.id_dia_semana WHERE d.id_tipo_dia = 2 AND YEAR(f.fecha) = @p0", anyo))
        EnCalendarios(
            Sub(f)
                Dim g = f.grid_calendarios_centros
                Assert.Equal(CDec(findes), CDec(g.Rows(Fila(g, 0, 7701)).Cells(7).Value))
            End Sub)
    End Sub

    <Fact>
    Public Sub FestivosQueSeQuitanYSeVuelvenAPonerCambioDeBaseYPeriodoSinDias()
        ' A base with 1 January as type 1, and 19 March as centre 7701's own type 2 day.
        Bd.Ejecutar("INSERT INTO calendarios_base (id_empresa, anyo) VALUES (77, @p0);
            INSERT INTO festivos_convenio (fecha, id_centro_trabajo, id_calendario_base, id_tipo_festivo) VALUES
                (@p1, NULL, LAST_INSERT_ID(), 1), (@p2, 7701, LAST_INSERT_ID(), 2);", anyo, New Date(anyo, 1, 1), New Date(anyo, 3, 19))
        Dim id_base = Bd.Valor("SELECT id_calendario_base FROM calendarios_base WHERE id_empresa = 77 AND anyo = @p0", anyo)
        Using d As New Dialogos
            ' Un festivo cargado que se quita y se vuelve a poner sigue guardado; un periodo de fin de
            ' semana sin días marcados se añade.
            Dim det = Detalles("7701", id_base, "Empresa calendarios")
            ' Two clicks on a loaded day take it off and put it back. It must end up saved once,
            ' neither deleted nor doubled.
            PulsarDia(det.MonthCalendar3, New Date(anyo, 3, 19))
            PulsarDia(det.MonthCalendar3, New Date(anyo, 3, 19))
            ' All five weekday boxes are unchecked before the weekend period is added.
            For Each dia In {det.check_l, det.check_m, det.check_x, det.check_j, det.check_v}
                dia.Checked = False
            Next
            Periodo(det, 2, "Extras", 4)
            Assert.Equal(1, det.grid_horario.Rows.Count)
            det.guardar_calendario.PerformClick()

            ' Al cambiar de calendario base se ven solo sus festivos y el festivo añadido antes se guarda.
            det = Detalles("7702", 0, "0")
            ' 1 April is marked while the centre has no base; it is saved later under the base
            ' chosen afterwards.
            PulsarDia(det.MonthCalendar4, New Date(anyo, 4, 1))
            det.combo_bases.SelectedIndex = det.combo_bases.FindStringExact("Empresa calendarios")
            ' Choosing the base shows its 1 January in LightCoral, and choosing the empty entry
            ' takes that colour away again.
            Assert.Equal(Color.LightCoral, ColorDia(det.MonthCalendar1, New Date(anyo, 1, 1)))
            det.combo_bases.SelectedIndex = det.combo_bases.FindStringExact("")
            Assert.NotEqual(Color.LightCoral, ColorDia(det.MonthCalendar1, New Date(anyo, 1, 1)))
            det.combo_bases.SelectedIndex = det.combo_bases.FindStringExact("Empresa calendarios")
            det.guardar_calendario.PerformClick()
            Assert.True(d.Textos.Count = 0, String.Join("|", d.Textos))
        End Using
        Assert.Equal(1, CInt(Bd.Valor("SELECT COUNT(*) FROM festivos_convenio WHERE id_centro_trabajo = 7701 AND id_tipo_festivo = 2 AND fecha = @p0", New Date(anyo, 3, 19))))
        ' The day marked before any base was chosen is stored under the id of the base selected at
        ' save time.
        Assert.Equal(1, CInt(Bd.Valor("SELECT COUNT(*) FROM festivos_convenio WHERE id_centro_trabajo = 7702 AND id_tipo_festivo = 2 AND id_calendario_base = @p0 AND fecha = @p1", id_base, New Date(anyo, 4, 1))))
    End Sub
End Class
