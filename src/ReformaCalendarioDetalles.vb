Imports System.Globalization
Imports Pabo.Calendar
Imports MySqlConnector

Public Class ReformaCalendarioDetalles
    ''' <summary>
    ''' Set by the caller before the form is shown. For _id_base, -1 makes guardar_calendario_Click
    ''' insert a new calendarios_base row first, 0 takes the base from combo_bases, and a positive
    ''' id also loads the centro and extra-jornada holidays. For _is_base, 1 in Load, or any
    ''' positive value in the click handler, means the national holidays of the base are being
    ''' edited.
    ''' </summary>
    Public _id_empresa, _base_text, _auth_id, _centro_sel_title, _centro_sel_id As String
    Public _anyo_sel, _id_base, _is_base As Integer
    Private err As New ControlErrores
    ''' <summary>
    ''' Date values painted by MonthCalendar1_DayQueryInfo and toggled by the DayClick handler.
    ''' festivosCentro and festivosExtraJorn below work the same way for the other two holiday
    ''' kinds.
    ''' </summary>
    Private festivosNac As New ArrayList
    Private festivosCentro As New ArrayList
    Private festivosExtraJorn As New ArrayList
    ''' <summary>
    ''' Pending holiday changes, keyed by Date, with one entry per date whatever its kind. Each
    ''' value is a Hashtable: "estado" is 0 for unchanged, 1 to insert, 2 to delete and 3 to move to
    ''' the base picked in combo_bases. "tipo" is 1, 2 or 3, matching id_tipo_festivo, and "origen"
    ''' is 1 when the date was loaded from the database and 0 when it was added by a click.
    ''' </summary>
    Private cambiosFechas As New Hashtable
    Private cambiosHoras As New Hashtable
    Private tool As New Tools


    Private Sub ReformaCalendarioDetalles_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The form has no fixed position of its own, so tool.CenterForm places it against the
        ' parent.
        tool.CenterForm(Me, ParentForm)
        titulo.Text = _centro_sel_title

        ' Each Panel1 control is reached late-bound through ActiveMonth, so Panel1 must hold only
        ' calendar controls; setting the year makes the twelve month views show _anyo_sel.
        For Each comp In Me.Panel1.Controls
            comp.ActiveMonth.Year = _anyo_sel
        Next

        ' In base mode only the national holidays are loaded, and the schedule, holiday-type and
        ' alert groups are disabled, so only national dates can be edited.
        If _is_base = 1 Then
            getFesNacionales()
            GroupBox_cnf_festivos.Enabled = False
            GroupBox_cnf_horario.Enabled = False
            GroupBox_horario.Enabled = False
            GroupBox_alertas.Enabled = False
        Else

            ' cargarCombos is queued back onto this UI thread, which is still busy in Load, so
            ' combo_bases is not bound yet when getFesNacionales runs below; with _id_base 0 that
            ' query therefore uses base id 0.
            BackgroundWorker1.RunWorkerAsync()


            getFesNacionales()
            ' National dates are loaded first, so a date that is both national and centro keeps
            ' its tipo 1 entry in cambiosFechas because of the ContainsKey guards.
            If _id_base > 0 Then
                getFesCentro()
                getFesExtraJorn()

            End If

            ' The alerts built by getDatosCalendario read the counts of the three holiday lists,
            ' so they are started only after the lists are filled.
            BackgroundWorker2.RunWorkerAsync()
        End If
        BringToFront()

    End Sub

    ''' <summary>
    ''' Adds to festivosNac without clearing it, so any caller that reloads must clear the list
    ''' first, as combo_bases_SelectedIndexChanged does.
    ''' </summary>
    Private Sub getFesNacionales()
        Dim bbk As New BBDD
        Try
            If Not bbk.isOpen Then bbk.abrirConexion()

            ' The base id is _id_base when nonzero, otherwise the combo's selection, otherwise 0.
            ' Only holidays with no centro whose year equals the base's anyo are joined in. The
            ' LEFT JOIN yields one row with a null fecha for a base without holidays, and that row
            ' is skipped below.
            Dim sql As String = "SELECT
	                            fc.fecha
                            FROM calendarios_base AS f 
                            LEFT JOIN festivos_convenio AS fc ON fc.id_calendario_base = f.id_calendario_base AND fc.id_centro_trabajo IS NULL AND YEAR(fc.fecha) = f.anyo
                            WHERE f.id_calendario_base = " & IIf(_id_base = 0, IIf(IsNothing(combo_bases.SelectedValue), 0, combo_bases.SelectedValue), _id_base) & ";"
            Dim dr As MySqlDataReader = bbk.consulta(sql)
            While dr.Read
                If Not IsDBNull(dr("fecha")) Then

                    ' Date.Parse round-trips the reader's value through its current-culture string
                    ' form, so the list and the keys hold plain Date values comparable with the
                    ' calendar's dates.
                    festivosNac.Add(Date.Parse(dr("fecha")))
                    Dim tempHash As New Hashtable
                    tempHash.Add("estado", 0)
                    tempHash.Add("tipo", 1)
                    tempHash.Add("origen", 1)
                    ' A date already in cambiosFechas keeps its existing entry, including any
                    ' estado 3 set by a base change, and only new dates are recorded as loaded and
                    ' unchanged.
                    If Not cambiosFechas.ContainsKey(Date.Parse(dr("fecha"))) Then
                        cambiosFechas.Add(Date.Parse(dr("fecha")), tempHash)
                    End If
                End If
            End While
            dr.Close()
            bbk.cerrarConexion()
        Catch ex As MySqlException
            ' Both catch branches only show the text built by err.getError; the form keeps running
            ' with whatever dates were read before the failure.
            MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Cargar festivos nacionales.", Nothing, Nothing, ex.Number), MsgBoxStyle.Critical)
        Catch ex As Exception
            MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Cargar festivos nacionales.", Nothing, Nothing, 0), MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the centro holidays (id_tipo_festivo 2) of this base, centro and year. A date that
    ''' already has a national entry still joins festivosCentro but keeps its tipo 1 entry in
    ''' cambiosFechas.
    ''' </summary>
    Private Sub getFesCentro()
        Dim bbk As New BBDD
        Try
            If Not bbk.isOpen Then bbk.abrirConexion()

            Dim dr As MySqlDataReader = bbk.consulta("SELECT
		                                                fc.fecha
                                                    FROM festivos_convenio As fc 
                                                    WHERE fc.id_calendario_base = " & _id_base & " AND fc.id_centro_trabajo = " & _centro_sel_id & " AND YEAR(fc.fecha) = " & _anyo_sel & " AND fc.id_tipo_festivo = 2;")
            While dr.Read
                If Not IsDBNull(dr("fecha")) Then
                    festivosCentro.Add(Date.Parse(dr("fecha")))
                    Dim tempHash As New Hashtable
                    tempHash.Add("estado", 0)
                    tempHash.Add("tipo", 2)
                    tempHash.Add("origen", 1)
                    If Not cambiosFechas.ContainsKey(Date.Parse(dr("fecha"))) Then
                        cambiosFechas.Add(Date.Parse(dr("fecha")), tempHash)
                    End If
                End If
            End While
            dr.Close()
            bbk.cerrarConexion()
        Catch ex As MySqlException
            MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Cargar festivos centro.", Nothing, Nothing, ex.Number), MsgBoxStyle.Critical)

        Catch ex As Exception
            MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Cargar festivos centro.", Nothing, Nothing, 0), MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Same as getFesCentro but for id_tipo_festivo 3; the date is recorded with tipo 3 unless an
    ''' earlier loader already added it.
    ''' </summary>
    Private Sub getFesExtraJorn()
        Dim bbk As New BBDD
        Try
            If Not bbk.isOpen Then bbk.abrirConexion()

            Dim dr As MySqlDataReader = bbk.consulta("SELECT
		                                                fc.fecha
                                                    FROM festivos_convenio As fc 
                                                    WHERE fc.id_calendario_base = " & _id_base & " AND fc.id_centro_trabajo = " & _centro_sel_id & " AND YEAR(fc.fecha) = " & _anyo_sel & " AND fc.id_tipo_festivo = 3;")
            While dr.Read
                If Not IsDBNull(dr("fecha")) Then
                    festivosExtraJorn.Add(Date.Parse(dr("fecha")))

                    Dim tempHash As New Hashtable
                    tempHash.Add("estado", 0)
                    tempHash.Add("tipo", 3)
                    tempHash.Add("origen", 1)
                    If Not cambiosFechas.ContainsKey(Date.Parse(dr("fecha"))) Then
                        cambiosFechas.Add(Date.Parse(dr("fecha")), tempHash)
                    End If
                End If
            End While
            dr.Close()
            bbk.cerrarConexion()
        Catch ex As MySqlException
            MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Cargar festivos extra jornada.", Nothing, Nothing, ex.Number), MsgBoxStyle.Critical)
        Catch ex As Exception
            MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Cargar festivos extra jornada.", Nothing, Nothing, 0), MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub cargarCombos()
        Dim bbk As New BBDD
        ' Each adapter below opens its own connection from this string, so the bbk connection
        ' opened next is not what fills the tables.
        Dim conexionStr As String = bbk.conectionString
        Dim sql As String
        Dim da As MySqlDataAdapter
        Dim dt As DataTable

        Try
            If Not bbk.isOpen Then bbk.abrirConexion()

            ' The UNION adds a row with id 0 and an empty name. Ordering by empresa puts the empty
            ' name first, so index 0 is the blank choice. The list holds only bases of the
            ' selected year and company.
            sql = "SELECT
                    f.id_calendario_base,
	                e.empresa
                FROM calendarios_base AS f
                LEFT JOIN empresas AS e On e.id_empresa = f.id_empresa
                WHERE f.anyo = " & _anyo_sel & " AND f.id_empresa = " & _id_empresa & "
                UNION 
                SELECT 0 AS id_calendario_base, '' AS empresa
                ORDER BY empresa"
            da = New MySqlDataAdapter(sql, conexionStr)
            dt = New DataTable
            da.Fill(dt)
            ' Setting DataSource raises SelectedIndexChanged. With the handler attached that would
            ' mark every unchanged date estado 3 and reload the national holidays, so it is
            ' detached while binding.
            RemoveHandler combo_bases.SelectedIndexChanged, AddressOf combo_bases_SelectedIndexChanged
            combo_bases.DataSource = dt
            combo_bases.DisplayMember = "empresa"
            combo_bases.ValueMember = "id_calendario_base"
            AddHandler combo_bases.SelectedIndexChanged, AddressOf combo_bases_SelectedIndexChanged

            ' The blank row has id 0, which sorts before any positive id, so index 0 is blank.
            ' iniciarGrupoPeriodo relies on that to reset the combo and hide GroupBox_dias.
            sql = "SELECT descripcion, id_tipo_dia FROM tipos_dia UNION SELECT '' AS descripcion, 0 AS id_tipo_dia ORDER BY id_tipo_dia"
            da = New MySqlDataAdapter(sql, conexionStr)
            dt = New DataTable
            da.Fill(dt)
            RemoveHandler combo_tipos_dias.SelectedIndexChanged, AddressOf combo_tipos_dias_SelectedIndexChanged
            combo_tipos_dias.DataSource = dt
            combo_tipos_dias.DisplayMember = "descripcion"
            combo_tipos_dias.ValueMember = "id_tipo_dia"
            AddHandler combo_tipos_dias.SelectedIndexChanged, AddressOf combo_tipos_dias_SelectedIndexChanged

            ' The value and the display text are both tipo_agrupacion, so SelectedValue is the
            ' text itself, for example "Convencionales" as compared in comprobarPeriodos.
            sql = "SELECT DISTINCT tipo_agrupacion FROM agrupacion_tipos_horas UNION SELECT '' AS tipo_agrupacion ORDER BY tipo_agrupacion"
            da = New MySqlDataAdapter(sql, conexionStr)
            dt = New DataTable
            da.Fill(dt)
            combo_tipos_horas.DataSource = dt
            combo_tipos_horas.DisplayMember = "tipo_agrupacion"
            combo_tipos_horas.ValueMember = "tipo_agrupacion"


            bbk.cerrarConexion()

        Catch ex As MySqlException
            MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Cargar combos.", Nothing, Nothing, ex.Number), MsgBoxStyle.Critical)
        Catch ex As Exception
            MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Cargar combos.", Nothing, Nothing, 0), MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub combo_tipos_dias_SelectedIndexChanged(sender As Object, e As EventArgs) Handles combo_tipos_dias.SelectedIndexChanged


        ' Only day type 1 takes a choice of weekdays. comprobarPeriodos returns 5 when type 1 has
        ' no box checked.
        If combo_tipos_dias.SelectedValue = 1 Then
            GroupBox_dias.Visible() = True
        Else
            GroupBox_dias.Visible() = False
        End If
    End Sub

    Private Sub MonthCalendar1_DayQueryInfo(ByVal sender As Object, ByVal e As Pabo.Calendar.DayQueryInfoEventArgs) Handles MonthCalendar12.DayQueryInfo, MonthCalendar11.DayQueryInfo, MonthCalendar10.DayQueryInfo, MonthCalendar9.DayQueryInfo, MonthCalendar8.DayQueryInfo, MonthCalendar7.DayQueryInfo, MonthCalendar6.DayQueryInfo, MonthCalendar5.DayQueryInfo, MonthCalendar4.DayQueryInfo, MonthCalendar3.DayQueryInfo, MonthCalendar2.DayQueryInfo, MonthCalendar1.DayQueryInfo
        ' The order sets the priority: a date in several lists is painted as national, then
        ' centro, then extra jornada. IndexOf compares boxed Dates with Equals, so the time part
        ' must match e.Date exactly.
        If festivosNac.IndexOf(e.Date) > -1 Then
            e.Info.BackColor1 = Color.LightCoral
            e.Info.DateColor = Color.Black
            e.Info.BoldedDate = True
        ElseIf festivosCentro.IndexOf(e.Date) > -1 Then
            e.Info.BackColor1 = Color.LightGreen
            e.Info.DateColor = Color.Black
            e.Info.BoldedDate = True
        ElseIf festivosExtraJorn.IndexOf(e.Date) > -1 Then
            e.Info.BackColor1 = Color.LightSkyBlue
            e.Info.DateColor = Color.Black
            e.Info.BoldedDate = True
        ElseIf e.Date.DayOfWeek = DayOfWeek.Saturday Or e.Date.DayOfWeek = DayOfWeek.Sunday Then
            e.Info.BoldedDate = True
        Else
            e.Info.BackColor1 = Color.White
            e.Info.DateColor = Color.Blue
            e.Info.BoldedDate = False
        End If

        e.OwnerDraw = True
    End Sub

    Private Sub MonthCalendar5_DayClick(ByVal sender As Object, ByVal e As Pabo.Calendar.DayClickEventArgs) Handles MonthCalendar12.DayClick, MonthCalendar11.DayClick, MonthCalendar10.DayClick, MonthCalendar9.DayClick, MonthCalendar8.DayClick, MonthCalendar7.DayClick, MonthCalendar6.DayClick, MonthCalendar5.DayClick, MonthCalendar4.DayClick, MonthCalendar3.DayClick, MonthCalendar2.DayClick, MonthCalendar1.DayClick
        Dim tempHash As New Hashtable

        ' e.Date goes through its string form and back into a Date, which matches how the loaders
        ' store their dates.
        Dim fecha As Date = Date.Parse(e.Date)
        ' A positive _is_base edits national dates; otherwise radio_centro chooses between centro
        ' and extra-jornada dates. Each branch toggles the clicked date in or out of its list.
        If _is_base > 0 Then
            If festivosNac.IndexOf(fecha) > -1 Then
                festivosNac.Remove(fecha)
                ' The date is marked for deletion on whatever entry it holds, keeping that entry's
                ' tipo and origen. The branch expects every listed date to have an entry, which
                ' the loaders and the adding branch always create.
                cambiosFechas(fecha)("estado") = 2
            Else
                ' The entry is rebuilt with the clicked kind as its tipo and replaces any existing
                ' entry for the date.
                festivosNac.Add(fecha)
                tempHash.Add("tipo", 1)
                tempHash.Add("origen", 0)
                If cambiosFechas.ContainsKey(fecha) Then

                    ' Re-adding a date loaded from the database keeps origen 1 and turns a pending
                    ' delete back into 0. For example, a loaded date is clicked off (estado 2),
                    ' then clicked on again, giving estado 0, so saving issues nothing for it. An
                    ' estado 0 or 3 is carried over as it stands.
                    If cambiosFechas(fecha)("origen") = 1 Then
                        tempHash("origen") = 1
                        tempHash.Add("estado", IIf(cambiosFechas(fecha)("estado") = 2, 0, cambiosFechas(fecha)("estado")))
                    Else
                        ' A date first added in this session and then toggled again has no
                        ' database row, so it is queued for insert again.
                        tempHash.Add("estado", 1)
                    End If
                    cambiosFechas(fecha) = tempHash
                Else
                    tempHash.Add("estado", 1)
                    cambiosFechas.Add(fecha, tempHash)
                End If

            End If
        Else
            ' Same toggle rules as the national branch, with tipo 2 for centro holidays.
            If radio_centro.Checked Then
                If festivosCentro.IndexOf(fecha) > -1 Then
                    festivosCentro.Remove(fecha)
                    cambiosFechas(fecha)("estado") = 2
                Else

                    festivosCentro.Add(fecha)
                    tempHash.Add("tipo", 2)
                    tempHash.Add("origen", 0)
                    If cambiosFechas.ContainsKey(fecha) Then

                        If cambiosFechas(fecha)("origen") = 1 Then
                            tempHash("origen") = 1
                            tempHash.Add("estado", IIf(cambiosFechas(fecha)("estado") = 2, 0, cambiosFechas(fecha)("estado")))
                        Else
                            tempHash.Add("estado", 1)
                        End If
                        cambiosFechas(fecha) = tempHash
                    Else
                        tempHash.Add("estado", 1)
                        cambiosFechas.Add(fecha, tempHash)
                    End If

                End If
            Else
                ' Same toggle rules again with tipo 3, used when radio_centro is not checked.
                If festivosExtraJorn.IndexOf(fecha) > -1 Then
                    festivosExtraJorn.Remove(fecha)
                    cambiosFechas(fecha)("estado") = 2
                Else
                    festivosExtraJorn.Add(fecha)
                    tempHash.Add("tipo", 3)
                    tempHash.Add("origen", 0)
                    If cambiosFechas.ContainsKey(fecha) Then

                        If cambiosFechas(fecha)("origen") = 1 Then
                            tempHash("origen") = 1
                            tempHash.Add("estado", IIf(cambiosFechas(fecha)("estado") = 2, 0, cambiosFechas(fecha)("estado")))
                        Else
                            tempHash.Add("estado", 1)
                        End If
                        cambiosFechas(fecha) = tempHash
                    Else
                        tempHash.Add("estado", 1)
                        cambiosFechas.Add(fecha, tempHash)
                    End If
                End If
            End If
        End If

    End Sub

    Private Sub getDatosCalendario()
        ' The order matters: cargarAlertasCalCentro reads grid_horario's rows, so the grid is
        ' filled first.
        cargarHorario()
        cargarAlertasCalCentro()
    End Sub

    ''' <summary>
    ''' When the centro has no periods for the year and porDefecto is True, the template periods are
    ''' copied. cargarHorarioPorDef then calls back with False, so the copy is tried only once even
    ''' if it still yields no rows for this year.
    ''' </summary>
    Private Sub cargarHorario(Optional porDefecto As Boolean = True)
        Dim bbk As New BBDD

        ' Clearing the columns removes the two image columns added on the previous load; they are
        ' not generated from the data, so without this a reload would add them again.
        grid_horario.DataSource = Nothing
        grid_horario.Refresh()
        grid_horario.Columns.Clear()
        Try
            If Not bbk.isOpen Then bbk.abrirConexion()
            ' Selects the periods overlapping the year: they start in or before _anyo_sel and end
            ' in or after it, or are open. YEAR of a null f_fin is NULL, hence the IS NULL test.
            ' For _anyo_sel Y, a period starting in Y-1 with no end is shown. The weekday short
            ' names are concatenated into the Días column, index 3, which the alerts count.
            Dim sql As String = "SELECT 
		                                h.f_ini AS `Fecha Inicio`, 
		                                h.f_fin AS `Fecha fin`,
		                                td.descripcion AS `Tipo Día`,
		                                GROUP_CONCAT(ds.nombre_corto ORDER BY ds.id_dia_semana) AS `Días`,
		                                h.tipo_agrupacion AS `Grupo Hora`, 
		                                h.hora_max AS `Hora Max`, 
		                                h.hora_min AS `Hora Min`,
                                        h.id_hora_conv
                                FROM horas_convenio AS h 
                                LEFT JOIN horas_convenio_dias AS hcd ON hcd.id_hora_conv = h.id_hora_conv
                                LEFT JOIN tipos_dia AS td On td.id_tipo_dia = h.id_tipo_dia 
                                LEFT JOIN dias_semana AS ds ON ds.id_dia_semana = hcd.id_dia_semana
                                WHERE h.id_centro_trabajo = " & _centro_sel_id & " AND YEAR(h.f_ini) <= " & _anyo_sel & " AND (YEAR(h.f_fin) >= " & _anyo_sel & " OR YEAR(h.f_fin) IS NULL)
                                GROUP BY h.id_hora_conv ORDER BY td.id_tipo_dia, h.tipo_agrupacion, h.f_ini"

            Dim connectionString As String = bbk.conectionString
            Dim da As MySqlDataAdapter
            Dim bsource1 As New BindingSource
            da = New MySqlDataAdapter(sql, connectionString)
            Dim buil As New MySqlCommandBuilder(da)

            bbk.cerrarConexion()

            'Datos para los calendarios
            Dim dt As New DataTable
            ' The invariant locale applies to the DataTable's own sorting and comparisons; the
            ' grid still formats the values for display.
            dt.Locale = System.Globalization.CultureInfo.InvariantCulture
            da.Fill(dt)
            bsource1.DataSource = dt
            grid_horario.DataSource = dt
            ' Data columns are 0 to 7, with id_hora_conv at 7. After the inserts below, the delete
            ' icon is at 7, the finish icon at 8 and the id at 9, which is the layout
            ' grid_horario_CellContentClick expects.
            grid_horario.Columns(7).Visible = False

            ' The buttons go before the hidden id column (now 9): Mono counts a hidden column's width when
            ' a clicked cell is scrolled into view, so a hidden column between them moved the click.
            Dim iconColumnE As New DataGridViewImageColumn()
            iconColumnE.HeaderText = "Eliminar"
            iconColumnE.Image = My.Resources.trash
            iconColumnE.Name = "btne"
            grid_horario.Columns.Insert(7, iconColumnE)

            Dim iconColumnF As New DataGridViewImageColumn()
            iconColumnF.HeaderText = "Finalizar"
            iconColumnF.Image = My.Resources.finalizarPeriodo
            iconColumnF.Name = "btnf"
            grid_horario.Columns.Insert(8, iconColumnF)


            grid_horario.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            grid_horario.ColumnHeadersDefaultCellStyle.Font = New System.Drawing.Font(grid_horario.Font.FontFamily, 7, FontStyle.Bold)

            ' Columns 5 and 6 are Hora Max and Hora Min.
            grid_horario.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            grid_horario.Columns(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            bbk.cerrarConexion()
            If dt.Rows.Count = 0 And porDefecto Then cargarHorarioPorDef()
        Catch ex As MySqlException
            MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Carga Horas Calendario", Nothing, Nothing, ex.Number), MsgBoxStyle.Critical)
        Catch ex As Exception
            MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Carga Horas Calendario", Nothing, Nothing, 0), MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Copies every period with a null id_centro_trabajo, together with its weekdays, into this
    ''' centro. bbk1 keeps the reader open while bbk2 runs the inserts, because a MySQL connection
    ''' cannot run another command while it has an open reader.
    ''' </summary>
    Private Sub cargarHorarioPorDef()
        Dim bbk1 As New BBDD
        Dim bbk2 As New BBDD
        Dim sql As String = ""
        Dim sql2 As String = ""
        Try
            If Not bbk1.isOpen Then bbk1.abrirConexion()
            If Not bbk2.isOpen Then bbk2.abrirConexion()
            ' The centro id and _auth_id are selected as literal columns, so each template row
            ' already carries the values the INSERT needs.
            sql = "SELECT
                    " & _centro_sel_id & " AS id_centro_trabajo, 
                    h.id_tipo_dia, 
                    h.tipo_agrupacion, 
                    h.hora_min, 
                    h.hora_max, 
                    h.f_ini,
                    h.f_fin, 
                     " & _auth_id & " AS cod_empleado_creacion, 
                    GROUP_CONCAT(d.id_dia_semana) As dias
                 FROM horas_convenio AS h 
                LEFT JOIN horas_convenio_dias As d ON d.id_hora_conv = h.id_hora_conv
                WHERE h.id_centro_trabajo IS NULL
                GROUP BY h.id_hora_conv"
            Dim dr As MySqlDataReader = bbk1.consulta(sql)

            ' The period inserts run in one transaction that is committed only after the whole
            ' loop.
            bbk2.myTrans = bbk2.conexion.BeginTransaction
            While dr.Read
                Dim fin As String = "null"
                If Not IsDBNull(dr("f_fin")) Then
                    ' The date's string form is split on "/" as day/month/year and rebuilt as
                    ' year-month-day for the SQL literal; a null end stays the word null.
                    fin = "'" & Split(dr("f_fin"), "/")(2) & "-" & Split(dr("f_fin"), "/")(1) & "-" & Split(dr("f_fin"), "/")(0) & "'"
                End If
                ' Replace turns a decimal comma into a point, so hours such as 7,5 become the SQL
                ' number 7.5. Only tipo_agrupacion is passed as a parameter.
                sql2 = "INSERT INTO horas_convenio (id_centro_trabajo, id_tipo_dia, tipo_agrupacion, hora_min, hora_max, f_ini, f_fin, cod_empleado_creacion, fh_creacion) " &
                    "VALUES(" & dr("id_centro_trabajo") & "," & dr("id_tipo_dia") & ",@tipo_agrupacion," & Replace(dr("hora_min"), ",", ".") & "," & Replace(dr("hora_max"), ",", ".") & ",'" & Split(dr("f_ini"), "/")(2) & "-" & Split(dr("f_ini"), "/")(1) & "-" & Split(dr("f_ini"), "/")(0) & "'," & fin & "," & dr("cod_empleado_creacion") & ",NOW())"
                Using cmdIns As New MySqlCommand(sql2, bbk2.conexion, bbk2.myTrans)
                    cmdIns.Parameters.AddWithValue("@tipo_agrupacion", dr("tipo_agrupacion"))
                    cmdIns.ExecuteNonQuery()
                End Using
                ' The new period's id links the weekday rows inserted next.
                Dim id_hora_conv As Integer = bbk2.ultimo_id("horas_convenio")

                Dim dias_horas_ar() As String = {}
                ' dias is a comma list of weekday ids from GROUP_CONCAT, for example "1,2,3",
                ' which gives three horas_convenio_dias rows. A template with no days gives null,
                ' an empty array and no day rows.
                If Not IsDBNull(dr("dias")) Then
                    dias_horas_ar = Split(dr("dias"), ",")
                End If
                For Each ele_hora In dias_horas_ar
                    sql2 = "INSERT INTO horas_convenio_dias (id_hora_conv, id_dia_semana) " &
                    "VALUES(" & id_hora_conv & "," & ele_hora & ")"
                    bbk2.manipuladorDatos(sql2)
                Next
            End While
            bbk2.myTrans.Commit()
            dr.Close()
            bbk1.cerrarConexion()
            bbk2.cerrarConexion()
            ' Reloads the grid with porDefecto False, so an empty result does not trigger another
            ' copy.
            cargarHorario(False)
        Catch ex As MySqlException
            MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Insertar horario por defecto.", Nothing, Nothing, ex.Number), MsgBoxStyle.Critical)
        Catch ex As Exception
            MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Insertar horario por defecto.", Nothing, Nothing, 0), MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub cargarAlertasCalCentro()
        ' The alerts grid has a single text column, and each warning becomes one row.
        grid_alertas.ColumnCount = 1
        grid_alertas.Columns(0).Name = "Descripción"
        Try
            ' Empty holiday lists are reported one by one. An empty festivosNac is worded as no
            ' base calendar being assigned.
            If festivosNac.Count = 0 Then
                Dim row1() As String = {"No hay asignado un calendario base."}
                grid_alertas.Rows.Add(row1)
            End If
            If festivosCentro.Count = 0 Then
                Dim row2() As String = {"No hay definidos días festivos para el centro."}
                grid_alertas.Rows.Add(row2)
            End If
            If festivosExtraJorn.Count = 0 Then
                Dim row3() As String = {"No hay definidos días festivos por exceso de jornada."}
                grid_alertas.Rows.Add(row3)
            End If


            ' These flags record, from the rows already shown in grid_horario, whether each
            ' required pairing of Tipo Día (cell 2) and Grupo Hora (cell 4) exists. The literals
            ' must match the descriptions in tipos_dia and the values in agrupacion_tipos_horas.
            Dim almenosUnHorarioConvencionalLaboral = 0
            Dim almenosUnHorarioExtraLaboral = 0
            Dim almenosUnHorarioExtraFinDeSemana = 0
            Dim almenosUnHorarioExtraFestivo = 0
            Dim contConvencionales = 0
            For Each fila As DataGridViewRow In grid_horario.Rows
                If (IIf(IsDBNull(fila.Cells(2).Value), "", fila.Cells(2).Value) = "Entre semana" And IIf(IsDBNull(fila.Cells(4).Value), "", fila.Cells(4).Value) = "Convencionales") Then
                    almenosUnHorarioConvencionalLaboral = 1
                    If IIf(IsDBNull(fila.Cells(3).Value), "", fila.Cells(3).Value) <> "" Then
                        ' Counts the weekday names across all weekday conventional rows. For
                        ' example, rows with "L,M,X" and "J,V" give 3 + 2 = 5. Two periods of the
                        ' same three days also give 6, since repeats are counted.
                        contConvencionales = contConvencionales + Split(fila.Cells(3).Value, ",").Count
                    End If
                ElseIf (IIf(IsDBNull(fila.Cells(2).Value), "", fila.Cells(2).Value) = "Entre semana" And IIf(IsDBNull(fila.Cells(4).Value), "", fila.Cells(4).Value) = "Extras") Then
                    almenosUnHorarioExtraLaboral = 1
                ElseIf (IIf(IsDBNull(fila.Cells(2).Value), "", fila.Cells(2).Value) = "Fin de semana" And IIf(IsDBNull(fila.Cells(4).Value), "", fila.Cells(4).Value) = "Extras") Then
                    almenosUnHorarioExtraFinDeSemana = 1
                ElseIf (IIf(IsDBNull(fila.Cells(2).Value), "", fila.Cells(2).Value) = "Festivo" And IIf(IsDBNull(fila.Cells(4).Value), "", fila.Cells(4).Value) = "Extras") Then
                    almenosUnHorarioExtraFestivo = 1
                End If
            Next
            If almenosUnHorarioConvencionalLaboral = 0 Then
                Dim row4() As String = {"No esta definido el horario para días Laborables en horas Convencionales."}
                grid_alertas.Rows.Add(row4)
            End If
            If almenosUnHorarioExtraLaboral = 0 Then
                Dim row4() As String = {"No esta definido el horario para días Laborables en horas Extras."}
                grid_alertas.Rows.Add(row4)
            End If
            If almenosUnHorarioExtraFinDeSemana = 0 Then
                Dim row5() As String = {"No esta definido el horario para Fines de semana en horas Extras."}
                grid_alertas.Rows.Add(row5)
            End If
            If almenosUnHorarioExtraFestivo = 0 Then
                Dim row6() As String = {"No esta definido el horario para días Festivos en horas Extras."}
                grid_alertas.Rows.Add(row6)
            End If


            ' Fewer than five weekday names across the conventional rows is reported as incomplete
            ' weekday coverage, even when a conventional row exists.
            If contConvencionales < 5 Then
                Dim row4() As String = {"No esta definido el horario para todos los días Laborables en horas Convencionales."}
                grid_alertas.Rows.Add(row4)
            End If

            Dim bbk As New BBDD
            If Not bbk.isOpen Then bbk.abrirConexion()
            ' For each date of the year in the fechas table, a holiday from festivos_convenio
            ' (with no centro or with this centro) turns the day type into 3. A laborable day
            ' whose effective type is 1 takes hora_min from the conventional period covering that
            ' weekday and date; any other day takes it from the Extras period of its effective
            ' type. HAVING keeps only the dates where neither is found, that is, the dates no
            ' schedule covers.
            Dim sql As String = "SELECT
	                            f.fecha,
	                            IF(t.is_laborable = 1 AND IF(fc.id_festivo IS NOT NULL, 3, t.id_tipo_dia) = 1, hc.hora_min, he.hora_min ) AS hora_min 
                            FROM fechas AS f 
                            LEFT JOIN dias_semana AS d ON d.id_dia_semana = f.id_dia_semana
                            LEFT JOIN tipos_dia AS t ON t.id_tipo_dia = d.id_tipo_dia
                            LEFT JOIN festivos_convenio As fc ON fc.fecha = f.fecha AND (fc.id_centro_trabajo = " & _centro_sel_id & "  OR fc.id_centro_trabajo IS NULL)
                            LEFT JOIN (
	                            SELECT 
	                            hc.id_hora_conv,
	                            hc.f_ini,
	                            hc.f_fin,
	                            hd.id_dia_semana
                            FROM horas_convenio AS hc
                            LEFT JOIN horas_convenio_dias AS hd ON hd.id_hora_conv = hc.id_hora_conv 
                            WHERE hc.id_centro_trabajo = " & _centro_sel_id & " AND hc.id_tipo_dia = 1 AND hc.tipo_agrupacion = 'Convencionales'
                            ) AS s ON s.id_dia_semana = d.id_dia_semana AND s.f_ini <= f.fecha AND (s.f_fin >= f.fecha Or s.f_fin IS NULL)
                            LEFT JOIN horas_convenio AS hc ON hc.id_hora_conv = s.id_hora_conv 
                            LEFT JOIN horas_convenio AS he ON he.f_ini <= f.fecha AND (he.f_fin >= f.fecha Or he.f_fin IS NULL) AND he.id_centro_trabajo = " & _centro_sel_id & " AND he.id_tipo_dia = IF(fc.id_festivo IS NOT NULL, 3, t.id_tipo_dia) AND he.tipo_agrupacion = 'Extras'                         
                            WHERE YEAR(f.fecha) = " & _anyo_sel & "  
                            HAVING hora_min IS NULL
                            ORDER BY f.fecha ASC"
            Dim dr As MySqlDataReader = bbk.consulta(sql)
            Dim result As New ArrayList

            While dr.Read
                ' Appending "" converts the date to its current-culture string for the message.
                result.Add(dr("fecha") & "")
            End While
            dr.Close()
            bbk.cerrarConexion()

            Dim ac() As Object = result.ToArray
            Dim warns As String = ""
            For Each a In ac
                warns = warns & a & ", "
            Next

            ' The list is joined as "a, b, " and TrimEnd strips the trailing comma and space; with
            ' no uncovered date the string stays empty and no row is added.
            If warns <> "" Then
                Dim row3() As String = {"Hay días no cubiertos en el horario. (" + warns.TrimEnd(" "c, ","c) + ")"}
                grid_alertas.Rows.Add(row3)
            End If

            grid_alertas.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            grid_alertas.ColumnHeadersDefaultCellStyle.Font = New System.Drawing.Font(grid_alertas.Font.FontFamily, 7, FontStyle.Bold)
        Catch ex As MySqlException
            MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Cargar alertas centro.", Nothing, Nothing, ex.Number), MsgBoxStyle.Critical)
        Catch ex As Exception
            MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Cargar alertas centro.", Nothing, Nothing, 0), MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub anadir_periodo_Click(sender As Object, e As EventArgs) Handles anadir_periodo.Click
        Dim diasSem As String = getDiasCheck()
        Dim bbk As New BBDD
        Dim sql As String = ""
        Dim resultadoComprobacion As Integer = 0

        ' comprobarPeriodos returns 1 when the period may be added, or a code from 2 to 6 that the
        ' Else branch below turns into a message.
        resultadoComprobacion = comprobarPeriodos()

        If resultadoComprobacion = 1 Then
            Try

                'INSERTAR EN HORAS CONVENIO
                If Not bbk.isOpen Then bbk.abrirConexion()
                Dim log As String = ""
                ' The period insert, its weekday rows and the un-validation share one transaction
                ' committed at the end.
                bbk.myTrans = bbk.conexion.BeginTransaction
                ' The short dates are split on "/" and reordered, turning d/m/yyyy into
                ' 'yyyy-m-d'. An open period stores null as f_fin, and the hours get a point as
                ' decimal separator.
                sql = "INSERT INTO horas_convenio (id_centro_trabajo, id_tipo_dia, tipo_agrupacion, hora_min, hora_max, f_ini, f_fin, cod_empleado_creacion, fh_creacion) 
                VALUES(" & _centro_sel_id & ", " & combo_tipos_dias.SelectedValue & ", @tipo_agrupacion, " & Replace(min.Value, ",", ".") & ", " & Replace(max.Value, ",", ".") & ",
                '" & Split(f_ini_periodo.Value.ToShortDateString, "/")(2) & "-" & Split(f_ini_periodo.Value.ToShortDateString, "/")(1) & "-" & Split(f_ini_periodo.Value.ToShortDateString, "/")(0) & "'," & IIf(periodo_abierto.Checked, "null", "'" & Split(f_fin_periodo.Value.ToShortDateString, "/")(2) & "-" & Split(f_fin_periodo.Value.ToShortDateString, "/")(1) & "-" & Split(f_fin_periodo.Value.ToShortDateString, "/")(0) & "'") & ", " & _auth_id & ", NOW())"
                Using cmdIns As New MySqlCommand(sql, bbk.conexion, bbk.myTrans)
                    cmdIns.Parameters.AddWithValue("@tipo_agrupacion", combo_tipos_horas.SelectedValue)
                    cmdIns.ExecuteNonQuery()
                End Using

                ' When weekdays are inserted this log text is replaced by the longer one below, so
                ' only one period message is logged.
                log = "Sel ha insertado el periodo (" & Split(f_ini_periodo.Value.ToShortDateString, "/")(2) & "-" & Split(f_ini_periodo.Value.ToShortDateString, "/")(1) & "-" & Split(f_ini_periodo.Value.ToShortDateString, "/")(0) & " - " & Split(f_fin_periodo.Value.ToShortDateString, "/")(2) & "-" & Split(f_fin_periodo.Value.ToShortDateString, "/")(1) & "-" & Split(f_fin_periodo.Value.ToShortDateString, "/")(0) & ") para " & combo_tipos_dias.Text & " - " & combo_tipos_horas.SelectedValue & " del centro " & _centro_sel_title & "."

                'INSERTAR EN HORAS CONVENIO_DIAS
                If diasSem <> "" Then
                    ' The id of the period just inserted is read back so the weekday rows can
                    ' refer to it.
                    Dim newId As Integer = bbk.ultimo_id("horas_convenio")
                    ' diasSem is the quoted list from getDiasCheck, so each checkbox text selects
                    ' the dias_semana row whose nombre_corto matches it.
                    sql = "INSERT INTO horas_convenio_dias (id_hora_conv, id_dia_semana)
                    SELECT " & newId & " As id_hora_conv, d.id_dia_semana FROM dias_semana AS d WHERE d.nombre_corto IN (" & diasSem & ")"
                    bbk.manipuladorDatos(sql)
                    log = "Sel ha insertado el periodo (" & Split(f_ini_periodo.Value.ToShortDateString, "/")(2) & "-" & Split(f_ini_periodo.Value.ToShortDateString, "/")(1) & "-" & Split(f_ini_periodo.Value.ToShortDateString, "/")(0) & " - " & Split(f_fin_periodo.Value.ToShortDateString, "/")(2) & "-" & Split(f_fin_periodo.Value.ToShortDateString, "/")(1) & "-" & Split(f_fin_periodo.Value.ToShortDateString, "/")(0) & ") para " & combo_tipos_dias.Text & " - " & combo_tipos_horas.SelectedValue & " para los días " & diasSem & " del centro " & _centro_sel_title & "."
                End If

                'DESVALIDAR EL CALENDARIO DEL CENTRO
                sql = "UPDATE calendarios_validaciones SET cod_empleado_desvalida = " & _auth_id & ", fh_desvalida = NOW() WHERE id_centro_trabajo = " & _centro_sel_id & " AND anyo = " & _anyo_sel
                ' Adding a period marks the centro's calendar for this year as no longer validated
                ' by stamping who un-validated it and when.
                bbk.manipuladorDatos(sql)

                tool.log(_auth_id, "", "Info", "" & _auth_id & " desvalida el calendario del centro " & _centro_sel_title, "Modificación Calendario", True)
                tool.log(_auth_id, "", "Info", log, "Modificación Calendario", True)
                bbk.myTrans.Commit()
                bbk.cerrarConexion()

                ' iniciarGrupoPeriodo reloads the grid before the alerts are rebuilt, since the
                ' alerts read the grid.
                iniciarGrupoPeriodo()
                cargarAlertasCalCentro()

            Catch ex As MySqlException
                MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Insertar periodo.", Nothing, Nothing, ex.Number), MsgBoxStyle.Critical)
            Catch ex As Exception
                MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Insertar periodo.", Nothing, Nothing, 0), MsgBoxStyle.Critical)
            End Try
        Else
            ' Codes 2 to 6 each come from one check in comprobarPeriodos, tested in the order
            ' listed there.
            If resultadoComprobacion = 2 Then
                MsgBox("No se pueden definir horas Convencionales para el tipo de día seleccionado.", MsgBoxStyle.Critical)
            ElseIf resultadoComprobacion = 3 Then
                MsgBox("Fecha inicio no puede ser mayor que la fecha fin.", MsgBoxStyle.Critical)
            ElseIf resultadoComprobacion = 4 Then
                MsgBox("El valor máximo de horas no puede ser 0.", MsgBoxStyle.Critical)
            ElseIf resultadoComprobacion = 5 Then
                MsgBox("No has elegido ningún día de la semana.", MsgBoxStyle.Critical)
            ElseIf resultadoComprobacion = 6 Then
                MsgBox("El intervalo que intentas insertar se solapa con la fila marcada.", MsgBoxStyle.Critical)
            End If


        End If

    End Sub

    ''' <summary>
    ''' Returns 1 when the new period is acceptable. Otherwise it returns the first failing check: 2
    ''' for conventional hours on day type 2 or 3, 3 for a start after the end of a closed period, 4
    ''' for a maximum of 0, 5 for day type 1 with no weekday checked, and 6 for an overlap.
    ''' </summary>
    Private Function comprobarPeriodos() As Integer

        If (combo_tipos_dias.SelectedValue = 2 Or combo_tipos_dias.SelectedValue = 3) And combo_tipos_horas.SelectedValue = "Convencionales" Then
            Return 2
        End If
        'Errores de estado
        If f_ini_periodo.Value.Date > f_fin_periodo.Value.Date And periodo_abierto.Checked = False Then
            Return 3
        ElseIf max.Value = 0 Then
            Return 4
        ElseIf combo_tipos_dias.SelectedValue = 1 And getDiasCheck() = "" Then
            Return 5
        End If

        ' An existing period overlaps when it has the same centro, day type and hour group, shares
        ' at least one checked weekday (the INNER JOIN), and contains the new start date, either
        ' open from on or before it or spanning it. Only the new start date is tested. With no
        ' weekday checked the list becomes NULL and IN (NULL) matches no row, so day types without
        ' weekdays never give 6.
        Dim sql As String = "SELECT
                                    IF(hd.id_hora_conv IS NULL, 0, 1) AS solapados
                                FROM horas_convenio As h
                                INNER JOIN horas_convenio_dias AS hd ON hd.id_hora_conv = h.id_hora_conv AND hd.id_dia_semana IN (SELECT d.id_dia_semana FROM dias_semana AS d WHERE d.nombre_corto IN (" & IIf(getDiasCheck() = "", "NULL", getDiasCheck()) & "))
                                WHERE h.id_centro_trabajo = " & _centro_sel_id & " AND h.id_tipo_dia = " & combo_tipos_dias.SelectedValue & " AND h.tipo_agrupacion = @tipo_agrupacion AND 
                                (
		                            (h.f_ini <= '" & f_ini_periodo.Value.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture) & "' AND h.f_fin IS NULL) OR ( h.f_ini <= '" & f_ini_periodo.Value.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture) & "' AND '" & f_ini_periodo.Value.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture) & "' <= h.f_fin ) 
	                            )
                                GROUP BY h.id_hora_conv"
        Dim bbk As BBDD = New BBDD

        If Not bbk.isOpen Then bbk.abrirConexion()
        Dim cmdSel As New MySqlCommand(sql, bbk.conexion)
        ' The hour group is bound as a parameter, while the other values are placed in the text.
        cmdSel.Parameters.AddWithValue("@tipo_agrupacion", combo_tipos_horas.SelectedValue)
        Dim dr As MySqlDataReader = cmdSel.ExecuteReader()
        While dr.Read
            ' Any returned row means an overlap, and the first one ends the check.
            If Integer.Parse(dr("solapados")) = "1" Then
                Return 6
            End If
        End While

        Return 1
    End Function

    Private Sub iniciarGrupoPeriodo()
        ' Index 0 is the blank row added by cargarCombos. For combo_tipos_dias its value 0 makes
        ' the change handler hide GroupBox_dias.
        combo_tipos_dias.SelectedIndex = 0
        combo_tipos_horas.SelectedIndex = 0
        ' Checking periodo_abierto disables f_fin_periodo through its CheckedChanged handler.
        periodo_abierto.CheckState = CheckState.Checked
        f_ini_periodo.Value = Date.Now
        min.Value = 0
        max.Value = 0
        cargarHorario()
    End Sub

    Private Function getDiasCheck() As String
        Dim result As String = ""
        ' Every control in GroupBox_dias is cast to CheckBox, so the group must hold only check
        ' boxes. Their texts must equal dias_semana.nombre_corto, because the result goes straight
        ' into IN lists.
        For Each ctrl As CheckBox In GroupBox_dias.Controls
            If ctrl.Checked = True Then
                result &= "'" & ctrl.Text & "',"
            End If
        Next
        ' For example, boxes A and X checked give "'A','X'". With none checked the result is "",
        ' which callers test for.
        Return result.TrimEnd(",")
    End Function

    Private Sub grid_horario_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles grid_horario.CellContentClick
        Dim MyGrid As DataGridView = DirectCast(sender, DataGridView)
        Dim bbk As New BBDD
        Dim sql As String = ""
        Dim sql2 As String = ""

        ' Only the two image columns react to a click: 7 deletes the row's period and 8 opens the
        ' dialog that finishes it. Both read id_hora_conv from cell 9.
        If TypeOf MyGrid.Columns(e.ColumnIndex) Is DataGridViewImageColumn Then
            If Not bbk.isOpen Then bbk.abrirConexion()
            If (e.ColumnIndex = 7) Then
                Try
                    bbk.myTrans = bbk.conexion.BeginTransaction
                    sql = "DELETE FROM horas_convenio WHERE id_hora_conv = " & grid_horario.Rows(e.RowIndex).Cells(9).Value
                    sql2 = "DELETE FROM horas_convenio_dias WHERE id_hora_conv = " & grid_horario.Rows(e.RowIndex).Cells(9).Value
                    ' The weekday rows are deleted before the period row, so no
                    ' horas_convenio_dias row is left pointing at the removed id. Both deletes and
                    ' the log share the transaction.
                    bbk.manipuladorDatos(sql2)
                    bbk.manipuladorDatos(sql)
                    tool.log(_auth_id, "", "Info", "Borrado el periodo (" & grid_horario.Rows(e.RowIndex).Cells(0).Value & " - " & grid_horario.Rows(e.RowIndex).Cells(1).Value & ") para " & grid_horario.Rows(e.RowIndex).Cells(2).Value & " - " & grid_horario.Rows(e.RowIndex).Cells(4).Value & IIf(IsDBNull(grid_horario.Rows(e.RowIndex).Cells(3).Value), "", " para alos días " & grid_horario.Rows(e.RowIndex).Cells(3).Value) & " del centro " & _centro_sel_title & ".", "Modificación Calendario", True)
                    bbk.myTrans.Commit()
                Catch ex As MySqlException
                    MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Eliminar periodo.", Nothing, Nothing, ex.Number), MsgBoxStyle.Critical)
                Catch ex As System.Exception
                    MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Eliminar periodo.", Nothing, Nothing, 0), MsgBoxStyle.Critical)
                End Try
                ' The grid and the alerts are rebuilt after the delete attempt even when it
                ' failed, so they show what the database now holds.
                bbk.cerrarConexion()
                cargarHorario()
                cargarAlertasCalCentro()
            ElseIf (e.ColumnIndex = 8) Then


                ' The dialog receives the period id and the user. It is modal, and its FormClosed
                ' handler reloads the grid and the alerts once it closes.
                Dim childForm As New ventanaFinalizarPeriodo()
                childForm._auth_id = _auth_id
                childForm._id_hora_conv = grid_horario.Rows(e.RowIndex).Cells(9).Value

                AddHandler childForm.FormClosed, AddressOf ChildFormClosedVentana
                childForm.ShowDialog()
            End If
        End If
    End Sub

    Private Sub ChildFormClosedVentana(sender As Object, e As EventArgs)
        cargarHorario()
        cargarAlertasCalCentro()
    End Sub
    Private Sub guardar_calendario_Click(sender As Object, e As EventArgs) Handles guardar_calendario.Click
        Dim bbk As New BBDD
        Dim sql As String = ""
        Dim updateDesv As Boolean = False
        Try
            If Not bbk.isOpen Then bbk.abrirConexion()
            ' All holiday changes, the optional new base row and the un-validation go into one
            ' transaction. The form closes only after the commit; on an error the message is shown
            ' and the form stays open with its pending changes.
            bbk.myTrans = bbk.conexion.BeginTransaction()


            ' A base id of -1 means no base exists for this company and year yet. One is inserted,
            ' and its id replaces -1, so every statement below uses it.
            If _id_base = -1 Then
                sql = "INSERT INTO calendarios_base (id_empresa, anyo, cod_empleado_crea, fh_creacion) VALUES(" & _id_empresa & ", " & _anyo_sel & ", " & _auth_id & ", NOW())"
                bbk.manipuladorDatos(sql)
                _id_base = bbk.ultimo_id("calendarios_base")
                sql = ""
            End If


            'FECHAS
            For Each fecha In cambiosFechas
                ' The Date key is turned into its current-culture string and split as
                ' day/month/year, and the parts are reordered as year-month-day in each statement.
                Dim dates() As String = Split(fecha.Key, "/")
                ' estado 1 inserts the date under its tipo. The base id is _id_base unless it is
                ' 0, in which case it is the combo's selection. National holidays get a null
                ' centro, while centro and extra-jornada holidays get _centro_sel_id.
                If cambiosFechas(fecha.Key)("estado") = 1 Then
                    If cambiosFechas(fecha.Key)("tipo") = 1 Then
                        sql = "INSERT INTO festivos_convenio (fecha, id_centro_trabajo, id_calendario_base, id_tipo_festivo, cod_empleado_creacion, fh_creacion) VALUES('" & dates(2) & "-" & dates(1) & "-" & dates(0) & "', null, " & IIf(_id_base = 0, combo_bases.SelectedValue, _id_base) & ", 1, " & _auth_id & ", NOW())"
                        tool.log(_auth_id, "", "Info", "Nuevo tipo festivo Nacional (" & dates(2) & "-" & dates(1) & "-" & dates(0) & ") para " & combo_bases.Text, "Modificación Calendario", True)

                    ElseIf cambiosFechas(fecha.Key)("tipo") = 2 Then
                        sql = "INSERT INTO festivos_convenio (fecha, id_centro_trabajo, id_calendario_base, id_tipo_festivo, cod_empleado_creacion, fh_creacion) VALUES('" & dates(2) & "-" & dates(1) & "-" & dates(0) & "', " & _centro_sel_id & ", " & IIf(_id_base = 0, combo_bases.SelectedValue, _id_base) & ", 2, " & _auth_id & ", NOW())"
                        tool.log(_auth_id, "", "Info", "Nuevo tipo festivo Centro (" & dates(2) & "-" & dates(1) & "-" & dates(0) & ") para " & _centro_sel_title, "Modificación Calendario", True)
                    ElseIf cambiosFechas(fecha.Key)("tipo") = 3 Then
                        sql = "INSERT INTO festivos_convenio (fecha, id_centro_trabajo, id_calendario_base, id_tipo_festivo, cod_empleado_creacion, fh_creacion) VALUES('" & dates(2) & "-" & dates(1) & "-" & dates(0) & "', " & _centro_sel_id & ", " & IIf(_id_base = 0, combo_bases.SelectedValue, _id_base) & ", 3, " & _auth_id & ", NOW())"
                        tool.log(_auth_id, "", "Info", "Nuevo tipo festivo Extra Jornada (" & dates(2) & "-" & dates(1) & "-" & dates(0) & ") para " & _centro_sel_title, "Modificación Calendario", True)
                    End If
                    updateDesv = True
                ElseIf cambiosFechas(fecha.Key)("estado") = 2 Then
                    If cambiosFechas(fecha.Key)("tipo") = 1 Then
                        ' estado 2 deletes the row of the same date, kind and centro. National
                        ' rows are matched on a null centro, and the other kinds on
                        ' _centro_sel_id, always under _id_base.
                        sql = "DELETE FROM festivos_convenio WHERE fecha = '" & dates(2) & "-" & dates(1) & "-" & dates(0) & "' AND id_centro_trabajo IS NULL AND id_calendario_base = " & _id_base & " AND id_tipo_festivo = 1"
                        tool.log(_auth_id, "", "Info", "Quitar tipo festivo Nacional (" & dates(2) & "-" & dates(1) & "-" & dates(0) & ") para " & combo_bases.Text, "Modificación Calendario", True)
                    ElseIf cambiosFechas(fecha.Key)("tipo") = 2 Then
                        sql = "DELETE FROM festivos_convenio WHERE fecha = '" & dates(2) & "-" & dates(1) & "-" & dates(0) & "' AND id_centro_trabajo = " & _centro_sel_id & " AND id_calendario_base = " & _id_base & " AND id_tipo_festivo = 2"
                        tool.log(_auth_id, "", "Info", "Quitar tipo festivo Centro (" & dates(2) & "-" & dates(1) & "-" & dates(0) & ") para " & _centro_sel_title, "Modificación Calendario", True)
                    ElseIf cambiosFechas(fecha.Key)("tipo") = 3 Then
                        sql = "DELETE FROM festivos_convenio WHERE fecha = '" & dates(2) & "-" & dates(1) & "-" & dates(0) & "' AND id_centro_trabajo = " & _centro_sel_id & " AND id_calendario_base = " & _id_base & " AND id_tipo_festivo = 3"
                        tool.log(_auth_id, "", "Info", "Quitar tipo festivo Extra Jornada (" & dates(2) & "-" & dates(1) & "-" & dates(0) & ") para " & _centro_sel_title, "Modificación Calendario", True)
                    End If
                    updateDesv = True
                ElseIf cambiosFechas(fecha.Key)("estado") = 3 Then
                    ' estado 3, set when combo_bases changes, moves a loaded centro or
                    ' extra-jornada holiday to the selected base. A tipo 1 entry with estado 3
                    ' builds no statement but is still logged and still sets updateDesv.
                    If cambiosFechas(fecha.Key)("tipo") = 2 Then
                        sql = "UPDATE festivos_convenio SET id_calendario_base = " & combo_bases.SelectedValue & " WHERE fecha = '" & dates(2) & "-" & dates(1) & "-" & dates(0) & "' AND id_centro_trabajo = " & _centro_sel_id & " AND id_calendario_base = " & _id_base & " AND id_tipo_festivo = 2"
                    ElseIf cambiosFechas(fecha.Key)("tipo") = 3 Then
                        sql = "UPDATE festivos_convenio SET id_calendario_base= " & combo_bases.SelectedValue & "  WHERE fecha = '" & dates(2) & "-" & dates(1) & "-" & dates(0) & "' AND id_centro_trabajo = " & _centro_sel_id & " AND id_calendario_base = " & _id_base & " AND id_tipo_festivo = 3"
                    End If
                    tool.log(_auth_id, "", "Info", "Asignado calendario base para " & _centro_sel_title, "Modificación Calendario", True)
                    updateDesv = True
                End If
                ' sql is reset after each run, so an entry whose estado and tipo build no
                ' statement does not rerun the previous one.
                If sql <> "" Then
                    bbk.manipuladorDatos(sql)
                    sql = ""
                End If
            Next

            'DESVALIDAR EL CALENDARIO DEL CENTRO
            If updateDesv Then
                ' Any insert, delete or base move un-validates the centro's calendar for the year,
                ' in the same transaction as the changes.
                sql = "UPDATE calendarios_validaciones SET cod_empleado_desvalida = " & _auth_id & ", fh_desvalida = NOW() WHERE id_centro_trabajo = " & _centro_sel_id & " AND anyo = " & _anyo_sel
                bbk.manipuladorDatos(sql)
                tool.log(_auth_id, "", "Info", "" & _auth_id & " desvalida el calendario del centro " & _centro_sel_title, "Modificación Calendario", True)
            End If

            bbk.myTrans.Commit()
            bbk.cerrarConexion()
            Me.Close()
        Catch ex As MySqlException
            MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Guardar fechas.", Nothing, Nothing, ex.Number), MsgBoxStyle.Critical)
        Catch ex As Exception
            MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Guardar Fechas.", Nothing, Nothing, 0), MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub combo_bases_SelectedIndexChanged(sender As Object, e As EventArgs) Handles combo_bases.SelectedIndexChanged
        For Each fecha In cambiosFechas
            ' Every unchanged entry is switched to estado 3, so saving moves the loaded holidays
            ' to the newly picked base. Entries already pending an insert or a delete keep their
            ' estado.
            If cambiosFechas(fecha.Key)("estado") = 0 Then cambiosFechas(fecha.Key)("estado") = 3
        Next

        ' The national list is rebuilt from the newly selected base. Dates new to cambiosFechas
        ' are added as estado 0, while existing keys keep the entries just updated.
        festivosNac.Clear()
        getFesNacionales()
        ' ResetDateInfo is called late-bound on each Panel1 control, as the year is set in Load,
        ' so the calendars are repainted from the reloaded lists.
        For Each comp In Me.Panel1.Controls
            comp.ResetDateInfo()
        Next

    End Sub

    Private Sub periodo_abierto_CheckedChanged(sender As Object, e As EventArgs) Handles periodo_abierto.CheckedChanged
        ' An open period is saved with a null f_fin, so its end picker is disabled.
        If periodo_abierto.Checked Then
            f_fin_periodo.Enabled = False
        Else
            f_fin_periodo.Enabled = True
        End If
    End Sub


    Private Sub BackgroundWorker2_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker2.DoWork
        ' The grids and combos belong to the UI thread, so both workers fill them there.
        EndInvoke(BeginInvoke(New MethodInvoker(AddressOf getDatosCalendario)))
    End Sub

    Private Sub BackgroundWorker1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        ' EndInvoke makes the worker wait until cargarCombos has run on the UI thread, so
        ' RunWorkerCompleted fires only after combo_bases is bound.
        EndInvoke(BeginInvoke(New MethodInvoker(AddressOf cargarCombos)))
    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        ' With an existing base, the combo is set to the base's text with the handler detached.
        ' This initial choice therefore does not mark dates estado 3 or reload the national
        ' holidays. FindStringExact gives -1 when no item matches, which leaves nothing selected.
        If _id_base > 0 Then
            RemoveHandler combo_bases.SelectedIndexChanged, AddressOf combo_bases_SelectedIndexChanged
            combo_bases.SelectedIndex = combo_bases.FindStringExact(_base_text)
            AddHandler combo_bases.SelectedIndexChanged, AddressOf combo_bases_SelectedIndexChanged
        End If

    End Sub
End Class
