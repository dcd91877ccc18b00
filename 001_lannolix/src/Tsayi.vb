Public Class Tsayi
    Inherits UserControl
    Public WithEvents TextBox1 As New TextBox With {.Dock = DockStyle.Fill, .TextAlign = HorizontalAlignment.Right}

    Public Sub New()
        Size = New Size(100, 20)
        Controls.Add(TextBox1)
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox1.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) And InStr("-+.,", e.KeyChar) = 0 Then e.Handled = True
    End Sub
End Class
