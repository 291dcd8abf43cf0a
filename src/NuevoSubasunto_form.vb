''' <summary>
''' Collects a new subasunto under the parent asunto `_id_padre` and inserts it into the
''' `subasuntos` table, using an SQL string built from the form's text boxes. It then reads the
''' inserted row back, joined with its parent asunto, and stores the result in `_datos_creado`. It
''' also stores a short label in `_creado` for the caller to read once the form closes. The caller
''' must set `_id_empresa`, `_auth_id` and `_id_padre` before the form loads. Saving runs from the
''' create button or F12, while F1 and the help link open a help window on a separate STA thread.
''' </summary>
Public Class NuevoSubasunto_form
    Public _asuntoSel As String
    Public _creado As String
    ''' <summary>
    ''' Filled only after a successful insert. Its keys are the column names read back in
    ''' guardarSubasunto, and every value is a string because each is concatenated with "".
    ''' </summary>
    Public _datos_creado As New Hashtable
    Public _auth_id As String
    Public _id_empresa As String
    ''' <summary>
    ''' Concatenated straight into the INSERT as the first value, so it must already be a valid
    ''' numeric id.
    ''' </summary>
    Public _id_padre As String
    Dim asunt As Asuntos
    Private asuntos_ids As Hashtable
    Public t As Threading.Thread
    Dim tool As New Tools
    Dim err As New ControlErrores
    Private Sub NuevoSubasunto_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        asunt = New Asuntos(_id_empresa, _auth_id)
        ' Centers the form relative to ParentForm, which is set only when the form is shown inside
        ' a parent.
        tool.CenterForm(Me, Me.ParentForm)

        Me.asunto_lb.Text = _asuntoSel
        Me.letra_sub.MaxLength = 5
        Me.subasunto.Text = ""
        Me.BringToFront()
    End Sub

    Private Sub crear_Click(sender As Object, e As EventArgs) Handles crear.Click
        guardarSubasunto()
    End Sub

    ''' <summary>
    ''' Backslashes are doubled before quotes are doubled, so the input a\'b becomes a\\''b.
    ''' </summary>
    Private Function escaparSql(texto As String) As String
        Return texto.Replace("\", "\\").Replace("'", "''")
    End Function

    Private Sub guardarSubasunto()
        Dim todoOK As Boolean = True
        ' In VB a string equal to "" also compares equal to Nothing, so each pair of tests means
        ' "empty". Saving is refused only when the number, prefix and suffix boxes are all empty;
        ' a name or description alone is not enough.
        If Me.subasunto.Text = "" And Me.subasunto.Text = Nothing And (Me.letra_sub.Text = "" And Me.letra_sub.Text = Nothing) And (Me.siglas_post.Text = "" And Me.siglas_post.Text = Nothing) Then
            MsgBox("Debes escribir algun subasunto",
                  MsgBoxStyle.Exclamation)
            todoOK = False
        End If
        If todoOK Then

            Dim bd As New BBDD
            Try
                If Not bd.isOpen Then
                    bd.abrirConexion()
                End If
                ' Each fragment starts with its own comma, so appending them after `_id_padre`
                ' produces the VALUES list in column order.
                Dim siglas_previas As String = ", ''"
                Dim siglas_posteriores As String = ", ''"
                Dim descr_subasunto As String = ", ''"
                Dim nombre_subasunto As String = ", ''"
                Dim num_subasunto As String

                If (Me.subasunto.Text = "" Or Me.subasunto.Text = Nothing) Then
                    num_subasunto = ", 0"
                Else
                    ' Integer.Parse throws on text such as "3a". The generic Exception handler
                    ' then shows the error and nothing is inserted, because parsing happens before
                    ' the INSERT is built.
                    num_subasunto = ", " & Integer.Parse(Me.subasunto.Text)
                End If
                If (Me.letra_sub.Text = "" Or Me.letra_sub.Text = Nothing) Then
                    siglas_previas = ", ''"
                Else
                    siglas_previas = ", '" & escaparSql(Me.letra_sub.Text) & "'"
                End If
                If (Me.siglas_post.Text = "" Or Me.siglas_post.Text = Nothing) Then
                    siglas_posteriores = ", ''"
                Else
                    siglas_posteriores = ", '" & escaparSql(Me.siglas_post.Text) & "'"
                End If
                If (Me.descripcion.Text = "" Or Me.descripcion.Text = Nothing) Then
                    descr_subasunto = ", ''"
                Else
                    descr_subasunto = ", '" & escaparSql(Me.descripcion.Text) & "'"
                End If
                If (Me.nombre.Text = "" Or Me.nombre.Text = Nothing) Then
                    nombre_subasunto = ", ''"
                Else
                    nombre_subasunto = ", '" & escaparSql(Me.nombre.Text) & "'"
                End If
                ' With parent 12, number 3, name Foo, an empty description, prefix AB and suffix
                ' X, this yields VALUES (12, 3, 'Foo', '', 'AB', 'X').
                Dim sqlInsert As String = "INSERT INTO subasuntos (id_asunto, subasunto, nombre_subasunto, descripcion, siglas_prev, siglas_post) VALUES (" & _id_padre & num_subasunto & nombre_subasunto & descr_subasunto & siglas_previas & siglas_posteriores & ");"

                bd.manipuladorDatos(sqlInsert)

                ' The subasunto column is the parent's asunto plus "-", prefix, number (omitted
                ' when 0) and suffix; for example A100 with AB, 3, X gives A100-AB3X, and a row
                ' with all three empty or zero gives just A100. The permitted hour types are all
                ' maintenance types when mtto_nobita is 1. Otherwise they are the asunto's linked
                ' types, or all generic types when it has none.
                Dim reader As MySqlConnector.MySqlDataReader = bd.consulta("SELECT 
		                                                s.id_subasunto,
		                                                s.id_asunto As id_asunto_padre,
		                                                a.asunto AS asunto_padre,
		                                                CONCAT(a.asunto, IF(s.siglas_prev <> '' OR s.subasunto <> 0 OR s.siglas_post <> '', 
                                                                CONCAT('-', s.siglas_prev, IF(s.subasunto <> 0, s.subasunto, ''), s.siglas_post), '')) AS subasunto,
		                                                a.estado_asunto_libro,
		                                                a.id_division,
		                                                IF(a.mtto_nobita = 1,(SELECT
																					GROUP_CONCAT(id_tipo_hora ORDER BY id_tipo_hora ASC) AS ids_tipos_horas_permitidos
																				FROM
																					tipos_horas 
																				WHERE
																					is_permitida_mtto = '1'),IFNULL(GROUP_CONCAT(th.id_tipo_hora ORDER BY id_tipo_hora ASC),(SELECT
																					GROUP_CONCAT(id_tipo_hora ORDER BY id_tipo_hora ASC) AS ids_tipos_horas_permitidos
																				FROM
																					tipos_horas 
																				WHERE
																					is_permitida_generica = '1'))) AS ids_tipos_horas_permitidos,
		                                                d.division
                                                FROM asuntos AS a
                                                LEFT JOIN subasuntos AS s ON s.id_asunto = a.id_asunto
                                                LEFT JOIN asuntos_tipos_horas_permitidas AS hp ON hp.id_asunto = a.id_asunto 
                                                LEFT JOIN tipos_horas As th ON th.id_tipo_hora = hp.id_tipo_hora_permitida OR th.id_agrupacion_tipo_hora = hp.id_agrupacion_hora
                                                LEFT JOIN estados_asuntos AS e_a On e_a.estado_asunto_libro = a.estado_asunto_libro
                                                LEFT JOIN divisiones AS d ON d.id_division = a.id_division
                                                WHERE s.id_subasunto = " & bd.ultimo_id("subasuntos") & " GROUP BY s.id_subasunto
                                                ORDER BY a.asunto ASC")
                Dim hash As New Hashtable
                ' The GROUP BY gives one row per subasunto id. A second row would make
                ' Hashtable.Add throw on a duplicate key.
                Do While reader.Read

                    hash.Add("id_subasunto", reader("id_subasunto") & "")
                    hash.Add("id_asunto_padre", reader("id_asunto_padre") & "")
                    hash.Add("asunto_padre", reader("asunto_padre") & "")
                    hash.Add("estado_asunto_libro", reader("estado_asunto_libro") & "")
                    hash.Add("id_division", reader("id_division") & "")
                    hash.Add("ids_tipos_horas_permitidos", reader("ids_tipos_horas_permitidos") & "")
                    hash.Add("subasunto", reader("subasunto") & "")
                Loop
                reader.Close()
                _datos_creado = hash
                bd.cerrarConexion()
                ' Unlike the label read from the database, this has no parent prefix or dash and
                ' keeps the number as typed, so prefix AB, number 03 and suffix X give AB03X.
                _creado = Me.letra_sub.Text & IIf((Me.subasunto.Text = "" Or Me.subasunto.Text = Nothing), "", Me.subasunto.Text) & Me.siglas_post.Text
                tool.log(_auth_id, "", "Info", "Creado subasunto " & _creado, "", True)
                MsgBox("Creado subasunto " & _creado & " correctamente",
                  MsgBoxStyle.Information)
                Me.Close()
            Catch ex As MySqlConnector.MySqlException
                MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Subasuntos", Nothing, Nothing, ex.Number),
                      MsgBoxStyle.Critical)
            Catch ex As Exception
                MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Subasuntos", Nothing, Nothing, 0),
                      MsgBoxStyle.Critical)
            Finally
                ' Closing the connection also closes a reader left open by an error.
                bd.cerrarConexion()
            End Try
        End If
    End Sub

    Private Sub NuevoSubasunto_form_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        ' F12 saves and Enter moves focus to the next control; these keys reach the form's KeyDown
        ' only if key preview is on.
        If e.KeyCode = Keys.F12 Then
            guardarSubasunto()
        ElseIf e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
            e.Handled = False
        ElseIf e.KeyCode = Keys.F1 Then
            ' The help window runs on its own STA thread, which WinForms dialogs require, so
            ' showing it modally does not block this form.
            t = New Threading.Thread(AddressOf lanzarAyuda)
            t.SetApartmentState(Threading.ApartmentState.STA)
            t.Start()
        End If
    End Sub

    Private Sub ayuda_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles ayuda.LinkClicked
        t = New Threading.Thread(AddressOf lanzarAyuda)
        t.SetApartmentState(Threading.ApartmentState.STA)
        t.Start()
    End Sub
    Private Sub lanzarAyuda()
        Dim ventana As New VentanaAyuda()
        ventana.indice = 4
        ventana.ShowDialog()

    End Sub
    Private Sub NuevoSubasunto_form_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MyBase.KeyPress
        ' Swallows the Enter character (code 13) that follows the TAB sent in KeyDown, so it is
        ' not processed as text input.
        If Asc(e.KeyChar) = 13 Then
            e.Handled = True
        End If
    End Sub
End Class
