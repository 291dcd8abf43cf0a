Imports System.Net.NetworkInformation
Imports System.Windows.Forms.ListBox
Imports MySqlConnector
Imports System.Threading
Imports ControlDeHoras.Entorno_form

Public Class Tools
    'Clase que contiene métodos de uso común


    'Variables
    Dim entornoForm As Entorno_form
    Dim auth_id As String
    Dim id_historico_picaje As String
    Dim tipo_mensaje As String
    Dim mensaje As String
    Dim motivo As String

    ''' <summary>
    ''' Shared queue of records to retry, keyed "insertar", "modificar" or "logs". Each value is a
    ''' list. "insertar" rows hold ten values, "modificar" rows hold sixteen, and "logs" entries are
    ''' complete SQL statements.
    ''' </summary>
    Public Shared arrayErrores As New Hashtable()

    ''' <summary>
    ''' These counters are shared by every Tools instance. correctosCola counts one per replayed
    ''' "insertar" or "modificar" row, but only one for a whole "logs" list. erroresCola counts one
    ''' per failed pass.
    ''' </summary>
    Public Shared totalCola As Integer = 0
    Public Shared correctosCola As Integer = 0
    Public Shared erroresCola As Integer = 0

    Private tempoCallBack As TimerCallback
    Private tempo As Threading.Timer

    ''' <summary>
    ''' Set while a pass is replaying the queue, so a timer tick that arrives meanwhile does not
    ''' start a second replay.
    ''' </summary>
    Private ocupado As Boolean

    Public Sub cargarTempo()

        tempoCallBack = AddressOf vaciarArray
        ' The callback runs on a thread-pool thread: first straight away (due time 0), then every
        ' 2000 ms.
        tempo = New Threading.Timer(tempoCallBack, Nothing, 0, 2000)
        ocupado = False

    End Sub

    ''' <summary>
    ''' Nothing is replayed without a connection. Work is done on a copy so that log() can keep
    ''' adding to arrayErrores during the pass. Rows of the copy that the pass does not get to go
    ''' back to the queue at the end.
    ''' </summary>
    Private Sub vaciarArray()
        Dim hashTemporal As New Hashtable
        Try

            If hayInternet() Then

                ' The queue is only taken while no pass is running, and under the same lock as every
                ' other use of arrayErrores, so nothing is added between the copy and the clear.
                SyncLock arrayErrores
                    If Not ocupado Then
                        hashTemporal = arrayErrores.Clone

                        arrayErrores.Clear()
                    End If
                End SyncLock

                If hashTemporal.Count > 0 And Not ocupado Then

                    ocupado = True

                    Dim picaje As New NuevoParte_form

                    For Each item As DictionaryEntry In hashTemporal

                        ' Each row leaves the copy before it is replayed, so a row that throws is
                        ' not handed back with the rest.
                        If item.Key = "insertar" Then
                            For Each fila In item.Value.Clone()
                                item.Value.RemoveAt(0)
                                ' The True argument sits between fila(7) and fila(8), so the row
                                ' values are not passed in one unbroken sequence.
                                picaje.guardarPicaje(fila(0), fila(1), fila(2), fila(3), fila(4), fila(5), fila(6), fila(7), True, fila(8), fila(9))
                                correctosCola += 1
                            Next
                        ElseIf item.Key = "modificar" Then
                            For Each fila In item.Value.Clone()
                                item.Value.RemoveAt(0)
                                picaje.modificarPicaje(fila(0), fila(1), fila(2), fila(3), fila(4), fila(5), fila(6), fila(7), fila(8), fila(9), fila(10), fila(11), fila(12), fila(13), True, fila(14), fila(15))
                                correctosCola += 1
                            Next
                        ElseIf item.Key = "logs" Then
                            Dim baseDatos As New BBDD()
                            If Not baseDatos.isOpen() Then baseDatos.abrirConexion()
                            For Each consulta In item.Value.Clone()
                                item.Value.RemoveAt(0)
                                baseDatos.manipuladorDatos(consulta)
                            Next
                            baseDatos.cerrarConexion()
                            ' Counted once for the whole list of statements, not once per
                            ' statement.
                            correctosCola += 1
                        End If

                    Next

                    hashTemporal.Clear()

                    ocupado = False

                End If
            End If

        Catch ex As MySqlException
            ' A single failure ends the whole pass and counts as one error. The row that failed is
            ' dropped; the rows still pending go back to the queue below.
            erroresCola += 1
            ocupado = False
        Catch ex As Exception
            ocupado = False
            erroresCola += 1
        Finally
            ' Ahead of anything queued meanwhile, so the rows keep their order.
            SyncLock arrayErrores
                For Each item As DictionaryEntry In hashTemporal
                    If item.Value.Count > 0 Then
                        If Not arrayErrores.ContainsKey(item.Key) Then arrayErrores.Add(item.Key, New ArrayList())
                        arrayErrores(item.Key).InsertRange(0, item.Value)
                    End If
                Next
            End SyncLock
        End Try

    End Sub


    ''' <summary>
    ''' Counts individual queued rows across all keys, unlike correctosCola, which counts each
    ''' "logs" list once.
    ''' </summary>
    Public Function getElementosArrayErrores() As Integer

        Dim total As Integer = 0

        SyncLock arrayErrores
            For Each item As DictionaryEntry In arrayErrores

                For Each regs In item.Value
                    total += 1
                Next
            Next
        End SyncLock

        Return total
    End Function

    ''' <summary>
    ''' Adds valor to the queue list under clave, under the lock that the replay takes to copy and
    ''' clear the queue.
    ''' </summary>
    Public Shared Sub encolar(clave As String, valor As Object)
        SyncLock arrayErrores
            If Not arrayErrores.ContainsKey(clave) Then arrayErrores.Add(clave, New ArrayList())
            arrayErrores(clave).Add(valor)
        End SyncLock
    End Sub

    Public Function getTotalCola() As Integer
        Return totalCola
    End Function

    Public Function getCorrectosCola() As Integer
        Return correctosCola
    End Function

    Public Function getErroresCola() As Integer
        Return erroresCola
    End Function

    Public Sub CenterForm(ByVal frm As Form, Optional ByVal parent As Form = Nothing)
        Dim r As Rectangle

        If parent IsNot Nothing Then
            r = parent.RectangleToScreen(parent.ClientRectangle)
        Else
            ' With no parent, the form is centred in the working area, which leaves out the
            ' taskbar, of the screen holding its current location.
            r = Screen.FromPoint(frm.Location).WorkingArea
        End If

        ' Integer division. Example: an area 1920 wide at Left 0 with a form 800 wide gives x =
        ' 560.
        Dim x As Integer = r.Left + (r.Width - frm.Width) \ 2
        Dim y As Integer = r.Top + (r.Height - frm.Height) \ 2
        frm.Location = New Point(x, y)
    End Sub

    Public Function hayInternet() As Boolean

        Dim resultado As Boolean = False

        Try
            ' Both pings must answer. Any exception is treated as no connection.
            If My.Computer.Network.IsAvailable Then

                'ping primera ip
                If My.Computer.Network.Ping(My.Settings.PingInternet) Then

                    'ping servidor de backup
                    If My.Computer.Network.Ping(My.Settings.PingServidor) Then
                        resultado = True
                    End If

                End If
            End If
        Catch ex As Exception
            resultado = False
        End Try

        Return resultado

    End Function

    ''' <summary>
    ''' Returns permission id (as a string) mapped to slug, for module 10. It merges permissions
    ''' given directly to the user with those given through the user's roles. If none are found, the
    ''' table is empty.
    ''' </summary>
    Public Function getPermisos(auth_id As Integer) As Hashtable

        Dim baseDatos As New BBDD()
        Dim resultadoSQL As MySqlDataReader

        Dim tablaPermisos As New Hashtable()

        If Not baseDatos.isOpen() Then baseDatos.abrirConexion()

        Dim query As String = "Select
		                                pu.permission_id AS id,
		                                p.slug
                                FROM permission_user AS pu 
                                LEFT JOIN permissions As p ON p.id=pu.permission_id
                                WHERE pu.user_id = " & auth_id & " AND p.id_modulo = 10
                                UNION
                                 SELECT
		                                pr.permission_id AS id,
		                                p.slug
                                FROM role_user AS ru 
                                LEFT JOIN permission_role As pr ON pr.role_id = ru.role_id
                                LEFT JOIN permissions As p ON p.id=pr.permission_id
                                WHERE ru.user_id = " & auth_id & " AND p.id_modulo = 10
                                ORDER BY slug ASC"

        resultadoSQL = baseDatos.consulta(query)

        Dim contador As Integer = 0
        Dim aux As New List(Of String)()

        Dim permisos As String = ""

        While resultadoSQL.Read

            ' Keys are strings, so callers must look up ids as strings. The Contains check keeps
            ' Add from throwing on a repeated id.
            If Not tablaPermisos.Contains(resultadoSQL("id") & "") Then
                tablaPermisos.Add(resultadoSQL("id") & "", resultadoSQL("slug"))
            End If

        End While

        resultadoSQL.Close()
        baseDatos.cerrarConexion()

        Return tablaPermisos

    End Function

    ''' <summary>
    ''' Closes only the first open form named "ventanaLoad". Exit For also stops the loop from
    ''' enumerating OpenForms after that form has closed.
    ''' </summary>
    Public Sub cerrarLoad()
        For Each q As Object In Application.OpenForms
            If q.Name.Equals("ventanaLoad") Then
                Try
                    ' A modal loader waiting under another modal window ignores Close; its
                    ' DialogResult ends it once that window is gone.
                    q.DialogResult = DialogResult.Cancel
                    q.close()
                Catch ex As Exception
                End Try
                Exit For
            End If
        Next
    End Sub
#Region "Gestión Log"

    Public Sub log(auth_id As String, id_historico_picaje As String, tipo_mensaje As String, mensaje As String, motivo As String, asincrono As Boolean)

        'Creamos el thread del proceso
        Me.auth_id = auth_id
        Me.id_historico_picaje = id_historico_picaje
        Me.tipo_mensaje = tipo_mensaje
        Me.mensaje = mensaje
        Me.motivo = motivo

        ' The thread works on a copy of this instance taken now, so a second call cannot change
        ' these values before the first thread has read them.
        Dim subprocesoInsertarLog As Thread = New System.Threading.Thread(AddressOf DirectCast(Me.MemberwiseClone(), Tools).insertarLog)
        ' When asincrono is True, the thread does not keep the process alive at exit, so a pending
        ' insert can be cut off on shutdown.
        subprocesoInsertarLog.IsBackground = asincrono
        subprocesoInsertarLog.Start()

    End Sub

    Private Function escaparSql(valor As String) As String
        If valor Is Nothing Then Return ""
        Return MySqlHelper.EscapeString(valor)
    End Function

    ''' <summary>
    ''' Null or empty gives SQL NULL. Otherwise the value is escaped and quoted, for example "42"
    ''' becomes '42'.
    ''' </summary>
    Private Function valorIdSql(valor As String) As String
        If String.IsNullOrEmpty(valor) Then Return "NULL"
        Return "'" & escaparSql(valor) & "'"
    End Function

    Private Sub insertarLog()

        ' In VB, Nothing = "" is True, so a missing motivo is written as NULL, just like an empty
        ' one.
        Dim consultaLog As String = "INSERT INTO log_picajes (id_empleado, id_historico_picaje, fh_log, tipo_mensaje, mensaje, motivo) " &
        "VALUES (" & valorIdSql(auth_id) & ", " & valorIdSql(id_historico_picaje) & ", NOW(), '" & escaparSql(tipo_mensaje) & "', '" & escaparSql(mensaje) & "', " & IIf(motivo = "", "NULL", "'" & escaparSql(motivo) & "'") & ");"

        ' With no connection, the statement is queued silently for vaciarArray to retry.
        If Me.hayInternet() Then
            Dim conexion As New MySqlConnection

            If Entorno_form.entorno = Entorno.Produccion Then
                conexion.ConnectionString = "server=" & My.Settings.ServidorBD & ";port=" & My.Settings.PuertoBD & ";user id=" & My.Settings.UsuarioBD & ";password=" & My.Settings.PasswordBD & ";database=intranet;SslMode=Required;Pooling=false"
            Else
                conexion.ConnectionString = "server=" & My.Settings.ServidorBD & ";port=" & My.Settings.PuertoBD & ";user id=" & My.Settings.UsuarioBD & ";password=" & My.Settings.PasswordBD & ";database=Preproduccion;SslMode=Required;Pooling=false"
            End If

            Try

                conexion.Open()

                Dim comando As New MySqlCommand
                comando.CommandText = consultaLog
                comando.CommandType = CommandType.Text
                comando.Connection = conexion
                comando.ExecuteNonQuery()

                conexion.Close()

            Catch exMySqlEx As MySqlException


                'Si no ha podido hacerlo por error en la base de datos, cerramos e intentamos insertar una linea en el log con el error
                If Me.hayInternet And conexion.State = ConnectionState.Open Then
                    consultaLog = "INSERT INTO log_picajes (id_empleado, id_historico_picaje, fh_log, tipo_mensaje, mensaje, motivo) " &
                "VALUES (" & valorIdSql(auth_id) & ", NULL, NOW(), 'Error', 'Insert log', '" & exMySqlEx.Message.Replace("'", "") & "');"

                    Dim comando As New MySqlCommand
                    comando.CommandText = consultaLog
                    comando.CommandType = CommandType.Text
                    comando.Connection = conexion
                    ' If the error line cannot be written either, the user is told as below and the
                    ' connection is still closed.
                    Try
                        comando.ExecuteNonQuery()
                    Catch
                        MsgBox("No se puede registrar en el log el siguiente mensaje: " & mensaje, MsgBoxStyle.Critical)
                    End Try
                Else
                    encolar("logs", consultaLog)
                    MsgBox("No se puede registrar en el log el siguiente mensaje: " & mensaje, MsgBoxStyle.Critical)
                End If


                conexion.Close()

            Catch ex As Exception


                'Si no ha podido hacerlo por error en la base de datos, cerramos e intentamos insertar una linea en el log con el error
                If Me.hayInternet And conexion.State = ConnectionState.Open Then
                    consultaLog = "INSERT INTO log_picajes (id_empleado, id_historico_picaje, fh_log, tipo_mensaje, mensaje, motivo) " &
                "VALUES (" & valorIdSql(auth_id) & ", NULL, NOW(), 'Error', 'Insert log', '" & ex.Message.Replace("'", "") & "');"

                    Dim comando As New MySqlCommand
                    comando.CommandText = consultaLog
                    comando.CommandType = CommandType.Text
                    comando.Connection = conexion
                    ' If the error line cannot be written either, the user is told as below and the
                    ' connection is still closed.
                    Try
                        comando.ExecuteNonQuery()
                    Catch
                        MsgBox("No se puede registrar en el log el siguiente mensaje: " & mensaje, MsgBoxStyle.Critical)
                    End Try
                Else
                    encolar("logs", consultaLog)
                    MsgBox("No se puede registrar en el log el siguiente mensaje: " & mensaje, MsgBoxStyle.Critical)
                End If

                conexion.Close()
            End Try
        Else
            encolar("logs", consultaLog)
        End If

    End Sub
#End Region
End Class
