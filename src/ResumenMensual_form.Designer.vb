<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ResumenMensual_form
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
        Me.grid_resumen = New System.Windows.Forms.DataGridView()
        Me.sel = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.bt_modificar = New System.Windows.Forms.Button()
        Me.bt_eliminar = New System.Windows.Forms.Button()
        Me.bt_historial = New System.Windows.Forms.Button()
        Me.bt_borrados = New System.Windows.Forms.Button()
        Me.bt_exportar = New System.Windows.Forms.Button()
        CType(Me.grid_resumen, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grid_resumen
        '
        Me.grid_resumen.AllowUserToAddRows = False
        Me.grid_resumen.AllowUserToDeleteRows = False
        Me.grid_resumen.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grid_resumen.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.sel})
        Me.grid_resumen.Location = New System.Drawing.Point(1, 41)
        Me.grid_resumen.Name = "grid_resumen"
        Me.grid_resumen.Size = New System.Drawing.Size(1222, 700)
        Me.grid_resumen.TabIndex = 5
        '
        'sel
        '
        Me.sel.HeaderText = ""
        Me.sel.Name = "sel"
        Me.sel.Width = 25
        '
        'bt_modificar
        '
        Me.bt_modificar.Location = New System.Drawing.Point(12, 9)
        Me.bt_modificar.Name = "bt_modificar"
        Me.bt_modificar.Size = New System.Drawing.Size(110, 25)
        Me.bt_modificar.TabIndex = 0
        Me.bt_modificar.Text = "Modificar"
        Me.bt_modificar.UseVisualStyleBackColor = True
        '
        'bt_eliminar
        '
        Me.bt_eliminar.Location = New System.Drawing.Point(128, 9)
        Me.bt_eliminar.Name = "bt_eliminar"
        Me.bt_eliminar.Size = New System.Drawing.Size(110, 25)
        Me.bt_eliminar.TabIndex = 1
        Me.bt_eliminar.Text = "Eliminar"
        Me.bt_eliminar.UseVisualStyleBackColor = True
        '
        'bt_historial
        '
        Me.bt_historial.Location = New System.Drawing.Point(244, 9)
        Me.bt_historial.Name = "bt_historial"
        Me.bt_historial.Size = New System.Drawing.Size(110, 25)
        Me.bt_historial.TabIndex = 2
        Me.bt_historial.Text = "Histórico cambios"
        Me.bt_historial.UseVisualStyleBackColor = True
        '
        'bt_borrados
        '
        Me.bt_borrados.Location = New System.Drawing.Point(360, 9)
        Me.bt_borrados.Name = "bt_borrados"
        Me.bt_borrados.Size = New System.Drawing.Size(110, 25)
        Me.bt_borrados.TabIndex = 3
        Me.bt_borrados.Text = "Ver borrados"
        Me.bt_borrados.UseVisualStyleBackColor = True
        '
        'bt_exportar
        '
        Me.bt_exportar.Location = New System.Drawing.Point(1101, 9)
        Me.bt_exportar.Name = "bt_exportar"
        Me.bt_exportar.Size = New System.Drawing.Size(110, 25)
        Me.bt_exportar.TabIndex = 4
        Me.bt_exportar.Text = "Exportar"
        Me.bt_exportar.UseVisualStyleBackColor = True
        '
        'ResumenMensual_form
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1224, 742)
        Me.Controls.Add(Me.bt_exportar)
        Me.Controls.Add(Me.bt_borrados)
        Me.Controls.Add(Me.bt_historial)
        Me.Controls.Add(Me.bt_eliminar)
        Me.Controls.Add(Me.bt_modificar)
        Me.Controls.Add(Me.grid_resumen)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "ResumenMensual_form"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Resumen Picajes"
        CType(Me.grid_resumen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents grid_resumen As DataGridView
    Friend WithEvents sel As DataGridViewCheckBoxColumn
    Friend WithEvents bt_modificar As Button
    Friend WithEvents bt_eliminar As Button
    Friend WithEvents bt_historial As Button
    Friend WithEvents bt_borrados As Button
    Friend WithEvents bt_exportar As Button
End Class
