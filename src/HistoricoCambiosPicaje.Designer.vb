<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class HistoricoCambiosPicaje
    Inherits System.Windows.Forms.Form

    'Form invalida a Dispose para limpiar la lista de componentes.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(HistoricoCambiosPicaje))
        Me.grid_hist_cambios = New System.Windows.Forms.DataGridView()
        CType(Me.grid_hist_cambios, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grid_hist_cambios
        '
        Me.grid_hist_cambios.AllowUserToAddRows = False
        Me.grid_hist_cambios.AllowUserToDeleteRows = False
        Me.grid_hist_cambios.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grid_hist_cambios.Location = New System.Drawing.Point(1, 1)
        Me.grid_hist_cambios.Name = "grid_hist_cambios"
        Me.grid_hist_cambios.ReadOnly = True
        Me.grid_hist_cambios.Size = New System.Drawing.Size(846, 476)
        Me.grid_hist_cambios.TabIndex = 0
        '
        'HistoricoCambiosPicaje
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(847, 479)
        Me.Controls.Add(Me.grid_hist_cambios)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "HistoricoCambiosPicaje"
        Me.Text = "Historico Cambios Picaje"
        CType(Me.grid_hist_cambios, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents grid_hist_cambios As DataGridView
End Class
