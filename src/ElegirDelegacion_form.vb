'ELECCION DE UNA DE LAS DELEGACIONES QUE LISTA LA CLASE Delegaciones, CON TEXTO "(id) delegacion"
Public Class ElegirDelegacion_form
    Public _pregunta As String
    Public _delegaciones As List(Of String)

    Private Sub ElegirDelegacion_form_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Label1.Text = _pregunta
        delegacion.Items.AddRange(_delegaciones.ToArray)
        If delegacion.Items.Count > 0 Then
            delegacion.SelectedIndex = 0
        End If
    End Sub
End Class
