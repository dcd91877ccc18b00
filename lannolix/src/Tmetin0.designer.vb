<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Tmetin0
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Public WithEvents Metin As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Metin = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'Metin
        '
        Me.Metin.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Metin.Location = New System.Drawing.Point(0, 0)
        Me.Metin.Multiline = True
        Me.Metin.Name = "Metin"
        Me.Metin.ReadOnly = True
        Me.Metin.Size = New System.Drawing.Size(120, 24)
        Me.Metin.TabIndex = 1
        '
        'Tmetin0
        '
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.Metin)
        Me.Name = "Tmetin0"
        Me.Size = New System.Drawing.Size(120, 24)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
