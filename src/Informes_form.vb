Imports MySqlConnector
Imports System.Threading

''' <summary>
''' Report window: the report type is picked from the list, its options are set (only the dates,
''' lists and option letters that report reads are enabled) and Generar runs it through
''' GenerarInforme. Lists left without marks add no filter. _auth_id and _id_empresa must be set
''' before the form is shown.
''' </summary>
Public Class Informes_form
    ''' <summary>
    ''' _auth_id and _id_empresa are passed unchanged to every helper that fills the lists and to
    ''' GenerarInforme, and the employee query binds _id_empresa directly.
    ''' </summary>
    Public _auth_id As Long
    Public _id_empresa As String
    ''' <summary>
    ''' Holds only the most recent help thread; each F1 press or link click starts a new one and
    ''' replaces this reference.
    ''' </summary>
    Public t As Threading.Thread

    ' Display text of each list entry to its id.
    Private ids_cc As New Hashtable
    Private ids_centros As New Hashtable
    Private ids_asuntos As New Hashtable
    Private ids_empleados As New Hashtable
    ' Set while the lists are refilled, so their ItemCheck does not refill them again.
    Private cargando As Boolean = True

    ' Lists each report of lista_informes reads: c cuentas de cotización, t centres, a asuntos,
    ' e employees; after the bar, its option letters. The dates also narrow the lists.
    Private ReadOnly usos As String() = {"ctae|F", "cte|ABCJEF", "e|G", "cta|HFI", "cte|", "|", "e|", "ctae|F", "a|"}

    ''' <summary>
    ''' cargando starts True, so setting both dates here does not trigger a refill through
    ''' fechas_ValueChanged; cargarListas then fills every list once and clears the flag at the end
    ''' of its chain.
    ''' </summary>
    Private Sub Informes_form_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim tool As New Tools
        tool.CenterForm(Me, ParentForm)
        fecha_inicio.Value = New Date(Today.Year, Today.Month, 1)
        fecha_fin.Value = Today
        cargarListas()
        ' Setting the index raises SelectedIndexChanged, which enables the lists and option boxes
        ' for the first report and proposes a file name.
        lista_informes.SelectedIndex = 0
    End Sub

    Private Sub lista_informes_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lista_informes.SelectedIndexChanged
        ' The selected index picks its entry in usos, so usos must keep the same order as
        ' lista_informes and the Select Case in generar_Click. For example, index 1 gives "cte"
        ' and "ABCJEF": cuentas, centres and employees are enabled, and only option boxes tagged
        ' A, B, C, J, E or F.
        Dim uso As String() = usos(lista_informes.SelectedIndex).Split("|"c)
        lista_cc.Enabled = uso(0).Contains("c")
        lista_centros.Enabled = uso(0).Contains("t")
        lista_asuntos.Enabled = uso(0).Contains("a")
        lista_empleados.Enabled = uso(0).Contains("e")
        ' Every control inside grupo_opciones must be a CheckBox, since the loop casts each one.
        For Each op As CheckBox In grupo_opciones.Controls
            op.Enabled = uso(1).Contains(op.Tag)
        Next
        nombre_fichero.Text = lista_informes.Text & " " & Today.ToString("yyyy-MM-dd")
    End Sub

    Private Sub fechas_ValueChanged(sender As Object, e As EventArgs) Handles fecha_inicio.ValueChanged, fecha_fin.ValueChanged
        If Not cargando Then cargarListas()
    End Sub

    ' ItemCheck comes before the mark changes, so the dependent lists are refilled afterwards.
    Private Sub lista_cc_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles lista_cc.ItemCheck
        ' Only marks in cuentas and centres narrow other lists: cuentas refill centres, which in
        ' turn refill asuntos, while employee and asunto marks trigger nothing.
        If Not cargando Then BeginInvoke(New MethodInvoker(AddressOf cargarCentros))
    End Sub

    Private Sub lista_centros_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles lista_centros.ItemCheck
        If Not cargando Then BeginInvoke(New MethodInvoker(AddressOf cargarAsuntos))
    End Sub

    ''' <summary>
    ''' Each list is rebuilt after the one it depends on: cuentas and employees depend only on the
    ''' company and dates, centres read the cuenta marks, and asuntos read the centre marks.
    ''' </summary>
    Private Sub cargarListas()
        cargando = True
        Dim cuentas As New CuentasCotizacion(_id_empresa, _auth_id)
        Dim lista As List(Of String) = cuentas.getCC()
        ids_cc.Clear()
        For Each cc As String In lista
            ids_cc(cc) = cuentas.getI(cc)
        Next
        llenar(lista_cc, lista)

        ' Only employees with a contract overlapping the date range are listed: started on or
        ' before the end date and not ended before the start date. A contract that ended the day
        ' before the start date leaves its employee out unless another contract overlaps.
        ids_empleados.Clear()
        Dim db As New BBDD
        If db.isOpen() = False Then
            db.abrirConexion()
        End If
        Dim command As New MySqlCommand("SELECT DISTINCT e.cod_empleado, CONCAT('(', IFNULL(e.cod_RRHH, ''), ') ', e.apellidos, ', ', e.nombre) AS empleado
                            FROM empleados AS e
                            INNER JOIN historico_contratos AS hc ON hc.cod_empleado = e.cod_empleado
                            LEFT JOIN centros_cotizacion AS cc ON cc.id_centro_cotizacion = hc.id_centro_cotizacion
                            LEFT JOIN empresas AS emp ON emp.cod_empresa = cc.cod_empresa
                            WHERE emp.id_empresa = @id_empresa AND hc.f_alta <= @f_fin AND (hc.f_baja >= @f_ini OR hc.f_baja IS NULL)
                            ORDER BY empleado", db.conexion)
        command.Parameters.AddWithValue("@id_empresa", _id_empresa)
        command.Parameters.AddWithValue("@f_ini", fecha_inicio.Value.ToString("yyyy-MM-dd"))
        command.Parameters.AddWithValue("@f_fin", fecha_fin.Value.ToString("yyyy-MM-dd"))
        Dim ld As MySqlDataReader = command.ExecuteReader
        While ld.Read
            ' Entries are keyed by display text, so two employees with the same text share one
            ' entry and the later row's id wins.
            ids_empleados(ld("empleado")) = ld("cod_empleado")
        End While
        ld.Close()
        db.cerrarConexion()
        ' Hashtable keys come back in no set order, which loses the query's ORDER BY, so the names
        ' are sorted again before the list is filled.
        llenar(lista_empleados, ids_empleados.Keys.Cast(Of String).OrderBy(Function(x) x).ToList())
        cargarCentros()
    End Sub

    Private Sub cargarCentros()
        cargando = True
        Dim centros As New Centros(_id_empresa, _auth_id)
        ' When no cuenta is marked, or the cuentas list is disabled for this report, an empty
        ' string is passed.
        Dim lista As List(Of String) = centros.getCentros(String.Join(",", marcados(lista_cc, ids_cc).ToArray()), fecha_inicio.Value.ToString("yyyy-MM-dd"), fecha_fin.Value.ToString("yyyy-MM-dd"))
        ' The list shows "(cod_ct_asesoria) centro_trabajo".
        ids_centros.Clear()
        For Each reg As Hashtable In centros.getIds().Values
            ' This text must match the entries getCentros returns, since marcados looks ids up by
            ' the shown text; an unmatched entry yields Nothing.
            ids_centros("(" & reg("cod_ct_asesoria") & ") " & reg("centro_trabajo")) = reg("id_centro_trabajo")
        Next
        llenar(lista_centros, lista)
        cargarAsuntos()
    End Sub

    Private Sub cargarAsuntos()
        cargando = True
        Dim asuntos As New Asuntos(_id_empresa, _auth_id)
        Dim lista As List(Of String) = asuntos.getAsuntos(String.Join(",", marcados(lista_centros, ids_centros).ToArray()), fecha_inicio.Value.ToString("yyyy-MM-dd"), fecha_fin.Value.ToString("yyyy-MM-dd"))
        ids_asuntos.Clear()
        For Each subasunto As String In lista
            ids_asuntos(subasunto) = asuntos.getIds()(subasunto)("id_subasunto")
        Next
        llenar(lista_asuntos, lista)
        ' Every refill chain ends here, so cargando goes back to False only once all dependent
        ' lists are rebuilt.
        cargando = False
    End Sub

    ''' <summary>
    ''' Refills a list, keeping the marks of entries that are still in it.
    ''' </summary>
    Private Sub llenar(lista As CheckedListBox, elementos As List(Of String))
        ' Marks are copied before Clear and matched again by text, so an entry whose text changes
        ' between refills loses its mark.
        Dim antes As New List(Of String)(lista.CheckedItems.Cast(Of String))
        lista.Items.Clear()
        For Each elemento As String In elementos
            lista.Items.Add(elemento, antes.Contains(elemento))
        Next
    End Sub

    ''' <summary>
    ''' Ids of the marked entries; none when the list does not apply to the report.
    ''' </summary>
    Private Function marcados(lista As CheckedListBox, ids As Hashtable) As ArrayList
        Dim res As New ArrayList
        ' A disabled list gives no ids even if entries stay marked from another report, so it adds
        ' no filter.
        If lista.Enabled Then
            For Each elemento As String In lista.CheckedItems
                res.Add(ids(elemento))
            Next
        End If
        Return res
    End Function

    Private Sub generar_Click(sender As Object, e As EventArgs) Handles generar.Click
        Dim opciones As New ArrayList
        For Each op As CheckBox In grupo_opciones.Controls
            ' Only boxes that are both enabled and marked count, so for report 0, whose usos entry
            ' allows only F, at most the letter F is passed on.
            If op.Enabled And op.Checked Then opciones.Add(op.Tag)
        Next
        Dim informe As New GenerarInforme(nombre_fichero.Text, fecha_inicio.Value.ToString("yyyy-MM-dd"), fecha_fin.Value.ToString("yyyy-MM-dd"),
                                          marcados(lista_centros, ids_centros), marcados(lista_cc, ids_cc), marcados(lista_empleados, ids_empleados),
                                          marcados(lista_asuntos, ids_asuntos), opciones, _auth_id, _id_empresa)
        ' Return values of the Generar methods are discarded; Generar_operariosCentro, for
        ' example, shows its own error message before it returns.
        Select Case lista_informes.SelectedIndex
            Case 0
                informe.Generar_operariosCentro()
            Case 1
                informe.Generar_horasCentro()
            Case 2
                informe.Generar_fichaDias()
            Case 3
                informe.Generar_costeFases()
            Case 4
                informe.Generar_alertas()
            Case 5
                informe.Generar_observaciones()
            Case 6
                informe.Generar_fichaEmpleado()
            Case 7
                informe.Generar_control_horas()
            Case 8
                informe.Generar_control_horas_asunto()
        End Select
    End Sub

    Private Sub Informes_form_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F1 Then
            ayuda_LinkClicked(Nothing, Nothing)
        End If
    End Sub

    Private Sub ayuda_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles ayuda.LinkClicked
        ' Help runs on its own single-threaded apartment thread with a modal dialog, so it has its
        ' own message loop and does not block this window.
        t = New Thread(AddressOf lanzarAyuda)
        t.SetApartmentState(Threading.ApartmentState.STA)
        t.Start()
    End Sub

    Private Sub lanzarAyuda()
        Dim frm = New VentanaAyuda With {
            .indice = 7
        }
        frm.ShowDialog()
    End Sub
End Class
