Imports MySqlConnector

''' <summary>
''' Ventana principal tras el login: un botón por cada ventana de la aplicación. Carga la
''' configuración de alertas del usuario (_miCnf) y sus empresas, que reciben las demás ventanas.
''' </summary>
Public Class Inicio_form
    Public _auth_id As Long
    Public _idsModificar As List(Of String)
    ''' <summary>
    ''' getAlertas fills _miCnf, and the same Hashtable reference is handed to the picaje,
    ''' configuration and subcontract windows, so they all see one shared table.
    ''' </summary>
    Public _miCnf As Hashtable
    ''' <summary>
    ''' Company id passed to every child window; getAlertas sets it and falls back to "1".
    ''' </summary>
    Public empresa_sel As String
    Private tool As New Tools
    Private err As New ControlErrores

    ''' <summary>
    ''' getAlertas runs before any button can be pressed, so the child windows receive a filled
    ''' _miCnf and a company.
    ''' </summary>
    Private Sub Inicio_form_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        tool.CenterForm(Me, Me.ParentForm)
        getAlertas()
    End Sub

    Private Sub bt_informes_Click(sender As Object, e As EventArgs) Handles bt_informes.Click
        Dim informes As New Informes_form With {._auth_id = _auth_id, ._id_empresa = empresa_sel}
        informes.Show()
    End Sub

    Private Sub bt_informes_generados_Click(sender As Object, e As EventArgs) Handles bt_informes_generados.Click
        Dim generados As New FileManager
        generados.Show()
    End Sub

    ''' <summary>
    ''' Carga en _miCnf una entrada por letra de alerta (id, cod_alerta, alerta, estado_picaje,
    ''' id_estado_alerta) y una entrada "empresaN" por cada empresa del usuario (id_empresa, empresa,
    ''' is_predeterminada). Las alertas que el usuario aún no tiene se crean con el estado por
    ''' defecto, "Mensaje de alerta".
    ''' </summary>
    Public Sub getAlertas()
        Dim bbdd As New BBDD
        Dim cnf As New Hashtable
        Try
            bbdd.abrirConexion()
            ' The INSERT adds only the alert codes the user lacks, so running it on every load
            ' adds nothing for a user who is already set up.
            Dim cmd As New MySqlCommand("INSERT INTO empleados_estados_alertas_picajes (cod_empleado, cod_alerta, id_estado_alerta) " &
                                        "SELECT @id, a.cod_alerta, 3 FROM alertas_picajes a WHERE NOT EXISTS " &
                                        "(SELECT 1 FROM empleados_estados_alertas_picajes e WHERE e.cod_empleado = @id AND e.cod_alerta = a.cod_alerta)", bbdd.conexion)
            cmd.Parameters.AddWithValue("@id", _auth_id)
            cmd.ExecuteNonQuery()

            ' Inner joins drop any user alert whose code or state has no match, so such an alert
            ' is absent from _miCnf.
            cmd = New MySqlCommand("SELECT e.id, e.cod_alerta, a.descripcion AS alerta, p.estado_picaje, e.id_estado_alerta " &
                                   "FROM empleados_estados_alertas_picajes e " &
                                   "JOIN alertas_picajes a ON a.cod_alerta = e.cod_alerta " &
                                   "JOIN estados_picajes p ON p.id_estado_picaje = e.id_estado_alerta " &
                                   "WHERE e.cod_empleado = @id", bbdd.conexion)
            cmd.Parameters.AddWithValue("@id", _auth_id)
            Dim reader As MySqlDataReader = cmd.ExecuteReader
            While reader.Read
                Dim alerta As New Hashtable
                For Each campo As String In {"id", "cod_alerta", "alerta", "estado_picaje", "id_estado_alerta"}
                    ' Every value is stored as text, so numeric ids such as id_estado_alerta must
                    ' be compared as strings by whoever reads them.
                    alerta(campo) = reader(campo).ToString
                Next
                cnf(reader("cod_alerta").ToString) = alerta
            End While
            reader.Close()

            ' MAX makes a company count as default when any of the user's delegations in it is
            ' marked default, and grouping gives one row per company.
            cmd = New MySqlCommand("SELECT emp.id_empresa, emp.empresa, MAX(red.is_predeterminada) AS is_predeterminada " &
                                   "FROM relacion_empleado_delegacion red " &
                                   "JOIN delegaciones d ON d.id_delegacion = red.id_delegacion " &
                                   "JOIN empresas emp ON emp.id_empresa = d.id_empresa " &
                                   "WHERE red.cod_empleado = @id GROUP BY emp.id_empresa, emp.empresa", bbdd.conexion)
            cmd.Parameters.AddWithValue("@id", _auth_id)
            reader = cmd.ExecuteReader
            While reader.Read
                Dim empresa As New Hashtable
                empresa("id_empresa") = reader("id_empresa").ToString
                empresa("empresa") = reader("empresa").ToString
                empresa("is_predeterminada") = reader("is_predeterminada").ToString
                cnf("empresa" & reader("id_empresa").ToString) = empresa
                ' The first company read is taken, then any default company overrides it, so with
                ' several defaults the last one read wins. For rows A (0), B (1), C (0) the result
                ' is B. For a String, = Nothing is also true for an empty string.
                If empresa_sel = Nothing Or empresa("is_predeterminada") = "1" Then
                    empresa_sel = empresa("id_empresa")
                End If
            End While
            reader.Close()
            bbdd.cerrarConexion()
            ' _miCnf is replaced only once all three queries succeed; after a MySqlException it
            ' keeps its earlier value.
            _miCnf = cnf
        Catch ex As MySqlException
            MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Inicio", Nothing, Nothing, ex.Number), MsgBoxStyle.Critical)
        End Try
        ' This fallback covers both a user with no companies and a failed query.
        If empresa_sel = Nothing Then empresa_sel = "1"
    End Sub

    Private Sub bt_picaje_Click(sender As Object, e As EventArgs) Handles bt_picaje.Click
        Dim form As New NuevoParte_form
        form._auth_id = _auth_id
        form._miCnf = _miCnf
        form._id_empresa = empresa_sel
        form.Show()
    End Sub

    Private Sub Inicio_form_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F1 Then
            Dim nuevo As New VentanaAyuda
            ' Here help opens modeless on the UI thread.
            nuevo.indice = 1
            nuevo.Show()
        End If
    End Sub

    Private Sub bt_configuracion_Click(sender As Object, e As EventArgs) Handles bt_configuracion.Click
        Dim loader As New ventanaLoad
        loader.Show()
        Dim frm As New configuracion_form
        frm._auth_id = _auth_id
        frm._miCnf = _miCnf
        frm._parent = Me
        frm._id_empresa = empresa_sel
        frm.Show()
    End Sub

    Private Sub bt_calendarios_Click(sender As Object, e As EventArgs) Handles bt_calendarios.Click
        Dim frm As New ReformaCalendario_form
        frm._auth_id = _auth_id
        frm._id_empresa = empresa_sel
        ' Calendars open modally and block this window until closed, while the other windows open
        ' alongside it.
        frm.ShowDialog()
    End Sub

    Private Sub Inicio_form_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Closing the main window ends the whole application, including any child windows still
        ' open.
        Application.Exit()
    End Sub

    Private Sub bt_subcontratas_Click(sender As Object, e As EventArgs) Handles bt_subcontratas.Click
        Dim frm As New Subcontratas_form
        frm._auth_id = _auth_id
        frm._miCnf = _miCnf
        frm._id_empresa = empresa_sel
        frm.Show()
    End Sub
End Class
