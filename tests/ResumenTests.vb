Imports System.IO

''' <summary>
''' Resumen de picajes, borrados, histórico de cambios y exportación, sobre
''' datos propios: empresa 9301, mayo de 2018, picajes 93001 a 93004 de la empleada 93002.
''' </summary>
Public Class ResumenTests
    ''' <summary>
    ''' Drives the monthly hour-summary window and the windows it opens (edit, deleted entries,
    ''' change history, export) through their buttons, then checks the grids, database rows and
    ''' written files. Each test gets a new instance, so the constructor resets a fixed set of rows
    ''' before every test. Helpers open the windows the way the program does and pick rows by id.
    ''' Windows that the code under test shows and waits on are handled by Responder, which polls
    ''' the open forms on a timer. A Dialogos instance is given the answer for confirmations, and
    ''' its Textos are compared with the expected messages.
    ''' </summary>
    Private Const Usuario As Long = 93001

    ''' <summary>Cada prueba parte de las mismas filas.</summary>
    Public Sub New()
        ' Deletes go child before parent: breakdowns before their entries, and old-version
        ' breakdowns through a join on their versions. The rows are then inserted again. In this
        ' data 93002 has 8 normal hours plus 1 of type 2, and 93003 is at revision 2 with 7 hours
        ' and an old revision 1 with 8. 93004 falls in June, so the May summary lists three
        ' entries totalling 8 + 8 + 7 = 23 normal hours. The range 93003 to 93005 for deleted
        ' versions covers the version ids that later tests add.
        Bd.Ejecutar("DELETE FROM desglose_picaje WHERE id_historico_picaje BETWEEN 93001 AND 93004;
            DELETE FROM historico_picajes WHERE id_hist_picaje BETWEEN 93001 AND 93004;
            DELETE FROM desglose_picaje_borrado WHERE id_historico_picaje BETWEEN 93001 AND 93004;
            DELETE FROM historico_picajes_borrados WHERE id_hist_picaje BETWEEN 93001 AND 93004;
            DELETE d FROM desglose_picaje_versiones_old d JOIN historico_picajes_versiones_old v ON v.id_hist_picaje_versiones_old = d.id_historico_picaje_versiones_old WHERE v.id_hist_picaje BETWEEN 93001 AND 93004;
            DELETE FROM historico_picajes_versiones_old WHERE id_hist_picaje BETWEEN 93001 AND 93004;
            DELETE FROM desglose_picaje_versiones_old_borradas WHERE id_historico_picaje_versiones_old BETWEEN 93003 AND 93005;
            DELETE FROM historico_picajes_versiones_old_borradas WHERE id_hist_picaje BETWEEN 93001 AND 93004;
            DELETE FROM empresas WHERE id_empresa = 9301; DELETE FROM delegaciones WHERE id_delegacion = 9301;
            DELETE FROM relacion_empleado_delegacion WHERE cod_empleado = 93001; DELETE FROM empleados WHERE cod_empleado IN (93001, 93002);
            DELETE FROM centros_trabajo WHERE id_centro_trabajo = 9301; DELETE FROM historico_contratos WHERE id_historico_contrato = 93001;
            DELETE FROM contratos_centros_trabajo WHERE id_historico_contrato = 93001;
            DELETE FROM asuntos WHERE id_asunto = 9301; DELETE FROM subasuntos WHERE id_subasunto = 9301;
            INSERT INTO empresas (id_empresa, empresa, cod_empresa) VALUES (9301, 'Empresa Resumen', 'RES93');
            INSERT INTO delegaciones (id_delegacion, delegacion, id_empresa) VALUES (9301, 'Delegación Resumen', 9301);
            INSERT INTO relacion_empleado_delegacion (cod_empleado, id_delegacion) VALUES (93001, 9301);
            INSERT INTO empleados (cod_empleado, nombre, apellidos, nombre_completo) VALUES (93001, 'Usuario', 'Resumen', 'Usuario Resumen'), (93002, 'Ana', 'Pruebas Resumen', 'Ana Pruebas Resumen');
            INSERT INTO centros_trabajo (id_centro_trabajo, centro_trabajo, cod_ct_asesoria, cod_empresa, id_delegacion) VALUES (9301, 'Centro Resumen', 'CTR1', 'RES93', 9301);
            INSERT INTO historico_contratos (id_historico_contrato, cod_empleado, f_alta, porcentaje_jornada) VALUES (93001, 93002, '2018-01-01', 100);
            INSERT INTO contratos_centros_trabajo (id_historico_contrato, id_centro_trabajo, f_inicio) VALUES (93001, 9301, '2018-01-01');
            INSERT INTO asuntos (id_asunto, asunto, estado_asunto_libro, is_permitido_picar_horas, id_delegacion_libro_asuntos) VALUES (9301, 'RES9301', 'Picaje de Horas', 1, 9301);
            INSERT INTO subasuntos (id_subasunto, id_asunto, subasunto) VALUES (9301, 9301, 0);
            INSERT INTO historico_picajes (id_hist_picaje, id_historico_contrato, revision, id_subasunto, f_picaje, id_empleado_creacion, fh_creacion_picaje) VALUES
                (93001, 93001, 1, 9301, '2018-05-07', 93001, '2018-05-07 18:00:00'), (93002, 93001, 1, 9301, '2018-05-08', 93001, '2018-05-08 18:00:00'),
                (93003, 93001, 2, 9301, '2018-05-09', 93001, '2018-05-09 18:00:00'), (93004, 93001, 1, 9301, '2018-06-01', 93001, '2018-06-01 18:00:00');
            INSERT INTO desglose_picaje (id_historico_picaje, id_tipo_hora, horas) VALUES (93001, 1, 8), (93002, 1, 8), (93002, 2, 1), (93003, 1, 7), (93004, 1, 8);
            INSERT INTO historico_picajes_versiones_old (id_hist_picaje_versiones_old, id_hist_picaje, revision, id_historico_contrato, id_subasunto, f_picaje, id_empleado_creacion, fh_creacion_picaje)
                VALUES (93003, 93003, 1, 93001, 9301, '2018-05-09', 93001, '2018-05-09 18:00:00');
            INSERT INTO desglose_picaje_versiones_old (id_historico_picaje_versiones_old, id_tipo_hora, horas) VALUES (93003, 1, 8);")
    End Sub

    Private Shared Function Alertas() As Hashtable
        ' Loads the alert configuration for the test user through the start form; its _miCnf table
        ' is what the other windows receive as their configuration.
        Dim inicio As New Inicio_form With {._auth_id = Usuario}
        inicio.getAlertas()
        Return inicio._miCnf
    End Function

    ''' <summary>El resumen de mayo de 2018 tal como lo abre el botón "Resumen Picajes" de NuevoParte_form.</summary>
    Private Shared Function Resumen() As ResumenMensual_form
        Dim form As New ResumenMensual_form With {.miCnf = Alertas(), ._id_empresa = "9301", ._ano = "2018", ._mes = "5", ._dia = "0", ._auth = Usuario}
        form.Show()
        Return form
    End Function

    ''' <summary>Marca el picaje y devuelve su fila.</summary>
    Private Shared Function Marcar(form As ResumenMensual_form, id As Integer) As DataGridViewRow
        ' Cell 1 holds the entry id and cell 0 the selection check box; First throws if the id is
        ' not listed, which fails the test.
        Dim fila = form.grid_resumen.Rows.Cast(Of DataGridViewRow).First(Function(r) r.Cells(1).Value.Equals(id))
        fila.Cells(0).Value = True
        Return fila
    End Function

    ''' <summary>Id y horas normales de las filas listadas.</summary>
    Private Shared Function Filas(form As ResumenMensual_form) As String
        ' Each row gives "id:normal hours"; the totals row has no id, so its part starts with the
        ' colon.
        Return String.Join(",", form.grid_resumen.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(1).Value & ":" & r.Cells("Normales").Value))
    End Function

    ''' <summary>Abre la ventana de picaje con los campos de fecha dados ("" = vacío).</summary>
    Private Shared Function Picaje(dia As String, mes As String, ano As String) As NuevoParte_form
        Dim parte As New NuevoParte_form With {._auth_id = Usuario, ._miCnf = Alertas(), ._id_empresa = "9301"}
        parte.Show()
        ' Waits until all four loading workers have finished, pumping messages meanwhile, and only
        ' then fills the date fields.
        Do While {parte.cargaInicial_worker, parte.cargaDatos_worker, parte.tipos_horas_worker, parte.ultimo_picaje_worker}.Any(Function(w) w.IsBusy)
            Application.DoEvents()
        Loop
        ' An empty string leaves the field blank, which is how the tests give a date without day
        ' or month.
        parte.ano.Text = ano
        parte.mes.Text = mes
        parte.dia.Text = dia
        Return parte
    End Function

    <Fact>
    Public Sub ResumenDelMesDesdeElPicajeYModificacionEnModoEdicion()
        Dim listados As New List(Of String)
        ' Yes is the answer for the save confirmation; the picaje window opened here has an empty
        ' day, and the listings checked below hold the May entries.
        Using d As New Dialogos With {.Respuesta = DialogResult.Yes}, parte = Picaje("", "5", "2018"),
              edicion As New Responder(Of NuevoParte_form)(
                Function(f)
                    ' The window opened from the summary is told apart from the first one by its
                    ' formResumen link and by showing 93001's 8 hours; False keeps the timer
                    ' polling until it appears.
                    If f.formResumen Is Nothing OrElse f.h_normales.Value <> 8 Then Return False
                    f.h_normales.Text = "6"
                    f.guardar.PerformClick()
                    Return True
                End Function),
              resumen As New Responder(Of ResumenMensual_form)(
                Function(f)
                    ' Lists the rows, marks 93001 and opens it for editing; the edit responder
                    ' saves 6 hours, so the second listing reads 6 and the total drops from 23 to
                    ' 6 + 8 + 7 = 21.
                    listados.Add(Filas(f))
                    Marcar(f, 93001)
                    f.bt_modificar.PerformClick()
                    listados.Add(Filas(f))
                    f.Close()
                    Return True
                End Function)
            ' Both responders act while this click is being handled and are stopped when the Using
            ' block ends.
            parte.ver_total.PerformClick()
        End Using
        Assert.Equal({"93001:8,93002:8,93003:7,:23", "93001:6,93002:8,93003:7,:21"}, listados)
        ' The replaced values are kept as an old version of 93001 with its former 8 hours.
        Assert.Equal(8.0, CDbl(Bd.Valor("SELECT d.horas FROM historico_picajes_versiones_old v JOIN desglose_picaje_versiones_old d ON d.id_historico_picaje_versiones_old = v.id_hist_picaje_versiones_old WHERE v.id_hist_picaje = 93001")))
    End Sub

    <Fact>
    Public Sub DiaSinMesAvisaAlPedirElResumen()
        Using d As New Dialogos, parte = Picaje("5", "", "2018")
            parte.ver_total.PerformClick()
            ' Day 5 with an empty month gives only this message.
            Assert.Equal({"Fecha incorrecta debes poner el mes"}, d.Textos)
        End Using
    End Sub

    <Fact>
    Public Sub EliminaUnPicajeYLoMuestraEnLosBorradosConSusVersiones()
        ' El picaje 93002 va por su tercera revisión.
        Bd.Ejecutar("UPDATE historico_picajes SET revision = 3 WHERE id_hist_picaje = 93002;
            INSERT INTO historico_picajes_versiones_old (id_hist_picaje_versiones_old, id_hist_picaje, revision, id_historico_contrato, id_subasunto, f_picaje, id_empleado_creacion, fh_creacion_picaje)
                VALUES (93004, 93002, 1, 93001, 9301, '2018-05-08', 93001, '2018-05-08 18:00:00'), (93005, 93002, 2, 93001, 9301, '2018-05-08', 93001, '2018-05-08 18:00:00');
            INSERT INTO desglose_picaje_versiones_old (id_historico_picaje_versiones_old, id_tipo_hora, horas) VALUES (93004, 1, 8), (93004, 2, 1.5), (93005, 1, 7), (93005, 2, 1.5);")
        Dim form = Resumen()
        Marcar(form, 93002)
        Using d As New Dialogos With {.Respuesta = DialogResult.Yes}
            ' Yes confirms the deletion of the marked entry.
            form.bt_eliminar.PerformClick()
        End Using
        Assert.DoesNotContain("93002", form.grid_resumen.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(1).Value.ToString))
        ' The deleted copy records the test user as the one who deleted it.
        Assert.Equal(Usuario, CLng(Bd.Valor("SELECT id_empleado_borra FROM historico_picajes_borrados WHERE id_hist_picaje = 93002")))
        form.bt_borrados.PerformClick()
        ' Last takes the most recently opened deleted-entries window.
        Dim borrados = Application.OpenForms.OfType(Of HistoricoBorrados_form).Last()
        ' Rows of 2018-05-08 sorted by revision: cell 0 is the revision, cell 5 the normal hours
        ' and cell 6 the type-2 hours, shown with a decimal comma, giving the three versions set
        ' up above.
        Dim filas = borrados.grid_borrados.Rows.Cast(Of DataGridViewRow).Where(Function(r) CDate(r.Cells(1).Value) = #2018-05-08#).OrderBy(Function(r) CInt(r.Cells(0).Value)).ToList()
        Assert.Equal({"1 8 1,5", "2 7 1,5", "3 8 1"}, filas.Select(Function(r) r.Cells(0).Value & " " & r.Cells(5).Value & " " & r.Cells(6).Value))
        ' For the current revision, cell 2 holds the employee as upper-case surnames, then name,
        ' and cell 30 holds the creating user's full name.
        Assert.Equal({"PRUEBAS RESUMEN, ANA", "Usuario Resumen"}, {filas(2).Cells(2).Value, filas(2).Cells(30).Value})
        borrados.Close()
        form.Close()
    End Sub

    <Fact>
    Public Sub BorradosDeLaEmpresaMadreIncluyenLosDeSuSegundaEmpresaHija()
        ' 9301 tiene dos empresas hijas; el picaje borrado y su versión anterior son de un asunto
        ' de la delegación de la segunda.
        Const hijas As String = "DELETE FROM desglose_picaje_borrado WHERE id_historico_picaje = 93004; DELETE FROM historico_picajes_borrados WHERE id_hist_picaje = 93004;
            DELETE FROM desglose_picaje_versiones_old_borradas WHERE id_historico_picaje_versiones_old = 93005; DELETE FROM historico_picajes_versiones_old_borradas WHERE id_hist_picaje = 93004;
            DELETE FROM empresas WHERE id_empresa IN (9302, 9303); DELETE FROM delegaciones WHERE id_delegacion = 9303;
            DELETE FROM asuntos WHERE id_asunto = 9303; DELETE FROM subasuntos WHERE id_subasunto = 9303;"
        ' The cleanup batch also runs first, so rows left by an interrupted run do not make the
        ' inserts fail on duplicate keys.
        Bd.Ejecutar(hijas & "INSERT INTO empresas (id_empresa, empresa, cod_empresa, id_empresa_padre) VALUES (9302, 'Hija Uno', 'RES93A', 9301), (9303, 'Hija Dos', 'RES93B', 9301);
            INSERT INTO delegaciones (id_delegacion, delegacion, id_empresa) VALUES (9303, 'Delegación Hija Dos', 9303);
            INSERT INTO asuntos (id_asunto, asunto, estado_asunto_libro, is_permitido_picar_horas, id_delegacion_libro_asuntos) VALUES (9303, 'RES9303', 'Picaje de Horas', 1, 9303);
            INSERT INTO subasuntos (id_subasunto, id_asunto, subasunto) VALUES (9303, 9303, 0);
            INSERT INTO historico_picajes_borrados (id_hist_picaje, id_historico_contrato, revision, id_subasunto, f_picaje, id_empleado_creacion, fh_creacion_picaje, id_empleado_borra, fh_borrado)
                VALUES (93004, 93001, 2, 9303, '2018-06-04', 93001, '2018-06-04 18:00:00', 93001, '2018-06-05 09:00:00');
            INSERT INTO desglose_picaje_borrado (id_desglose_picaje, id_historico_picaje, id_tipo_hora, horas) VALUES (93991, 93004, 1, 6);
            INSERT INTO historico_picajes_versiones_old_borradas (id_hist_picaje_versiones_old, id_hist_picaje, revision, id_historico_contrato, id_subasunto, f_picaje, id_empleado_creacion, fh_creacion_picaje)
                VALUES (93005, 93004, 1, 93001, 9303, '2018-06-04', 93001, '2018-06-04 18:00:00');
            INSERT INTO desglose_picaje_versiones_old_borradas (id_historico_picaje_versiones_old, id_tipo_hora, horas) VALUES (93005, 1, 5);")
        Try
            ' Only parent company 9301 is given, yet the rows of 2018-06-04 belong to child 9303
            ' and must still appear: old revision 1 with 5 hours and deleted revision 2 with 6,
            ' compared as sorted text.
            Dim borrados As New HistoricoBorrados_form With {.id_empleado = Usuario, ._id_empresa = "9301"}
            borrados.Show()
            Assert.Equal({"1 5", "2 6"}, borrados.grid_borrados.Rows.Cast(Of DataGridViewRow).Where(Function(r) CDate(r.Cells(1).Value) = #2018-06-04#).
                                             Select(Function(r) r.Cells(0).Value & " " & r.Cells(5).Value).OrderBy(Function(t) t))
            borrados.Close()
        Finally
            ' The constructor does not delete companies 9302 and 9303 or their rows, so they are
            ' removed here even when an assertion fails.
            Bd.Ejecutar(hijas)
        End Try
    End Sub

    <Fact>
    Public Sub HistoricoDeCambiosMuestraLasDosVersiones()
        Dim form = Resumen()
        Marcar(form, 93003)
        form.bt_historial.PerformClick()
        Dim historico = Application.OpenForms.OfType(Of HistoricoCambiosPicaje).Last()
        ' Newest first: current revision 2 with 7 normal hours in cell 6, then old revision 1 with
        ' 8.
        Assert.Equal({"2-7", "1-8"}, historico.grid_hist_cambios.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(1).Value & "-" & r.Cells(6).Value))
        historico.Close()
        form.Close()
    End Sub

    <Fact>
    Public Sub ExportaElResumenAPdfYAExcel()
        Dim form = Resumen()
        ' Both exports write to fixed paths under the user's Documents folder; the files are
        ' deleted first so the checks read files from this run.
        Dim pdf = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "ejemplo.pdf")
        Dim libro = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "Cybenor", "Informes", "Resumen Picajes.xlsx")
        File.Delete(pdf)
        File.Delete(libro)
        Using d As New Dialogos
            ' La segunda exportación vuelve a escribir el fichero de la primera.
            For i As Integer = 1 To 2
                ' A new responder is made for each click, since each one stops polling once its
                ' action has returned True.
                Using boton As New Responder(Of VentanaExportar)(Function(f) Pulsar(f.pdf_export))
                    form.bt_exportar.PerformClick()
                End Using
            Next
            ' Each PDF export shows one success message.
            Assert.Equal({"PDF Creado correctamente !!!", "PDF Creado correctamente !!!"}, d.Textos)
            Using boton As New Responder(Of VentanaExportar)(Function(f) Pulsar(f.excel_export)),
                  nombre As New Responder(Of Form)(Function(f) f.Text = "Generar informe" AndAlso f.AcceptButton IsNot Nothing AndAlso Pulsar(f.AcceptButton))
                form.bt_exportar.PerformClick()
            End Using
        End Using
        ' The raw content stream of page 1 is read as ASCII; the employee name appears in it as a
        ' PDF string literal in parentheses.
        Dim contenido = Text.Encoding.ASCII.GetString(New iTextSharp.text.pdf.PdfReader(pdf).GetPageContent(1))
        Assert.Contains("(RESUMEN, ANA)", contenido)
        Using excel As New ClosedXML.Excel.XLWorkbook(libro)
            Dim hoja = excel.Worksheet("Hoja1")
            ' Month 5 of 2018 with _dia "0" gives the range from the 1st to the 31st.
            Assert.Equal("Desde 2018-05-01 hasta 2018-05-31", hoja.Cell("A2").GetString())
            Assert.Equal("PRUEBAS RESUMEN, ANA", hoja.Cell("D5").GetString())
            Assert.Equal(8.0, hoja.Cell("G5").GetDouble())
        End Using
        form.Close()
    End Sub

    Private Shared Function Pulsar(boton As IButtonControl) As Boolean
        ' Always returns True, so it can end a responder action written as a single expression.
        boton.PerformClick()
        Return True
    End Function

    ''' <summary>
    ''' Actúa sobre la ventana abierta de tipo T mientras el código probado la espera; la acción
    ''' devuelve True cuando ha hecho su parte.
    ''' </summary>
    Private Class Responder(Of T As Form)
        Implements IDisposable
        Private ReadOnly accion As Func(Of T, Boolean)
        ''' <summary>
        ''' A Windows Forms timer ticks on the UI thread through the message loop, which keeps
        ''' running while a modal window is shown, so the action can work on that window.
        ''' </summary>
        Private WithEvents temporizador As New Timer With {.Interval = 100}

        Public Sub New(accion As Func(Of T, Boolean))
            Me.accion = accion
            temporizador.Start()
        End Sub

        ' Parado mientras corre la acción, que puede quedarse esperando en otra ventana.
        Private Sub temporizador_Tick(sender As Object, e As EventArgs) Handles temporizador.Tick
            temporizador.Stop()
            ' The forms are copied first because the action may close forms and change OpenForms
            ' during the loop.
            For Each f In Application.OpenForms.OfType(Of T).ToList()
                ' Hidden forms are skipped. The first True ends polling for good; otherwise
                ' polling resumes every 100 ms.
                If f.Visible AndAlso accion(f) Then Return
            Next
            temporizador.Start()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Disposing the timer stops it, so the action never runs after the Using block.
            temporizador.Dispose()
        End Sub
    End Class
End Class
