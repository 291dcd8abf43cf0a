' Turns exception details into a Spanish message for the user, and decides whether the error is
' logged or flagged for saving, based on connectivity. getError first checks that a network is
' available. It then pings the two hosts set in My.Settings; only when both answer is the message
' logged through Tools.log. When connectivity fails, or a database error carries code 1205, the
' error is flagged. A flagged MySqlException with an accion hands accion and data to
' ControlDeHoras.Tools.encolar and updates the shared queue total.
Imports MySqlConnector
Imports System.Runtime.Serialization.Json
Imports System.Data.SqlClient
Imports System.Net.Sockets

Public Class ControlErrores
    Private tool As Tools

    Sub New()
        Me.tool = New Tools
    End Sub

    ''' <summary>
    ''' Every parameter is optional, so a missing value just adds empty text to the message. For
    ''' example, "SqlException" with code 1205, zona "Login" and mensaje "x", with both pings
    ''' answering, returns "Error 1205 de BBDD (Login): x", logs it and sets guardarError.
    ''' </summary>
    Public Function getError(Optional auth_id As String = Nothing, Optional usuario As String = Nothing, Optional tipoExcepcion As String = Nothing, Optional mensaje As String = Nothing, Optional zona As String = Nothing, Optional accion As String = Nothing, Optional data As ArrayList = Nothing, Optional ErrorCode As Integer = 0) As String
        Dim m_out As String = ""
        Dim guardarError As Boolean = False

        ' "Incompleted-Auth" skips the network checks, logging and queueing entirely.
        If tipoExcepcion = "Incompleted-Auth" Then
            m_out = "Error de autenticación, compruebe que todos los campos estan rellenos."
        Else

            ' Any exception raised by the network checks or the logging lands in the Catch block,
            ' which returns the same no-internet message and flags the error.
            Try
                If My.Computer.Network.IsAvailable() = True Then ' Compruebo que haya internet
                    If My.Computer.Network.Ping(My.Settings.PingInternet) Then ' Compruebo que haya internet
                        If My.Computer.Network.Ping(My.Settings.PingServidor) Then ' Compruebo que haya conectividad a nuestra red local
                            Select Case tipoExcepcion
                                Case "SqlException", "MySqlException"
                                    m_out = "Error " & ErrorCode & " de BBDD (" & zona & "): " & mensaje
                                    If ErrorCode = 1205 Then
                                        guardarError = True
                                    End If

                                Case "Auth"
                                    m_out = "Error de autenticación para " & usuario & ", usuario o contraseña incorrectos."
                                Case Else '"Source"
                                    m_out = "Error de código fuente (" & zona & "): " & mensaje
                            End Select

                            ' Only the value "0" is turned into Nothing before logging; other ids
                            ' pass through unchanged.
                            auth_id = IIf(auth_id = "0", Nothing, auth_id)
                            Me.tool.log(auth_id, "", "Error", m_out, mensaje, True)

                        Else
                            m_out = "Sin acceso a la red local (" & zona & "): " & mensaje
                            guardarError = True
                        End If
                    Else
                        m_out = "Sin internet, compruebe su conexión (" & zona & "): " & mensaje
                        guardarError = True
                    End If

                Else
                    m_out = "Sin internet, compruebe su conexión (" & zona & "): " & mensaje
                    guardarError = True
                End If
            Catch ex As Exception
                m_out = "Sin internet, compruebe su conexión (" & zona & "): " & mensaje
                guardarError = True
            End Try


            ' Queueing needs three things: the error was flagged, it is a MySqlException, and
            ' accion is not empty. VB treats an empty string as equal to Nothing.
            If guardarError Then

                If tipoExcepcion = "MySqlException" Then

                    If Not accion = Nothing Then
                        ControlDeHoras.Tools.encolar(accion, data)
                        ControlDeHoras.Tools.totalCola = Me.tool.getTotalCola + 1
                    End If

                End If

            End If


        End If

        Return m_out
    End Function

End Class
