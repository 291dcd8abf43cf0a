Imports MySqlConnector

''' <summary>
''' Acceso directo a la base de datos de pruebas (intranet en la MariaDB local) para preparar datos
''' y comprobar lo que el programa ha escrito.
''' </summary>
Public Module Bd
    Public Function Conexion() As MySqlConnection
        Dim c As New MySqlConnection("server=127.0.0.1;port=3306;user id=controlhoras;password=controlhoras;database=intranet;SslMode=none;Allow User Variables=True")
        c.Open()
        Return c
    End Function

    ''' <summary>Ejecuta una o varias sentencias; los valores van como @p0, @p1 ...</summary>
    Public Function Ejecutar(sql As String, ParamArray valores() As Object) As Integer
        Using c = Conexion(), cmd As New MySqlCommand(sql, c)
            For i As Integer = 0 To valores.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, valores(i))
            Next
            Return cmd.ExecuteNonQuery()
        End Using
    End Function

    Public Function Valor(sql As String, ParamArray valores() As Object) As Object
        Using c = Conexion(), cmd As New MySqlCommand(sql, c)
            For i As Integer = 0 To valores.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, valores(i))
            Next
            Return cmd.ExecuteScalar()
        End Using
    End Function
End Module
