<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class VentanaExportar
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.pdf_export = New System.Windows.Forms.Button
        Me.excel_export = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(49, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(357, 24)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "¿En que formato lo quieres exportar?"
        '
        'pdf_export
        '
        Me.pdf_export.Location = New System.Drawing.Point(142, 66)
        Me.pdf_export.Name = "pdf_export"
        Me.pdf_export.Size = New System.Drawing.Size(75, 23)
        Me.pdf_export.TabIndex = 1
        Me.pdf_export.Text = "PDF"
        Me.pdf_export.UseVisualStyleBackColor = True
        '
        'excel_export
        '
        Me.excel_export.Location = New System.Drawing.Point(258, 66)
        Me.excel_export.Name = "excel_export"
        Me.excel_export.Size = New System.Drawing.Size(75, 23)
        Me.excel_export.TabIndex = 2
        Me.excel_export.Text = "Excel"
        Me.excel_export.UseVisualStyleBackColor = True
        '
        'VentanaExportar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.ClientSize = New System.Drawing.Size(476, 113)
        Me.Controls.Add(Me.excel_export)
        Me.Controls.Add(Me.pdf_export)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "VentanaExportar"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "VentanaExportar"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents pdf_export As System.Windows.Forms.Button
    Friend WithEvents excel_export As System.Windows.Forms.Button
End Class
