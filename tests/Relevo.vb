Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' Reenvía las conexiones de un puerto local a la MariaDB de pruebas, como el enlace de red del
''' programa. Parar cierra el puerto y corta las conexiones que ya pasaban por él.
''' </summary>
Public Class Relevo
    Public Puerto As Integer
    Private escucha As TcpListener
    Private ReadOnly abiertas As New List(Of TcpClient)

    Public Sub Arrancar()
        escucha = New TcpListener(IPAddress.Loopback, Puerto)
        escucha.Server.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
        escucha.Start()
        ' With Puerto at 0 the system picks a free port, written back here so callers can read it.
        Puerto = CType(escucha.LocalEndpoint, IPEndPoint).Port
        ' The loop keeps this listener even if escucha is replaced; Stop on it raises the
        ' SocketException that ends the loop.
        Dim l = escucha
        Hilo(Sub()
                 Try
                     Do
                         Dim cliente = l.AcceptTcpClient(), servidor As New TcpClient("127.0.0.1", 3306)
                         SyncLock abiertas
                             abiertas.AddRange({cliente, servidor})
                         End SyncLock
                         Copiar(cliente, servidor)
                         Copiar(servidor, cliente)
                     Loop
                 Catch ex As SocketException
                     ' Parado.
                 End Try
             End Sub)
    End Sub

    Public Sub Parar()
        escucha.Stop()
        SyncLock abiertas
            For Each c In abiertas
                c.Close()
            Next
            abiertas.Clear()
        End SyncLock
    End Sub

    Private Shared Sub Copiar(desde As TcpClient, hacia As TcpClient)
        Hilo(Sub()
                 Try
                     desde.GetStream().CopyTo(hacia.GetStream())
                 Catch ex As Exception
                     ' Cortada.
                 End Try
                 ' Closing both ends once either direction stops also ends the copy running the
                 ' other way.
                 desde.Close()
                 hacia.Close()
             End Sub)
    End Sub

    Private Shared Sub Hilo(trabajo As Threading.ThreadStart)
        Call New Threading.Thread(trabajo) With {.IsBackground = True}.Start()
    End Sub
End Class
