''' <summary>
''' A 100 by 20 control filled by one public, right-aligned text box.
''' </summary>
Public Class Tsayi
    Inherits UserControl
    Public WithEvents TextBox1 As New TextBox With {.Dock = DockStyle.Fill, .TextAlign = HorizontalAlignment.Right}

    Public Sub New()
        Size = New Size(100, 20)
        Controls.Add(TextBox1)
    End Sub
End Class
