' Declares, as one part of a partial form class, the designer-generated controls that raise events
' (buttons, lists, a grid, number inputs, background workers, a timer, tooltips) and the form's
' own state: public settings, untyped lookup tables, object references, a thread, a linked summary
' form and a cancellation source.
Imports System.ComponentModel
Imports System.Data.SqlTypes
Imports System.Diagnostics.Eventing
Imports System.Net.WebRequestMethods
Imports System.Security.Cryptography
Imports ControlDeHoras.ResumenMensual_form

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class NuevoParte_form
    Inherits System.Windows.Forms.Form

    'Requerido por el Diseñador de Windows Forms

    Friend WithEvents block_responsable As Button
    Friend WithEvents Label41 As Label
    Friend WithEvents lista_responsables As ListBox
    Friend WithEvents Label42 As Label
    Friend WithEvents grid_partes As DataGridView
    Friend WithEvents Label43 As Label
    Friend WithEvents cod_parte As ComboBox
    ''' <summary>
    ''' Both background workers are declared WithEvents, so handlers with Handles clauses can
    ''' receive their DoWork, ProgressChanged and RunWorkerCompleted events.
    ''' </summary>
    Friend WithEvents partes_worker As System.ComponentModel.BackgroundWorker
    Friend WithEvents cargar_emple_todos_subasuntos As Button
    Friend WithEvents cargar_emple_subasunto As Button
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents ToolTip_btn_subasuntoEmpl As ToolTip
    Friend WithEvents ToolTip_todosSubasuntosEmpl As ToolTip
    Friend WithEvents h_huelga As NumericUpDown
    Friend WithEvents Label45 As Label
    Friend WithEvents h_sanciones As NumericUpDown
    Friend WithEvents Label44 As Label
    Friend WithEvents ToolStripStatusLabel1 As ToolStripStatusLabel
    Friend WithEvents Timer1 As Timer
    Friend WithEvents ToolStripStatusLabel3 As ToolStripStatusLabel
    Friend WithEvents BackgroundWorkerCola As System.ComponentModel.BackgroundWorker
    Friend WithEvents buscarCerrados As CheckBox
    Friend WithEvents bt_renombrar_subasunto As Button
    Friend WithEvents ToolTip_renombrar_subasunto As ToolTip
    Friend WithEvents bt_asignar_delegacion As Button
    Friend WithEvents ToolTip1_asignar_delegacion As ToolTip

    ''' <summary>
    ''' These public fields can be read and changed by any code that holds a reference to the form.
    ''' </summary>
    Public _auth_id As Long
    Public _miCnf As Hashtable
    Public _id_empresa As String
    ''' <summary>
    ''' Hashtable keys and values are typed Object, so reads need casts, and looking up an absent
    ''' key returns Nothing.
    ''' </summary>
    Dim empleados_ids As Hashtable
    Dim asuntos_ids As Hashtable
    Dim centros_ids As Hashtable
    Dim delegaciones_ids As Hashtable
    Dim entorno As Entorno_form
    Dim empl As Empleados
    Dim asunt As Asuntos
    Dim cent As Centros
    Dim deleg As Delegaciones
    Dim fechaSelect As String

    'variables tabla picaje

    'Variables horas

    Public t As Threading.Thread
    Public formResumen As ResumenMensual_form


    ''' <summary>
    ''' This field stays Nothing until assigned, so it must be created before reading its Token or
    ''' calling Cancel.
    ''' </summary>
    Dim cts As System.Threading.CancellationTokenSource

End Class
