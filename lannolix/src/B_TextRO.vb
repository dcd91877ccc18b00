''' <summary>
''' Wraps TextBox1 and Button1 as an input field that reports its events to a host form by name.
''' Yukle must run first: it stores the name, the four colors, the host in Frm and the starting
''' text, which the handlers read. Each event handler calls the matching LANNOLIX_ method on Frm
''' late-bound, passing ADI, and swallows any exception, so a host without that method is simply
''' skipped. ENT_GIT and YUK_GIT hold the next and previous controls for keyboard navigation.
''' </summary>
Public Class B_TextRO
    Public ENT_GIT
    Public YUK_GIT
    Public [Frm]
    Public [ADI] As String = ""
    Public [Renk_Aktif_Yazi] As Color
    Public [Renk_Aktif_Zemin] As Color
    Public [Renk_Pasif_Yazi] As Color
    Public [Renk_Pasif_Zemin] As Color
    Public [ILK_VERI] As String = ""

    Public Sub New()
        InitializeComponent()

    End Sub

    Public Property Get_Text()
        Get
            Get_Text = TextBox1.Text
        End Get
        Set(ByVal value)
            TextBox1.Text = value
        End Set
    End Property

    Public Function TText() As String
        TText = TextBox1.Text
    End Function

    Public Sub Yukle(ByVal Ad As String, _
                      ByVal AYR As Color, _
                      ByVal AZR As Color, _
                      ByVal PYR As Color, _
                      ByVal PZR As Color, _
                      ByVal MaxBoy As Long, _
                      ByVal Deger As String, _
                      ByRef Tfrm As Form)
        ADI = Ad
        Renk_Aktif_Yazi = AYR
        Renk_Aktif_Zemin = AZR
        Renk_Pasif_Yazi = PYR
        Renk_Pasif_Zemin = PZR
        ' MaxBoy is narrowed to Integer here, so a value above Integer.MaxValue throws
        ' OverflowException; 0 means no limit by TextBox rules.
        TextBox1.MaxLength = MaxBoy
        TextBox1.Text = Deger
        [Frm] = Tfrm
    End Sub

    Private Sub TextBox1_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.GotFocus
        TextBox1.BackColor = [Renk_Aktif_Zemin]
        TextBox1.ForeColor = [Renk_Aktif_Yazi]

        ' Snapshot taken on each focus entry; the Esc branch in TextBox1_KeyPress restores it.
        ILK_VERI = TextBox1.Text

        Try
            [Frm].LANNOLIX_GotFocus([ADI], sender, e)
        Catch ex As Exception
        End Try
    End Sub
    Public Sub TextBox1_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.LostFocus
        TextBox1.BackColor = [Renk_Pasif_Zemin]
        TextBox1.ForeColor = [Renk_Pasif_Yazi]

        ' When an apostrophe is present, this assignment raises TextChanged, so the host receives
        ' LANNOLIX_TextChanged before LANNOLIX_LostFocus.
        TextBox1.Text = TextBox1.Text.Replace("'", "´")

        Try
            Frm.LANNOLIX_LostFocus(ADI, sender, e)
        Catch ex As Exception
        End Try

    End Sub

    Public Sub TextBox1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress

        If e.KeyChar = Chr(27) Then TextBox1.Text = ILK_VERI

        ' Enter moves focus to ENT_GIT; Handled stops the TextBox from processing the key, and the
        ' host still gets the event afterward with Handled already True.
        If e.KeyChar = Chr(13) Then
            Try
                [ENT_GIT].FOCUS()
            Catch ex As Exception
            End Try
            e.Handled = True
        End If

        Try
            [Frm].LANNOLIX_KeyPress([ADI], sender, e)
        Catch ex As Exception
        End Try

    End Sub

    Public Sub TextBox1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown

        ' Up and Down move to YUK_GIT and ENT_GIT; Handled is set before the host sees the event.
        If e.KeyCode = Keys.Up Then
            Try
                [YUK_GIT].FOCUS()
            Catch ex As Exception
            End Try
            e.Handled = True
        End If

        If e.KeyCode = System.Windows.Forms.Keys.Down Then
            Try
                [ENT_GIT].FOCUS()
            Catch ex As Exception
            End Try
            e.Handled = True
        End If

        ' F3 raises Button1.Click, which reaches the host as LANNOLIX_Click.
        If e.KeyCode = Keys.F3 Then
            Button1.PerformClick()
        End If

        Try
            [Frm].LANNOLIX_KeyDown([ADI], sender, e)
        Catch ex As Exception
        End Try

    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        Try
            [Frm].LANNOLIX_TextChanged([ADI], sender, e)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub TextBox1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyUp
        Try
            [Frm].LANNOLIX_KeyUp([ADI], sender, e)
        Catch ex As Exception
        End Try
    End Sub

    Public Sub LANNOLIX_Click(ByVal Ad As String, ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' The Ad argument is ignored; the stored ADI is sent instead.
            Frm.LANNOLIX_Click([ADI], sender, e)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            [Frm].LANNOLIX_Click([ADI], sender, e)
        Catch ex As Exception
        End Try
    End Sub


End Class
