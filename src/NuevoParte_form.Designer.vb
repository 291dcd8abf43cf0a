Partial Class NuevoParte_form
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Public _idsModificar As New List(Of String)
    Dim meses As New Hashtable
    Dim todosEmpleados As New List(Of String)
    Dim todosAsuntos As New List(Of String)
    Dim todosCentros As New List(Of String)
    Dim todosDelegaciones As New List(Of String)
    Dim tool As New Tools
    Dim multiple As Boolean = False
    Dim seleccionadas As New List(Of String)
    Dim permisos As New Hashtable
    Dim alertaActiva As Boolean = False
    Dim seleccionadoCero As Boolean = False
    Dim camposHoras As New Hashtable
    Dim fecha As String = ""
    Public cod_empleado As Long = 0
    Public id_asunto As Long = 0
    Dim empleado_picaje As String = ""
    Dim id_historico_contrato_old As String = ""
    Dim empleado_old As String = ""
    Dim revision As String = ""
    Dim id_subasunto_old As String = ""
    Dim f_picaje_old As String = ""
    Dim observaciones_old As String = ""
    Dim is_pdte_revisar_old As String = ""
    Dim id_empleado_creacion_old As String = ""
    Dim fh_creacion_picaje_old As String = ""
    Dim id_empleado_mod_old As String = ""
    Dim fh_mod_old As String = ""
    Dim fecha_old As String = ""
    Dim horas_old As New Hashtable
    Dim asunto_old As String = ""
    Dim subasunto_old_num As String = ""
    Dim subasunto_old_letra As String = ""
    Dim subasunto_old_letra_post As String = ""
    Dim cuenta_cot_old As String = ""
    Dim retri_old As String = ""

    Dim d_i_old As String = ""
    Dim cod_RRHH_old As String = ""
    Dim jornada_old As String = ""
    Dim tipos_horas_asunto() As String = {}
    Dim is_festivo As Integer = 0
    Dim mensajeAlerta As Boolean = True
    Dim AsuntoSel As String = ""
    Dim frml As Object = New ventanaLoad
    Dim indiceAyuda As Integer = 1
    Dim emplPick As String = "-1"
    Dim err As New ControlErrores
    Dim tempoCallBack As Threading.TimerCallback = AddressOf estadoArrayError
    Dim tempo As New Threading.Timer(tempoCallBack, Nothing, 0, 1000)
    Dim cod_parteSelect As Integer = -1
    Dim responsableSelect As String = ""
    Dim responsableOld As String = ""
    Dim parteOld As String = ""
    Dim codResponsableOld As String = ""
    Dim buscarAsuntosCerrados As Boolean = False
End Class
