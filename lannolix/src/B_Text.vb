''' <summary>
''' Wraps TextBox1 and Button1: the box recolours itself on focus changes, and Escape restores the
''' text it held on entry. Enter, Up and Down move focus to the ENT_GIT or YUK_GIT neighbours. Each
''' event is passed on to the host form's matching LANNOLIX_ handler, with ADI identifying which
''' instance raised it. Yukle must run first to set the name, colours, length limit, text and Frm.
''' Until then Frm is Nothing, so every forwarded call fails and its Try discards the error. The
''' late-bound calls on Frm, ENT_GIT and YUK_GIT are wrapped the same way, so an unset target or
''' missing handler is silently ignored.
''' </summary>
Public Class B_Text
    Public ENT_GIT
    ''' <summary>
    ''' Untyped focus target for the Up key, called late-bound through FOCUS.
    ''' </summary>
    Public YUK_GIT
    Public Frm
    Public ADI As String = ""
    Public Renk_Aktif_Yazi As System.Drawing.Color = New System.Drawing.Color
    Public Renk_Aktif_Zemin As System.Drawing.Color = New System.Drawing.Color
    Public Renk_Pasif_Yazi As System.Drawing.Color = New System.Drawing.Color
    Public Renk_Pasif_Zemin As System.Drawing.Color = New System.Drawing.Color
    ''' <summary>
    ''' Snapshot of the text taken on each GotFocus, which Escape puts back.
    ''' </summary>
    Public ILK_VERI As String = ""

    Public Property [Get_Text]() As Object
        Get
            Return TextBox1.Text
        End Get
        Set(ByVal value As Object)
            TextBox1.Text = value
        End Set
    End Property

    Public Function TText() As String
        Return TextBox1.Text
    End Function
    Public Sub Yukle(ByVal Ad As String, ByVal AYR As System.Drawing.Color, ByVal AZR As System.Drawing.Color, ByVal PYR As System.Drawing.Color, ByVal PZR As System.Drawing.Color, ByVal MaxBoy As Long, ByVal Deger As String, ByRef Tfrm As System.Windows.Forms.Form)

        ADI = Ad
        Renk_Aktif_Yazi = AYR
        Renk_Aktif_Zemin = AZR
        Renk_Pasif_Yazi = PYR
        Renk_Pasif_Zemin = PZR
        TextBox1.MaxLength = MaxBoy
        TextBox1.Text = Deger
        Frm = Tfrm
    End Sub
    Private Sub TextBox1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.GotFocus

        TextBox1.BackColor = Renk_Aktif_Zemin
        TextBox1.ForeColor = Renk_Aktif_Yazi
        ' Taken after the colours change, so Escape undoes every edit made since focus arrived.
        ILK_VERI = TextBox1.Text

        Try : Frm.LANNOLIX_GotFocus(ADI, sender, e) : Catch ex As Exception : End Try
    End Sub

    Public Sub TextBox1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.LostFocus

        TextBox1.BackColor = Renk_Pasif_Zemin
        TextBox1.ForeColor = Renk_Pasif_Yazi
        ' Swaps apostrophes for acute accents whenever focus leaves, so "O'Neil" becomes "O´Neil".
        ' A change here raises TextChanged, which the host also receives.
        TextBox1.Text = TextBox1.Text.Replace("'", "´")
        Try : Frm.LANNOLIX_LostFocus(ADI, sender, e) : Catch ex As Exception : End Try
    End Sub

    Public Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress

        ' Chr(27) is Escape. The restore happens, but the key is still forwarded to the host.
        If e.KeyChar = Chr(27) Then TextBox1.Text = ILK_VERI
        If e.KeyChar = ChrW(13) Then : Try : ENT_GIT.FOCUS() : Catch ex As Exception : End Try : e.Handled = True : End If
        Try : Frm.LANNOLIX_KeyPress(ADI, sender, e) : Catch ex As Exception : End Try
    End Sub
    Public Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown

        ' Up and Down are marked handled before forwarding, so the host sees Handled already True.
        If e.KeyCode = System.Windows.Forms.Keys.Up Then : Try : YUK_GIT.FOCUS() : Catch ex As Exception : End Try : e.Handled = True : End If
        If e.KeyCode = System.Windows.Forms.Keys.Down Then : Try : ENT_GIT.FOCUS() : Catch ex As Exception : End Try : e.Handled = True : End If
        ' F3 acts like a button press, which reaches the host as a Click.
        If e.KeyCode = System.Windows.Forms.Keys.F3 Then Button1.PerformClick()
        Try : Frm.LANNOLIX_KeyDown(ADI, sender, e) : Catch ex As Exception : End Try
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        Try : Frm.LANNOLIX_TextChanged(ADI, sender, e) : Catch ex As Exception : End Try
    End Sub
    Private Sub TextBox1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyUp
        Try : Frm.LANNOLIX_KeyUp(ADI, sender, e) : Catch ex As Exception : End Try
    End Sub

    ''' <summary>
    ''' The Ad argument is ignored; the host always receives this instance's own ADI.
    ''' </summary>
    Public Sub LANNOLIX_Click(ByVal Ad As String, ByVal sender As Object, ByVal e As System.EventArgs)
        Try : Frm.LANNOLIX_Click(ADI, sender, e) : Catch ex As Exception : End Try
    End Sub
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try : Frm.LANNOLIX_Click(ADI, sender, e) : Catch ex As Exception : End Try
    End Sub
End Class
