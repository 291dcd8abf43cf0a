Public Class Asuntos

    ''' <summary>
    ''' Labels in the order the query returns them, with no duplicates. Every getAsuntos call
    ''' replaces this list with a new instance, so a list returned earlier is not changed by later
    ''' calls.
    ''' </summary>
    Private todosAsuntos As List(Of String)
    ''' <summary>
    ''' Maps each label to a Hashtable of that row's columns as strings. When two rows share a
    ''' label, the first row read is kept. getIds hands out this same instance, so a caller holding
    ''' it sees it cleared and refilled by the next getAsuntos call.
    ''' </summary>
    Private ids As Hashtable = New Hashtable()
    ''' <summary>
    ''' Company id inserted into the SQL without quotes, so it must hold a number. An empty value
    ''' leaves comparisons such as dlg.id_empresa = with no operand, and the query fails.
    ''' </summary>
    Private id_empresa As String = ""
    ''' <summary>
    ''' Employee code used, also without quotes, in the relacion_empleado_delegacion subqueries that
    ''' decide which delegations the employee belongs to.
    ''' </summary>
    Private _auth_id As String = ""

    ''' <summary>
    ''' Only stores the two values. No query runs until getAsuntos is called.
    ''' </summary>
    Public Sub New(id_empresa As String, _auth_id As String)
        Me.id_empresa = id_empresa
        Me._auth_id = _auth_id
    End Sub

    ''' <summary>
    ''' Returns the labels of subasuntos open for booking hours that the company and employee can
    ''' reach, ordered by parent asunto name. Passing True also includes asuntos whose state is
    ''' Cerrado or Terminado.
    ''' </summary>
    Public Function getAsuntos(buscarAsuntosCerrados As Boolean) As List(Of String)
        Dim data As BindingSource = New BindingSource()
        Dim dataDictionary As Hashtable = New Hashtable()
        Dim asuntos_cerrados As String = ""

        ' Cleared before querying, so that ids holds only this call's rows, including when the
        ' query returns nothing.
        ids.Clear()
        Dim bbdd = New BBDD()
        ' A connection is opened only if the new BBDD object reports it is not already open.
        If Not bbdd.isOpen() Then
            bbdd.abrirConexion()
        End If

        ' True leaves the extra filter empty. False appends a clause that drops parent asuntos in
        ' state 'Cerrado' or 'Terminado'. This text is placed just before GROUP BY.
        If buscarAsuntosCerrados Then
            asuntos_cerrados = ""
        Else
            asuntos_cerrados = " AND NOT a.estado_asunto_libro IN ('Cerrado', 'Terminado')"
        End If

        ' Keeps subasuntos whose asunto and its state both allow booking hours and that have no
        ' id_asunto_equiv_borrar_sustituir. The delegation's company must be this company, one of
        ' its children (FIND_IN_SET over the comma list of child ids), or its parent. The employee
        ' must be linked to the asunto's book delegation, its next delegation or the subasunto's
        ' own delegation; otherwise the asunto must be in the company's central delegation and in
        ' one of the three general states. The hour-type join repeats each subasunto, so GROUP BY
        ' s.id_subasunto folds them back to one row.
        Dim reader As MySqlConnector.MySqlDataReader = bbdd.consulta("SELECT" &
                                                    "" & vbCrLf & vbTab & "                                                    s.id_subasunto," &
                                                    "" & vbCrLf & vbTab & "                                                    s.id_asunto AS id_asunto_padre," &
                                                    "" & vbCrLf & vbTab & "                                                    a.asunto AS asunto_padre," &
                                                    "" & vbCrLf & vbTab & "                                                    CONCAT(" &
                                                    "" & vbCrLf & vbTab & vbTab & "                                                    a.asunto," &
                                                    "" & vbCrLf & vbTab & "                                                    IF" &
                                                    "" & vbCrLf & vbTab & "                                                    ( s.siglas_prev <> '' OR s.subasunto <> 0 OR s.siglas_post <> '', CONCAT( '-', s.siglas_prev, IF ( s.subasunto <> 0, s.subasunto, '' ), s.siglas_post ), '' )) AS subasunto," &
                                                    "" & vbCrLf & vbTab & "                                                    a.estado_asunto_libro," &
                                                    "" & vbCrLf & vbTab & "                                                    a.id_division," &
                                                    "" & vbCrLf & vbTab & "                                                    IFNULL(" &
                                                    "" & vbCrLf & vbTab & vbTab & "                                                    GROUP_CONCAT( DISTINCT th.id_tipo_hora ORDER BY id_tipo_hora ASC )," &
                                                    "" & vbCrLf & vbTab & "                                                    IF" &
                                                    "" & vbCrLf & vbTab & vbTab & "                                                    (" &
                                                    "" & vbCrLf & vbTab & vbTab & vbTab & "                                                    a.mtto_nobita = 1,(" &
                                                    "" & vbCrLf & vbTab & vbTab & vbTab & "                                                    SELECT" &
                                                    "" & vbCrLf & vbTab & vbTab & vbTab & vbTab & "                                                    GROUP_CONCAT( id_tipo_hora ORDER BY id_tipo_hora ASC ) AS ids_tipos_horas_permitidos " &
                                                    "" & vbCrLf & vbTab & vbTab & vbTab & "                                                    FROM" &
                                                    "" & vbCrLf & vbTab & vbTab & vbTab & vbTab & "                                                    tipos_horas " &
                                                    "" & vbCrLf & vbTab & vbTab & vbTab & "                                                    WHERE" &
                                                    "" & vbCrLf & vbTab & vbTab & vbTab & vbTab & "                                                    is_permitida_mtto = '1' " &
                                                    "" & vbCrLf & vbTab & vbTab & vbTab & vbTab & "                                                    ),(" &
                                                    "" & vbCrLf & vbTab & vbTab & vbTab & "                                                    SELECT" &
                                                    "" & vbCrLf & vbTab & vbTab & vbTab & vbTab & "                                                    GROUP_CONCAT( id_tipo_hora ORDER BY id_tipo_hora ASC ) AS ids_tipos_horas_permitidos " &
                                                    "" & vbCrLf & vbTab & vbTab & vbTab & "                                                    FROM" &
                                                    "" & vbCrLf & vbTab & vbTab & vbTab & vbTab & "                                                    tipos_horas " &
                                                    "" & vbCrLf & vbTab & vbTab & vbTab & "                                                    WHERE" &
                                                    "" & vbCrLf & vbTab & vbTab & vbTab & vbTab & "                                                    is_permitida_generica = '1' " &
                                                    "" & vbCrLf & vbTab & vbTab & vbTab & "                                                    ))) AS ids_tipos_horas_permitidos," &
                                                    "" & vbCrLf & vbTab & "                                                    d.division " &
                                                    "" & vbCrLf & "                                                    FROM" &
                                                    "" & vbCrLf & vbTab & "                                                    subasuntos AS s" &
                                                    "" & vbCrLf & vbTab & "                                                    LEFT JOIN asuntos AS a ON a.id_asunto = s.id_asunto" &
                                                    "" & vbCrLf & vbTab & "                                                    LEFT JOIN delegaciones AS dlg ON dlg.id_delegacion = a.id_delegacion_libro_asuntos" &
                                                    "" & vbCrLf & vbTab & "                                                    LEFT JOIN asuntos_tipos_horas_permitidas AS hp ON hp.id_asunto = a.id_asunto" &
                                                    "" & vbCrLf & vbTab & "                                                    LEFT JOIN tipos_horas AS th ON th.id_tipo_hora = hp.id_tipo_hora_permitida " &
                                                    "" & vbCrLf & vbTab & vbTab & "                                                    OR th.id_agrupacion_tipo_hora = hp.id_agrupacion_hora" &
                                                    "" & vbCrLf & vbTab & "                                                    LEFT JOIN estados_asuntos AS e_a ON e_a.estado_asunto_libro = a.estado_asunto_libro" &
                                                    "" & vbCrLf & vbTab & "                                                    LEFT JOIN divisiones AS d ON d.id_division = a.id_division" &
                                                    "" & vbCrLf & "                                                    WHERE" &
                                                    "" & vbCrLf & vbTab & vbTab & "                                                    e_a.is_permitido_picar_horas = 1 " &
                                                    "" & vbCrLf & vbTab & "                                                    AND" &
                                                    "" & vbCrLf & vbTab & vbTab & "                                                    a.is_permitido_picar_horas = 1 " &
                                                    "" & vbCrLf & vbTab & "                                                    AND" &
                                                    "" & vbCrLf & vbTab & vbTab & "                                                    a.id_asunto_equiv_borrar_sustituir IS NULL " &
                                                    "" & vbCrLf & vbTab & "                                                    AND (" &
                                                    "" & vbCrLf & vbTab & vbTab & vbTab & vbTab & "                                                    dlg.id_empresa = " + id_empresa +
                                                    "" & vbCrLf & vbTab & vbTab & vbTab & "                                                    OR" &
                                                    "" & vbCrLf & vbTab & vbTab & vbTab & vbTab & "                                                    FIND_IN_SET( dlg.id_empresa, ( SELECT " &
                                                    "" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & "                                IFNULL( GROUP_CONCAT( e2.id_empresa ), 0 ) AS ids_empresa_padre" &
                                                    "" & vbCrLf & vbTab & vbTab & vbTab & vbTab & "                                FROM empresas AS e2" &
                                                    "" & vbCrLf & vbTab & vbTab & vbTab & vbTab & "                                WHERE e2.id_empresa_padre = " + id_empresa +
                                                    "" & vbCrLf & vbTab & vbTab & vbTab & vbTab & "                                GROUP BY e2.id_empresa_padre))" &
                                                    "" & vbCrLf & "                                                                OR" &
                                                    "" & vbCrLf & vbTab & vbTab & vbTab & vbTab & "                                                    dlg.id_empresa IN ( SELECT " &
                                                    "" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & "                                IFNULL( GROUP_CONCAT( e2.id_empresa_padre ), 0 ) AS ids_empresa_padre" &
                                                    "" & vbCrLf & vbTab & vbTab & vbTab & vbTab & "                                FROM empresas AS e2" &
                                                    "" & vbCrLf & vbTab & vbTab & vbTab & vbTab & "                                WHERE e2.id_empresa = " + id_empresa +
                                                    "" & vbCrLf & vbTab & vbTab & vbTab & vbTab & "                                GROUP BY e2.id_empresa_padre)" &
                                                    "" & vbCrLf & vbTab & vbTab & vbTab & "                                                    )" &
                                                    "" & vbCrLf & vbTab & "                                                    AND " &
                                                    "" & vbCrLf & vbTab & vbTab & vbTab & "                                                    (" &
                                                    "" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & "                                                    (" &
                                                    "" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "                                                    a.id_delegacion_libro_asuntos IN ( SELECT id_delegacion FROM relacion_empleado_delegacion WHERE cod_empleado = " + _auth_id + " )" &
                                                    "" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "                                                    OR" &
                                                    "" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "                                                    (a.id_delegacion_proxima IN ( SELECT id_delegacion FROM relacion_empleado_delegacion WHERE cod_empleado = " + _auth_id + " ))" &
                                                    "" & vbCrLf & "                                                                            OR " &
                                                    "" & vbCrLf & "                                                                            s.id_delegacion IN ( SELECT id_delegacion FROM relacion_empleado_delegacion WHERE cod_empleado = " + _auth_id + " )" &
                                                    "" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & "                                                    )" &
                                                    "" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & "                                                    OR" &
                                                    "" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "                                                    a.id_delegacion_libro_asuntos IN ( SELECT " &
                                                    "" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "                                                        IFNULL( GROUP_CONCAT( e2.id_delegacion_central ), 0 ) AS ids_delegacion_central" &
                                                    "" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "                                                        FROM empresas AS e2" &
                                                    "" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "                                                        WHERE e2.id_empresa = " + id_empresa +
                                                    "" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "                                                        GROUP BY e2.id_empresa_padre)" &
                                                    "" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "                                                    AND a.estado_asunto_libro IN ( 'Gastos Delegación', 'Gastos Generales', 'Picaje de Horas' )" &
                                                    "" & vbCrLf & vbTab & vbTab & vbTab & vbTab & "                                                    ) " &
                                                    "" & vbCrLf & vbTab & "                                                    " + asuntos_cerrados + " " &
                                                    "" & vbCrLf & "                                                    GROUP BY" &
                                                    "" & vbCrLf & vbTab & "                                                    s.id_subasunto " &
                                                    "" & vbCrLf & "                                                    ORDER BY" &
                                                    "" & vbCrLf & vbTab & "                                                    a.asunto ASC;")

        ' A new list rather than Clear, so the list returned by an earlier call stays as it was.
        todosAsuntos = New List(Of String)()

        While reader.Read()
            Dim registro As Hashtable = New Hashtable()
            ' Concatenating with an empty string turns each value into text, and a NULL from the
            ' LEFT JOINs becomes an empty string.
            registro.Add("id_subasunto", reader("id_subasunto") & "")
            registro.Add("id_asunto_padre", reader("id_asunto_padre") & "")
            registro.Add("asunto_padre", reader("asunto_padre") & "")
            registro.Add("estado_asunto_libro", reader("estado_asunto_libro") & "")
            registro.Add("id_division", reader("id_division") & "")
            ' A comma list of hour type ids in ascending order, for example "1,3,7". It comes from
            ' the asunto's own allowed types, matched by id or by grouping. When the asunto has
            ' none, it falls back to every type flagged is_permitida_mtto if mtto_nobita is 1, and
            ' otherwise to every type flagged is_permitida_generica.
            registro.Add("ids_tipos_horas_permitidos", reader("ids_tipos_horas_permitidos") & "")
            ' The label is the parent asunto name, followed by a dash, siglas_prev, the subasunto
            ' number when it is not 0, and siglas_post, whenever any of those three is set. For
            ' example, asunto A100 with prefix X, number 2 and no suffix gives A100-X2, while
            ' empty prefix and suffix with number 0 give just A100.
            registro.Add("subasunto", reader("subasunto") & "")

            ' Two subasuntos can build the same label. Only the first one read is kept, so later
            ' ones with that label cannot be reached through ids.
            If Not ids.ContainsKey(reader("subasunto") & "") Then
                ids.Add(reader("subasunto") & "", registro)
            End If
            ' Mirrors the ids check, so the list and the table keys hold the same labels. The list
            ' keeps the order set by ORDER BY a.asunto.
            If Not todosAsuntos.Contains(reader("subasunto") & "") Then
                todosAsuntos.Add(reader("subasunto") & "")
            End If
        End While

        data.DataSource = dataDictionary
        ' The reader is closed before the connection it reads from.
        reader.Close()
        bbdd.cerrarConexion()

        ' Returns the field itself, which stays the same object until the next call replaces it.
        Return todosAsuntos
    End Function

    ''' <summary>
    ''' Returns the labels of subasuntos that have hour records in historico_picajes between f_ini
    ''' and f_fin, for this company or its child companies. When centros is given, results are
    ''' limited to those work centres; otherwise, to the employee's delegations and the general
    ''' states. Records built here lack id_division and ids_tipos_horas_permitidos.
    ''' </summary>
    Public Function getAsuntos(centros As String, f_ini As String, f_fin As String) As List(Of String)
        Dim data As BindingSource = New BindingSource()
        Dim dataDictionary As Hashtable = New Hashtable()
        ids.Clear()


        Dim bbdd = New BBDD()
        If Not bbdd.isOpen() Then
            bbdd.abrirConexion()
        End If

        ' The connection is closed in Finally, which also closes the reader, so a query or a read
        ' that throws does not leave it open.
        Try
            ' Rows start from historico_picajes, so only subasuntos with at least one record in
            ' the range appear. BETWEEN includes both ends, and the escaped, quoted dates must be
            ' in a form MySQL compares correctly with f_picaje. The emp subquery gives this
            ' company's children as a comma list for FIND_IN_SET. IIf evaluates both of its
            ' branches, so listaEscapada runs even when centros is empty, and then returns an
            ' empty string. Unlike the other overload, there are no filters on state, booking
            ' permission or replaced asuntos.
            Dim reader As MySqlConnector.MySqlDataReader = bbdd.consulta("SELECT" &
                                                "" & vbCrLf & vbTab & vbTab & "                                            s.id_subasunto," &
                                                "" & vbCrLf & vbTab & vbTab & "                                            s.id_asunto As id_asunto_padre," &
                                                "" & vbCrLf & vbTab & vbTab & "                                            a.asunto AS asunto_padre," &
                                                "" & vbCrLf & vbTab & vbTab & "                                            CONCAT(a.asunto, IF(s.siglas_prev <> '' OR s.subasunto <> 0 OR s.siglas_post <> '', " &
                                                "" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "                                            CONCAT('-', s.siglas_prev, IF(s.subasunto <> 0, s.subasunto, ''), s.siglas_post), '')) AS subasunto," &
                                                "" & vbCrLf & vbTab & vbTab & "                                            a.estado_asunto_libro" &
                                                "" & vbCrLf & "                                            FROM historico_picajes AS hp" &
                                                "" & vbCrLf & "                                            LEFT JOIN contratos_centros_trabajo AS ccc ON ccc.id_historico_contrato = hp.id_historico_contrato" &
                                                "" & vbCrLf & "                                            LEFT JOIN subasuntos AS s ON s.id_subasunto = hp.id_subasunto" &
                                                "" & vbCrLf & "                                            LEFT JOIN asuntos AS a ON s.id_asunto = a.id_asunto" &
                                                "" & vbCrLf & "                                            LEFT JOIN delegaciones AS dlg ON dlg.id_delegacion = a.id_delegacion_libro_asuntos" &
                                                "" & vbCrLf & "                                            LEFT JOIN (" &
                                                "" & vbCrLf & "                                                    SELECT " &
                                                "" & vbCrLf & "                                                        e2.id_empresa_padre," &
                                                "" & vbCrLf & "                                                        IFNULL(GROUP_CONCAT(e2.id_empresa), 0) AS ids_empresa" &
                                                "" & vbCrLf & "                                                    FROM empresas AS e2" &
                                                "" & vbCrLf & "                                                    WHERE e2.id_empresa_padre = " + id_empresa +
                                                "" & vbCrLf & "                                                    GROUP BY e2.id_empresa_padre" &
                                                "" & vbCrLf & "                                                ) AS emp ON emp.id_empresa_padre = " + id_empresa +
                                                "" & vbCrLf & "                                            WHERE (dlg.id_empresa = " + id_empresa + " OR FIND_IN_SET(dlg.id_empresa, emp.ids_empresa)) AND hp.f_picaje BETWEEN '" + MySqlConnector.MySqlHelper.EscapeString(f_ini) + "' AND '" + MySqlConnector.MySqlHelper.EscapeString(f_fin) + "' " & IIf(centros <> "", " AND ccc.id_centro_trabajo IN (" + listaEscapada(centros) + ")", " AND (a.id_delegacion_libro_asuntos IN (SELECT id_delegacion FROM relacion_empleado_delegacion WHERE cod_empleado = " + _auth_id + ") OR a.id_delegacion_proxima IN (SELECT id_delegacion FROM relacion_empleado_delegacion WHERE cod_empleado = " + _auth_id + ") OR (a.estado_asunto_libro IN ( 'Picaje de Horas', 'Gastos Delegación', 'Gastos Generales' )))") &
                                                " GROUP BY s.id_subasunto" &
                                                "" & vbCrLf & "                                            ORDER BY a.asunto ASC")

            ' A new instance, as in the other overload, so earlier results are left untouched.
            todosAsuntos = New List(Of String)()

            ' Each row becomes one record keyed by label, the same way as in the other overload.
            While reader.Read()
                Dim registro As Hashtable = New Hashtable()
                ' Only five fields per record. Code reading ids after this overload must not
                ' expect id_division or ids_tipos_horas_permitidos.
                registro.Add("id_subasunto", reader("id_subasunto") & "")
                registro.Add("id_asunto_padre", reader("id_asunto_padre") & "")
                registro.Add("asunto_padre", reader("asunto_padre") & "")
                registro.Add("estado_asunto_libro", reader("estado_asunto_libro") & "")
                registro.Add("subasunto", reader("subasunto") & "")

                ' When labels repeat, the first row read is kept, and the list stays in step with
                ' the table keys.
                If Not ids.ContainsKey(reader("subasunto") & "") Then
                    ids.Add(reader("subasunto") & "", registro)
                End If
                If Not todosAsuntos.Contains(reader("subasunto") & "") Then
                    todosAsuntos.Add(reader("subasunto") & "")
                End If
            End While

            data.DataSource = dataDictionary
            ' Closed here on the normal path, before the Finally closes the connection.
            reader.Close()
        Finally
            bbdd.cerrarConexion()
        End Try

        ' Reached only when the query and every read succeed. Otherwise the exception propagates
        ' once Finally has run.
        Return todosAsuntos
    End Function

    ''' <summary>
    ''' Returns the live table rather than a copy. Its keys are labels, and its values are
    ''' Hashtables whose keys depend on which overload ran last.
    ''' </summary>
    Public Function getIds() As Hashtable
        Return ids
    End Function

    ''' <summary>
    ''' Turns a comma list of work centre ids into quoted, escaped SQL literals. For example, "3,
    ''' 7,12" becomes '3','7','12'. Null or empty input returns an empty string.
    ''' </summary>
    Private Function listaEscapada(lista As String) As String
        If String.IsNullOrEmpty(lista) Then
            Return ""
        End If
        Dim elementos As List(Of String) = New List(Of String)()
        ' Splits only on commas and trims each piece, so an empty piece, as in "3,,7", becomes the
        ' literal ''.
        For Each elemento As String In lista.Split(","c)
            elementos.Add("'" & MySqlConnector.MySqlHelper.EscapeString(elemento.Trim()) & "'")
        Next
        Return String.Join(",", elementos)
    End Function

End Class
