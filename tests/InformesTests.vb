Imports System.IO
Imports ControlDeHoras

''' <summary>
''' Cada informe se genera con GenerarInforme tal como lo llama la ventana de informes, sobre datos
''' propios (empresa 9101, marzo de 2019), y se comprueba una cifra en el libro guardado.
''' </summary>
Public Class InformesTests
    ''' <summary>
    ''' Usuario is passed to every GenerarInforme as the next-to-last argument and matches
    ''' cod_empleado 91001, the "Usuario Informes" row inserted below. Empresa is passed last and
    ''' matches id_empresa 9101.
    ''' </summary>
    Private Const Usuario As String = "91001"
    Private Const Empresa As String = "9101"

    ''' <summary>
    ''' The shared constructor runs once, before any test here uses the class. It first deletes the
    ''' rows a previous run may have left, children before parents, and then inserts the fixture.
    ''' Employee 91002 has contract 91001 at centre 9101 with an 8-hour agreement for days 1–5 and
    ''' costs of 10/15/20 per hour. It has two clock entries: Monday 4 March with 8 type-1 hours,
    ''' flagged for review with a note, and Tuesday 5 March with 8 type-1 and 2 type-2 hours.
    ''' </summary>
    Shared Sub New()
        Bd.Ejecutar("DELETE FROM desglose_picaje WHERE id_historico_picaje IN (91001, 91002, 91003);
            DELETE FROM historico_picajes WHERE id_hist_picaje IN (91001, 91002, 91003);
            DELETE FROM empresas WHERE id_empresa IN (9101, 9102, 9103); DELETE FROM delegaciones WHERE id_delegacion IN (9101, 9103);
            DELETE FROM relacion_empleado_delegacion WHERE cod_empleado = 91001; DELETE FROM empleados WHERE cod_empleado IN (91001, 91002);
            DELETE FROM centros_trabajo WHERE id_centro_trabajo = 9101; DELETE FROM cuentas_cotizacion WHERE id_cuenta_cotizacion = 9101;
            DELETE FROM centros_cotizacion WHERE id_centro_cotizacion = 9101; DELETE FROM historico_contratos WHERE id_historico_contrato IN (91001, 91003);
            DELETE FROM contratos_centros_trabajo WHERE id_historico_contrato = 91001; DELETE FROM historico_contratos_condiciones WHERE id_historico_contrato IN (91001, 91003);
            DELETE FROM historico_condicionesPeriodos_defecto WHERE f_inicio = '2019-03-01' AND f_fin = '2019-03-31';
            DELETE FROM asuntos WHERE id_asunto = 9101; DELETE FROM subasuntos WHERE id_subasunto = 9101;
            DELETE FROM horas_convenio WHERE id_hora_conv = 91001; DELETE FROM horas_convenio_dias WHERE id_hora_conv = 91001;
            INSERT INTO empresas (id_empresa, empresa, cod_empresa) VALUES (9101, 'Empresa Informes', 'INF91');
            INSERT INTO delegaciones (id_delegacion, delegacion, id_empresa) VALUES (9101, 'Delegación Informes', 9101);
            INSERT INTO relacion_empleado_delegacion (cod_empleado, id_delegacion) VALUES (91001, 9101);
            INSERT INTO empleados (cod_empleado, nombre, apellidos, cod_RRHH) VALUES (91001, 'Usuario', 'Informes', 'R91001'), (91002, 'Ana', 'Pruebas Informe', 'R91002');
            INSERT INTO centros_trabajo (id_centro_trabajo, centro_trabajo, cod_ct_asesoria, cod_empresa, id_delegacion) VALUES (9101, 'Centro Informes', 'CTI1', 'INF91', 9101);
            INSERT INTO cuentas_cotizacion (id_cuenta_cotizacion, cuenta_cotizacion, id_empresa, id_delegacion) VALUES (9101, 'CC Informes', 9101, 9101);
            INSERT INTO centros_cotizacion (id_centro_cotizacion, centro_cotizacion, cod_empresa, id_cuenta_cotizacion) VALUES (9101, 'Cotización Informes', 'INF91', 9101);
            INSERT INTO historico_contratos (id_historico_contrato, cod_empleado, f_alta, porcentaje_jornada, id_centro_cotizacion, id_contrato, d_i, h) VALUES (91001, 91002, '2019-01-01', 100, 9101, 'C1', 'D', 'H');
            INSERT INTO horas_convenio (id_hora_conv, id_centro_trabajo, id_tipo_dia, tipo_agrupacion, hora_min, hora_max, f_ini) VALUES (91001, 9101, 1, 'Convencionales', 8, 8, '2019-01-01');
            INSERT INTO horas_convenio_dias (id_hora_conv, id_dia_semana) VALUES (91001, 1), (91001, 2), (91001, 3), (91001, 4), (91001, 5);
            INSERT INTO contratos_centros_trabajo (id_historico_contrato, id_centro_trabajo, f_inicio) VALUES (91001, 9101, '2019-01-01');
            INSERT INTO historico_contratos_condiciones (id_historico_contrato, f_ini_condicion, coste_hn, coste_hen, coste_hef) VALUES (91001, '2019-01-01', 10, 15, 20);
            INSERT INTO asuntos (id_asunto, asunto, estado_asunto_libro, is_permitido_picar_horas, id_delegacion_libro_asuntos) VALUES (9101, 'INF9101', 'Picaje de Horas', 1, 9101);
            INSERT INTO subasuntos (id_subasunto, id_asunto, subasunto) VALUES (9101, 9101, 0);
            INSERT INTO historico_picajes (id_hist_picaje, id_historico_contrato, id_subasunto, f_picaje, observaciones, id_empleado_creacion, fh_creacion_picaje, is_pdte_revisar) VALUES
                (91001, 91001, 9101, '2019-03-04', 'Revisar parte', 91001, NOW(), 1), (91002, 91001, 9101, '2019-03-05', NULL, 91001, NOW(), 0);
            INSERT INTO desglose_picaje (id_historico_picaje, id_tipo_hora, horas) VALUES (91001, 1, 8), (91002, 1, 8), (91002, 2, 2);")
    End Sub

    ''' <summary>
    ''' Genera un informe con lo que marcaría la ventana (cuenta, centro, empleado y asunto propios),
    ''' acepta el nombre que ofrece la pregunta del fichero y devuelve la ruta del libro guardado.
    ''' </summary>
    Private Function Generar(nombre As String, ejecutar As Func(Of GenerarInforme, String), Optional opciones As String = "",
                             Optional hasta As String = "2019-03-05", Optional carpeta As String = "Cybenor", Optional desde As String = "2019-03-04") As String
        ' The workbook lands in MyDocuments\carpeta\Informes\nombre.xlsx. It is deleted first so
        ' the cells asserted afterwards can only come from this run.
        Dim ruta As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), carpeta, "Informes", nombre & ".xlsx")
        File.Delete(ruta)
        ' The four one-element lists select the fixture's own account, centre, employee and
        ' subject. Each character of opciones becomes a one-letter option: "C" gives {"C"}, and ""
        ' gives an empty list.
        Dim informe As New GenerarInforme(nombre, desde, hasta, New ArrayList From {9101}, New ArrayList From {9101}, New ArrayList From {91002},
                                          New ArrayList From {9101}, New ArrayList(opciones.ToCharArray().Select(Function(c) CStr(c)).ToList()), Usuario, Empresa)
        ' Both helpers must be running before ejecutar, because the file-name prompt and any
        ' MsgBox are modal and block this thread. Their timers fire inside those dialogs' message
        ' loops. Using disposes them, so they stop acting once the report returns.
        Using nombres As New AceptarNombre, avisos As New Dialogos
            ' A report generated with data returns "0". Because no MsgBox may appear, an error
            ' message or "No hay datos que mostrar" would also fail the test.
            Assert.Equal("0", ejecutar(informe))
            Assert.Empty(avisos.Textos)
        End Using
        Return ruta
    End Function

    ''' <summary>
    ''' Celda opens the saved workbook with ClosedXML and returns numeric cells as Double, which is
    ''' why the tests compare against 16.0 and not 16. Any other cell comes back as its text. Using
    ''' closes the workbook file again.
    ''' </summary>
    Private Function Celda(ruta As String, hoja As String, direccion As String) As Object
        Using libro As New ClosedXML.Excel.XLWorkbook(ruta)
            Dim valor = libro.Worksheet(hoja).Cell(direccion).Value
            If valor.IsNumber Then Return valor.GetNumber()
            Return valor.ToString()
        End Using
    End Function

    <Fact>
    Public Sub TotalHorasOperariosPorCentro()
        ' D7 holds the type-1 hours of both days: 8 on the 4th plus 8 on the 5th gives 16.
        Dim ruta = Generar("operarios", Function(i) i.Generar_operariosCentro())
        Assert.Equal("Centro Informes", Celda(ruta, "Horas operarios por centro", "A4"))
        Assert.Equal(16.0, Celda(ruta, "Horas operarios por centro", "D7"))
    End Sub

    <Fact>
    Public Sub NominasYFiniquitos()
        ' The employee row shows her RRHH code, then her surnames and name in upper case. C5 holds
        ' the 16 type-1 hours and C6 the 2 type-2 hours.
        Dim ruta = Generar("nominas", Function(i) i.Generar_horasCentro())
        Assert.Equal("R91002 PRUEBAS INFORME, ANA", Celda(ruta, "Resumen por centro", "A4"))
        Assert.Equal(16.0, Celda(ruta, "Resumen por centro", "C5"))
        Assert.Equal(2.0, Celda(ruta, "Resumen por centro", "C6"))
    End Sub

    ''' <summary>
    ''' Con finiquitos, el primer empleado de la hoja Finiquitos va en la fila 4, bajo el centro.
    ''' </summary>
    <Fact>
    Public Sub FiniquitosEmpiezanBajoElCentro()
        ' Setting the termination date to 5 March, the last day of the range, makes the employee
        ' appear as settled. The Finally block clears it again, because every test shares the same
        ' fixture rows.
        Bd.Ejecutar("UPDATE historico_contratos SET f_baja = '2019-03-05' WHERE id_historico_contrato = 91001")
        Try
            Dim ruta = Generar("finiquitos", Function(i) i.Generar_horasCentro(), "C")
            Assert.Equal("R91002 PRUEBAS INFORME, ANA", Celda(ruta, "Finiquitos", "A4"))
            Assert.Equal("Finiquitado", Celda(ruta, "Finiquitos", "E4"))
        Finally
            Bd.Ejecutar("UPDATE historico_contratos SET f_baja = NULL WHERE id_historico_contrato = 91001")
        End Try
    End Sub

    ''' <summary>
    ''' Un rango de diciembre a enero cuenta las horas de enero: el día con sus 8 horas no tiene alerta.
    ''' </summary>
    <Fact>
    Public Sub NominasDeFinDeAnyo()
        ' The agreement's start moves to December 2018 so it covers 1 January 2019. That day gets
        ' an entry with 8 type-1 hours, equal to the agreement's hora_min and hora_max of 8, so
        ' the summary is expected to read "Validado".
        Bd.Ejecutar("UPDATE horas_convenio SET f_ini = '2018-12-01' WHERE id_hora_conv = 91001;
            INSERT INTO historico_picajes (id_hist_picaje, id_historico_contrato, id_subasunto, f_picaje, id_empleado_creacion, fh_creacion_picaje, is_pdte_revisar) VALUES (91003, 91001, 9101, '2019-01-01', 91001, NOW(), 0);
            INSERT INTO desglose_picaje (id_historico_picaje, id_tipo_hora, horas) VALUES (91003, 1, 8);")
        Try
            Dim ruta = Generar("fin_anyo", Function(i) i.Generar_horasCentro(), desde:="2018-12-31", hasta:="2019-01-01")
            Assert.Equal("Validado", Celda(ruta, "Resumen por centro", "E4"))
        Finally
            ' This undoes exactly what the test added, entries before their header, and restores
            ' the original f_ini.
            Bd.Ejecutar("DELETE FROM desglose_picaje WHERE id_historico_picaje = 91003; DELETE FROM historico_picajes WHERE id_hist_picaje = 91003;
                UPDATE horas_convenio SET f_ini = '2019-01-01' WHERE id_hora_conv = 91001;")
        End Try
    End Sub

    <Fact>
    Public Sub HorasOperariosPorDias()
        ' F5 holds the 8 type-1 hours and G6 the 2 type-2 hours.
        Dim ruta = Generar("dias", Function(i) i.Generar_fichaDias())
        Assert.Equal(8.0, Celda(ruta, "Hoja1", "F5"))
        Assert.Equal(2.0, Celda(ruta, "Hoja1", "G6"))
    End Sub

    <Fact>
    Public Sub ResumenDeCostePorAsunto()
        ' C7 totals all hours: 8 + 8 + 2 = 18. D7 prices them: 16 type-1 hours × coste_hn 10 + 2
        ' type-2 hours × coste_hen 15 = 160 + 30 = 190.
        Dim ruta = Generar("costes", Function(i) i.Generar_costeFases())
        Assert.Equal(18.0, Celda(ruta, "Resumen costes por centro", "C7"))
        Assert.Equal(190.0, Celda(ruta, "Resumen costes por centro", "D7"))
    End Sub

    ''' <summary>
    ''' Sin coste en la condición del contrato: un contrato sin directo/indirecto toma el periodo
    ''' por defecto directo, y si el empleado tiene una condición más reciente en otro contrato, esa.
    ''' </summary>
    <Fact>
    Public Sub CosteSinCondicionDelContrato()
        ' With d_i and coste_hn cleared, type-1 hours must take their price from a March default
        ' period. One direct ('D') period at 30 and one indirect ('I') period at 50 are added to
        ' check which is chosen.
        Bd.Ejecutar("UPDATE historico_contratos SET d_i = NULL WHERE id_historico_contrato = 91001;
            UPDATE historico_contratos_condiciones SET coste_hn = NULL WHERE id_historico_contrato = 91001;
            INSERT INTO historico_condicionesPeriodos_defecto (f_inicio, f_fin, G_R, d_i, coste_hn, coste_hen, coste_hef) VALUES
                ('2019-03-01', '2019-03-31', 'R', 'D', 30, 30, 30), ('2019-03-01', '2019-03-31', 'R', 'I', 50, 50, 50);")
        Try
            ' 16 × 30 from the direct default + 2 × 15 still from coste_hen = 480 + 30 = 510. This
            ' shows the direct period was used, not the indirect one at 50.
            Assert.Equal(510.0, Celda(Generar("costes_defecto", Function(i) i.Generar_costeFases()), "Resumen costes por centro", "D7"))
            ' A second, later contract for the same employee, with a condition from February
            ' costing 25, now supplies the type-1 price. The expected total becomes 16 × 25 + 2 ×
            ' 15 = 430.
            Bd.Ejecutar("INSERT INTO historico_contratos (id_historico_contrato, cod_empleado, f_alta, porcentaje_jornada, id_centro_cotizacion, d_i) VALUES (91003, 91002, '2019-02-01', 100, 9101, 'D');
                INSERT INTO historico_contratos_condiciones (id_historico_contrato, f_ini_condicion, coste_hn, coste_hen, coste_hef) VALUES (91003, '2019-02-01', 25, 25, 25);")
            Assert.Equal(430.0, Celda(Generar("costes_anterior", Function(i) i.Generar_costeFases()), "Resumen costes por centro", "D7"))
        Finally
            ' Cleanup removes the extra contract and the default periods and puts back d_i 'D' and
            ' coste_hn 10, so the cost test above still sees 190.
            Bd.Ejecutar("DELETE FROM historico_contratos_condiciones WHERE id_historico_contrato = 91003; DELETE FROM historico_contratos WHERE id_historico_contrato = 91003;
                DELETE FROM historico_condicionesPeriodos_defecto WHERE f_inicio = '2019-03-01' AND f_fin = '2019-03-31';
                UPDATE historico_contratos SET d_i = 'D' WHERE id_historico_contrato = 91001;
                UPDATE historico_contratos_condiciones SET coste_hn = 10 WHERE id_historico_contrato = 91001;")
        End Try
    End Sub

    <Fact>
    Public Sub PartesConAlertas()
        ' El miércoles no tiene picajes: día laborable sin horas.
        Dim ruta = Generar("alertas", Function(i) i.Generar_alertas(), hasta:="2019-03-06")
        ' With the range extended to Wednesday 6 March, which has no entries, the alert row
        ' carries "G" in A5. The employee name appears as "surnames, name" in K5.
        Assert.Equal("G", Celda(ruta, "Hoja1", "A5"))
        Assert.Equal("Pruebas Informe, Ana", Celda(ruta, "Hoja1", "K5"))
    End Sub

    <Fact>
    Public Sub PartesPendientesDeRevision()
        ' This report is read from the Nobita folder instead of Cybenor. Only the 4 March entry is
        ' pending review, so row 5 shows its note and its 8 hours.
        Dim ruta = Generar("revision", Function(i) i.Generar_observaciones(), carpeta:="Nobita")
        Assert.Equal("Revisar parte", Celda(ruta, "Hoja1", "E5"))
        Assert.Equal(8.0, Celda(ruta, "Hoja1", "J5"))
    End Sub

    <Fact>
    Public Sub FichaEmpleado()
        ' B6 is the name of the contribution centre referenced by contract 91001.
        Dim ruta = Generar("ficha", Function(i) i.Generar_fichaEmpleado())
        Assert.Equal("Pruebas Informe, Ana", Celda(ruta, "Hoja1", "A3"))
        Assert.Equal("Cotización Informes", Celda(ruta, "Hoja1", "B6"))
    End Sub

    <Fact>
    Public Sub ControlDeHoras()
        ' K5 holds the 8 type-1 hours and L6 the 2 type-2 hours.
        Dim ruta = Generar("control", Function(i) i.Generar_control_horas())
        Assert.Equal(8.0, Celda(ruta, "Control de horas", "K5"))
        Assert.Equal(2.0, Celda(ruta, "Control de horas", "L6"))
    End Sub

    ''' <summary>
    ''' Los asuntos de una delegación de la segunda empresa hija también salen en los informes.
    ''' </summary>
    <Fact>
    Public Sub AsuntoDeOtraEmpresaHija()
        ' Two child companies of 9101 are created, and the subject's delegation is moved to the
        ' one belonging to the second child, 9103. The same figures must still be found.
        Bd.Ejecutar("INSERT INTO empresas (id_empresa, empresa, cod_empresa, id_empresa_padre) VALUES (9102, 'Hija Uno', 'INF92', 9101), (9103, 'Hija Dos', 'INF93', 9101);
            INSERT INTO delegaciones (id_delegacion, delegacion, id_empresa) VALUES (9103, 'Delegación Hija Dos', 9103);
            UPDATE asuntos SET id_delegacion_libro_asuntos = 9103 WHERE id_asunto = 9101;")
        Try
            Assert.Equal(8.0, Celda(Generar("control_hija", Function(i) i.Generar_control_horas()), "Control de horas", "K5"))
            Assert.Equal("Revisar parte", Celda(Generar("revision_hija", Function(i) i.Generar_observaciones(), carpeta:="Nobita"), "Hoja1", "E5"))
        Finally
            ' The subject is pointed back to 9101 before the delegation and companies it
            ' referenced are deleted.
            Bd.Ejecutar("UPDATE asuntos SET id_delegacion_libro_asuntos = 9101 WHERE id_asunto = 9101;
                DELETE FROM delegaciones WHERE id_delegacion = 9103; DELETE FROM empresas WHERE id_empresa IN (9102, 9103);")
        End Try
    End Sub

    <Fact>
    Public Sub ControlDeHorasPorAsunto()
        ' I6 holds the 8 type-1 hours and J6 the 2 type-2 hours for the subject.
        Dim ruta = Generar("control_asunto", Function(i) i.Generar_control_horas_asunto())
        Assert.Equal(8.0, Celda(ruta, "Hoja1", "I6"))
        Assert.Equal(2.0, Celda(ruta, "Hoja1", "J6"))
    End Sub

    <Fact>
    Public Sub RangoSinPicajesNoGeneraLibro()
        ' January 2011 has no entries and every selection list is empty. Even so, the call still
        ' returns "0", and the only sign of the empty range is the message box.
        Dim informe As New GenerarInforme("vacio", "2011-01-03", "2011-01-04", New ArrayList, New ArrayList, New ArrayList, New ArrayList, New ArrayList, Usuario, Empresa)
        Using nombres As New AceptarNombre, avisos As New Dialogos
            Assert.Equal("0", informe.Generar_control_horas_asunto())
            ' This checks that exactly one MsgBox appeared and that its text was the no-data
            ' notice.
            Assert.Equal({"No hay datos que mostrar"}, avisos.Textos)
        End Using
    End Sub

    <Fact>
    Public Sub InformesGeneradosListaLaCarpeta()
        Dim carpeta As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "Cybenor", "Informes")
        ' The folder and an empty listado.xlsx are created so the file list has a known entry,
        ' whether or not other tests have run.
        Directory.CreateDirectory(carpeta)
        File.WriteAllText(Path.Combine(carpeta, "listado.xlsx"), "")
        Using ventana As New FileManager
            ventana.Show()
            ' The ListView is looked up by its control name among the form's direct children,
            ' after Show has loaded the form.
            Dim lista = DirectCast(ventana.Controls("ListView1"), ListView)
            Assert.Contains("listado.xlsx", lista.Items.Cast(Of ListViewItem).Select(Function(x) x.Text))
        End Using
    End Sub

    ''' <summary>
    ''' Acepta el nombre de fichero que el informe ofrece al preguntarlo.
    ''' </summary>
    Private Class AceptarNombre
        Implements IDisposable
        ''' <summary>
        ''' A WinForms Timer raises Tick on the thread that owns it. That is why it can fire while a
        ''' modal dialog's message loop is running on the same thread.
        ''' </summary>
        Private WithEvents temporizador As New Timer With {.Interval = 50}

        Public Sub New()
            temporizador.Start()
        End Sub

        Private Sub temporizador_Tick(sender As Object, e As EventArgs) Handles temporizador.Tick
            ' The loop works on a copy of OpenForms, because clicking accept can close a form and
            ' change the live collection during enumeration.
            For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                ' Only a visible form titled "Generar informe" that has an accept button is
                ' clicked, which accepts the file name it offers. Message boxes are left to
                ' Dialogos.
                If f.Visible AndAlso f.Text = "Generar informe" AndAlso f.AcceptButton IsNot Nothing Then
                    f.AcceptButton.PerformClick()
                End If
            Next
        End Sub

        ''' <summary>
        ''' Disposing the timer stops it, so it cannot click dialogs opened by later tests.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            temporizador.Dispose()
        End Sub
    End Class
End Class
