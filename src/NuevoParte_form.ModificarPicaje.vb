Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices.Marshal
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Drawing.Printing
Imports System.Net.Mail
Imports iTextSharp.text.log

Partial Public Class NuevoParte_form
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Applies one edit to every listed clocking record inside a single transaction. For each id it
    ''' reads the current row and its hour breakdown, then applies in turn the hour, date, employee,
    ''' subject, note, review-mark and timesheet changes. If any of these changed, it archives the
    ''' previous version with its hours and increments the revision. When run in the foreground it
    ''' drives both progress bars and closes the form at the end. Any exception rolls back every
    ''' record and is rethrown to the caller.
    ''' </summary>
    Public Sub modificarPicaje(ByVal _idsModificar As List(Of String), ByVal horas As Hashtable, ByVal dia As String, ByVal mes As String, ByVal ano As String, ByVal empleados As String, ByVal asunto As String, ByVal subasunto As String, ByVal asuntoS As String,
                               ByVal notas As String, ByVal marcado As Integer, ByVal empleados_ids As Hashtable, ByVal asuntos_ids As Hashtable, ByVal auth As String, ByVal segundoPlano As Boolean, ByVal responsableSelect As String, ByVal codParteSelect As String)

        Dim cambioFecha As Boolean = False 'En algún momento hay un punto que no debe continuar con más actualizaciones porque la fecha ha cambiado de mes y tal vez de contrato
        ' These flags are reset for each record at the top of the loop. Any flag left True makes
        ' that record get an archived copy and a new revision number.
        Dim cambioComercial As Boolean = False
        Dim cambioAsunto As Boolean = False
        Dim cambioHoras As Boolean = False
        Dim cambioMarcado As Boolean = False
        Dim cambioNotas As Boolean = False
        Dim cambioResponsableParte As Boolean = False

        Dim baseDeDatos As BBDD = New BBDD
        ' Joining and re-splitting flattens entries that hold several comma-separated ids. For
        ' example, {"5", "7,9"} becomes 5, 7 and 9. The flattened length decides between
        ' single-record and bulk mode.
        Dim idsModificar() As String = String.Join(",", _idsModificar).Split(",")
        Dim contadorModificados As Integer = 0

        If Not segundoPlano Then
            ProgressBar.Maximum = idsModificar.Count
            ProgressBar2.Maximum = idsModificar.Count
        End If

        If Not baseDeDatos.isOpen() Then
            baseDeDatos.abrirConexion()
        End If

        ' One transaction spans the whole loop, so the records are committed together after the
        ' last one or rolled back together by the Catch.
        baseDeDatos.myTrans = baseDeDatos.conexion.BeginTransaction

        Try

            For Each id As String In idsModificar
                cambioFecha = False : cambioComercial = False : cambioAsunto = False : cambioHoras = False : cambioMarcado = False : cambioNotas = False : cambioResponsableParte = False

                ' The connection is reopened if needed before each record. getContrato works
                ' through its own BBDD instance, not this one.
                If Not baseDeDatos.isOpen() Then
                    baseDeDatos.abrirConexion()
                End If

                ' The breakdown is joined with LEFT JOIN, so this returns one row per hour type of
                ' the record. A record with no breakdown still returns one row, with a NULL hour
                ' type and 0 hours.
                Dim reader = baseDeDatos.consulta("SELECT 
                                                            hc.id_historico_contrato AS id_historico_contrato_old,
                                                            h.id_empleado AS empleado_old,
                                                            h.revision AS revision_old,
                                                            h.id_subasunto AS id_subasunto_old,
                                                            a.asunto AS asunto_old,
                                                            su.subasunto AS subasunto_old_num,
                                                            su.siglas_prev AS subasunto_old_letra_prev,
                                                            su.siglas_post AS subasunto_old_letra_post,
                                                            h.f_picaje As f_picaje_old,
                                                            h.observaciones AS observaciones_old,
                                                            h.is_pdte_revisar AS is_pdte_revisar_old,
                                                            h.id_empleado_creacion AS id_empleado_creacion_old,
                                                            h.fh_creacion_picaje AS fh_creacion_picaje_old,
                                                            h.id_empleado_mod AS id_empleado_mod_old,
                                                            h.fh_mod AS fh_mod_old,
                                                            th.id_tipo_hora AS id_tipo_hora_old,
                                                            IFNULL(d.horas, 0) AS horas_old,
		                                                    IFNULL(hc.cod_empleado, h.id_empleado) AS cod_empleado,
                                                            UPPER(CONCAT(em.apellidos, ', ', em.nombre)) AS empleado_picaje,
                                                            h.origen_picaje,
                                                            h.id_parte_hora,
                                                            ph.id_empleado_parte,
                                                            em.cod_RRHH
                                                        FROM historico_picajes AS h
                                                        LEFT JOIN historico_contratos AS hc ON hc.id_historico_contrato = h.id_historico_contrato
                                                        LEFT JOIN desglose_picaje AS d ON d.id_historico_picaje = h.id_hist_picaje
                                                        LEFT JOIN tipos_horas AS th ON th.id_tipo_hora = d.id_tipo_hora
                                                        LEFT JOIN empleados As em ON em.cod_empleado = IFNULL(hc.cod_empleado, h.id_empleado)
                                                        LEFT JOIN subasuntos AS su On su.id_subasunto = h.id_subasunto
                                                        LEFT JOIN asuntos AS a ON a.id_asunto = su.id_asunto
                                                        LEFT JOIN partes_horas AS ph On ph.id_parte_hora = h.id_parte_hora
                                                        WHERE h.id_hist_picaje = " & id)

                ' These defaults remain in place when the id matches no row, because the read loop
                ' then never runs.
                Dim id_empleado As Long = 0
                Dim nombre_empleado As String = ""
                Dim id_empleado_old As String = ""
                Dim f_picaje_old As String = ""
                Dim f_picaje_hora_old As String = ""
                Dim id_historico_contrato_old As String = ""
                Dim revision As String = ""
                Dim id_subasunto_old As String = ""
                Dim id_subasunto As Long = 0
                Dim observaciones_old As String = ""
                Dim is_pdte_revisar_old As String = ""
                Dim id_empleado_creacion_old As String = ""
                Dim fh_creacion_picaje_old As String = ""
                Dim id_empleado_mod_old As String = ""
                Dim fh_mod_old As String = ""
                Dim horas_old As New Hashtable
                Dim asunto_old As String = ""
                Dim asunto_numero_old As String = ""
                Dim asunto_letra_prev_old As String = ""
                Dim asunto_letra_post_old As String = ""
                Dim origen_picaje As String = ""
                Dim id_parte_hora As String = ""
                Dim id_empleado_parte As String = ""

                ' Every row repeats the same record columns, so the scalar fields are simply
                ' overwritten with identical values. Only horas_old accumulates, one entry per
                ' row.
                While reader.Read

                    ' The employee code comes from the linked contract when there is one,
                    ' otherwise from the record's own employee column.
                    id_empleado = IIf(reader.Item("cod_empleado") & "" = "", 0, Long.Parse(reader.Item("cod_empleado")))
                    ' The text is built as "(cod_RRHH) SURNAMES, NAME" so that it can be compared
                    ' with the selected employee text further down.
                    nombre_empleado = IIf(reader.Item("empleado_picaje") & "" = "", "N/A", "(" & reader.Item("cod_RRHH") & ") " & reader.Item("empleado_picaje"))
                    ' The literal Null is kept so that it can be spliced unquoted into the archive
                    ' INSERT as SQL NULL.
                    id_empleado_old = IIf(reader.Item("empleado_old") & "" = "", "Null", reader.Item("empleado_old") & "")
                    f_picaje_old = Format(reader.Item("f_picaje_old"), "dd/MM/yyyy")

                    Dim f_picaje_array_old() As String = f_picaje_old.Split("/")

                    ' The date is reordered from dd/MM/yyyy into yyyy-MM-dd for SQL.
                    ' f_picaje_hora_old keeps this original date for the archive even after
                    ' f_picaje_old is replaced by a new date.
                    f_picaje_hora_old = f_picaje_array_old(2) & "-" & f_picaje_array_old(1) & "-" & f_picaje_array_old(0)
                    f_picaje_old = f_picaje_hora_old

                    id_historico_contrato_old = IIf(reader.Item("id_historico_contrato_old") & "" = "", "Null", reader.Item("id_historico_contrato_old") & "")
                    revision = reader.Item("revision_old") & ""
                    id_subasunto_old = reader.Item("id_subasunto_old") & ""
                    id_subasunto = If(id_subasunto_old = "", 0, Long.Parse(id_subasunto_old))
                    observaciones_old = reader.Item("observaciones_old") & ""
                    is_pdte_revisar_old = reader.Item("is_pdte_revisar_old") & ""
                    id_empleado_creacion_old = reader.Item("id_empleado_creacion_old") & ""
                    fh_creacion_picaje_old = reader.Item("fh_creacion_picaje_old") & ""
                    'Dia / Mes / Año HH:MM:SS
                    Dim fechasplit As String() = fh_creacion_picaje_old.Split("/")
                    ' Splitting on "/" leaves the year and the time together in the third piece.
                    ' Splitting that piece on a space separates them, giving "yyyy-MM-dd
                    ' HH:MM:SS".
                    Dim hora As String() = fechasplit(2).Split(" ")

                    fh_creacion_picaje_old = hora(0) & "-" & fechasplit(1) & "-" & fechasplit(0) & " " & hora(1)

                    id_empleado_mod_old = reader.Item("id_empleado_mod_old") & ""
                    fh_mod_old = reader.Item("fh_mod_old") & ""

                    ' The modification timestamp is optional. When it is empty it stays "" and is
                    ' archived as NULL.
                    If fh_mod_old <> "" Then
                        'Dia / Mes / Año HH:MM:SS
                        Dim fechasplit1 As String() = fh_mod_old.Split("/")
                        Dim hora1 As String() = fechasplit1(2).Split(" ")

                        fh_mod_old = hora1(0) & "-" & fechasplit1(1) & "-" & fechasplit1(0) & " " & hora1(1)
                    End If


                    asunto_old = reader.Item("asunto_old") & ""

                    asunto_numero_old = reader.Item("subasunto_old_num") & ""
                    asunto_letra_prev_old = reader.Item("subasunto_old_letra_prev") & ""
                    asunto_letra_post_old = reader.Item("subasunto_old_letra_post") & ""

                    ' The key is the hour type and the value is its hours. Hashtable.Add throws if
                    ' the same hour type appears twice, and that rolls back the whole batch.
                    horas_old.Add(reader.Item("id_tipo_hora_old"), reader.Item("horas_old"))

                    origen_picaje = reader.Item("origen_picaje") & ""
                    id_parte_hora = reader.Item("id_parte_hora") & ""
                    id_empleado_parte = reader.Item("id_empleado_parte") & ""

                End While

                reader.Close()

                ' With a single record the hours are compared per type. With several records the
                ' breakdown is replaced wholesale.
                If idsModificar.Length = 1 Then


                    For Each iFila As DictionaryEntry In horas

                        ' An hour type the record does not have yet is inserted only when its
                        ' value is non-empty and non-zero. An empty box is parsed as 0 and
                        ' skipped.
                        If Not horas_old.ContainsKey(iFila.Key) Then
                            'insert
                            If Not Double.Parse(IIf(iFila.Value("valor") = "", 0, iFila.Value("valor"))) = 0 Then

                                ' The modifier and modification time are stamped before each
                                ' breakdown change.
                                baseDeDatos.manipuladorDatos("UPDATE historico_picajes Set id_empleado_mod = " & auth & ", fh_mod = Now() WHERE id_hist_picaje = " & id)
                                ' The decimal comma is turned into a dot, so a value of "7,5" is
                                ' stored as 7.5.
                                baseDeDatos.manipuladorDatos("INSERT INTO desglose_picaje (id_historico_picaje, id_tipo_hora, horas) VALUES (" & id & ", " & iFila.Key & ", '" & MySqlConnector.MySqlHelper.EscapeString(iFila.Value("valor").Replace(",", ".")) & "')")
                                cambioHoras = True
                            End If

                        Else
                            ' The comparison is textual, against the stored value's ToString,
                            ' where a stored 0 counts as "". For example, old 8 and new "6"
                            ' updates the row, while old 8 and new "8" writes nothing.
                            If iFila.Value("valor") <> IIf(horas_old(iFila.Key) = 0, "", horas_old(iFila.Key).ToString) And Not Double.Parse(IIf(iFila.Value("valor") = "", 0, iFila.Value("valor"))) = 0 Then

                                baseDeDatos.manipuladorDatos("UPDATE historico_picajes Set id_empleado_mod = " & auth & ", fh_mod = Now() WHERE id_hist_picaje = " & id)
                                baseDeDatos.manipuladorDatos("UPDATE desglose_picaje Set horas = '" & MySqlConnector.MySqlHelper.EscapeString(iFila.Value("valor").Replace(",", ".")) & "' WHERE id_historico_picaje = " & id & " And id_tipo_hora = " & iFila.Key)
                                cambioHoras = True
                            ElseIf Double.Parse(IIf(iFila.Value("valor") = "", -1, iFila.Value("valor"))) = 0 Then
                                baseDeDatos.manipuladorDatos("UPDATE historico_picajes Set id_empleado_mod = " & auth & ", fh_mod = Now() WHERE id_hist_picaje = " & id)
                                baseDeDatos.manipuladorDatos("DELETE FROM desglose_picaje WHERE id_historico_picaje = " & id & " AND id_tipo_hora = " & iFila.Key)
                                cambioHoras = True
                            End If
                        End If

                    Next
                Else
                    ' In bulk mode every breakdown row is deleted, and every entry of horas is
                    ' then inserted as given, without the empty or zero filter used in single
                    ' mode.
                    If horas.Count > 0 Then
                        baseDeDatos.manipuladorDatos("DELETE FROM desglose_picaje WHERE id_historico_picaje = " & id)

                        baseDeDatos.manipuladorDatos("UPDATE historico_picajes Set id_empleado_mod = " & auth & ", fh_mod = Now() WHERE id_hist_picaje = " & id)

                        Dim enumerador As IDictionaryEnumerator = horas.GetEnumerator()
                        While enumerador.MoveNext()
                            Dim iFila As DictionaryEntry = enumerador.Current

                            baseDeDatos.manipuladorDatos("INSERT INTO desglose_picaje (id_historico_picaje, id_tipo_hora, horas) VALUES (" & id & ", " & iFila.Key & ", '" & MySqlConnector.MySqlHelper.EscapeString(iFila.Value("valor").Replace(",", ".")) & "')")
                            cambioHoras = True
                        End While
                    End If
                End If


                ' A date change is considered only when day, month and year are all supplied.
                If Not dia = "" And Not mes = "" And Not ano = "" Then
                    ' And binds tighter than Or, so the empty-employee test qualifies only the
                    ' year comparison. A different day or month triggers the date change even when
                    ' an employee is also chosen.
                    If Not Convert.ToInt32(dia) = Convert.ToInt32(f_picaje_old.Split("-")(2)) Or Not Convert.ToInt32(mes) = Convert.ToInt32(f_picaje_old.Split("-")(1)) Or Not Convert.ToInt32(ano) = Convert.ToInt32(f_picaje_old.Split("-")(0)) And empleados = "" Then

                        ' From here on f_picaje_old holds the new date. The employee check and the
                        ' timesheet lookup below both use this new date.
                        f_picaje_old = ano & "-" & mes & "-" & dia

                        ' The contract is looked up for the record's current employee on the new
                        ' date.
                        Dim id_contrato As Integer = getContrato(f_picaje_old, id_empleado)

                        ' When a contract covers the date, the record is tied to it, the direct
                        ' employee link is cleared, and the pending-review mark is removed.
                        If id_contrato > 0 Then

                            baseDeDatos.manipuladorDatos("UPDATE " & "historico_picajes" & " " & "SET " & "f_picaje" & " = '" & f_picaje_old & "', id_historico_contrato = " & id_contrato & ", id_empleado = Null, is_pdte_revisar = 0, id_empleado_mod = " & auth & ", fh_mod = NOW() WHERE " & "id_hist_picaje" & " IN (" & id & ")")
                            cambioFecha = True
                            cambioComercial = True

                        Else
                            ' With no contract, an alert state of 4 in configuration "E" blocks
                            ' the change entirely. Only a message is shown in the foreground, and
                            ' no flag is set.
                            If _miCnf("E")("id_estado_alerta") = 4 Then
                                'ANULADO
                                If Not segundoPlano Then
                                    MsgBox("No tiene el empleado ningún contrato activo en esa fecha", MsgBoxStyle.Exclamation)
                                End If

                                'El trabajador ha sido dado de baja
                            Else
                                ' Otherwise the record keeps the employee directly, with no
                                ' contract, and is marked pending review.
                                baseDeDatos.manipuladorDatos("UPDATE " & "historico_picajes" & " " & "SET " & "f_picaje" & " = '" & f_picaje_old & "', id_historico_contrato = Null, id_empleado = " & id_empleado & ", is_pdte_revisar = 1, id_empleado_mod = " & auth & ", fh_mod = NOW() WHERE " & "id_hist_picaje" & " IN (" & id & ")")
                                cambioFecha = True
                                cambioComercial = True
                            End If
                        End If
                    End If
                End If

                ' The employee is changed only when the chosen text differs from the record's
                ' "(cod_RRHH) NAME" form built above.
                If Not empleados = nombre_empleado And Not empleados = "" Then

                    id_empleado = empleados_ids(empleados)("cod_empleado")

                    'comprueba si en la nueva fecha el empleado de este picaje tenía un contrato
                    Dim id_contrato As Integer = getContrato(f_picaje_old, empleados_ids(empleados)("cod_empleado"))

                    ' The contract check uses f_picaje_old, which is the new date if one was
                    ' applied above.
                    If id_contrato > 0 Then
                        ' This branch leaves f_picaje alone, because any date change has already
                        ' been written.
                        baseDeDatos.manipuladorDatos("UPDATE " & "historico_picajes" & " " & "SET " & "id_historico_contrato" & " = " & id_contrato & ", id_empleado = NULL, is_pdte_revisar = 0, id_empleado_mod = " & auth & ", fh_mod = NOW() WHERE " & "id_hist_picaje" & " IN (" & id & ")")
                        cambioComercial = True
                        cambioFecha = True
                    Else

                        ' The same configuration "E" blocking rule as for the date applies here.
                        If _miCnf("E")("id_estado_alerta") = 4 Then
                            'EMPLEADO DE BAJA

                            If Not segundoPlano Then
                                MsgBox("No tiene el empleado ningún contrato activo en esa fecha", MsgBoxStyle.Exclamation)
                            End If

                        Else
                            ' Without a contract the record is tied directly to the new employee
                            ' and marked pending review.
                            baseDeDatos.manipuladorDatos("UPDATE " & "historico_picajes" & " " & "SET " & "f_picaje" & " = '" & f_picaje_old & "', id_historico_contrato = Null, id_empleado = " & id_empleado & ", is_pdte_revisar = 1, id_empleado_mod = " & auth & ", fh_mod = NOW() WHERE " & "id_hist_picaje" & " IN (" & id & ")")
                            cambioComercial = True
                            cambioFecha = True
                        End If
                    End If

                End If

                '***************************
                'Check si se debería cambiar el subasunto
                '***************************

                If Not asunto = "" And Not asunto & "-" & subasunto = asunto_old & "-" & asunto_letra_prev_old & asunto_numero_old & asunto_letra_post_old Then

                    ' The change test compares asunto and subasunto against the old
                    ' subject-prefix-number-suffix form, for example "A12-B3". The new id,
                    ' however, is looked up by asuntoS.
                    Dim id_subasunto_new = asuntos_ids(asuntoS)("id_subasunto")

                    baseDeDatos.manipuladorDatos("UPDATE " & "historico_picajes" & " " & "SET " & "id_subasunto" & " = " & id_subasunto_new & ", id_empleado_mod = " & auth & ", fh_mod = NOW() WHERE id_hist_picaje = " & id)
                    id_subasunto = CLng(id_subasunto_new)

                    cambioAsunto = True
                End If

                '***************************
                'Check si se debería cambiar las observaciones
                '***************************

                If Not notas = observaciones_old And Not notas = "" Then

                    ' Non-empty notes overwrite the old text only when they differ, with quotes
                    ' escaped.
                    baseDeDatos.manipuladorDatos("UPDATE " & "historico_picajes" & " " & "SET " & "observaciones" & " = '" & MySqlConnector.MySqlHelper.EscapeString(notas) & "'" & ", id_empleado_mod = " & auth & ", fh_mod = NOW() WHERE " & "id_hist_picaje" & " = " & id)
                    cambioNotas = True
                Else
                    ' Notes are cleared to NULL only in single-record mode. In bulk mode an empty
                    ' notes box leaves each record's notes as they are.
                    If notas = "" And Not observaciones_old = "" And idsModificar.Length = 1 Then
                        baseDeDatos.manipuladorDatos("UPDATE " & "historico_picajes" & " " & "SET " & "observaciones" & " = null" & ", id_empleado_mod = " & auth & ", fh_mod = NOW() WHERE " & "id_hist_picaje" & " = " & id)
                        cambioNotas = True
                    End If
                End If

                Dim si_parte As Integer = 0
                ' A date or employee reassignment has already set is_pdte_revisar according to
                ' whether a contract exists, so the requested mark is not applied on top of it.
                If Not cambioFecha Then
                    If Not marcado = is_pdte_revisar_old Then

                        '***************************
                        'Check si se debería cambiar el marcado para revisar
                        '***************************

                        If marcado = 1 Then
                            baseDeDatos.manipuladorDatos("UPDATE " & "historico_picajes" & " " & "SET " & "is_pdte_revisar" & " = 1" & ", id_empleado_mod = " & auth & ", fh_mod = NOW() WHERE " & "id_hist_picaje" & " = " & id)
                            cambioMarcado = True
                        Else
                            baseDeDatos.manipuladorDatos("UPDATE " & "historico_picajes" & " " & "SET " & "is_pdte_revisar" & " = 0" & ", id_empleado_mod = " & auth & ", fh_mod = NOW() WHERE " & "id_hist_picaje" & " = " & id)
                            cambioMarcado = True
                        End If

                    End If
                End If

                Dim id_parte_hora_update As Integer = 0
                ' The timesheet is reassigned when the supervisor differs from the current owner,
                ' or when a specific, different timesheet is chosen for a record that already has
                ' one. A value of -1 means none was chosen.
                If (Not responsableSelect = "" And Not responsableSelect = id_empleado_parte) Or (Not codParteSelect = id_parte_hora And Not id_parte_hora = "" And Not codParteSelect = -1) Then

                    'SE VA A CREAR O EDITAR EL PARTE
                    If codParteSelect = -1 Then

                        ' With -1, the supervisor's timesheet for the record's date, which may be
                        ' the new date, is searched. If several match, the last row read is used.
                        Dim sqlFindPartes As String = "SELECT DISTINCT " &
                                                    "CONCAT(ph.id_parte_hora) AS id_parte_hora " &
                                                    "FROM partes_horas AS ph WHERE ph.id_empleado_parte = " & responsableSelect &
                                                    " AND ph.fh_parte_hora = '" & f_picaje_old & "'"

                        Dim readerFindPartes As MySqlConnector.MySqlDataReader = baseDeDatos.consulta(sqlFindPartes)

                        ' Zero stays when nothing matches, and the next step then creates a
                        ' timesheet.
                        codParteSelect = 0

                        While readerFindPartes.Read

                            codParteSelect = readerFindPartes.Item("id_parte_hora")
                        End While

                        readerFindPartes.Close()

                    End If

                    If codParteSelect = 0 Then
                        Dim sqlCreatePartes As String = "INSERT INTO partes_horas (fh_parte_hora, id_empleado_parte) VALUES ('" & f_picaje_old & "', " & responsableSelect & ");"

                        baseDeDatos.manipuladorDatos(sqlCreatePartes)

                        ' The new timesheet's id is taken through ultimo_id immediately after the
                        ' INSERT.
                        id_parte_hora_update = baseDeDatos.ultimo_id("partes_horas")
                    Else
                        id_parte_hora_update = codParteSelect
                    End If

                    ' Only the timesheet link changes here; the modifier fields are not stamped.
                    ' The flag still forces a new revision.
                    baseDeDatos.manipuladorDatos("UPDATE " & "historico_picajes" & " " & "SET " & "id_parte_hora" & " = " & id_parte_hora_update & " WHERE " & "id_hist_picaje" & " = " & id)
                    cambioResponsableParte = True
                Else
                    If Not id_parte_hora = "" Then
                        id_parte_hora_update = id_parte_hora
                    End If
                End If

                ' From the second record on, the timesheet is searched again by supervisor and
                ' date. A timesheet created for the first record is found on the same transaction
                ' and reused instead of being created again.
                If _idsModificar.Count > 0 Then
                    codParteSelect = -1
                End If

                If cambioAsunto = True Or cambioComercial = True Or cambioFecha = True Or cambioHoras = True Or cambioNotas = True Or cambioMarcado = True Or cambioResponsableParte Then
                    ' The previous values are archived using the original date from
                    ' f_picaje_hora_old, not the new one. The placeholders "Null" and "NULL" are
                    ' spliced in as SQL NULL.
                    baseDeDatos.manipuladorDatos("INSERT INTO historico_picajes_versiones_old (id_hist_picaje, revision, id_historico_contrato, id_empleado, id_subasunto, f_picaje, observaciones, is_pdte_revisar, id_empleado_creacion, fh_creacion_picaje, id_empleado_mod, fh_mod, origen_picaje, id_parte_hora) VALUES (" & id & ", " & revision & ", " & id_historico_contrato_old & ", " & id_empleado_old & ", " & IIf(id_subasunto_old = "", "NULL", id_subasunto_old) & ", '" & f_picaje_hora_old & "', " & IIf(observaciones_old = "", "NULL", "'" & MySqlConnector.MySqlHelper.EscapeString(observaciones_old) & "'") & ", " & is_pdte_revisar_old & ", " & id_empleado_creacion_old & ", '" & fh_creacion_picaje_old & "', " & IIf(id_empleado_mod_old = "", "NULL", id_empleado_mod_old) & ", " & IIf(fh_mod_old = "", "NULL", "'" & fh_mod_old & "'") & ", '" & origen_picaje & "', " & IIf(id_parte_hora = "", "NULL", id_parte_hora) & ");")
                    Dim idHistoricoPicajeVersionOld As Long = baseDeDatos.ultimo_id("historico_picajes_versiones_old")

                    Dim enumerador As IDictionaryEnumerator = horas_old.GetEnumerator()
                    While enumerador.MoveNext()
                        Dim iFila As DictionaryEntry = enumerador.Current
                        ' The DBNull key comes from a record with no breakdown rows, so there are
                        ' no hours to archive for it.
                        If Not IsDBNull(iFila.Key) Then
                            baseDeDatos.manipuladorDatos("INSERT INTO desglose_picaje_versiones_old (id_historico_picaje_versiones_old, id_tipo_hora, horas) VALUES (" & idHistoricoPicajeVersionOld & ", " & iFila.Key & ", " & iFila.Value.ToString.Replace(",", ".") & ")")
                        End If

                    End While

                    ' An empty revision makes Integer.Parse throw, which rolls back the whole
                    ' batch.
                    baseDeDatos.manipuladorDatos("UPDATE " & "historico_picajes" & " " & "Set " & "revision" & " = " & Integer.Parse(revision) + 1 & " WHERE " & "id_hist_picaje" & " = " & id)

                End If

                contadorModificados += 1

                If Not segundoPlano Then
                    ProgressBar.Value = contadorModificados
                    ProgressBar2.Value = contadorModificados

                    ' The percentage is CLng of value × 100 / maximum. For 3 of 8 that is 37.5,
                    ' which CLng rounds to 38.
                    porcentaje.Text = CLng((ProgressBar.Value * 100) / ProgressBar.Maximum) & " %"
                    porcentaje2.Text = CLng((ProgressBar.Value * 100) / ProgressBar.Maximum) & " %"

                    ' DoEvents lets the bars repaint during the long synchronous loop.
                    Application.DoEvents()

                End If

            Next

            ' The commit happens only after every record succeeds. The log entry and the form
            ' closing follow it.
            baseDeDatos.myTrans.Commit()

            tool.log(auth, "", "Info", "Modificados picajes " & String.Join(",", _idsModificar), "", True)

            baseDeDatos.cerrarConexion()

            If Not segundoPlano Then
                limpiarCampos()
                Me.Close()
            End If
        Catch ex As Exception
            ' The rollback undoes every record in the batch, not only the one that failed, and the
            ' exception then goes back to the caller.
            baseDeDatos.myTrans.Rollback()
            baseDeDatos.cerrarConexion()
            Throw
        End Try
    End Sub

    'CONTRATO DEL EMPLEADO VIGENTE EN LA FECHA, 0 SI NO TIENE
    Private Function getContrato(fecha As String, cod_empleado As Object) As Integer
        Dim id_contrato As Integer = 0
        Dim bd As New BBDD
        If Not bd.isOpen Then bd.abrirConexion()
        ' The contract is active when it started on or before the date and has no end date or ends
        ' on or after it. If several overlap, the one with the latest start is chosen.
        Using cmd As New MySqlConnector.MySqlCommand("SELECT hc.id_historico_contrato FROM historico_contratos AS hc WHERE hc.cod_empleado = @cod_empleado AND hc.f_alta <= @fecha AND (hc.f_baja IS NULL OR @fecha <= hc.f_baja) ORDER BY hc.f_alta DESC LIMIT 1", bd.conexion)
            cmd.Parameters.AddWithValue("@cod_empleado", cod_empleado)
            cmd.Parameters.AddWithValue("@fecha", fecha)
            Using r = cmd.ExecuteReader()
                While r.Read
                    ' With no matching row the result stays 0, which callers treat as having no
                    ' contract.
                    id_contrato = r.Item("id_historico_contrato")
                End While
            End Using
        End Using
        bd.cerrarConexion()
        Return id_contrato
    End Function

End Class
