' Loads supplier, order, centros_cotizacion, employee and category lookups from MySQL and builds
' the WinForms controls that show them. Each list loader opens its own BBDD, reads rows and fills
' two members together: a list of distinct display names for a combo box, and a Hashtable that
' maps each name to a small Hashtable of that row's id fields. A caller shows the list, then calls
' the matching getIds method and looks up the chosen text, so the loader must run before its
' lookup, and each load replaces what the previous one left. empresa_murano turns the stored
' company id into the external company code that several supplier and order queries filter on. The
' control factories build single controls and TableLayoutPanels, and crear_tlp_botones wires its
' buttons to seleccionar_boton_unico so that one button per panel is marked as selected.
Imports System.Data.SqlClient
Imports MonthCalendarControl
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports WinFormAnimation
Imports MySqlConnector

Public Class Subcontratas
    Private todosProveedores As List(Of String)
    Private ids As New Hashtable
    Private todosCodigoCuentaCotizacion As List(Of String)
    Private idsccc As New Hashtable
    Private todosCentrosCotizacion As List(Of String)
    Private idscentroscotizacion As New Hashtable
    Private todosPedidos As List(Of String)
    Private idsPedidos As New Hashtable
    Private todosCategoriasPortugal As List(Of String)
    Private idsCategoriasPortugal As New Hashtable
    ''' <summary>
    ''' Shared by getPedidosAbiertos and getEmpleadosContrato. Both clear and refill this one
    ''' instance and return it, so a table returned by either is emptied and refilled by the next
    ''' call to either. Clear removes rows but keeps columns, and Fill adds any columns it lacks, so
    ''' after both have run the table holds the union of both column sets.
    ''' </summary>
    Private todosPedidosAbiertos As New DataTable
    Private todosEmpleados As List(Of String)
    Private idsEmpleados As New Hashtable
    Private todosEtts As List(Of String)
    Private idsEtts As New Hashtable
    Private todosEtts_centro_cotiz As List(Of String)
    Private idsEtts_centro_cotiz As New Hashtable
    ''' <summary>
    ''' Stored as a String but passed to empresa_murano, whose parameter is an Integer, so it must
    ''' hold a whole number or those calls throw InvalidCastException.
    ''' </summary>
    Private id_empresa As String = ""
    Private _auth_id As String = ""

    ''' <summary>
    ''' Only stores the values; no query runs until a loader is called.
    ''' </summary>
    Sub New(id_empresa As String, _auth_id As String)
        Me.id_empresa = id_empresa
        Me._auth_id = _auth_id
    End Sub

    Public Function getSubcontratas() As List(Of String)
        Dim table As New BindingSource()
        Dim list As New Hashtable()

        ids.Clear()
        Dim bbdd As BBDD = New BBDD()
        If bbdd.isOpen() = False Then
            bbdd.abrirConexion()
        End If

        Dim _codigoEmpresa As String = empresa_murano(id_empresa)

        Dim dr As MySqlDataReader
        dr = bbdd.consulta("SELECT DISTINCT
	                                                pr.IdProveedor as codigo,
                                                    pr.RazonSocial as nombre
                                                    FROM murano.murano_Proveedores AS pr WHERE pr.CodigoEmpresa='1001'")

        todosProveedores = New List(Of String)
        Dim nombre As String = ""

        While dr.Read
            Dim hash As New Hashtable
            hash.Add("id_proveedor", dr("codigo"))
            hash.Add("proveedor", dr("nombre"))
            ' DISTINCT removes only identical id/name pairs, so two suppliers with the same name
            ' still both arrive here, and only the first one read is kept.
            If ids.ContainsKey(dr("nombre")) = False Then
                ids.Add(dr("nombre"), hash)
            End If
            Dim value As String = ""
            value = dr("nombre")
            If todosProveedores.Contains(value) = False Then
                todosProveedores.Add(value)
            End If
        End While

        table.DataSource = list

        dr.Close()
        bbdd.cerrarConexion()
        Return todosProveedores
    End Function

    ''' <summary>
    ''' Returns the live Hashtable filled by getSubcontratas. It is empty until that method, or
    ''' getPedidos, which calls it, has run.
    ''' </summary>
    Public Function getIds() As Hashtable
        Return ids
    End Function

    ''' <summary>
    ''' Lists suppliers of the company given by empresa_murano that have at least one
    ''' etts_contrato_pedido row. The INNER JOIN on cc.id_centro_cotizacion drops suppliers with no
    ''' linked centro or contract. A supplier with three contracts comes back three times, and the
    ''' ContainsKey and Contains checks reduce that to one entry keyed by RazonSocial.
    ''' </summary>
    Public Function getEtts() As List(Of String)
        Dim table As New BindingSource()
        Dim list As New Hashtable()

        idsEtts.Clear()
        Dim bbdd As BBDD = New BBDD()
        If bbdd.isOpen() = False Then
            bbdd.abrirConexion()
        End If

        Dim _codigoEmpresa As String = empresa_murano(id_empresa)
        Dim dr As MySqlDataReader
        Dim cmd As New MySqlCommand("SELECT
	                                                pr.IdProveedor as codigo,
                                                    pr.RazonSocial as nombre
                                                    FROM murano.murano_Proveedores AS pr 
                                                    LEFT JOIN centros_cotizacion as cc on cc.murano_CodigoEmpresa=pr.CodigoEmpresa and cc.murano_CodigoProveedor=pr.CodigoProveedor
                                                    INNER JOIN etts_contrato_pedido as t on t.id_centro_cotizacion=cc.id_centro_cotizacion WHERE pr.CodigoEmpresa=@codigoEmpresa", bbdd.conexion)
        cmd.Parameters.AddWithValue("@codigoEmpresa", _codigoEmpresa)
        dr = cmd.ExecuteReader()

        todosEtts = New List(Of String)
        Dim nombre As String = ""

        While dr.Read
            Dim hash As New Hashtable
            hash.Add("id_proveedor", dr("codigo"))
            hash.Add("proveedor", dr("nombre"))
            If idsEtts.ContainsKey(dr("nombre")) = False Then
                idsEtts.Add(dr("nombre"), hash)
            End If
            Dim value As String = ""
            value = dr("nombre")
            If todosEtts.Contains(value) = False Then
                todosEtts.Add(value)
            End If
        End While

        table.DataSource = list

        dr.Close()
        bbdd.cerrarConexion()
        Return todosEtts
    End Function

    ''' <summary>
    ''' Holds the results of the last getEtts call, keyed by RazonSocial.
    ''' </summary>
    Public Function getIdsEtts() As Hashtable
        Return idsEtts
    End Function


    ''' <summary>
    ''' Loads every cuentas_cotizacion row with no filter, keyed by the cuenta_cotizacion text, so
    ''' getIdsCCC can map the chosen text back to id_cuenta_cotizacion.
    ''' </summary>
    Public Function getCodigoCuentaCotizacion() As List(Of String)
        Dim table As New BindingSource()
        Dim list As New Hashtable()

        idsccc.Clear()
        Dim bbdd As BBDD = New BBDD()
        If bbdd.isOpen() = False Then
            bbdd.abrirConexion()
        End If

        Dim dr As MySqlDataReader
        dr = bbdd.consulta("SELECT
	                                                cc.id_cuenta_cotizacion as codigo,
                                                    cc.cuenta_cotizacion as nombre
                                                    FROM cuentas_cotizacion AS cc")

        todosCodigoCuentaCotizacion = New List(Of String)
        Dim nombre As String = ""

        While dr.Read
            Dim hash As New Hashtable
            hash.Add("id_cuenta_cotizacion", dr("codigo"))
            hash.Add("cuenta_cotizacion", dr("nombre"))
            If idsccc.ContainsKey(dr("nombre")) = False Then
                idsccc.Add(dr("nombre"), hash)
            End If
            Dim value As String = ""
            value = dr("nombre")
            If todosCodigoCuentaCotizacion.Contains(value) = False Then
                todosCodigoCuentaCotizacion.Add(value)
            End If
        End While

        table.DataSource = list

        dr.Close()
        bbdd.cerrarConexion()
        Return todosCodigoCuentaCotizacion
    End Function

    Public Function getIdsCCC() As Hashtable
        Return idsccc
    End Function

    ''' <summary>
    ''' The id_empresa parameter hides the field of the same name, so this filters by the argument,
    ''' not by the constructor's value. The joins are LEFT JOINs, but the WHERE tests on cu.tipo_cc
    ''' and e.id_empresa discard rows with no matching account or company. Only centros whose
    ''' account has type ETT and belongs to that company are returned, and each entry also carries
    ''' the account text.
    ''' </summary>
    Public Function getCentroCotizacion(id_empresa As Integer) As List(Of String)
        Dim table As New BindingSource()
        Dim list As New Hashtable()

        idscentroscotizacion.Clear()
        Dim bbdd As BBDD = New BBDD()
        If bbdd.isOpen() = False Then
            bbdd.abrirConexion()
        End If
        Dim dr As MySqlDataReader
        dr = bbdd.consulta("SELECT
	                                                cc.id_centro_cotizacion as codigo,
                                                    cc.centro_cotizacion as nombre,
                                                    cu.cuenta_cotizacion
                                                    FROM centros_cotizacion AS cc
                                                    LEFT JOIN cuentas_cotizacion as cu on cu.id_cuenta_cotizacion=cc.id_cuenta_cotizacion
                                                    LEFT JOIN empresas as e on e.id_empresa=cu.id_empresa
                                                    WHERE cu.tipo_cc= 'ETT' AND e.id_empresa= " & id_empresa)

        todosCentrosCotizacion = New List(Of String)
        Dim nombre As String = ""

        While dr.Read
            Dim hash As New Hashtable
            hash.Add("id_centro_cotizacion", dr("codigo"))
            hash.Add("centro_cotizacion", dr("nombre"))
            hash.Add("cuenta_cotizacion", dr("cuenta_cotizacion"))
            If idscentroscotizacion.ContainsKey(dr("nombre")) = False Then
                idscentroscotizacion.Add(dr("nombre"), hash)
            End If
            Dim value As String = ""
            value = dr("nombre")
            If todosCentrosCotizacion.Contains(value) = False Then
                todosCentrosCotizacion.Add(value)
            End If
        End While

        table.DataSource = list

        dr.Close()
        bbdd.cerrarConexion()
        Return todosCentrosCotizacion
    End Function

    ''' <summary>
    ''' Returns the result of the last getCentroCotizacion call; each value holds
    ''' id_centro_cotizacion, centro_cotizacion and cuenta_cotizacion.
    ''' </summary>
    Public Function getIdsCentroCotizacion() As Hashtable
        Return idscentroscotizacion
    End Function

    ''' <summary>
    ''' Lists open orders (estado = 0) for the supplier named seleccionado, within the company given
    ''' by empresa_solvirel. The display name joins four header fields with hyphens: company 7, year
    ''' 24, series A and number 15 give 7-24-A-15. That text is also the key in idsPedidos that maps
    ''' back to IdPedidoPro.
    ''' </summary>
    Public Function getPedidos(seleccionado As String, empresa_solvirel As Integer) As List(Of String)
        Dim table As New BindingSource()
        Dim list As New Hashtable()

        idsPedidos.Clear()
        Dim bbdd As BBDD = New BBDD()
        If bbdd.isOpen() = False Then
            bbdd.abrirConexion()
        End If

        Dim _codigoEmpresa As String = empresa_murano(empresa_solvirel)

        ' Refills ids so that the lookup below sees the current suppliers; on a fresh instance ids
        ' would otherwise be empty.
        getSubcontratas()

        Dim dr As MySqlDataReader
        Dim cmd As New MySqlCommand("SELECT
                                                    p.IdPedidoPro as codigo,
                                                    CONCAT(p.CodigoEmpresa, '-', p.EjercicioPedido, '-', p.SeriePedido, '-', p.NumeroPedido) as nombre
                                                    FROM murano.murano_CabeceraPedidoProveedor AS p 
                                                    INNER JOIN murano.murano_Proveedores AS m ON m.CodigoEmpresa=1001 AND m.CodigoProveedor= p.CodigoProveedor
                                                    WHERE p.estado= 0 AND p.CodigoEmpresa = @codigoEmpresa AND m.IdProveedor = @idProveedor", bbdd.conexion)
        cmd.Parameters.AddWithValue("@codigoEmpresa", _codigoEmpresa)
        ' seleccionado must be a name present in ids. A missing name makes the Hashtable return
        ' Nothing, and indexing that with id_proveedor throws NullReferenceException.
        cmd.Parameters.AddWithValue("@idProveedor", ids(seleccionado)("id_proveedor"))
        dr = cmd.ExecuteReader()

        todosPedidos = New List(Of String)
        Dim nombre As String = ""

        While dr.Read
            Dim hash As New Hashtable
            hash.Add("id_pedido", dr("codigo"))
            hash.Add("pedido", dr("nombre"))
            If idsPedidos.ContainsKey(dr("nombre")) = False Then
                idsPedidos.Add(dr("nombre"), hash)
            End If
            Dim value As String = ""
            value = dr("nombre")
            If todosPedidos.Contains(value) = False Then
                todosPedidos.Add(value)
            End If
        End While

        table.DataSource = list

        dr.Close()
        bbdd.cerrarConexion()
        Return todosPedidos
    End Function

    ''' <summary>
    ''' Keys are the hyphenated order names built by the last getPedidos call.
    ''' </summary>
    Public Function getIdsPedidos() As Hashtable
        Return idsPedidos
    End Function


    ''' <summary>
    ''' The ett argument is compared with id_centro_cotizacion, so callers pass a centro id, and
    ''' every contract of that centro is returned, newest fecha_contrato first. The derived table pd
    ''' holds only open orders. When a contract's order is closed or absent, pedido_sage is NULL,
    ''' but the LEFT JOIN still returns the contract row. Empresa and centro_cotizacion are likewise
    ''' NULL when no matching row exists.
    ''' </summary>
    Public Function getPedidosAbiertos(ett As String) As DataTable
        Dim bbdd As BBDD = New BBDD()
        If bbdd.isOpen() = False Then
            bbdd.abrirConexion()
        End If
        Dim _consulta As String = "SELECT
p.id_contrato_ett,
pd.nombre as pedido_sage, 
e.Empresa, 
cc.centro_cotizacion,
p.fecha_contrato, 
p.fecha_fin_contrato_prevista, 
p.horas_previstas,
p.id_centro_cotizacion, 
p.id_codigoPedidoMurano, 
p.id_empresaMatriz
FROM etts_contrato_pedido AS p 
LEFT JOIN empresas as e on e.id_empresa=p.id_empresaMatriz
LEFT JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=p.id_centro_cotizacion
LEFT JOIN (SELECT pd.IdPedidoPro as codigo, pd.CodigoEmpresa, CONCAT(pd.CodigoEmpresa, '-', pd.EjercicioPedido, '-', pd.SeriePedido, '-', pd.NumeroPedido) as nombre FROM murano.murano_CabeceraPedidoProveedor AS pd 
WHERE pd.estado= 0 ) as pd on pd.codigo = p.id_codigoPedidoMurano WHERE p.id_centro_cotizacion= @ett ORDER BY p.fecha_contrato DESC "

        Dim adapter As New MySqlDataAdapter(_consulta, bbdd.conexion)
        adapter.SelectCommand.Parameters.AddWithValue("@ett", ett)
        ' Without this Clear, Fill would append these rows after those of the previous call.
        todosPedidosAbiertos.Clear()
        adapter.Fill(todosPedidosAbiertos)

        bbdd.cerrarConexion()

        Return todosPedidosAbiertos
    End Function

    ''' <summary>
    ''' Returns the raw etts_contrato_pedido fields for one centro id, unsorted and without joins,
    ''' in the same shared DataTable that getPedidosAbiertos uses.
    ''' </summary>
    Public Function getEmpleadosContrato(ett As String) As DataTable
        Dim bbdd As BBDD = New BBDD()
        If bbdd.isOpen() = False Then
            bbdd.abrirConexion()
        End If
        Dim _consulta As String = "SELECT 
            id_centro_cotizacion, 
            id_codigoPedidoMurano, 
            id_empresaMatriz, 
            fecha_contrato, 
            fecha_fin_contrato_prevista, 
            horas_previstas
            FROM etts_contrato_pedido AS p 
            WHERE id_centro_cotizacion= @ett"

        Dim adapter As New MySqlDataAdapter(_consulta, bbdd.conexion)
        adapter.SelectCommand.Parameters.AddWithValue("@ett", ett)
        todosPedidosAbiertos.Clear()
        adapter.Fill(todosPedidosAbiertos)

        bbdd.cerrarConexion()

        Return todosPedidosAbiertos
    End Function

    ''' <summary>
    ''' Each display name combines the code with the upper-cased full name: cod_empleado 42 with
    ''' apellidos "a" and nombre "b" gives "(42) A, B". Because the code is part of the key, two
    ''' employees with the same name stay separate entries. GROUP BY gives one row per code, so the
    ''' duplicate checks find nothing to drop. The list keeps the query's surname-then-name order.
    ''' </summary>
    Public Function getEmpleados() As List(Of String)
        Dim table As New BindingSource()
        Dim list As New Hashtable()
        Dim bbdd As BBDD = New BBDD()
        If bbdd.isOpen() = False Then
            bbdd.abrirConexion()
        End If

        idsEmpleados.Clear()

        Dim dr As MySqlDataReader
        dr = bbdd.consulta("SELECT 
                                e.cod_empleado,
                                UPPER(CONCAT(e.apellidos, ', ', e.nombre)) AS nombre_completo
                                FROM empleados AS e 
                                GROUP BY e.cod_empleado
                                ORDER BY e.apellidos ASC, e.nombre ASC")

        todosEmpleados = New List(Of String)

        While dr.Read
            Dim hash As New Hashtable
            Dim nombre As String = ""
            hash.Add("cod_empleado", dr("cod_empleado"))
            hash.Add("nombre_completo", dr("nombre_completo"))

            nombre = "(" & dr("cod_empleado") & ") " & dr("nombre_completo")
            If idsEmpleados.ContainsKey(nombre) = False Then
                idsEmpleados.Add(nombre, hash)
            End If

            If todosEmpleados.Contains(nombre) = False Then
                todosEmpleados.Add(nombre)
            End If
        End While

        table.DataSource = list

        dr.Close()
        bbdd.cerrarConexion()
        Return todosEmpleados
    End Function

    ''' <summary>
    ''' Keys are the "(code) NAME" strings built by getEmpleados, not plain names.
    ''' </summary>
    Public Function getIdsEmpleados() As Hashtable
        Return idsEmpleados
    End Function

    ''' <summary>
    ''' Loads fr_puestos rows that have a puesto_pt, sorted by it and keyed by that text, with
    ''' id_puesto alongside. Excluding NULL puesto_pt keeps the String assignment below from
    ''' failing.
    ''' </summary>
    Public Function getCategoriasPortugal() As List(Of String)
        Dim table As New BindingSource()
        Dim list As New Hashtable()

        idsCategoriasPortugal.Clear()
        Dim bbdd As BBDD = New BBDD()
        If bbdd.isOpen() = False Then
            bbdd.abrirConexion()
        End If
        Dim dr As MySqlDataReader
        dr = bbdd.consulta("SELECT 
fr.puesto_pt as categoria, 
fr.id_puesto
FROM fr_puestos as fr
WHERE fr.puesto_pt IS NOT NULL
ORDER BY fr.puesto_pt")

        todosCategoriasPortugal = New List(Of String)
        Dim nombre As String = ""

        While dr.Read
            Dim hash As New Hashtable
            hash.Add("id_puesto", dr("id_puesto"))
            hash.Add("categoria", dr("categoria"))
            If idsCategoriasPortugal.ContainsKey(dr("categoria")) = False Then
                idsCategoriasPortugal.Add(dr("categoria"), hash)
            End If
            Dim value As String = ""
            value = dr("categoria")
            If todosCategoriasPortugal.Contains(value) = False Then
                todosCategoriasPortugal.Add(value)
            End If
        End While

        table.DataSource = list

        dr.Close()
        bbdd.cerrarConexion()
        Return todosCategoriasPortugal
    End Function

    Public Function getIdsCategoriasPortugal() As Hashtable
        Return idsCategoriasPortugal
    End Function


    ''' <summary>
    ''' Uses the same joins as getEtts, but keys by IdProveedor and stores the centro id. When one
    ''' supplier has several centros, only the first row read is kept, and with no ORDER BY the
    ''' database decides which row that is. The lookup therefore goes from IdProveedor to a single
    ''' id_centro_cotizacion.
    ''' </summary>
    Public Function getEtts_centro_cotiz() As List(Of String)
        Dim table As New BindingSource()
        Dim list As New Hashtable()

        idsEtts_centro_cotiz.Clear()
        Dim bbdd As BBDD = New BBDD()
        If bbdd.isOpen() = False Then
            bbdd.abrirConexion()
        End If

        Dim _codigoEmpresa As String = empresa_murano(id_empresa)
        Dim dr As MySqlDataReader
        Dim cmd As New MySqlCommand("SELECT
	                                                cc.id_centro_cotizacion as codigo,
                                                    pr.IdProveedor as nombre
                                                    FROM murano.murano_Proveedores AS pr 
                                                    LEFT JOIN centros_cotizacion as cc on cc.murano_CodigoEmpresa=pr.CodigoEmpresa and cc.murano_CodigoProveedor=pr.CodigoProveedor
                                                    INNER JOIN etts_contrato_pedido as t on t.id_centro_cotizacion=cc.id_centro_cotizacion WHERE pr.CodigoEmpresa=@codigoEmpresa", bbdd.conexion)
        cmd.Parameters.AddWithValue("@codigoEmpresa", _codigoEmpresa)
        dr = cmd.ExecuteReader()

        todosEtts_centro_cotiz = New List(Of String)
        Dim nombre As String = ""

        While dr.Read
            Dim hash As New Hashtable
            hash.Add("id_centro_cotizacion", dr("codigo"))
            hash.Add("id_proveedor", dr("nombre"))
            If idsEtts_centro_cotiz.ContainsKey(dr("nombre")) = False Then
                idsEtts_centro_cotiz.Add(dr("nombre"), hash)
            End If
            Dim value As String = ""
            value = dr("nombre")
            If todosEtts_centro_cotiz.Contains(value) = False Then
                todosEtts_centro_cotiz.Add(value)
            End If
        End While

        table.DataSource = list

        dr.Close()
        bbdd.cerrarConexion()
        Return todosEtts_centro_cotiz
    End Function

    Public Function getIdsEtts_centro_cotiz() As Hashtable
        Return idsEtts_centro_cotiz
    End Function

    ''' <summary>
    ''' Returns cod_empresa_murano for the given empresas row. If no row matches, the default
    ''' literal below comes back unchanged; if several match, the last one read wins. A NULL
    ''' cod_empresa_murano throws when it is assigned to the String.
    ''' </summary>
    Public Function empresa_murano(id_empresa As Integer) As String
        Dim bbdd As BBDD = New BBDD()
        If bbdd.isOpen() = False Then
            bbdd.abrirConexion()
        End If
        Dim codigo_empresa As String = "1003"
        Dim dr As MySqlDataReader
        dr = bbdd.consulta("SELECT e.cod_empresa_murano FROM empresas AS e WHERE e.id_empresa = " & id_empresa)
        While dr.Read
            codigo_empresa = dr("cod_empresa_murano")
        End While
        dr.Close()
        bbdd.cerrarConexion()
        Return codigo_empresa
    End Function

    ''' <summary>
    ''' Reverse of the ids lookup: returns the RazonSocial for one IdProveedor, or an empty string
    ''' when none matches. With several matches, the last one read wins.
    ''' </summary>
    Public Function proveedor_murano(IdProveedor As String) As String
        Dim bbdd As BBDD = New BBDD()
        If bbdd.isOpen() = False Then
            bbdd.abrirConexion()
        End If
        Dim proveedor As String = ""
        Dim dr As MySqlDataReader
        Dim cmd As New MySqlCommand("SELECT p.RazonSocial FROM murano.murano_Proveedores AS p WHERE p.IdProveedor = @IdProveedor", bbdd.conexion)
        cmd.Parameters.AddWithValue("@IdProveedor", IdProveedor)
        dr = cmd.ExecuteReader()
        While dr.Read
            proveedor = dr("RazonSocial")
        End While
        dr.Close()
        bbdd.cerrarConexion()
        Return proveedor
    End Function

    ''' <summary>
    ''' Finds the supplier name for a centro given by its centro_cotizacion text, not its id. The
    ''' WHERE on cc makes the first LEFT JOIN act as an inner match. The join to
    ''' etts_contrato_pedido can repeat the same name once per contract, but the loop keeps the last
    ''' row, so repeats do not change the result. Returns an empty string when no centro matches.
    ''' </summary>
    Public Function proveedor_centro_murano(centro As String) As String
        Dim bbdd As BBDD = New BBDD()
        If bbdd.isOpen() = False Then
            bbdd.abrirConexion()
        End If
        Dim proveedor As String = ""
        Dim dr As MySqlDataReader
        Dim cmd As New MySqlCommand("SELECT p.RazonSocial FROM murano.murano_Proveedores AS p 
LEFT JOIN centros_cotizacion as cc on cc.murano_CodigoEmpresa=p.CodigoEmpresa and cc.murano_CodigoProveedor=p.CodigoProveedor
LEFT JOIN etts_contrato_pedido as cp on cp.id_centro_cotizacion=cc.id_centro_cotizacion WHERE cc.centro_cotizacion = @etts", bbdd.conexion)
        cmd.Parameters.AddWithValue("@etts", centro)
        dr = cmd.ExecuteReader()
        While dr.Read
            proveedor = dr("RazonSocial")
        End While
        dr.Close()
        bbdd.cerrarConexion()
        Return proveedor
    End Function

    ''' <summary>
    ''' Factory keyed by id_cuadro_herramienta: 1 ComboBox, 2 TextBox, 3 DateTimePicker, 4 Label, 5
    ''' Button, 6 CheckBox, 7 ToolStrip, 8 NumericUpDown, 9 ListBox, 10 GroupBox, 11 RadioButton.
    ''' Any other code returns a bare Object that is not a Control. Every kind docks Fill, and all
    ''' but the DateTimePicker get a 1-pixel margin. texto is used only by the TextBox, Label,
    ''' Button, CheckBox, GroupBox and RadioButton.
    ''' </summary>
    Public Function crear_cuadro_herramienta(id_cuadro_herramienta As Integer, nombre As String, texto As String, tag As String, activo As Integer) As Object
        Dim _activo As Boolean
        ' Only 1 enables the control; 0 or any other value disables it.
        _activo = IIf(activo = 1, True, False)
        Dim objeto As Object = New Object
        If id_cuadro_herramienta = 1 Then
            Dim cbx_nuevo As New ComboBox
            cbx_nuevo.Name = nombre
            cbx_nuevo.Dock = DockStyle.Fill
            cbx_nuevo.Margin = New Padding(1)
            cbx_nuevo.DropDownStyle = ComboBoxStyle.DropDown
            cbx_nuevo.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cbx_nuevo.AutoCompleteSource = AutoCompleteSource.ListItems
            cbx_nuevo.SelectedText = 0
            cbx_nuevo.Tag = tag
            cbx_nuevo.Enabled = _activo
            objeto = cbx_nuevo
        ElseIf id_cuadro_herramienta = 2 Then
            Dim txt_nuevo As New TextBox
            txt_nuevo.Name = nombre
            txt_nuevo.Text = texto
            txt_nuevo.TextAlign = HorizontalAlignment.Left
            txt_nuevo.Dock = DockStyle.Fill
            txt_nuevo.Margin = New Padding(1)
            txt_nuevo.Multiline = False
            txt_nuevo.Tag = tag
            txt_nuevo.Enabled = _activo

            objeto = txt_nuevo
        ElseIf id_cuadro_herramienta = 3 Then
            Dim dtp_nuevo As New DateTimePicker
            dtp_nuevo.Name = nombre
            dtp_nuevo.Format = DateTimePickerFormat.Short
            dtp_nuevo.Dock = DockStyle.Fill
            dtp_nuevo.Tag = tag
            dtp_nuevo.Enabled = _activo
            objeto = dtp_nuevo
        ElseIf id_cuadro_herramienta = 4 Then
            Dim lbl_nuevo As New Label
            lbl_nuevo.Name = nombre
            lbl_nuevo.Text = texto
            lbl_nuevo.Dock = DockStyle.Fill
            lbl_nuevo.Margin = New Padding(1)
            lbl_nuevo.TextAlign = ContentAlignment.MiddleCenter
            lbl_nuevo.Tag = tag
            lbl_nuevo.Enabled = _activo
            objeto = lbl_nuevo
        ElseIf id_cuadro_herramienta = 5 Then
            Dim btn_nuevo As New Button
            btn_nuevo.Name = nombre
            btn_nuevo.Text = texto
            btn_nuevo.Tag = tag
            btn_nuevo.Dock = DockStyle.Fill
            btn_nuevo.Margin = New Padding(1)
            btn_nuevo.FlatStyle = FlatStyle.Flat
            btn_nuevo.FlatAppearance.MouseOverBackColor = Color.PaleTurquoise
            btn_nuevo.FlatAppearance.BorderSize = 1
            btn_nuevo.FlatAppearance.BorderColor = Color.DarkGray
            btn_nuevo.BackColor = Color.Transparent
            btn_nuevo.TextAlign = ContentAlignment.MiddleCenter
            btn_nuevo.Enabled = _activo
            objeto = btn_nuevo
        ElseIf id_cuadro_herramienta = 6 Then
            Dim chk_nuevo As New CheckBox
            chk_nuevo.Name = nombre
            chk_nuevo.Text = texto
            chk_nuevo.Dock = DockStyle.Fill
            chk_nuevo.Margin = New Padding(1)
            chk_nuevo.TextAlign = ContentAlignment.MiddleCenter
            chk_nuevo.Tag = tag
            chk_nuevo.Enabled = _activo
            chk_nuevo.Checked = False
            objeto = chk_nuevo
        ElseIf id_cuadro_herramienta = 7 Then 'TOOLSTRIP
            Dim tls_nuevo As New ToolStrip
            tls_nuevo.Name = nombre
            tls_nuevo.Dock = DockStyle.Fill
            tls_nuevo.Margin = New Padding(1)
            tls_nuevo.Tag = tag
            tls_nuevo.Enabled = _activo
            objeto = tls_nuevo
        ElseIf id_cuadro_herramienta = 8 Then
            Dim nud_nuevo As New NumericUpDown
            nud_nuevo.Name = nombre
            nud_nuevo.Dock = DockStyle.Fill
            nud_nuevo.Margin = New Padding(1)
            nud_nuevo.Tag = tag
            nud_nuevo.Enabled = _activo
            nud_nuevo.TextAlign = HorizontalAlignment.Center
            ' Limits input to whole numbers from 0 to 100.
            nud_nuevo.Maximum = 100
            nud_nuevo.Minimum = 0
            nud_nuevo.DecimalPlaces = 0
            objeto = nud_nuevo
        ElseIf id_cuadro_herramienta = 9 Then
            Dim lbx_nuevo As New ListBox
            lbx_nuevo.Name = nombre
            lbx_nuevo.Dock = DockStyle.Fill
            lbx_nuevo.Margin = New Padding(1)
            lbx_nuevo.Tag = tag
            lbx_nuevo.Enabled = _activo
            objeto = lbx_nuevo
        ElseIf id_cuadro_herramienta = 10 Then
            Dim grb_nuevo As New GroupBox
            grb_nuevo.Name = nombre
            grb_nuevo.Text = texto
            grb_nuevo.Dock = DockStyle.Fill
            grb_nuevo.Margin = New Padding(1)
            grb_nuevo.Tag = tag
            grb_nuevo.Enabled = _activo
            objeto = grb_nuevo
        ElseIf id_cuadro_herramienta = 11 Then
            ' This kind does not read activo, so it keeps the default enabled state.
            Dim rb_nuevo As New RadioButton
            rb_nuevo.Name = nombre
            rb_nuevo.Text = texto
            rb_nuevo.Dock = DockStyle.Fill
            rb_nuevo.Margin = New Padding(1)
            rb_nuevo.Tag = tag
            objeto = rb_nuevo
        End If
        Return objeto
    End Function

    Public Function crear_groupbox(nombre As String, txt As String, tag As String) As GroupBox
        Dim new_grb As New GroupBox
        new_grb.Name = nombre
        new_grb.Text = txt
        new_grb.Tag = tag
        new_grb.Dock = DockStyle.Fill
        new_grb.FlatStyle = FlatStyle.System
        Return new_grb
    End Function

    ''' <summary>
    ''' Each column gets Percent 1/col and each row Percent 1/fila. Percent sizes are shared out in
    ''' proportion, so the small values still split space evenly: col 4 gives four columns of 0.25,
    ''' a quarter of the width each. A col or fila of 0 adds no styles, because its loop does not
    ''' run.
    ''' </summary>
    Public Function crear_tlp(col As Integer, fila As Integer, nombre As String, scroll_ As Integer) As TableLayoutPanel
        Dim new_tlp As New TableLayoutPanel

        new_tlp.Location = New Point(1, 1)
        new_tlp.Name = nombre
        new_tlp.ColumnCount = col
        new_tlp.RowCount = fila
        new_tlp.AutoSize = True
        new_tlp.AutoSizeMode = AutoSizeMode.GrowAndShrink

        ' AutoScroll is turned on only for 1; any other value leaves it off.
        If scroll_ = 1 Then
            new_tlp.AutoScroll = True
        End If

        For iterador_columna As Integer = 0 To new_tlp.ColumnCount - 1
            new_tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 1 / col))
        Next

        For iterador_fila As Integer = 0 To new_tlp.RowCount - 1
            new_tlp.RowStyles.Add(New RowStyle(SizeType.Percent, 1 / fila))
        Next

        new_tlp.Dock = DockStyle.Fill

        Return new_tlp
    End Function

    ''' <summary>
    ''' Builds a grid with one button per DataTable row, filled left to right and then down, with
    ''' rows 30 pixels high. dt must have id and cod columns: id becomes the button's Name and cod
    ''' its caption.
    ''' </summary>
    Public Function crear_tlp_botones(col As Integer, min_filas As Integer, nombre As String, scroll_ As Integer, dt As DataTable) As TableLayoutPanel
        Dim new_tlp As New TableLayoutPanel
        ' Math.Round rounds halves to even, and the +1 covers any remainder. For example, 7 rows
        ' in 3 columns give 2.33, rounded to 2, plus 1 = 3 rows for 3+3+1 buttons. 5 rows in 2
        ' columns give 2.5, rounded to 2, plus 1 = 3 rows for 2+2+1 buttons. An empty table gives
        ' 1 row, raised to min_filas if that is larger.
        Dim num_filas As Integer = Math.Round(dt.Rows.Count / col, 0) + 1
        If num_filas < min_filas Then
            num_filas = min_filas
        End If

        new_tlp.Location = New Point(1, 1)
        new_tlp.Name = nombre
        new_tlp.ColumnCount = col
        new_tlp.RowCount = num_filas
        new_tlp.AutoSize = True
        new_tlp.AutoSizeMode = AutoSizeMode.GrowAndShrink
        If scroll_ = 1 Then
            new_tlp.AutoScroll = True
        End If

        For iterador_columna As Integer = 0 To new_tlp.ColumnCount - 1
            new_tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 1 / col))
        Next

        For iterador_fila As Integer = 0 To new_tlp.RowCount - 1
            new_tlp.RowStyles.Add(New RowStyle(SizeType.Absolute, 30))
        Next

        new_tlp.Dock = DockStyle.Fill
        Dim fila As Integer = 0
        Dim columna As Integer = 0
        For Each row In dt.Rows
            ' Code 5 always yields a Button, so converting the returned Object succeeds. The
            ' button starts enabled with an empty Tag.
            Dim btn As Button = crear_cuadro_herramienta(5, row("id"), row("cod"), "", 1)
            ' Every button shares seleccionar_boton_unico, which finds its siblings through the
            ' button's Parent, so each button has to be added directly to this panel.
            AddHandler btn.Click, AddressOf seleccionar_boton_unico
            new_tlp.Controls.Add(btn, columna, fila)
            ' Wraps after the last column: with col 3, buttons go to cells (0,0), (1,0), (2,0) and
            ' then (0,1).
            If columna < col - 1 Then
                columna = columna + 1
            Else
                columna = 0
                fila = fila + 1
            End If

        Next

        Return new_tlp
    End Function

    ''' <summary>
    ''' Walks the container depth-first, adding each control of type T and then the matches inside
    ''' it, so nested matches follow their parent. The result covers controls at any depth but never
    ''' includes contenedor itself.
    ''' </summary>
    Public Function ObtenerControles(Of T As Control)(contenedor As Control) As List(Of T)
        Dim controles As New List(Of T)()
        For Each ctrl As Control In contenedor.Controls
            If TypeOf ctrl Is T Then
                controles.Add(CType(ctrl, T))
            End If
            controles.AddRange(ObtenerControles(Of T)(ctrl))
        Next
        Return controles
    End Function
    ''' <summary>
    ''' Tag 1 marks the selected button and Tag 0 an unselected one. This overwrites the empty Tag
    ''' given at creation. A click from the keyboard carries no mouse button and selects, as the
    ''' left button does.
    ''' </summary>
    Public Sub seleccionar_boton_unico(sender As Button, e As EventArgs)
        Dim btn_nuevo As Button = sender
        ' The button's Parent must be a TableLayoutPanel; any other container type makes this
        ' conversion throw InvalidCastException.
        Dim tlp_boton As TableLayoutPanel = btn_nuevo.Parent

        If Not TypeOf e Is MouseEventArgs OrElse DirectCast(e, MouseEventArgs).Button = MouseButtons.Left Then

            ' Every Button in the panel, nested ones included, is reset before the clicked one is
            ' marked, so the clicked button ends up as the only one with Tag 1.
            For Each control As Control In ObtenerControles(Of Button)(tlp_boton)
                control.BackColor = SystemColors.Control
                control.Tag = 0
            Next
            btn_nuevo.BackColor = Color.PaleGreen
            btn_nuevo.Tag = 1
        ElseIf DirectCast(e, MouseEventArgs).Button = MouseButtons.Right Then
            btn_nuevo.BackColor = SystemColors.Control
            btn_nuevo.Tag = 0
        End If
    End Sub

    Public Function Consulta_datatable(sql As String) As DataTable
        Dim dt As New DataTable
        Dim adaptador As MySqlDataAdapter
        Dim bbdd As BBDD = New BBDD()
        If bbdd.isOpen() = False Then
            bbdd.abrirConexion()
        End If
        adaptador = New MySqlDataAdapter(sql, bbdd.conexion)
        adaptador.Fill(dt)
        bbdd.cerrarConexion()
        Return dt
    End Function

End Class
