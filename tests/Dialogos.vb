Imports System.Reflection

''' <summary>
''' Responde a los MsgBox que abre el código bajo prueba y guarda sus textos. Un temporizador del
''' propio hilo los encuentra mientras el MsgBox espera en su bucle de mensajes.
''' </summary>
Public Class Dialogos
    Implements IDisposable
    Public ReadOnly Textos As New List(Of String)
    Public Respuesta As DialogResult = DialogResult.OK
    Private WithEvents temporizador As New Timer With {.Interval = 50}

    Public Sub New()
        temporizador.Start()
    End Sub

    Private Sub temporizador_Tick(sender As Object, e As EventArgs) Handles temporizador.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If f.GetType().Name = "MessageBoxForm" AndAlso f.Visible Then
                Textos.Add(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f))
                f.DialogResult = Respuesta
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        temporizador.Dispose()
    End Sub
End Class
