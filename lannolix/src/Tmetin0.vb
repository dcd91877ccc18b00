Public Class Tmetin0
    ''' <summary>
    ''' ENT_GIT receives focus on Enter or Down arrow and YUK_GIT on Up arrow. Both are late-bound,
    ''' so any object with a FOCUS method works, and an unset target just makes the call throw and
    ''' be swallowed.
    ''' </summary>
    Public ENT_GIT As Object
    Public YUK_GIT As Object
    Public Frm As Object
    ''' <summary>
    ''' ADI is passed as the first argument to every LANNOLIX_ callback, so one host form can tell
    ''' which instance raised the event.
    ''' </summary>
    Public ADI As String = ""
    Public Renk_Aktif_Yazi As Color = Nothing
    Public Renk_Aktif_Zemin As Color = Nothing
    Public Renk_Pasif_Yazi As Color = Nothing
    Public Renk_Pasif_Zemin As Color = Nothing
    ''' <summary>
    ''' Snapshot of the text taken on each focus gain, restored when Escape is pressed.
    ''' </summary>
    Public ILK_VERI As String = ""

    Public Function TText() As String
        TText = Metin.Text
    End Function

    Public Sub Yukle(ByVal Ad As String, ByVal AYR As Color, ByVal AZR As Color, ByVal PYR As Color, _
                     ByVal PZR As Color, ByVal MaxBoy As Long, ByVal Deger As String, ByRef Tfrm As Form)
        ' Must run before the control gets focus, or Frm is Nothing and every host callback fails
        ' silently. Navigation targets stay unset here, so Enter and arrow moves do nothing.
        ADI = Ad
        Renk_Aktif_Yazi = AYR
        Renk_Aktif_Zemin = AZR
        Renk_Pasif_Yazi = PYR
        Renk_Pasif_Zemin = PZR
        Me.Metin.MaxLength = MaxBoy
        ' Text is assigned before Frm, so the TextChanged raised here reaches the host only if Frm
        ' was already set by an earlier call.
        Me.Metin.Text = Deger
        Frm = Tfrm
    End Sub

    Public Sub Yukle2(ByVal Ad As String, ByVal A_Git As Object, ByVal Y_Git As Object, ByVal AYR As Color, ByVal AZR As Color, ByVal PYR As Color, _
                      ByVal PZR As Color, ByVal MaxBoy As Long, ByVal Deger As String, ByRef Tfrm As Form)
        ADI = Ad
        Renk_Aktif_Yazi = AYR
        Renk_Aktif_Zemin = AZR
        Renk_Pasif_Yazi = PYR
        Renk_Pasif_Zemin = PZR
        Me.Metin.MaxLength = MaxBoy
        Me.Metin.Text = Deger
        Frm = Tfrm
        ' Same as Yukle, plus the Enter/Down and Up focus targets.
        ENT_GIT = A_Git
        YUK_GIT = Y_Git
    End Sub

    Private Sub Metin_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Metin.GotFocus
        Metin.BackColor = Renk_Aktif_Zemin
        Metin.ForeColor = Renk_Aktif_Yazi

        ILK_VERI = Me.Metin.Text

        Try
            ' Frm is late-bound, so the host form needs a public LANNOLIX_GotFocus method. A missing
            ' method and any error thrown inside the host's handler are both swallowed here.
            Call Frm.LANNOLIX_GotFocus(ADI, sender, e)
        Catch ex As Exception
        End Try
    End Sub

    Public Sub Metin_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Metin.LostFocus
        Metin.BackColor = Renk_Pasif_Zemin
        Metin.ForeColor = Renk_Pasif_Yazi

        ' The replacement happens before LANNOLIX_LostFocus, so the host sees the altered text.
        Metin.Text = Metin.Text.Replace("'", "´")

        Try
            Call Frm.LANNOLIX_LostFocus(ADI, sender, e)
        Catch ex As Exception
        End Try
    End Sub

    Public Sub Metin_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Metin.KeyPress
        ' Escape restores the snapshot but leaves Handled unset, so the host still receives the
        ' key normally.
        If e.KeyChar = Chr(27) Then ' Escape
            Me.Metin.Text = ILK_VERI
        End If
        If e.KeyChar = Chr(13) Then 'Enter ise
            ' Focus moves before LANNOLIX_KeyPress runs, so the host's handler sees Enter after
            ' focus has already left, with Handled already True.
            Try
                ENT_GIT.FOCUS()
            Catch ex As Exception
            End Try
            e.Handled = True
        End If

        Try
            Call Frm.LANNOLIX_KeyPress(ADI, sender, e)
        Catch ex As Exception
        End Try
    End Sub

    Public Sub Metin_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Metin.KeyDown
        If e.KeyCode = Keys.Up Then 'ok tuşuna basılınca
            Try
                YUK_GIT.FOCUS()
            Catch ex As Exception
            End Try
            e.Handled = True
        End If
        ' Checked independently of Up. Only one can match a given key.
        If e.KeyCode = Keys.Down Then 'ok tuşuna basılınca
            Try
                ENT_GIT.FOCUS()
            Catch ex As Exception
            End Try
            e.Handled = True
        End If

        ' Runs for every key, including the arrows already marked as handled above.
        Try
            Call Frm.LANNOLIX_KeyDown(ADI, sender, e)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Metin_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Metin.TextChanged
        Try
            ' Also fires on programmatic changes: the Escape restore and the apostrophe
            ' replacement in Metin_LostFocus when it alters the text.
            Call Frm.LANNOLIX_TextChanged(ADI, sender, e)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Metin_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Metin.KeyUp
        Try
            Call Frm.LANNOLIX_KeyUp(ADI, sender, e)
        Catch ex As Exception
        End Try
    End Sub

End Class
