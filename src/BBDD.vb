Imports MySqlConnector
Imports System.Data
''' <summary>
''' Wraps one MySqlConnection whose target database is chosen once, in the constructor. consulta and
''' manipuladorDatos run raw SQL through montadorSentencia on that connection. Callers open it with
''' abrirConexion and close it with cerrarConexion around their work.
''' </summary>
Public Class BBDD
    Public conexion As MySqlConnection
	Public conectionString As String
    Public entorno As New Entorno_form
    ''' <summary>
    ''' Every command built by montadorSentencia is attached to whatever this holds, so a caller
    ''' that starts a transaction must store it here before issuing statements; while it is Nothing,
    ''' commands run without an explicit transaction.
    ''' </summary>
    Public myTrans As MySqlTransaction
    Dim tool As New Tools
    Dim err As New ControlErrores
    ''' <summary>
    ''' Schema name matching the database part of the connection string; ultimo_id uses it to look
    ''' the table up in information_schema.
    ''' </summary>
    Dim db As String
    Public Sub New()
        Me.conexion = New MySqlConnection
        ' The shared Entorno_form.entorno is read only here, so changing the environment later
        ' does not retarget an instance that already exists.
        If Entorno_form.entorno = Global.ControlDeHoras.Entorno.Produccion Then
            Me.conexion.ConnectionString = "server=" & My.Settings.ServidorBD & ";" &
                                           "port=" & My.Settings.PuertoBD & ";" &
                                           "user id=" & My.Settings.UsuarioBD & ";" &
                                           "password=" & My.Settings.PasswordBD & ";" &
                                           "database=intranet;" &
                                           "SslMode=Required;" &
                                           "Pooling=false;" &
                                           "Allow User Variables=True;" &
                                           "UseCompression=True;"
            db = "intranet"
        Else
            Me.conexion.ConnectionString = "server=" & My.Settings.ServidorBD & ";" &
                                           "port=" & My.Settings.PuertoBD & ";" &
                                           "user id=" & My.Settings.UsuarioBD & ";" &
                                           "password=" & My.Settings.PasswordBD & ";" &
                                           "database=Preproduccion;" &
                                           "SslMode=Required;" &
                                           "Pooling=false;" &
                                           "Allow User Variables=True;" &
                                           "UseCompression=True;"
            db = "Preproduccion"
        End If
		' Keeps a copy of the assembled connection string for code outside the class to read.
		Me.conectionString = Me.conexion.ConnectionString
    End Sub
    ''' <summary>
    ''' The reader stays open on the shared connection; the caller must close it before running
    ''' another command on the same connection, since a MySQL connection allows only one open
    ''' reader.
    ''' </summary>
    Public Function consulta(ByVal sentenciaSql As String) As MySqlDataReader
        Return montadorSentencia(sentenciaSql).ExecuteReader
    End Function
    ''' <summary>
    ''' Returns the number of rows the statement affected.
    ''' </summary>
    Public Function manipuladorDatos(ByVal sentenciaSql As String) As Integer
		Return montadorSentencia(sentenciaSql).ExecuteNonQuery
    End Function
    Private Function montadorSentencia(ByVal sentenciaSql As String) As MySqlCommand
        Dim command As New MySqlCommand
        command.CommandText = sentenciaSql
        command.CommandType = CommandType.Text
        command.Connection = Me.conexion
        command.Transaction = myTrans
        ' A timeout of 0 lets the command wait with no time limit.
        command.CommandTimeout = 0
        Return command
    End Function

    ''' <summary>
    ''' Reads the table's next AUTO_INCREMENT value and subtracts one, for example 42 becomes 41. If
    ''' no row matches the schema and table, the result stays 0.
    ''' </summary>
    Public Function ultimo_id(ByVal tabla As String) As Long
        Dim command As MySqlCommand = montadorSentencia("select auto_increment from information_schema.tables where TABLE_SCHEMA=@db and TABLE_NAME=@tabla")
        command.Parameters.AddWithValue("@db", db)
        command.Parameters.AddWithValue("@tabla", tabla)
        Dim consulta As MySqlDataReader = command.ExecuteReader
        Dim c As Long
        While consulta.Read
            c = Long.Parse(consulta.Item("auto_increment"))
            c = c - 1
            ' Only the first row is used.
            Exit While
        End While
        consulta.Close()
        Return c
    End Function
    Public Sub cerrarConexion()
        If Me.conexion.State = ConnectionState.Open Then
            Me.conexion.Close()
        End If
    End Sub
    Public Sub abrirConexion()
        Me.conexion.Open()
    End Sub
    ''' <summary>
    ''' Checks network reachability first; when there is none, the connection is closed and False is
    ''' returned, so callers such as Centros.getCentros go on to call abrirConexion.
    ''' </summary>
    Public Function isOpen() As Boolean
        If tool.hayInternet = True Then
            If Me.conexion.State = ConnectionState.Open Then
                Return True
            Else
                Return False
            End If
        Else
            Me.conexion.Close()
            Return False
        End If
    End Function
End Class
