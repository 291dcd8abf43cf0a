Imports MySqlConnector
Imports System.Threading

''' <summary>
''' Settings window with two tabs: per-alert display states for the chosen company, and the list of
''' matters whose maintenance flag is switched with a single click. _auth_id, _miCnf, _parent and
''' _id_empresa must be set before the form is shown, because Load and the background query read
''' them straight away.
''' </summary>
Public Class configuracion_form
    'Declaramos las variables que me traigo de la ventana principal. Identificador de usuario autenticado. 
    'Estado actual de la configuración.
    'TODO el cnf disponible por si lo necesita y conexión a la BBDD que está usando. ID de la empresa seleccionada actual
    Dim cnfAlertas As Inicio_form = New Inicio_form
    Dim permisos As Hashtable = New Hashtable
    Public _auth_id As Integer
    Public _miCnf As Hashtable
    Public _parent As Inicio_form
    Public _loader As CircularProgressBar.CircularProgressBar
    Public t As Threading.Thread
    Private tool As Tools = New Tools
    Private err As ControlErrores = New ControlErrores
    Public _id_empresa As String
    Dim table As New DataTable
    'La pantalla de configuración al cargar va a traerse todas las posibles configuraciones de la tabla de alertas, todas las alertas disponibles la cual parte de 3 estados:

    'Desactivado: no quiero que me salga esta alerta. el sistema me filtra y no me avisa.
    'Siempre: me avisará siempre recordándome esta alerta.
    'Sólo la primera: sólo me avisará la primera vez además de colocarme un stick rojo en la columna de la notificación.

    Private Sub configuracion_form_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Visto lo visto podríamos llegar a usar esto más veces, con bgworker, además como esto tarda un poco en ejecutarse, quedaria super fluido, XD.

        BackgroundWorker1.RunWorkerAsync()

        tool.CenterForm(Me, ParentForm)
        CheckForIllegalCrossThreadCalls = False

        'Le propagamos la configuración actual a la pantalla de configuración, el proceso de propagación de configuración es el siguiente:

        'Hacemos un For Each de la configuración a proagar. Propagamos los datos de dicha configuración en el dataTable por id_alerta.
        'Bindeamos el dataTable a la pantalla de configuración y colocamos las columnas en cuestión.
        Dim alertasConfTable As DataTable = New DataTable
        alertasConfTable.Columns.Add("id")
        alertasConfTable.Columns.Add("cod_alerta")
        alertasConfTable.Columns.Add("alerta")
        alertasConfTable.Columns.Add("cnf_actual")
        alertasConfTable.Columns.Add("id_cnf_actual")

        Dim alertasEmpresasTable = New DataTable
        alertasEmpresasTable.Columns.Add("id")
        alertasEmpresasTable.Columns.Add("empresa")
        alertasEmpresasTable.Columns.Add("is_predeterminada")

        ' Each value in _miCnf is itself looked up by field name. Keys containing "empresa" hold a
        ' company, and every other key holds one alert setting, so an alert key must never contain
        ' that word.
        For Each data As DictionaryEntry In _miCnf
            If Not data.Key.ToString.Contains("empresa") Then
                Dim NewRow1 As DataRow = alertasConfTable.NewRow()
                'id	cod_alerta	alerta	cnfActual  id_estado_alerta
                NewRow1("id") = _miCnf(data.Key)("id")
                NewRow1("cod_alerta") = _miCnf(data.Key)("cod_alerta")
                NewRow1("alerta") = _miCnf(data.Key)("alerta")
                NewRow1("cnf_actual") = _miCnf(data.Key)("estado_picaje")
                NewRow1("id_cnf_actual") = _miCnf(data.Key)("id_estado_alerta")
                alertasConfTable.Rows.Add(NewRow1)
            Else
                Dim EmpresasRow As DataRow = alertasEmpresasTable.NewRow()
                EmpresasRow("id") = _miCnf(data.Key)("id_empresa")
                EmpresasRow("empresa") = _miCnf(data.Key)("empresa")
                EmpresasRow("is_predeterminada") = _miCnf(data.Key)("is_predeterminada")
                alertasEmpresasTable.Rows.Add(EmpresasRow)
            End If
        Next
        empresa_combo.DataSource = alertasEmpresasTable
        empresa_combo.DisplayMember = "empresa"
        empresa_combo.ValueMember = "id"

        ' If several companies are flagged as default, the last one wins. Each selection raises
        ' SelectedIndexChanged, which updates _parent.empresa_sel.
        For y As Integer = 0 To alertasEmpresasTable.Rows.Count - 1
            If alertasEmpresasTable.Rows(y)("is_predeterminada") = "1" Then
                empresa_combo.SelectedIndex = y
            End If
            If alertasEmpresasTable.Rows.Count = 1 Then
                empresa_combo.Enabled = False
            End If
        Next

        ' Only designer columns are shown and they bind by DataPropertyName. cnf_nueva has none,
        ' so the user's choice lives only in the cell and never reaches alertasConfTable.
        grid_alertas.AutoGenerateColumns = False
        grid_alertas.DataSource = alertasConfTable


        'Aquí es donde tenemos que sacar de la tabla de permisos los estados a los que este empleado puede modificarle

        'el dataGridview "gridAlertas", sirve para meter una combobox con una colección de datos cargada.
        'Esto lo conseguiremos con un Datatable en el que se almacenaran todos las acciones en picaje posibles (IDs)
        Try

            permisos = tool.getPermisos(_auth_id)
        Catch MyEx As MySqlException
            MsgBox(
            err.getError(
            _auth_id,
            Nothing,
            "MySqlException",
            MyEx.Message,
            "Configuración Alertas Load",
            Nothing,
            Nothing,
            MyEx.Number),
            MsgBoxStyle.Critical)
        Catch ex As Exception
            MsgBox(
            err.getError(
            _auth_id,
            Nothing,
            "Exception",
            ex.Message,
            "Configuración Alertas Load",
            Nothing,
            Nothing),
            MsgBoxStyle.Critical)
        End Try


        ' The permission names are matched against the hashtable's values, not its keys.
        If permisos.ContainsValue("_modificar_estado_alertas") Then
            For x As Integer = 0 To alertasConfTable.Rows.Count - 1
                Dim tabla = New DataTable
                Dim arrEstados As ArrayList = New ArrayList
                Dim combo As DataGridViewComboBoxCell
                ' Grid row x matches table row x only because nothing has been sorted yet. Cell 3
                ' is cnf_nueva, following the designer order: id, Alerta, cnf_actual, cnf_nueva,
                ' cod_alerta, id_cnf_actual.
                combo = CType(grid_alertas.Rows(x).Cells(3), DataGridViewComboBoxCell)

                For Each estadoPicaje As DictionaryEntry In permisos
                    ' Column 1 of the row is cod_alerta. A permission belongs to this alert when
                    ' its value starts with the lowercased code. getPosiblesEstados drops only the
                    ' first character to get the id, so the two agree only while codes are one
                    ' character long.
                    If estadoPicaje.Value.ToString.StartsWith(alertasConfTable.Rows(x).ItemArray(1).ToString.ToLower) Then
                        arrEstados.Add(estadoPicaje.Value)
                    End If
                Next
                ' With no matching permissions the returned table has no columns, so the member
                ' names are set only when there are states to show.
                combo.DataSource = getPosiblesEstados(arrEstados)
                If arrEstados.Count > 0 Then
                    combo.DisplayMember = "estado_picaje"
                    combo.ValueMember = "id_estado_picaje"
                End If
            Next
        Else
            ' Without the permission the new-state cells stay empty and read-only, so saving
            ' writes nothing.
            For x As Integer = 0 To alertasConfTable.Rows.Count - 1
                Dim combo = CType(grid_alertas.Rows(x).Cells(3), DataGridViewComboBoxCell)
                combo.ReadOnly = True
            Next
        End If


        Me.BringToFront()
        tool.cerrarLoad()

    End Sub

    Private Function getPosiblesEstados(ids As ArrayList) As DataTable
        Dim table As DataTable = New DataTable
        Try
            Dim listaIn As String = ""
            For x = 0 To ids.Count - 1
                If x < ids.Count - 1 Then
                    listaIn = listaIn + "@id" + x.ToString + ","
                Else
                    listaIn = listaIn + "@id" + x.ToString
                End If
            Next
            Dim bbdd As BBDD = New BBDD
            If Not bbdd.isOpen() Then
                bbdd.abrirConexion()
            End If
            If Not listaIn = "" Then
                Dim sqlSelect As String = "SELECT id_estado_picaje, estado_picaje FROM estados_picajes WHERE id_estado_picaje IN ( " + listaIn + " ) ORDER BY id_estado_picaje DESC;"

                Dim strConnString As String = bbdd.conectionString

                Dim sqlAdapter As MySqlDataAdapter
                Dim sqlBldr As MySqlCommandBuilder
                Dim currency As New BindingSource


                sqlAdapter = New MySqlDataAdapter(sqlSelect, strConnString)
                For x = 0 To ids.Count - 1
                    ' Parameter x gets the permission value without its first character, so a
                    ' value of "x7" binds 7 to @id{x}.
                    sqlAdapter.SelectCommand.Parameters.AddWithValue("@id" + x.ToString, ids(x).ToString.Substring(1))
                Next


                sqlBldr = New MySqlCommandBuilder(sqlAdapter)


                bbdd.cerrarConexion()
                table.Locale = System.Globalization.CultureInfo.InvariantCulture
                ' The adapter was built from a connection string, so Fill opens and closes its own
                ' connection. Closing bbdd above does not affect it.
                sqlAdapter.Fill(table)
            End If

        Catch MyEx As MySqlException
            MsgBox(
                err.getError(
                _auth_id,
                Nothing,
                "MySqlException",
                MyEx.Message,
                "Carga Estados Alertas",
                Nothing,
                Nothing,
                MyEx.Number),
                MsgBoxStyle.Critical)
        Catch ex As Exception
            MsgBox(
                err.getError(
                _auth_id,
                Nothing,
                "Exception",
                ex.Message,
                "Carga Estados Alertas",
                Nothing,
                Nothing),
                MsgBoxStyle.Critical)
        End Try

        Return table
    End Function


    Private Sub configuracion_form_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F12 Then
            guardarcambios()
        ElseIf e.KeyCode = Keys.F1 Then
            ' Help opens on its own thread with a modal dialog. Windows Forms needs that thread to
            ' be STA.
            t = New Thread(AddressOf lanzarAyuda)
            t.SetApartmentState(Threading.ApartmentState.STA)
            t.Start()
        End If
    End Sub

    Private Sub guardar_conf_Click(sender As Object, e As EventArgs) Handles guardar_conf.Click
        guardarcambios()
    End Sub

    Private Sub guardarcambios()
        Try
            'Siempre que actualicemos guardaremos en la tabla de alertas el id y el estado que le hemos asignado así como los datos de modificación.
            Dim huboCambios As Boolean = False
            Dim bbdd As BBDD = New BBDD
            If Not bbdd.isOpen() Then
                bbdd.abrirConexion()
            End If
            For x As Integer = 0 To grid_alertas.Rows.Count - 1
                ' Cells left untouched hold Nothing and are skipped. Cell 5 is id_cnf_actual, so a
                ' row is written only when the chosen state differs from the stored one.
                If grid_alertas.Rows(x).Cells(3).Value <> Nothing Then
                    ' Under Mono the combo cell keeps the state's text, not its id: the text is turned back into the id.
                    Dim idEstado As Object = grid_alertas.Rows(x).Cells(3).Value
                    For Each estado As DataRow In CType(CType(grid_alertas.Rows(x).Cells(3), DataGridViewComboBoxCell).DataSource, DataTable).Rows
                        If estado("estado_picaje").ToString = idEstado.ToString Then idEstado = estado("id_estado_picaje")
                    Next
                    If idEstado.ToString <> "" And grid_alertas.Rows(x).Cells(5).Value.ToString <> idEstado.ToString Then
                        huboCambios = True
                        ' Each changed row opens its own connection. The bbdd connection is not
                        ' used for the writes.
                        Using conexion As New MySqlConnection(bbdd.conectionString)
                            conexion.Open()
                            Using cmd As New MySqlCommand("UPDATE empleados_estados_alertas_picajes Set id_estado_alerta = @id_estado_alerta, id_empleado_mod = @auth_id, fh_mod = Now() WHERE id = @id", conexion)
                                cmd.Parameters.AddWithValue("@id_estado_alerta", idEstado)
                                cmd.Parameters.AddWithValue("@auth_id", _auth_id)
                                cmd.Parameters.AddWithValue("@id", grid_alertas.Rows(x).Cells(0).Value)
                                cmd.ExecuteNonQuery()
                            End Using
                        End Using
                    End If
                End If
            Next
            bbdd.cerrarConexion()
            ' The parent reloads its alerts only when something was written. The form closes
            ' either way unless an exception was raised.
            If huboCambios Then
                'Llamamos a la función "getAlertas" del menú "Inicio", de manera que refresquemos el estado de las alertas modificado. 
                _parent.getAlertas()
            End If
            Me.Close()
        Catch MyEx As MySqlException
            MsgBox(
            err.getError(
            _auth_id,
            Nothing,
            "MySqlException",
            MyEx.Message,
            "Cambiar Estado Alertas",
            Nothing,
            Nothing,
            MyEx.Number),
            MsgBoxStyle.Critical)
        Catch ex As Exception
            MsgBox(
            err.getError(
            _auth_id,
            Nothing,
            "Exception",
            ex.Message,
            "Cambiar Estado Alertas",
            Nothing,
            Nothing),
            MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Left empty so the grid does not show its default error dialog, for example when a combo
    ''' cell's value is not in its list.
    ''' </summary>
    Private Sub grid_alertas_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles grid_alertas.DataError
        'omitiendo el error porque el compôrtamiento es normal
    End Sub

    Private Sub ayuda_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles ayuda.LinkClicked
        t = New Thread(AddressOf lanzarAyuda)
        t.SetApartmentState(Threading.ApartmentState.STA)
        t.Start()
    End Sub

    Private Sub lanzarAyuda()
        Dim frm = New VentanaAyuda With {
            .indice = 9
        }
        frm.ShowDialog()
    End Sub

    Private Sub empresa_combo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles empresa_combo.SelectedIndexChanged
        Dim datas As DataRowView = sender.SelectedItem
        ' A DBNull company id falls back to "1".
        _parent.empresa_sel = IIf(IsDBNull(datas.Row("id")), "1", datas.Row("id"))
    End Sub

    Private Sub configuracion_form_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        Me.Dispose(True)
    End Sub

    ''' <summary>
    ''' Runs on the worker thread and fills the form-level table, which RunWorkerCompleted then
    ''' copies into the grid.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Dim bbdd As BBDD = New BBDD
        If Not bbdd.isOpen() Then
            bbdd.abrirConexion()
        End If
        Dim sqlSelect As String = "SELECT 
		                                a.mtto_nobita AS mtto,
		                                a.asunto AS asunto,
                                        e_a.estado_asunto_libro AS estado,
		                                s.nombre_subasunto,
                                        a.id_asunto
                                    FROM asuntos AS a
                                    LEFT JOIN subasuntos AS s ON s.id_asunto = a.id_asunto AND s.subasunto = 0
                                    LEFT JOIN estados_asuntos AS e_a On e_a.estado_asunto_libro = a.estado_asunto_libro
                                    LEFT JOIN delegaciones AS dlg ON dlg.id_delegacion = a.id_delegacion_libro_asuntos
                                    WHERE e_a.is_permitido_picar_horas = 1 AND a.id_asunto_equiv_borrar_sustituir IS NULL AND dlg.id_empresa = @id_empresa 
                                        AND a.id_delegacion_libro_asuntos IN (SELECT id_delegacion FROM relacion_empleado_delegacion WHERE cod_empleado = @auth_id)
                                    GROUP BY s.id_subasunto
                                    ORDER BY a.asunto ASC;"

        Dim strConnString As String = bbdd.conectionString

        Dim sqlAdapter As MySqlDataAdapter
        Dim sqlBldr As MySqlCommandBuilder
        Dim currency As New BindingSource


        sqlAdapter = New MySqlDataAdapter(sqlSelect, strConnString)
        sqlAdapter.SelectCommand.Parameters.AddWithValue("@id_empresa", _id_empresa)
        sqlAdapter.SelectCommand.Parameters.AddWithValue("@auth_id", _auth_id)


        sqlBldr = New MySqlCommandBuilder(sqlAdapter)


        bbdd.cerrarConexion()


        sqlAdapter.Fill(table)
    End Sub
    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        ' Runs back on the UI thread, so the grid can be filled here. Values go in by column
        ' index: mtto, asunto, estado, nombre_asunto, id_asunto. The check-box column takes the
        ' flag as a Boolean.
        For x = 0 To table.Rows.Count - 1
            asuntos_mtto.Rows.Add()
            asuntos_mtto(0, x).Value = CBool(table.Rows(x).Item("mtto"))
            asuntos_mtto(1, x).Value = table.Rows(x).Item("asunto")
            asuntos_mtto(2, x).Value = table.Rows(x).Item("estado")
            asuntos_mtto(3, x).Value = table.Rows(x).Item("nombre_subasunto")
            asuntos_mtto(4, x).Value = table.Rows(x).Item("id_asunto")
        Next
    End Sub

    Private Sub asuntos_mtto_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles asuntos_mtto.CellClick
        ' Only clicks on the Mtto column change data. A header click has RowIndex -1 and is
        ' ignored.
        If e.ColumnIndex = 0 AndAlso e.RowIndex >= 0 Then
            Dim bbdd As New BBDD
            If Not bbdd.isOpen Then
                bbdd.abrirConexion()
            End If
            Dim grid As DataGridView = CType(sender, DataGridView)
            Dim _tipo_mtto As Integer = 0
            ' Reads the cell as it stands when the click arrives and writes the opposite: 0
            ' becomes 1, and any other value becomes 0.
            If grid.Rows(e.RowIndex).Cells(0).Value = 0 Then
                _tipo_mtto = 1
            Else
                _tipo_mtto = 0
            End If
            Try
                Using conexion As New MySqlConnection(bbdd.conectionString)
                    conexion.Open()
                    Using cmd As New MySqlCommand("UPDATE asuntos Set mtto_nobita = @tipo_mtto WHERE id_asunto = @id_asunto", conexion)
                        cmd.Parameters.AddWithValue("@tipo_mtto", _tipo_mtto)
                        cmd.Parameters.AddWithValue("@id_asunto", grid.Rows(e.RowIndex).Cells(4).Value)
                        cmd.ExecuteNonQuery()
                    End Using
                End Using
            Catch MyEx As MySqlException
                MsgBox(err.getError(_auth_id, Nothing, "MySqlException", MyEx.Message, "Configuración Mtto asuntos", Nothing, Nothing, MyEx.Number), MsgBoxStyle.Critical)
            Catch ex As Exception
                MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Configuración Mtto asuntos", Nothing, Nothing), MsgBoxStyle.Critical)
            End Try

            bbdd.cerrarConexion()
        End If
    End Sub

    Private Sub Configuracion_form_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        ' KeyPreview is on, so the form sees keys first. Enter (a carriage return) is swallowed
        ' here, just as F12 and F1 are caught in KeyDown.
        If e.KeyChar = ControlChars.Cr Then e.Handled = True
    End Sub

    Private Sub ir_calendarios_Click(sender As Object, e As EventArgs) Handles ir_calendarios.Click
        Dim frm = New ReformaCalendario_form()
        frm._auth_id = _auth_id
        Dim row As DataRowView = empresa_combo.SelectedItem
        ' Uses the same "1" fallback as the company selector.
        frm._id_empresa = IIf(IsDBNull(row.Row("id")), "1", row.Row("id"))
        frm.ShowDialog()
    End Sub
End Class
