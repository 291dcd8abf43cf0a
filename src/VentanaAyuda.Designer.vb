<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VentanaAyuda
    Inherits System.Windows.Forms.Form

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

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(VentanaAyuda))
        Me.ventanas = New System.Windows.Forms.TreeView()
        Me.texto_informativo = New System.Windows.Forms.RichTextBox()
        Me.SuspendLayout()
        '
        'ventanas
        '
        Me.ventanas.Location = New System.Drawing.Point(4, 5)
        Me.ventanas.Name = "ventanas"
        Me.ventanas.Size = New System.Drawing.Size(233, 487)
        Me.ventanas.TabIndex = 0
        '
        'texto_informativo
        '
        Me.texto_informativo.Location = New System.Drawing.Point(241, 5)
        Me.texto_informativo.Name = "texto_informativo"
        Me.texto_informativo.Size = New System.Drawing.Size(596, 487)
        Me.texto_informativo.TabIndex = 1
        Me.texto_informativo.Text = ""
        '
        'VentanaAyuda
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(842, 497)
        Me.Controls.Add(Me.texto_informativo)
        Me.Controls.Add(Me.ventanas)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "VentanaAyuda"
        Me.Text = "Ayuda"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ventanas As TreeView
    Friend WithEvents texto_informativo As RichTextBox
End Class
