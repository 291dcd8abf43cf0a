''' <summary>
''' Loading window; while timer_act is True, each Timer1 tick advances loader by 5, wrapping back to
''' 0 once the value reaches 95.
''' </summary>
Public Class ventanaLoad
    Public timer_act As Boolean

    Private Sub ventanaLoad_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.BringToFront()


    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        If timer_act = True Then
            If loader.Value >= 95 Then
                loader.Value = 0
            Else

                loader.Value += 5
            End If

        End If
    End Sub
End Class
