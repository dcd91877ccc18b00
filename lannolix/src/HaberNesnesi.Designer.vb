<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class HaberNesnesi
    Inherits System.Windows.Forms.UserControl

    'UserControl, bir temizleme listesini temizlemek için Dispose yöntemini geçersiz kılar.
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

    'Bileşen Tasarımcısı için gerekli
    Private components As System.ComponentModel.IContainer

    'NOT: Aşağıdaki yordam Bileşen Tasarımcısı için gereklidir.
    'Bileşen Tasarımcısını kullanarak değiştirilebilir.  
    'Kod düzenleyicisini kullanarak değiştirmeyin.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'HaberNesnesi
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoSize = True
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.Name = "HaberNesnesi"
        Me.Size = New System.Drawing.Size(361, 267)
        Me.ResumeLayout(False)

    End Sub

End Class
