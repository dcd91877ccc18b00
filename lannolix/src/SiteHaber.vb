''' <summary>
''' A 350 by 40 control that stacks a clickable title over a text label filling the rest. Clicking
''' the title opens Link with Process.Start, and an empty Link makes the click do nothing.
''' </summary>
Public Class SiteHaber
    Inherits UserControl
    Public WithEvents LinkLabel1 As New LinkLabel With {.Dock = DockStyle.Top, .Height = 20}
    Public Label1 As New Label With {.Dock = DockStyle.Fill}
    Public Link As String = ""
    Public YayinTarihi As Date

    Public Sub New()
        Size = New Size(350, 40)
        Controls.Add(Label1)
        Controls.Add(LinkLabel1)
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        If Link <> "" Then Process.Start(Link)
    End Sub
End Class
