<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGENPercent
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
        Me.pnlPercent = New System.Windows.Forms.ProgressBar()
        Me.SuspendLayout()
        '
        'pnlPercent
        '
        Me.pnlPercent.Location = New System.Drawing.Point(3, 5)
        Me.pnlPercent.Name = "pnlPercent"
        Me.pnlPercent.Size = New System.Drawing.Size(309, 25)
        Me.pnlPercent.TabIndex = 0
        '
        'frmGENPercent
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(316, 34)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlPercent)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmGENPercent"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Aguarde..."
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnlPercent As System.Windows.Forms.ProgressBar
End Class
