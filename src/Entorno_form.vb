''' <summary>
''' Lets the user choose between Produccion and Preproduccion, kept in the shared field entorno for
''' the whole application: on load the radio button matching the current value is checked, and
''' aceptar writes the choice back and closes the form.
''' </summary>
Public Enum Entorno
    Produccion = 0
    Preproduccion = 1
End Enum

Public Class Entorno_form
    'Entorno elegido para toda la aplicación (0 = Produccion, base de datos intranet)
    Public Shared entorno As Integer = Global.ControlDeHoras.Entorno.Produccion
    Public Shared _auth As String

    Private Sub Entorno_form_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        rb_produccion.Checked = (entorno = Global.ControlDeHoras.Entorno.Produccion)
        rb_preproduccion.Checked = (entorno = Global.ControlDeHoras.Entorno.Preproduccion)
    End Sub

    Private Sub aceptar_Click(sender As Object, e As EventArgs) Handles aceptar.Click
        ' Only a checked preproduction button selects Preproduccion; any other state falls back to
        ' Produccion.
        If rb_preproduccion.Checked Then
            entorno = Global.ControlDeHoras.Entorno.Preproduccion
        Else
            entorno = Global.ControlDeHoras.Entorno.Produccion
        End If
        Me.Close()
    End Sub
End Class
