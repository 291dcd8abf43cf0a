Imports MySqlConnector
''' <summary>
''' Loads the work centres visible to one company and authenticated employee. Both getCentros
''' overloads rebuild the shared lookups, and getIds, getCIds and getI read whatever the last call
''' left in them.
''' </summary>
Public Class Centros


    Private todosCentros As List(Of String)
    ''' <summary>
    ''' Maps id_centro_trabajo to a Hashtable holding the row's three columns; it is cleared at the
    ''' start of each load.
    ''' </summary>
    Private ids As New Hashtable
	''' <summary>
	''' Maps the centre's display name to its id. It is never cleared, so names from earlier loads
	''' remain, and the first id seen for a name wins.
	''' </summary>
	Private cids As New Hashtable
    Private id_empresa As String=""
	Private _auth_id As String=""

    Sub New(id_empresa As String, _auth_id As String)
        Me.id_empresa = id_empresa
		Me._auth_id = _auth_id
    End Sub

    'statics
	Public Function getCentros() As List(Of String)
		Dim bindingCentros As New BindingSource
		Dim centros3 As New Hashtable
		Me.ids.Clear()
		Dim db As New BBDD
		' Each call creates its own BBDD, so the connection opened here belongs to this call alone
		' and is closed before returning.
		If db.isOpen() = False Then
			db.abrirConexion()
		End If
		' Lists the company's centres whose delegation is linked to the employee in
		' relacion_empleado_delegacion, ordered by name.
		Dim command As New MySqlCommand("SELECT 
		                            c.cod_ct_asesoria,
		                            c.id_centro_trabajo,
		                            CONCAT(c.centro_trabajo, ' (', emp.empresa, ')') AS centro_trabajo
                            FROM centros_trabajo AS c
                            LEFT JOIN empresas As emp ON emp.cod_empresa = c.cod_empresa
                            WHERE emp.id_empresa = @id_empresa  AND c.id_delegacion IN (SELECT id_delegacion FROM relacion_empleado_delegacion WHERE cod_empleado = @auth_id) ORDER BY c.centro_trabajo ASC", db.conexion)
		command.CommandTimeout = 0
		command.Parameters.AddWithValue("@id_empresa", id_empresa)
		command.Parameters.AddWithValue("@auth_id", Me._auth_id)
		' The connection is closed in Finally, which also closes the reader, so a query or a read
		' that throws does not leave it open.
		Try
			Dim ld As MySqlDataReader = command.ExecuteReader
			Me.todosCentros = New List(Of String)
			While ld.Read
				Dim reg As New Hashtable
				reg.Add("cod_ct_asesoria", ld.Item("cod_ct_asesoria"))
				reg.Add("id_centro_trabajo", ld.Item("id_centro_trabajo"))
				reg.Add("centro_trabajo", ld.Item("centro_trabajo"))

				' When an id repeats, the first row is kept, and cids is only touched for ids that
				' are new.
				If Not Me.ids.ContainsKey(ld.Item("id_centro_trabajo")) Then
					Me.ids.Add(ld.Item("id_centro_trabajo"), reg)
					If Not Me.cids.ContainsKey(ld.Item("centro_trabajo")) Then
						Me.cids.Add(ld.Item("centro_trabajo"), ld.Item("id_centro_trabajo"))
					End If
				End If
				Dim p As String = ""
				' Builds the list text from code and name; for example, code 12 and name "Norte
				' (Empresa)" give "(12) Norte (Empresa)".
				p = "(" & ld.Item("cod_ct_asesoria") & ") " & ld.Item("centro_trabajo")
				' Drops repeated text while keeping the query's order.
				If Not Me.todosCentros.Contains(p) Then
					Me.todosCentros.Add(p)
				End If
			End While
			bindingCentros.DataSource = centros3
			ld.Close()
			Return Me.todosCentros
		Finally
			db.cerrarConexion()
		End Try
		End Function

	'histroy
	Public Function getCentros(ByVal ccs As String, f_ini As String, f_fin As String) As List(Of String)
        Dim bindingCentros As New BindingSource
        Dim centros3 As New Hashtable
        Me.ids.Clear()
        Dim db As New BBDD
        If db.isOpen() = False Then
            db.abrirConexion()
        End If
        Dim ccsParams As New List(Of String)
        Dim ccsValores As New List(Of String)
        ' ccs is a comma-separated list. Each item is trimmed of spaces and single quotes and
        ' bound to its own parameter. For example, "'5', '7'" gives @cc0="5" and @cc1="7", which
        ' become IN (@cc0, @cc1). An empty ccs adds no account filter.
        If ccs <> "" Then
            For Each v As String In ccs.Split(","c)
                ccsParams.Add("@cc" & ccsParams.Count)
                ccsValores.Add(v.Trim(" "c, "'"c))
            Next
        End If
        ' A contract counts when it starts on or before f_fin and ends on or after f_ini, or has
        ' no end date. The dates are bound as the strings passed in.
        Dim command As New MySqlCommand("SELECT
        DISTINCT ct.id_centro_trabajo, ct.cod_ct_asesoria, ct.centro_trabajo
        FROM historico_contratos AS hc
        LEFT JOIN centros_cotizacion AS cco ON cco.id_centro_cotizacion = hc.id_centro_cotizacion
        LEFT JOIN empresas As emp ON emp.cod_empresa = cco.cod_empresa
        LEFT JOIN contratos_centros_trabajo As cct ON cct.id_historico_contrato = hc.id_historico_contrato AND ((cct.f_inicio >= @f_ini  OR cct.f_inicio = hc.f_alta) AND (cct.f_fin <= @f_fin OR cct.f_fin IS NULL))
        LEFT JOIN centros_trabajo As ct ON ct.id_centro_trabajo = cct.id_centro_trabajo
        LEFT JOIN cuentas_cotizacion AS ccc ON ccc.id_cuenta_cotizacion = cco.id_cuenta_cotizacion
        WHERE (hc.f_baja >= @f_ini OR hc.f_baja IS NULL) AND hc.f_alta <= @f_fin AND (hc.f_baja <= @f_fin OR hc.f_baja IS NULL) AND emp.id_empresa = @id_empresa" & IIf(ccs <> "", " AND cco.id_cuenta_cotizacion IN (" + String.Join(", ", ccsParams) + ")", "") & " AND ct.id_centro_trabajo IS NOT NULL
        AND ccc.id_delegacion IN (SELECT id_delegacion FROM relacion_empleado_delegacion WHERE cod_empleado = @auth_id) ORDER BY ct.centro_trabajo ASC", db.conexion)
        command.CommandTimeout = 0
        command.Parameters.AddWithValue("@f_ini", f_ini)
        command.Parameters.AddWithValue("@f_fin", f_fin)
        command.Parameters.AddWithValue("@id_empresa", id_empresa)
        command.Parameters.AddWithValue("@auth_id", Me._auth_id)
        For i As Integer = 0 To ccsParams.Count - 1
            command.Parameters.AddWithValue(ccsParams(i), ccsValores(i))
        Next
        Dim ld As MySqlDataReader = command.ExecuteReader
        Me.todosCentros = New List(Of String)
        While ld.Read
            Dim reg As New Hashtable
            reg.Add("cod_ct_asesoria", ld.Item("cod_ct_asesoria"))
            reg.Add("id_centro_trabajo", ld.Item("id_centro_trabajo"))
            reg.Add("centro_trabajo", ld.Item("centro_trabajo"))

            If Not Me.ids.ContainsKey(ld.Item("id_centro_trabajo")) Then
                Me.ids.Add(ld.Item("id_centro_trabajo"), reg)
                If Not Me.cids.ContainsKey(ld.Item("centro_trabajo")) Then
                    Me.cids.Add(ld.Item("centro_trabajo"), ld.Item("id_centro_trabajo"))
                End If
            End If

            Dim p As String = ""
            p = "(" & ld.Item("cod_ct_asesoria") & ") " & ld.Item("centro_trabajo")
            If Not Me.todosCentros.Contains(p) Then
                Me.todosCentros.Add(p)
            End If
        End While
        bindingCentros.DataSource = centros3
        ld.Close()
        db.cerrarConexion()
        Return Me.todosCentros
    End Function

    Public Function getIds() As Hashtable
        Return Me.ids
    End Function
    Public Function getCIds() As Hashtable
        Return Me.cids
    End Function
    Public Function getI(ByVal centro As String) As String
        ' Looks a name up in cids; an unknown name gives Nothing.
        Return Me.cids(centro)
    End Function

End Class
