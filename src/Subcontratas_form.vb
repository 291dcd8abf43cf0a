' Declares part of a Windows Forms form: controls held in Friend WithEvents fields, private
' Hashtable and number fields, and three public fields. It assigns none of them, so reference
' fields start as Nothing and numeric fields as zero.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Subcontratas_form
    Inherits System.Windows.Forms.Form

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets the form's methods hook these controls' events with Handles clauses, and
    ''' assigning a new control to a field moves those handlers to it.
    ''' </summary>
    Friend WithEvents lock_f_baja As Button
    Friend WithEvents lock_f_alta As Button
    Friend WithEvents TextBox6 As TextBox
    Friend WithEvents Label60 As Label
    Friend WithEvents TextBox5 As TextBox
    Friend WithEvents Label59 As Label
    Friend WithEvents Lista_categorias As ListBox
    Friend WithEvents tb_categorias As TextBox
    Friend WithEvents lb_categoria_empleado As Label
    Friend WithEvents Condiciones_etts_comision_ett As Button
    Friend WithEvents TextBox11 As TextBox
    Friend WithEvents Label35 As Label
    Friend WithEvents TextBox10 As TextBox
    Friend WithEvents Label34 As Label
    Friend WithEvents TextBox9 As TextBox
    Friend WithEvents Label33 As Label
    Friend WithEvents tb_categorias_portugal As TextBox
    Friend WithEvents Lista_categorias_portugal As ListBox
    Friend WithEvents Panel8 As Panel
    Friend WithEvents bt_incidencias_personal As Button
    Friend WithEvents Panel7 As Panel
    Friend WithEvents bt_preciohora_personal As Button
    Friend WithEvents Panel9 As Panel
    Friend WithEvents TabPage_certificar As TabPage
    Friend WithEvents tlp_certificar As TableLayoutPanel

    ''' <summary>
    ''' Each Hashtable starts as Nothing, so reading or adding to one before it is created with New
    ''' throws a NullReferenceException.
    ''' </summary>
    Private subcontratas_ids As Hashtable
    Private id_empresa_solvirel As Integer
    Private CodigoCuentascotizacion_ids As Hashtable
    Private Centroscotizacion_ids As Hashtable
    Private asuntos_ids As Hashtable
    Private pedidos_ids As Hashtable
    Private categorias_ids As Hashtable
    Private categoriasPortugal_ids As Hashtable
    Private pedidos_empleados_ids As Hashtable
    Private proveedores_ids As Hashtable
    Private Etts_ids As Hashtable
    Private Empleados_ids As Hashtable
    Private fechaSelect As String
    Private idsEtts_centro_cotiz As Hashtable
    ''' <summary>
    ''' Public, so code outside the form can set these directly; until set, the Long is zero and the
    ''' others are Nothing.
    ''' </summary>
    Public _auth_id As Long
    Public _miCnf As Hashtable
    Public _id_empresa As String
End Class
