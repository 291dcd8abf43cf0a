''' <summary>
''' NumericUpDown that keeps an empty text until its value changes, as the Windows control does:
''' the date fields of the entry window are left empty to mean "any". A click on its text also
''' raises its Click and MouseClick, as on Windows (the entry window unlocks a box on MouseClick).
''' When the base class writes back the same text, no TextChanged clears its ChangingText, and the
''' next text typed by the user would not be parsed; it is cleared here.
''' </summary>
Public Class CampoNumerico
    Inherits NumericUpDown

    Private valorCambiado As Boolean

    Protected Overrides Sub OnValueChanged(e As EventArgs)
        valorCambiado = True
        MyBase.OnValueChanged(e)
    End Sub

    Protected Overrides Sub UpdateEditText()
        If Text = "" And Not valorCambiado Then Return
        valorCambiado = False
        MyBase.UpdateEditText()
        ChangingText = False
    End Sub

    Protected Overrides Sub OnMouseUp(mevent As MouseEventArgs)
        MyBase.OnMouseUp(mevent)
        OnClick(mevent)
        OnMouseClick(mevent)
    End Sub
End Class
