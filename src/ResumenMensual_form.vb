''' <summary>
''' Summary of the time entries that match the filters set by NuevoParte_form.
''' </summary>
Public Class ResumenMensual_form

    Public miCnf As Hashtable
    Public _id_empresa As String
    Public _ano As String
    Public _mes As String
    Public _dia As String
    Public _emple
    Public _asuntoV
    Public _responsable
    Public _pdte As Boolean
    Public _auth As Long
    Public _diaObj As NumericUpDown

End Class
