<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TTelefon
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.MaskText = New System.Windows.Forms.MaskedTextBox()
        Me.SuspendLayout()
        '
        'MaskText
        '
        Me.MaskText.BackColor = System.Drawing.Color.White
        Me.MaskText.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.MaskText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MaskText.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.MaskText.Location = New System.Drawing.Point(0, 0)
        Me.MaskText.Name = "MaskText"
        Me.MaskText.Size = New System.Drawing.Size(151, 19)
        Me.MaskText.TabIndex = 0
        '
        'TTelefon
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.MaskText)
        Me.Name = "TTelefon"
        Me.Size = New System.Drawing.Size(151, 24)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MaskText As System.Windows.Forms.MaskedTextBox

End Class
