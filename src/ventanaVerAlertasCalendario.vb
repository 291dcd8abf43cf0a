' On load, puts the caller-assigned _centro_sel_title into calendario_text; the other public
' fields are held for callers to set.
Imports MySqlConnector

Public Class ventanaVerAlertasCalendario
    Public _auth_id As String
    Public _id_empresa As String
    Public _id_centro_trabajo As String
    Public _centro_sel_title As String

    Private Sub ventanaVerAlertasCalendario_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        calendario_text.Text = _centro_sel_title
    End Sub
End Class
