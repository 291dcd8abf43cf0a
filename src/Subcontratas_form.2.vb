Imports MySqlConnector
Imports iTextSharp.text.pdf
Imports iTextSharp.text

Imports System.ComponentModel
Partial Public Class Subcontratas_form
    Inherits System.Windows.Forms.Form

    'Requerido por el Diseñador de Windows Forms

    Public _idsModificar As List(Of String) = New List(Of String)

    Dim meses As Hashtable = New Hashtable
    Dim todasSubcontratas As List(Of String) = New List(Of String)
    Dim subcontrataSelect As String = ""
    Dim tabla01 As DataTable = New DataTable
    Dim tabla02 As DataTable = New DataTable
    Dim todasCodigoCuentaCotizacion As List(Of String) = New List(Of String)
    Dim cccSelect As String = ""
    Dim todasCentrosCotizacion As List(Of String) = New List(Of String)
    Dim centroscotizacionSelect As String = ""
    Dim todosAsuntos As List(Of String) = New List(Of String)
    Dim todosPedidosAbiertos As DataTable = New DataTable
    Dim EmpleadosContrato As DataTable = New DataTable
    Dim todosPedidos As List(Of String) = New List(Of String)
    Dim pedidosSelect As String = ""
    Dim todosCategorias As List(Of String) = New List(Of String)
    Dim CategoriasSelect As String = ""
    Dim id_puestoSelect As String = ""
    Dim todosCategoriasPortugal As List(Of String) = New List(Of String)
    Dim CategoriasPortugalSelect As String = ""
    Dim todosPedidos_empleados As List(Of String) = New List(Of String)
    Dim pedidos_empleadosSelect As String = ""
    ''' <summary>
    ''' This initializer runs when the form is constructed, before the constructor body and before
    ''' any caller can assign _id_empresa or _auth_id. At that point the service receives Nothing
    ''' for the company and "0" for the user, since CStr of an Int64 zero gives "0".
    ''' </summary>
    Dim subcontratas As Subcontratas = New Subcontratas(_id_empresa, CStr(_auth_id))
    Dim todasEtts As List(Of String) = New List(Of String)
    Dim EttsSelect As String = ""
    Dim todosEmpleados As List(Of String) = New List(Of String)
    Dim empleadosSelect As String = ""
    Dim todasEtts_centro_cotiz As List(Of String) = New List(Of String)

    Dim modificar_documento As Integer = 0
    Dim ruta_archivos As String = ""

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' components stays Nothing when the designer adds no components, so it is checked
            ' before disposing.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The Finally block makes the base form dispose even if disposing components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
