Imports MySqlConnector
Public Class Empleados

    ''' <summary>
    ''' Display texts "(cod_RRHH) nombre" in query order, as last built by getEmpleados; the same
    ''' list instance is handed to the caller, so changes made through either reference are shared.
    ''' </summary>
    Private todosEmpleados As List(Of String)
    ''' <summary>
    ''' Maps each display text to its record of string fields; with the text as key, two employees
    ''' sharing cod_RRHH and name keep only the first record.
    ''' </summary>
    Private ids As New Hashtable
    Private id_empresa As String = ""

    Sub New(id_empresa As String)
        Me.id_empresa = id_empresa
    End Sub

    'Empleados de la empresa con el contrato vigente en la fecha (modo 0: sólo los que tienen contrato)
    Public Function getEmpleados(fecha As String, modo As Integer, todasEmpresas As Boolean) As List(Of String)
        ' Both collections are rebuilt on every call, so getIds afterwards returns the map
        ' matching the returned list.
        Me.ids.Clear()
        Me.todosEmpleados = New List(Of String)
        For Each reg As Hashtable In leerEmpleados(fecha, modo, todasEmpresas, Nothing)
            Dim p As String = "(" & reg("cod_RRHH") & ") " & reg("nombre")
            If Not Me.ids.ContainsKey(p) Then
                Me.ids.Add(p, reg)
                Me.todosEmpleados.Add(p)
            End If
        Next
        Return Me.todosEmpleados
    End Function

    Public Function getIds() As Hashtable
        Return Me.ids
    End Function

    'Pone al empleado el contrato vigente en la nueva fecha. Devuelve True si el empleado se quita del listado
    Public Function actualizarContrato(todosEmpleados As List(Of String), empleados_ids As Hashtable, id_estado_alerta As Object, fecha As String, cod_empleado As Object, nombre As String, borrar As ArrayList) As Boolean
        ' Mode 1, all companies, this one employee: a row comes back even with no contract active
        ' on fecha, and its id_historico_contrato is then empty because leerEmpleados turns NULL
        ' into "".
        Dim regs As List(Of Hashtable) = leerEmpleados(fecha, 1, True, cod_empleado)
        If regs.Count > 0 AndAlso regs(0)("id_historico_contrato") <> "" Then
            empleados_ids(nombre) = regs(0)
            Return False
        End If
        ' No contract on fecha and an alert state equal to 4: the name leaves the list and is
        ' queued in borrar for the caller.
        If id_estado_alerta = 4 Then
            todosEmpleados.Remove(nombre)
            borrar.Add(nombre)
            Return True
        End If
        ' Otherwise the employee stays, holding the refreshed record without a contract
        ' (estado_empleado "Baja").
        If regs.Count > 0 Then
            empleados_ids(nombre) = regs(0)
        End If
        Return False
    End Function

    'Añade los empleados que tienen contrato en la nueva fecha y aún no están en el listado
    Public Sub traerNuevos(todosEmpleados As List(Of String), empleados_ids As Hashtable, fecha As String)
        ' Mode 0, this company only: employees with a contract active on fecha; keys already in
        ' empleados_ids are skipped, so nobody is listed twice.
        For Each reg As Hashtable In leerEmpleados(fecha, 0, False, Nothing)
            Dim p As String = "(" & reg("cod_RRHH") & ") " & reg("nombre")
            If Not empleados_ids.ContainsKey(p) Then
                empleados_ids.Add(p, reg)
                todosEmpleados.Add(p)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns one row per employee (GROUP BY e.cod_empleado) with the contract and work centre
    ''' active on fecha, or today when fecha is Nothing; modo 1 also keeps employees without such a
    ''' contract, cod_empleado narrows to one employee, and todasEmpresas False keeps only employees
    ''' with a contract whose work centre or contribution centre belongs to id_empresa.
    ''' </summary>
    Private Function leerEmpleados(fecha As String, modo As Integer, todasEmpresas As Boolean, cod_empleado As Object) As List(Of Hashtable)
        Dim lista As New List(Of Hashtable)
        Dim db As New BBDD
        If db.isOpen() = False Then
            db.abrirConexion()
        End If
        Dim command As New MySqlCommand("SELECT
                                    e.cod_empleado,
                                    UPPER(CONCAT(e.apellidos, ', ', e.nombre)) AS nombre,
                                    e.cod_RRHH,
                                    e.email,
                                    e.tlf_empleado,
                                    hc.id_historico_contrato,
                                    DATE_FORMAT(hc.f_alta, '%d/%m/%Y') AS f_alta,
                                    DATE_FORMAT(hc.f_baja, '%d/%m/%Y') AS f_baja,
                                    hc.d_i,
                                    hc.porcentaje_jornada,
                                    hc.id_contrato AS retribucion,
                                    cct.id_centro_trabajo,
                                    ct.centro_trabajo,
                                    IF(hc.id_historico_contrato IS NULL, 'Baja', 'Alta') AS estado_empleado
                            FROM empleados AS e
                            LEFT JOIN historico_contratos AS hc ON hc.cod_empleado = e.cod_empleado AND hc.f_alta <= IFNULL(@fecha, CURDATE()) AND (hc.f_baja IS NULL OR IFNULL(@fecha, CURDATE()) <= hc.f_baja)
                            LEFT JOIN contratos_centros_trabajo AS cct ON cct.id_historico_contrato = hc.id_historico_contrato AND cct.f_inicio <= IFNULL(@fecha, CURDATE()) AND (IFNULL(@fecha, CURDATE()) <= cct.f_fin OR cct.f_fin IS NULL)
                            LEFT JOIN centros_trabajo AS ct ON ct.id_centro_trabajo = cct.id_centro_trabajo
                            WHERE (@modo = 1 OR hc.id_historico_contrato IS NOT NULL)
                            AND (@cod_empleado IS NULL OR e.cod_empleado = @cod_empleado)
                            AND (@todas = 1 OR e.cod_empleado IN (SELECT hc2.cod_empleado FROM historico_contratos AS hc2
                                    LEFT JOIN centros_cotizacion AS cco ON cco.id_centro_cotizacion = hc2.id_centro_cotizacion
                                    LEFT JOIN contratos_centros_trabajo AS cct2 ON cct2.id_historico_contrato = hc2.id_historico_contrato
                                    LEFT JOIN centros_trabajo AS ct2 ON ct2.id_centro_trabajo = cct2.id_centro_trabajo
                                    LEFT JOIN empresas AS emp ON emp.cod_empresa = IFNULL(ct2.cod_empresa, cco.cod_empresa)
                                    WHERE emp.id_empresa = @id_empresa))
                            GROUP BY e.cod_empleado
                            ORDER BY e.apellidos, e.nombre", db.conexion)
        ' Zero removes the command timeout, so a slow query waits without limit.
        command.CommandTimeout = 0
        ' Nothing is sent as DBNull, which IFNULL in the query replaces with CURDATE().
        command.Parameters.AddWithValue("@fecha", If(fecha, CObj(DBNull.Value)))
        command.Parameters.AddWithValue("@modo", modo)
        ' Nothing here drops the employee filter, as getEmpleados and traerNuevos rely on.
        command.Parameters.AddWithValue("@cod_empleado", If(cod_empleado, DBNull.Value))
        command.Parameters.AddWithValue("@todas", IIf(todasEmpresas, 1, 0))
        command.Parameters.AddWithValue("@id_empresa", id_empresa)
        Dim ld As MySqlDataReader = command.ExecuteReader
        While ld.Read
            Dim reg As New Hashtable
            For Each campo As String In {"cod_empleado", "nombre", "cod_RRHH", "email", "tlf_empleado", "id_historico_contrato", "f_alta", "f_baja", "d_i", "porcentaje_jornada", "retribucion", "id_centro_trabajo", "centro_trabajo", "estado_empleado"}
                ' Appending "" turns DBNull into an empty string, so every field is a String and
                ' absent values read as "".
                reg.Add(campo, ld.Item(campo) & "")
            Next
            lista.Add(reg)
        End While
        ld.Close()
        ' Each call opens its own BBDD and closes it before returning.
        db.cerrarConexion()
        Return lista
    End Function

End Class
