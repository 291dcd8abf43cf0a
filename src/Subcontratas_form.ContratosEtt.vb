' Records ETT contracts: the user picks a company, then an ETT or one of that company's
' contribution centres, optionally an open Murano order, and the dates and hours, and the save
' inserts a row into etts_contrato_pedido. Load builds the Subcontratas helper and the company
' combo, whose selection loads that company's centres, and then a background worker fetches the
' suppliers, ETTs, accounts, employees and Portugal categories with their id maps, which its
' completion puts into the lists. Each searchable field pairs a text box, a list box and a full
' list: typing filters through filtrarLista, and a single match, a click or, in some lists, Enter
' picks an entry and stores its id in a Select field. Choosing a centre, directly or through its
' ETT, runs cargarContratosEtt, which refreshes the contract grid, the contract list of the
' employees tab and the supplier's orders. The save needs centroscotizacionSelect to be set, and
' it reloads those lists afterwards.
Imports MySqlConnector
Imports iTextSharp.text.pdf
Imports iTextSharp.text

Imports System.ComponentModel
Partial Public Class Subcontratas_form
    Inherits System.Windows.Forms.Form

    'Requerido por el Diseñador de Windows Forms

    Public _idsModificar As List(Of String) = New List(Of String)

    Dim meses As Hashtable = New Hashtable
    Dim todasSubcontratas As List(Of String) = New List(Of String)
    Dim subcontrataSelect As String = ""
    Dim tabla01 As DataTable = New DataTable
    Dim tabla02 As DataTable = New DataTable
    Dim todasCodigoCuentaCotizacion As List(Of String) = New List(Of String)
    Dim cccSelect As String = ""
    Dim todasCentrosCotizacion As List(Of String) = New List(Of String)
    ''' <summary>
    ''' Id of the chosen centre, as text. Empty means no centre is chosen: the save refuses to run,
    ''' and a company change clears it back to empty.
    ''' </summary>
    Dim centroscotizacionSelect As String = ""
    Dim todosAsuntos As List(Of String) = New List(Of String)
    ''' <summary>
    ''' Rows of the chosen centre's contracts, bound to grid_contratos_ett and reused to build the
    ''' contract list of the employees tab.
    ''' </summary>
    Dim todosPedidosAbiertos As DataTable = New DataTable
    Dim EmpleadosContrato As DataTable = New DataTable
    Dim todosPedidos As List(Of String) = New List(Of String)
    ''' <summary>
    ''' id_pedido of the chosen Murano order; while it is empty, the contract is saved with no
    ''' order.
    ''' </summary>
    Dim pedidosSelect As String = ""
    Dim todosCategorias As List(Of String) = New List(Of String)
    Dim CategoriasSelect As String = ""
    Dim id_puestoSelect As String = ""
    Dim todosCategoriasPortugal As List(Of String) = New List(Of String)
    Dim CategoriasPortugalSelect As String = ""
    Dim todosPedidos_empleados As List(Of String) = New List(Of String)
    ''' <summary>
    ''' id_contrato_ett of the contract chosen in the employees tab.
    ''' </summary>
    Dim pedidos_empleadosSelect As String = ""
    ''' <summary>
    ''' Built in Load, once the opener has set _id_empresa and _auth_id.
    ''' </summary>
    Dim subcontratas As Subcontratas
    Dim todasEtts As List(Of String) = New List(Of String)
    ''' <summary>
    ''' Holds a name, not an id; it is the key looked up in Etts_ids and subcontratas_ids.
    ''' </summary>
    Dim EttsSelect As String = ""
    Dim todosEmpleados As List(Of String) = New List(Of String)
    ''' <summary>
    ''' cod_empleado of the chosen employee.
    ''' </summary>
    Dim empleadosSelect As String = ""
    Dim todasEtts_centro_cotiz As List(Of String) = New List(Of String)

    Dim modificar_documento As Integer = 0
    Dim ruta_archivos As String = ""
    ''' <summary>
    ''' getError logs an error, and the text it returns is what the save shows in its message box.
    ''' </summary>
    Dim err As ControlErrores = New ControlErrores
    Dim tool As Tools = New Tools

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes the base Dispose run even when disposing the components throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private Sub Subcontratas_form_Load(sender As Object, e As EventArgs) Handles Me.Load
        tool.CenterForm(Me, Me.ParentForm)
        ' Created before the combo is bound below, because binding can raise SelectedIndexChanged,
        ' which calls subcontratas.getCentroCotizacion.
        subcontratas = New Subcontratas(_id_empresa, CStr(_auth_id))

        ' The user's companies are the _miCnf entries whose key contains "empresa", as in the
        ' configuration window.
        Dim empresasTable As DataTable = New DataTable
        empresasTable.Columns.Add("id")
        empresasTable.Columns.Add("empresa")
        For Each data As DictionaryEntry In _miCnf
            ' Contains matches every such key, so entries such as "empresa1" and "empresa2" each
            ' add a company row.
            If data.Key.ToString.Contains("empresa") Then
                Dim EmpresasRow As DataRow = empresasTable.NewRow()
                EmpresasRow("id") = data.Value("id_empresa")
                EmpresasRow("empresa") = data.Value("empresa")
                empresasTable.Rows.Add(EmpresasRow)
            End If
        Next
        ' ValueMember goes before DataSource, so SelectedValue already holds the id when
        ' SelectedIndexChanged loads that company's centres.
        cb_empresa.DisplayMember = "empresa"
        cb_empresa.ValueMember = "id"
        cb_empresa.DataSource = empresasTable
        ' Starts on the company that the form was opened with.
        cb_empresa.SelectedValue = _id_empresa

        ' Shown again only by the Condiciones_etts_por_categoria button.
        Panel6.Hide()
        ' Load returns at once; the ETT, employee and Portugal category lists stay empty until
        ' RunWorkerCompleted fills them.
        BackgroundWorker_cargarDatos.RunWorkerAsync()
    End Sub

    Private Sub BackgroundWorker_cargarDatos_DoWork(sender As Object, e As DoWorkEventArgs) Handles BackgroundWorker_cargarDatos.DoWork
        ' Runs off the window's thread, so it only sets fields and touches no control. An error is
        ' logged and skips the loads after it, which leaves those lists as the empty ones from
        ' their declarations.
        Try
            ' Each getIds-style call returns the map built by the get call just before it.
            todasSubcontratas = subcontratas.getSubcontratas()
            subcontratas_ids = subcontratas.getIds()
            todasEtts = subcontratas.getEtts()
            Etts_ids = subcontratas.getIdsEtts()
            todasEtts_centro_cotiz = subcontratas.getEtts_centro_cotiz()
            idsEtts_centro_cotiz = subcontratas.getIdsEtts_centro_cotiz()
            todasCodigoCuentaCotizacion = subcontratas.getCodigoCuentaCotizacion()
            CodigoCuentascotizacion_ids = subcontratas.getIdsCCC()
            todosEmpleados = subcontratas.getEmpleados()
            Empleados_ids = subcontratas.getIdsEmpleados()
            todosCategoriasPortugal = subcontratas.getCategoriasPortugal()
            categoriasPortugal_ids = subcontratas.getIdsCategoriasPortugal()
        Catch ex As MySqlException
            ' The MySQL error number is passed on; other exceptions pass 0.
            err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Carga Subcontratas", Nothing, Nothing, ex.Number)
        Catch ex As Exception
            err.getError(_auth_id, Nothing, "Exception", ex.Message, "Carga Subcontratas", Nothing, Nothing, 0)
        End Try
    End Sub

    ''' <summary>
    ''' After a failed DoWork, any list that was not reached is still empty, so its AddRange adds
    ''' nothing.
    ''' </summary>
    Private Sub BackgroundWorker_cargarDatos_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles BackgroundWorker_cargarDatos.RunWorkerCompleted
        ' Back on the window's thread, the lists show every entry until a search narrows them.
        lista_subcontratas.Items.AddRange(todasSubcontratas.ToArray)
        Lista_etts.Items.AddRange(todasEtts.ToArray)
        Lista_empleados.Items.AddRange(todosEmpleados.ToArray)
        Lista_categorias_portugal.Items.AddRange(todosCategoriasPortugal.ToArray)
    End Sub

    ''' <summary>
    ''' Puts in lista the entries of todos that contain every word typed in campo, in any case and
    ''' order, and returns how many there are. An empty field shows them all.
    ''' </summary>
    Private Function filtrarLista(campo As TextBox, lista As ListBox, todos As List(Of String)) As Integer
        Dim datsource() As String = todos.ToArray
        ' The text "Ana  Pé" splits into "ana", "" and "pé"; the empty piece is skipped, and
        ' "Pérez, Ana" passes both words, in any order.
        For Each ct As String In campo.Text.ToLower.Split(" ")
            If ct <> "" Then
                ' Distinct shows a repeated entry only once.
                datsource = (From x As String In datsource Where x.ToLower.Contains(ct) Select x).Distinct.ToArray
            End If
        Next
        lista.Items.Clear()
        lista.Items.AddRange(datsource)
        ' As in the program's other searches, a letter that leaves no match is taken back; the
        ' shorter text runs this search again.
        If datsource.Count = 0 And campo.Text <> "" Then
            ' Setting Text raises TextChanged, so the handler filters again and may pick a single
            ' match there; this call still returns 0, so its own caller picks nothing.
            campo.Text = campo.Text.Remove(campo.Text.Length - 1)
            campo.Select(campo.Text.Length, 0)
        End If
        Return datsource.Count
    End Function

    Private Sub Etts_TextChanged(sender As Object, e As EventArgs) Handles Etts.TextChanged
        ' A single match is chosen at once.
        If filtrarLista(Etts, Lista_etts, todasEtts) = 1 And Etts.Text <> "" Then
            ' Selecting the row gives elegirEtt the SelectedItem that it reads.
            Lista_etts.SetSelected(0, True)
            elegirEtt()
        End If
    End Sub

    ''' <summary>
    ''' Picks the selected ETT: it stores the name, writes it in the field and in subcontrata, finds
    ''' the ETT's centre and loads that centre's contracts. With no row selected, nothing changes.
    ''' </summary>
    Private Sub elegirEtt()
        If Lista_etts.SelectedIndex >= 0 Then
            EttsSelect = Lista_etts.SelectedItem.ToString
            ' Detached while the chosen name is written, so the search does not run on it.
            RemoveHandler Etts.TextChanged, AddressOf Etts_TextChanged
            Etts.Text = EttsSelect
            Etts.Select(Etts.Text.Length, 0)
            AddHandler Etts.TextChanged, AddressOf Etts_TextChanged
            ' getEtts gives the IdProveedor of the ETT, and getEtts_centro_cotiz its centre under
            ' that IdProveedor.
            centroscotizacionSelect = idsEtts_centro_cotiz(Etts_ids(EttsSelect)("id_proveedor"))("id_centro_cotizacion").ToString
            subcontrata.Text = EttsSelect
            cargarContratosEtt()
        End If
    End Sub

    Private Sub Lista_etts_Click(sender As Object, e As EventArgs) Handles Lista_etts.Click
        elegirEtt()
    End Sub

    Private Sub Etts_KeyUp(sender As Object, e As KeyEventArgs) Handles Etts.KeyUp
        ' The down arrow moves into the list, to choose with the keyboard.
        If e.KeyCode = Keys.Down And Lista_etts.Items.Count > 0 Then
            Lista_etts.Focus()
            ' Selecting the first row lets Enter in the list pick it straight away.
            Lista_etts.SelectedIndex = 0
        End If
    End Sub

    Private Sub Lista_etts_KeyUp(sender As Object, e As KeyEventArgs) Handles Lista_etts.KeyUp
        ' Enter picks the highlighted ETT, as a click does.
        If e.KeyCode = Keys.Enter Then
            elegirEtt()
        End If
    End Sub

    Private Sub centro_cotizacion_TextChanged(sender As Object, e As EventArgs) Handles centro_cotizacion.TextChanged
        ' The same search as for ETTs, over the centres of the chosen company.
        If filtrarLista(centro_cotizacion, Lista_centrocotizacion, todasCentrosCotizacion) = 1 And centro_cotizacion.Text <> "" Then
            Lista_centrocotizacion.SetSelected(0, True)
            elegirCentroCotizacion()
        End If
    End Sub

    ''' <summary>
    ''' Picks a centre directly: its id and account come from Centroscotizacion_ids under the name
    ''' shown, and its supplier becomes EttsSelect so that the orders can be loaded for it.
    ''' </summary>
    Private Sub elegirCentroCotizacion()
        If Lista_centrocotizacion.SelectedIndex >= 0 Then
            Dim centro As String = Lista_centrocotizacion.SelectedItem.ToString
            RemoveHandler centro_cotizacion.TextChanged, AddressOf centro_cotizacion_TextChanged
            centro_cotizacion.Text = centro
            centro_cotizacion.Select(centro_cotizacion.Text.Length, 0)
            AddHandler centro_cotizacion.TextChanged, AddressOf centro_cotizacion_TextChanged
            centroscotizacionSelect = Centroscotizacion_ids(centro)("id_centro_cotizacion").ToString
            ' Concatenating "" gives text for the field even when the account value is Nothing.
            ccc.Text = Centroscotizacion_ids(centro)("cuenta_cotizacion") & ""
            ' proveedor_centro_murano returns the RazonSocial of the centre's supplier, the name that
            ' getPedidos looks up.
            EttsSelect = subcontratas.proveedor_centro_murano(centro)
            subcontrata.Text = EttsSelect
            cargarContratosEtt()
        End If
    End Sub

    Private Sub Lista_centrocotizacion_Click(sender As Object, e As EventArgs) Handles Lista_centrocotizacion.Click
        elegirCentroCotizacion()
    End Sub

    ''' <summary>
    ''' Shows the contracts of the chosen ETT centre in the grid and in the order list of the
    ''' employees tab, and the open Murano orders of its supplier in the order list of a new
    ''' contract.
    ''' </summary>
    Private Sub cargarContratosEtt()
        ' Contracts are looked up by the centre's id, so the ETT route and the centre route load
        ' the same data.
        todosPedidosAbiertos = subcontratas.getPedidosAbiertos(centroscotizacionSelect)
        grid_contratos_ett.DataSource = todosPedidosAbiertos

        todosPedidos_empleados = New List(Of String)
        ' A new table on each load, because Add would throw on a name that is already in it.
        pedidos_empleados_ids = New Hashtable
        For Each contrato As DataRow In todosPedidosAbiertos.Rows
            ' The contract id keeps two contracts on the same order apart.
            Dim nombre As String = "(" & contrato("id_contrato_ett") & ") " & contrato("pedido_sage")
            ' A contract 12 on order P-100 shows as "(12) P-100", and that text is the key that
            ' elegirPedidoEmpleados looks up.
            todosPedidos_empleados.Add(nombre)
            pedidos_empleados_ids.Add(nombre, contrato)
        Next
        pedidos_empleadosSelect = ""
        Pedido_empleados.Text = ""
        ' Clearing the text raises TextChanged only when the field held something, so this
        ' explicit call fills the list in either case.
        filtrarLista(Pedido_empleados, Lista_pedidos_empleados, todosPedidos_empleados)

        todosPedidos = New List(Of String)
        pedidos_ids = New Hashtable
        ' getPedidos only knows the suppliers that getSubcontratas lists.
        If subcontratas_ids IsNot Nothing AndAlso subcontratas_ids.ContainsKey(EttsSelect) Then
            ' id_empresa_solvirel is the company chosen in cb_empresa.
            todosPedidos = subcontratas.getPedidos(EttsSelect, id_empresa_solvirel)
            pedidos_ids = subcontratas.getIdsPedidos()
        End If
        pedidosSelect = ""
        pedido.Text = ""
        ' As above, this call fills the order list even when the text was already empty.
        filtrarLista(pedido, Lista_pedido, todosPedidos)
    End Sub

    Private Sub pedido_TextChanged(sender As Object, e As EventArgs) Handles pedido.TextChanged
        If filtrarLista(pedido, Lista_pedido, todosPedidos) = 1 And pedido.Text <> "" Then
            Lista_pedido.SetSelected(0, True)
            elegirPedido()
        End If
    End Sub

    Private Sub elegirPedido()
        If Lista_pedido.SelectedIndex >= 0 Then
            RemoveHandler pedido.TextChanged, AddressOf pedido_TextChanged
            pedido.Text = Lista_pedido.SelectedItem.ToString
            pedido.Select(pedido.Text.Length, 0)
            AddHandler pedido.TextChanged, AddressOf pedido_TextChanged
            ' pedidos_ids is keyed by the text shown in the list, which was just written into the
            ' field.
            pedidosSelect = pedidos_ids(pedido.Text)("id_pedido").ToString
        End If
    End Sub

    Private Sub Lista_pedido_Click(sender As Object, e As EventArgs) Handles Lista_pedido.Click
        elegirPedido()
    End Sub

    Private Sub Pedido_empleados_TextChanged(sender As Object, e As EventArgs) Handles Pedido_empleados.TextChanged
        If filtrarLista(Pedido_empleados, Lista_pedidos_empleados, todosPedidos_empleados) = 1 And Pedido_empleados.Text <> "" Then
            Lista_pedidos_empleados.SetSelected(0, True)
            elegirPedidoEmpleados()
        End If
    End Sub

    Private Sub elegirPedidoEmpleados()
        If Lista_pedidos_empleados.SelectedIndex >= 0 Then
            RemoveHandler Pedido_empleados.TextChanged, AddressOf Pedido_empleados_TextChanged
            Pedido_empleados.Text = Lista_pedidos_empleados.SelectedItem.ToString
            Pedido_empleados.Select(Pedido_empleados.Text.Length, 0)
            AddHandler Pedido_empleados.TextChanged, AddressOf Pedido_empleados_TextChanged
            ' The key is the "(id) order" text built in cargarContratosEtt.
            Dim contrato As DataRow = pedidos_empleados_ids(Pedido_empleados.Text)
            pedidos_empleadosSelect = contrato("id_contrato_ett").ToString
            ' The employee's dates start as those of the ETT contract.
            f_alta.Value = contrato("fecha_contrato")
            ' With no planned end, f_baja keeps whatever date it showed before.
            If Not IsDBNull(contrato("fecha_fin_contrato_prevista")) Then
                f_baja.Value = contrato("fecha_fin_contrato_prevista")
            End If
        End If
    End Sub

    Private Sub Lista_pedidos_empleados_Click(sender As Object, e As EventArgs) Handles Lista_pedidos_empleados.Click
        elegirPedidoEmpleados()
    End Sub

    Private Sub Empleado_TextChanged(sender As Object, e As EventArgs) Handles Empleado.TextChanged
        If filtrarLista(Empleado, Lista_empleados, todosEmpleados) = 1 And Empleado.Text <> "" Then
            Lista_empleados.SetSelected(0, True)
            elegirEmpleado()
        End If
    End Sub

    Private Sub elegirEmpleado()
        If Lista_empleados.SelectedIndex >= 0 Then
            RemoveHandler Empleado.TextChanged, AddressOf Empleado_TextChanged
            Empleado.Text = Lista_empleados.SelectedItem.ToString
            Empleado.Select(Empleado.Text.Length, 0)
            AddHandler Empleado.TextChanged, AddressOf Empleado_TextChanged
            ' Empleados_ids is keyed by the employee's name as it is shown in the list.
            empleadosSelect = Empleados_ids(Empleado.Text)("cod_empleado").ToString
        End If
    End Sub

    Private Sub Lista_empleados_Click(sender As Object, e As EventArgs) Handles Lista_empleados.Click
        elegirEmpleado()
    End Sub

    Private Sub Empleado_KeyUp(sender As Object, e As KeyEventArgs) Handles Empleado.KeyUp
        If e.KeyCode = Keys.Down And Lista_empleados.Items.Count > 0 Then
            Lista_empleados.Focus()
            Lista_empleados.SelectedIndex = 0
        End If
    End Sub

    Private Sub Lista_empleados_KeyUp(sender As Object, e As KeyEventArgs) Handles Lista_empleados.KeyUp
        If e.KeyCode = Keys.Enter Then
            elegirEmpleado()
        End If
    End Sub

    Private Sub cb_empresa_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_empresa.SelectedIndexChanged
        ' The empresa matriz gives the ETT centres of its accounts and the Murano company of the
        ' orders.
        If cb_empresa.SelectedIndex >= 0 Then
            ' This company is the one that getCentroCotizacion below and the later getPedidos
            ' calls use.
            id_empresa_solvirel = cb_empresa.SelectedValue
            ' No centre of the previous company stays chosen.
            centroscotizacionSelect = ""
            ccc.Text = ""
            subcontrata.Text = ""
            todasCentrosCotizacion = subcontratas.getCentroCotizacion(id_empresa_solvirel)
            Centroscotizacion_ids = subcontratas.getIdsCentroCotizacion()
            ' The new centres are filtered by whatever text is already in centro_cotizacion; if
            ' none of them matches, letters are taken back one by one until some do.
            filtrarLista(centro_cotizacion, Lista_centrocotizacion, todasCentrosCotizacion)
        End If
    End Sub

    Private Sub lock_ett_Click(sender As Object, e As EventArgs) Handles lock_ett.Click
        ' A disabled field keeps the chosen ETT while the rest of the contract changes.
        If Etts.Enabled Then
            Etts.Enabled = False
            Lista_etts.Enabled = False
            centro_cotizacion.Enabled = False
            Lista_centrocotizacion.Enabled = False
            ' The closed padlock shows that both ways of choosing the centre are locked.
            lock_ett.Image = My.Resources.candadoCerrado
        Else
            Etts.Enabled = True
            Lista_etts.Enabled = True
            centro_cotizacion.Enabled = True
            Lista_centrocotizacion.Enabled = True
            lock_ett.Image = My.Resources.candadoAbierto
        End If
    End Sub

    Private Sub lock_empresa_Click(sender As Object, e As EventArgs) Handles lock_empresa.Click
        ' Locking the combo keeps id_empresa_solvirel and its centres while other fields change.
        If cb_empresa.Enabled Then
            cb_empresa.Enabled = False
            lock_empresa.Image = My.Resources.candadoCerrado
        Else
            cb_empresa.Enabled = True
            lock_empresa.Image = My.Resources.candadoAbierto
        End If
    End Sub

    Private Sub Coste_hora_empleado_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Coste_hora_empleado.KeyPress, tb_porcentajeJornada.KeyPress
        ' Digits only; control keys such as backspace still work.
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub CheckBox6_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox6.CheckedChanged
        ' Unchecked, the contract is saved with no planned end date.
        DateTimePicker6.Enabled = CheckBox6.Checked
    End Sub

    Private Sub Condiciones_etts_por_categoria_Click(sender As Object, e As EventArgs) Handles Condiciones_etts_por_categoria.Click
        ' Toggles the panel that Load hides.
        Panel6.Visible = Not Panel6.Visible
    End Sub

    ''' <summary>
    ''' Both buttons save a new contract in the same way.
    ''' </summary>
    Private Sub Guardar_contrato_Click(sender As Object, e As EventArgs) Handles Guardar_contrato.Click, bt_nuevo_contrato.Click
        ' The centre is the only required choice; the order, the end date and the hours may all be
        ' left empty.
        If centroscotizacionSelect = "" Then
            MsgBox("Elija la ETT del contrato")
            Exit Sub
        End If
        Try
            Dim bbdd As BBDD = New BBDD()
            ' The connection is opened only when BBDD does not already have it open.
            If bbdd.isOpen() = False Then
                bbdd.abrirConexion()
            End If
            Dim cmd As New MySqlCommand("INSERT INTO etts_contrato_pedido (id_centro_cotizacion, id_codigoPedidoMurano, id_empresaMatriz, fecha_contrato, fecha_fin_contrato_prevista, horas_previstas)
                                         VALUES (@id_centro_cotizacion, @id_codigoPedidoMurano, @id_empresaMatriz, @fecha_contrato, @fecha_fin_contrato_prevista, @horas_previstas)", bbdd.conexion)
            cmd.Parameters.AddWithValue("@id_centro_cotizacion", centroscotizacionSelect)
            ' An empty order id is stored as NULL.
            cmd.Parameters.AddWithValue("@id_codigoPedidoMurano", IIf(pedidosSelect = "", DBNull.Value, pedidosSelect))
            ' The company comes from the combo's value, the same value that id_empresa_solvirel
            ' took.
            cmd.Parameters.AddWithValue("@id_empresaMatriz", cb_empresa.SelectedValue)
            ' Date drops the time of day, so only the calendar day is stored.
            cmd.Parameters.AddWithValue("@fecha_contrato", dtp_F_pedido_ett.Value.Date)
            cmd.Parameters.AddWithValue("@fecha_fin_contrato_prevista", IIf(CheckBox6.Checked, DateTimePicker6.Value.Date, DBNull.Value))
            ' The hours are sent as text, with a comma turned into a point: "7,5" goes as "7.5",
            ' so that MySQL reads it as a decimal.
            cmd.Parameters.AddWithValue("@horas_previstas", IIf(tb_HorasPrevistas.Text = "", DBNull.Value, tb_HorasPrevistas.Text.Replace(",", ".")))
            cmd.ExecuteNonQuery()
            bbdd.cerrarConexion()
            ' The new contract shows in the lists of the ETT.
            cargarContratosEtt()
        Catch ex As MySqlException
            ' The text returned by getError is shown as a critical message.
            MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Guardar contrato ETT", Nothing, Nothing, ex.Number), MsgBoxStyle.Critical)
        End Try
    End Sub
End Class
