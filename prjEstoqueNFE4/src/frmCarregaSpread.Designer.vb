<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCarregaSpread
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.sprQuery = New System.Windows.Forms.DataGridView()
        CType(Me.sprQuery, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'sprQuery
        '
        Me.sprQuery.AllowUserToAddRows = False
        Me.sprQuery.AllowUserToDeleteRows = False
        Me.sprQuery.BackgroundColor = System.Drawing.Color.White
        Me.sprQuery.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.sprQuery.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sprQuery.Location = New System.Drawing.Point(0, 0)
        Me.sprQuery.Name = "sprQuery"
        Me.sprQuery.ReadOnly = True
        Me.sprQuery.RowHeadersVisible = False
        Me.sprQuery.RowTemplate.Height = 18
        Me.sprQuery.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.sprQuery.Size = New System.Drawing.Size(600, 340)
        Me.sprQuery.TabIndex = 0
        '
        'frmCarregaSpread
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(600, 340)
        Me.Controls.Add(Me.sprQuery)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinimizeBox = False
        Me.Name = "frmCarregaSpread"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.sprQuery, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents sprQuery As System.Windows.Forms.DataGridView
End Class
