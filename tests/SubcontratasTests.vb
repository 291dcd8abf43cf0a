Imports ControlDeHoras

''' <summary>
''' Subcontratas sobre filas propias: empresa 9220 (Murano 9922) con una cuenta ETT y su centro,
''' el proveedor PSUB en Murano con un pedido abierto y un contrato ya hecho, un empleado y una
''' categoría. Se borran antes y después de cada prueba.
''' </summary>
Public Class SubcontratasTests
    Implements IDisposable

    ''' <summary>
    ''' Exercises the subcontractor window against rows inserted for company 9220, filling its
    ''' fields the way a user would. It then checks the window's lists, grid and messages and the
    ''' saved contract row. Each test gets a new instance: the constructor deletes and reinserts the
    ''' rows, and Dispose deletes them again, so no test depends on another. Tests open the window
    ''' through abrirVentana before setting any field, since it waits for the background load to
    ''' fill the lists.
    ''' </summary>
    Private Const borrarDatos As String = "DELETE FROM etts_contrato_pedido WHERE id_centro_cotizacion = 9220;
                     DELETE FROM centros_cotizacion WHERE id_centro_cotizacion = 9220;
                     DELETE FROM cuentas_cotizacion WHERE id_cuenta_cotizacion = 9220;
                     DELETE FROM empresas WHERE id_empresa = 9220;
                     DELETE FROM empleados WHERE cod_empleado = 9220;
                     DELETE FROM fr_puestos WHERE id_puesto = 9220;
                     DELETE FROM murano.murano_Proveedores WHERE CodigoProveedor = 'PSUB';
                     DELETE FROM murano.murano_CabeceraPedidoProveedor WHERE IdPedidoPro = 'PEDSUB';"

    Public Sub New()
        ' Deleting first also clears rows left by a run that stopped before Dispose.
        Bd.Ejecutar(borrarDatos)
        ' Order PEDSUB of company 9922, year 2026, series A, number 22 appears as
        ' "9922-2026-A-22", and the contract inserted here gives the grid its first row.
        Bd.Ejecutar("INSERT INTO empresas (id_empresa, empresa, cod_empresa, cod_empresa_murano) VALUES (9220, 'Empresa SUB', 'SUB', 9922);
                     INSERT INTO cuentas_cotizacion (id_cuenta_cotizacion, cuenta_cotizacion, id_empresa, tipo_cc) VALUES (9220, 'CCC SUB', 9220, 'ETT');
                     INSERT INTO centros_cotizacion (id_centro_cotizacion, centro_cotizacion, cod_empresa, id_cuenta_cotizacion, murano_CodigoEmpresa, murano_CodigoProveedor)
                         VALUES (9220, 'Centro ETT SUB', 'SUB', 9220, 9922, 'PSUB');
                     INSERT INTO murano.murano_Proveedores (CodigoEmpresa, CodigoProveedor, IdProveedor, RazonSocial)
                         VALUES (1001, 'PSUB', 'IDPSUB', 'ETT SUB SL'), (9922, 'PSUB', 'IDPSUB', 'ETT SUB SL');
                     INSERT INTO murano.murano_CabeceraPedidoProveedor (IdPedidoPro, CodigoEmpresa, EjercicioPedido, SeriePedido, NumeroPedido, CodigoProveedor, estado)
                         VALUES ('PEDSUB', 9922, 2026, 'A', 22, 'PSUB', 0);
                     INSERT INTO etts_contrato_pedido (id_centro_cotizacion, id_codigoPedidoMurano, id_empresaMatriz, fecha_contrato, horas_previstas)
                         VALUES (9220, 'PEDSUB', 9220, '2026-01-01', 100);
                     INSERT INTO empleados (cod_empleado, nombre, apellidos) VALUES (9220, 'Empleado', 'Prueba SUB');
                     INSERT INTO fr_puestos (id_puesto, puesto_pt) VALUES (9220, 'Categoria SUB');")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Bd.Ejecutar(borrarDatos)
    End Sub

    ''' <summary>Abre la ventana como lo hace la ventana principal y espera a que carguen las listas.</summary>
    Private Function abrirVentana() As Subcontratas_form
        Dim empresa As New Hashtable From {{"id_empresa", "9220"}, {"empresa", "Empresa SUB"}, {"is_predeterminada", "1"}}
        Dim frm As New Subcontratas_form
        frm._auth_id = 9220
        frm._id_empresa = "9220"
        ' Keys are "empresa" plus the id. Company 9221 exists only here, with no database rows,
        ' and is the company switched to in SinEttNoGuardaElContrato.
        frm._miCnf = New Hashtable From {{"empresa9220", empresa}, {"empresa9221", New Hashtable From {{"id_empresa", "9221"}, {"empresa", "Otra SUB"}}}}
        frm.Show()
        ' The loop stops once loading is over and the list has items, or after 60 seconds, so a
        ' failed load cannot hang the run.
        Dim limite As Date = Now.AddSeconds(60)
        Do While (frm.BackgroundWorker_cargarDatos.IsBusy Or frm.lista_subcontratas.Items.Count = 0) And Now < limite
            Application.DoEvents()
        Loop
        Return frm
    End Function

    <Fact>
    Public Sub GuardaUnContratoDeLaEttElegida()
        Using dialogos As New Dialogos
            Dim frm As Subcontratas_form = abrirVentana()

            Assert.Contains("ETT SUB SL", frm.lista_subcontratas.Items.Cast(Of String))
            Assert.Contains("ETT SUB SL", frm.Lista_etts.Items.Cast(Of String))
            Assert.Contains("(9220) PRUEBA SUB, EMPLEADO", frm.Lista_empleados.Items.Cast(Of String))
            Assert.Contains("Categoria SUB", frm.Lista_categorias_portugal.Items.Cast(Of String))
            Assert.Contains("Centro ETT SUB", frm.Lista_centrocotizacion.Items.Cast(Of String))

            ' Una sola coincidencia elige la ETT y carga sus contratos y pedidos.
            frm.Etts.Text = "ett sub"
            Assert.Equal("ETT SUB SL", frm.Etts.Text)
            Assert.Equal(1, frm.grid_contratos_ett.Rows.Count)
            Assert.Equal({"9922-2026-A-22"}, frm.Lista_pedido.Items.Cast(Of String).ToArray)
            Assert.Equal(1, frm.Lista_pedidos_empleados.Items.Count)

            frm.pedido.Text = "9922"
            frm.dtp_F_pedido_ett.Value = New Date(2026, 3, 1)
            frm.DateTimePicker6.Value = New Date(2026, 6, 30)
            ' The comma is the decimal separator here; the query below checks that 40.5 was
            ' stored.
            frm.tb_HorasPrevistas.Text = "40,5"
            frm.Guardar_contrato.PerformClick()

            Assert.Empty(dialogos.Textos)
            ' Saving adds a second contract next to the one from the setup, and a second item to
            ' the employees' order list.
            Assert.Equal(2, frm.grid_contratos_ett.Rows.Count)
            Assert.Equal(2, frm.Lista_pedidos_empleados.Items.Count)
            ' COUNT(*) comes back as a Long, hence 1L; the row must carry every value entered
            ' above.
            Assert.Equal(1L, Bd.Valor("SELECT COUNT(*) FROM etts_contrato_pedido WHERE id_centro_cotizacion = 9220 AND id_codigoPedidoMurano = 'PEDSUB'
                                       AND id_empresaMatriz = 9220 AND fecha_contrato = '2026-03-01' AND fecha_fin_contrato_prevista = '2026-06-30' AND horas_previstas = 40.5"))
            frm.Close()
        End Using
    End Sub

    <Fact>
    Public Sub SinEttNoGuardaElContrato()
        Using dialogos As New Dialogos
            Dim frm As Subcontratas_form = abrirVentana()
            ' El centro elegido es de la empresa anterior y deja de estar elegido.
            frm.centro_cotizacion.Text = "centro ett sub"
            Assert.Equal("CCC SUB", frm.ccc.Text)
            frm.cb_empresa.SelectedValue = "9221"
            ' CCC SUB was the account of the chosen centre; after the company switch the field is
            ' empty.
            Assert.Equal("", frm.ccc.Text)
            frm.bt_nuevo_contrato.PerformClick()
            ' Only this message is shown, and the setup's single contract remains.
            Assert.Equal({"Elija la ETT del contrato"}, dialogos.Textos.ToArray)
            Assert.Equal(1L, Bd.Valor("SELECT COUNT(*) FROM etts_contrato_pedido WHERE id_centro_cotizacion = 9220"))
            frm.Close()
        End Using
    End Sub

    <Fact>
    Public Sub BotonDeLaRejillaPulsadoConElTecladoQuedaElegido()
        Dim dt As New DataTable
        dt.Columns.Add("id")
        dt.Columns.Add("cod")
        dt.Rows.Add("b1", "Uno")
        dt.Rows.Add("b2", "Dos")
        Using frm As New Form
            ' The buttons are found below by the table's id values, b1 and b2.
            frm.Controls.Add(New Subcontratas("9220", "9220").crear_tlp_botones(2, 1, "rejilla", 0, dt))
            frm.Show()
            Dim botones = frm.Controls.Find("b1", True).Concat(frm.Controls.Find("b2", True)).Cast(Of Button).ToArray()
            ' PerformClick es la pulsación con espacio o Intro: llega un EventArgs sin botón de ratón.
            botones(0).PerformClick()
            botones(1).PerformClick()
            ' After b1 and then b2 are pressed, the tags read 0 and 1, and the last button pressed
            ' has the chosen colour.
            Assert.Equal({"0", "1"}, botones.Select(Function(b) b.Tag.ToString))
            Assert.Equal(Color.PaleGreen, botones(1).BackColor)
        End Using
    End Sub

End Class
