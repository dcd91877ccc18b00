''' <summary>
''' A time-entry control built around TextBox1 that keeps its text in a fixed hh:mm:ss mask. The key
''' handlers overwrite one digit at a time and move the caret past the colons, while Up, Down and
''' Enter move focus to the controls passed to Yukle2. On losing focus the text is normalized by
''' saat_kontrol and the passive colors are applied. Deger_Oku then turns the text into a quoted
''' literal or NULL. Each TextBox1 event is re-raised as an xLANNOLIX_ event after the control's own
''' handling, so subscribers see the arguments already modified.
''' </summary>
Public Class TBSaat
    ''' <summary>
    ''' ENT_GIT (Enter/Down) and YUK_GIT (Up) are late-bound focus targets that stay Nothing unless
    ''' Yukle2 sets them.
    ''' </summary>
    Public ENT_GIT, YUK_GIT, Frm As Object
    Public ADI As String = ""
    Public Renk_Aktif_Yazi, Renk_Aktif_Zemin, Renk_Pasif_Yazi, Renk_Pasif_Zemin As System.Drawing.Color
    ''' <summary>
    ''' Holds the text captured on GotFocus so that Escape can restore it.
    ''' </summary>
    Public ILK_VERI As String = ""

    Public Event xLANNOLIX_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Public Event xLANNOLIX_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Public Event xLANNOLIX_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    Public Event xLANNOLIX_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
    Public Event xLANNOLIX_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    Public Event xLANNOLIX_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Public Event xLANNOLIX_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    ''' <summary>
    ''' Returns hh:mm:ss built from fixed character positions, or the placeholder "__:__:__" when
    ''' the input is not a date.
    ''' </summary>
    Public Function saat_kontrol(ByVal tx As String) As String
        Dim veri As String = ""
        Dim sa, dk, sn As String
        sa = "" : dk = "" : sn = ""
        If IsDate(tx) = False Then Return "__:__:__"
        ' Longer inputs are read as a date, a space and a time, so the time starts at character
        ' 12; for example "01.01.1900 9:05:00" becomes "9:05:00", then "09:05:00".
        If Len(tx) > 11 Then
            tx = Trim(Mid(tx, 12, Len(tx)))
            If Mid(tx, 2, 1) = ":" Then tx = "0" & tx
        Else
            ' A five-character hh:mm such as "14:30" gets seconds appended and becomes "14:30:00";
            ' any other input shorter than eight characters becomes all zeros.
            If Len(tx) < 8 Then
                If Len(tx) = 5 Then
                    tx = tx & ":00"
                Else
                    Return "00:00:00"
                End If
            End If
            ' A ten-character input is taken as a bare date with no time part.
            If Len(tx) = 10 Then Return "00:00:00"
        End If
        ' Hours, minutes and seconds are read at positions 1, 4 and 7, so the colons must sit at
        ' positions 3 and 6.
        sa = Mid(tx, 1, 2)
        dk = Mid(tx, 4, 2)
        sn = Mid(tx, 7, 2)

        ' Each field is clamped: zero or non-numeric gives "00", and values above the limit give
        ' 23 or 59.
        If Val(sa) <= 0 Then sa = "00"
        If Val(sa) > 23 Then sa = "23"
        If Val(dk) <= 0 Then dk = "00"
        If Val(dk) > 59 Then dk = "59"
        If Val(sn) <= 0 Then sn = "00"
        If Val(sn) > 59 Then sn = "59"


        veri = sa & ":" & dk & ":" & sn
        saat_kontrol = veri
    End Function
    Sub Deger_Ata(ByVal T As String)
        TextBox1.Text = saat_kontrol(T)
    End Sub
    Function Deger_Oku() As String
        ' The placeholder maps to NULL; any other value is wrapped in single quotes behind a fixed
        ' date prefix.
        If TextBox1.Text = "__:__:__" Then Return "NULL"
        Return "'01.01.1900 " & TextBox1.Text & "'"
    End Function
    Sub Yukle(ByVal Ad As String, ByVal AYR As System.Drawing.Color, ByVal AZR As System.Drawing.Color, ByVal PYR As System.Drawing.Color, ByVal PZR As System.Drawing.Color, ByVal MaxBoy As Long, ByVal Deger As String)
        ADI = Ad
        Renk_Aktif_Yazi = AYR
        Renk_Aktif_Zemin = AZR
        Renk_Pasif_Yazi = PYR
        Renk_Pasif_Zemin = PZR
        TextBox1.MaxLength = MaxBoy
        ' The text is stored as given and is normalized only on the next LostFocus.
        TextBox1.Text = Deger
    End Sub
    ''' <summary>
    ''' Same as Yukle, but it also stores the form and the focus targets used by the Up, Down and
    ''' Enter keys.
    ''' </summary>
    Sub Yukle2(ByVal Ad As String, ByVal A_Git As Object, ByVal Y_Git As Object, ByVal AYR As System.Drawing.Color, ByVal AZR As System.Drawing.Color, ByVal PYR As System.Drawing.Color, ByVal PZR As System.Drawing.Color, ByVal MaxBoy As Long, ByVal Deger As String, ByRef Tfrm As System.Windows.Forms.Form)
        ADI = Ad
        Renk_Aktif_Yazi = AYR
        Renk_Aktif_Zemin = AZR
        Renk_Pasif_Yazi = PYR
        Renk_Pasif_Zemin = PZR
        TextBox1.MaxLength = MaxBoy
        TextBox1.Text = Deger
        Frm = Tfrm
        ENT_GIT = A_Git
        YUK_GIT = Y_Git
    End Sub
    Sub KeyDown_Time(ByVal veri As System.Windows.Forms.TextBox, ByRef e As System.Windows.Forms.KeyEventArgs)
        Dim kod As Integer
        Dim T As System.DateTime = Nothing
        kod = e.KeyValue
        ' Right moves one step, skipping the colons at indexes 2 and 5; for example, from 1 it
        ' goes to 2 and then 3. The caret cannot pass index 7.
        If kod = Keys.Right And veri.SelectionStart < 7 Then
            veri.SelectionStart = veri.SelectionStart + 1
            If veri.SelectionStart = 2 Then veri.SelectionStart = 3
            If veri.SelectionStart = 5 Then veri.SelectionStart = 6
            veri.SelectionLength = 1
        End If
        ' Left mirrors Right: from 6 it goes to 5 and then 4, and it stops at 0.
        If kod = Keys.Left And veri.SelectionStart >= 1 Then
            veri.SelectionStart = veri.SelectionStart - 1
            If veri.SelectionStart = 5 Then veri.SelectionStart = 4
            If veri.SelectionStart = 2 Then veri.SelectionStart = 1
            veri.SelectionLength = 1
        End If
        ' Every KeyDown is marked handled before xLANNOLIX_KeyDown is raised.
        e.Handled = True
    End Sub
    Sub KeyPress_Time(ByVal veri As System.Windows.Forms.TextBox, ByRef e As System.Windows.Forms.KeyPressEventArgs)
        Dim ascKod As Integer = Asc(e.KeyChar)
        Dim basla, eklenen, sonra As String
        Dim hk As Integer
        ' Digits overwrite the selected character instead of inserting; a digit typed on a colon
        ' only moves the caret past that colon and is discarded.
        If ascKod >= 48 And ascKod <= 57 Then
            If veri.SelectionStart >= 8 Then e.Handled = True : Exit Sub
            If veri.SelectionStart = 2 Then veri.SelectionStart = 3 : e.Handled = True : Exit Sub
            If veri.SelectionStart = 5 Then veri.SelectionStart = 6 : e.Handled = True : Exit Sub

            hk = veri.SelectionStart
            ' For example, with "12:34:56" and the caret at 3, typing 9 gives "12:" & "9" & "4:56"
            ' = "12:94:56".
            basla = Mid(veri.Text, 1, hk)
            eklenen = CStr(Chr(ascKod))
            sonra = Mid(veri.Text, hk + 2, 8)
            veri.Text = basla & eklenen & sonra
            ' The caret is restored because assigning Text moves it.
            veri.SelectionStart = hk


            If veri.SelectionStart < 7 Then
                veri.SelectionStart = veri.SelectionStart + 1
                If veri.SelectionStart = 2 Then veri.SelectionStart = 3
                If veri.SelectionStart = 5 Then veri.SelectionStart = 6
                veri.SelectionLength = 1
            End If

            ' After the last digit the caret stays on index 7, so further digits keep overwriting
            ' the final seconds digit.
            If (veri.SelectionStart) = 7 Then veri.SelectionStart = 7 : veri.SelectionLength = 1
            If (veri.SelectionStart) > 7 Then veri.SelectionStart = 8 : veri.SelectionLength = 1


            e.Handled = True
        End If

        ' Backspace blanks the character under the caret, not the one before it, then steps left
        ' past any colon.
        If ascKod = 8 Then
            hk = veri.SelectionStart
            basla = Mid(veri.Text, 1, hk)
            eklenen = " "
            sonra = Mid(veri.Text, hk + 2, 8)
            veri.Text = basla & eklenen & sonra
            veri.SelectionStart = hk
            If veri.SelectionStart >= 1 Then
                veri.SelectionStart = veri.SelectionStart - 1
                If veri.SelectionStart = 5 Then veri.SelectionStart = 4
                If veri.SelectionStart = 2 Then veri.SelectionStart = 1
                veri.SelectionLength = 1
            End If
            e.Handled = True

        End If
        ' All other characters, letters included, are swallowed, so the mask cannot be broken by
        ' typing.
        e.Handled = True
    End Sub
    Function TText() As String
        Return TextBox1.Text
    End Function
    Private Sub STEXTBOX_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' When no value was set before load, the control shows the value from bririrex.TTAR.SAAT
        ' with ":00" seconds appended.
        If TextBox1.Text = "" Then TextBox1.Text = bririrex.TTAR.SAAT() & ":00"
    End Sub
    Private Sub TextBox1_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.GotFocus
        ' The text is captured before selecting, so Escape returns to the value the box held on
        ' entry.
        ILK_VERI = TextBox1.Text
        TextBox1.BackColor = Renk_Aktif_Zemin
        TextBox1.ForeColor = Renk_Aktif_Yazi
        TextBox1.SelectAll()
        RaiseEvent xLANNOLIX_GotFocus(sender, e)
    End Sub
    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        RaiseEvent xLANNOLIX_TextChanged(sender, e)
    End Sub
    Private Sub TextBox1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        ' The focus call is late-bound and wrapped in Try, so an unset YUK_GIT makes Up do nothing
        ' instead of throwing.
        If e.KeyCode = Keys.Up Then
            e.Handled = True
            Try
                YUK_GIT.FOCUS()
            Catch ex As Exception

            End Try
            e.Handled = True
        End If
        If e.KeyCode = Keys.Down Then

            Try
                ENT_GIT.FOCUS()
            Catch ex As Exception

            End Try
            e.Handled = True
        End If
        ' KeyDown_Time runs after the focus moves and marks every key handled, Up and Down
        ' included.
        KeyDown_Time(TextBox1, e)
        RaiseEvent xLANNOLIX_KeyDown(sender, e)
    End Sub
    Private Sub TextBox1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        ' Escape restores the captured text; KeyPress_Time still runs afterwards and swallows the
        ' key.
        If e.KeyChar = Chr(27) Then TextBox1.Text = ILK_VERI
        If e.KeyChar = Chr(13) Then
            Try
                ENT_GIT.FOCUS()
            Catch ex As Exception

            End Try
            e.Handled = True

        End If
        KeyPress_Time(TextBox1, e)
        RaiseEvent xLANNOLIX_KeyPress(sender, e)
    End Sub
    Private Sub TextBox1_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.LostFocus
        ' Normalizing here means any half-typed or blanked value is turned back into a full
        ' hh:mm:ss or the placeholder before the passive colors show.
        TextBox1.Text = saat_kontrol(TextBox1.Text)
        TextBox1.BackColor = Renk_Pasif_Zemin
        TextBox1.ForeColor = Renk_Pasif_Yazi
        ' Apostrophes are replaced because Deger_Oku wraps the text in single quotes, and a quote
        ' inside would end the literal early.
        TextBox1.Text = TextBox1.Text.Replace("'", "´")
        RaiseEvent xLANNOLIX_LostFocus(sender, e)
    End Sub
    Private Sub TextBox1_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyUp
        RaiseEvent xLANNOLIX_KeyUp(sender, e)
    End Sub
    Private Sub TextBox1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox1.MouseDown
        RaiseEvent xLANNOLIX_MouseDown(sender, e)
    End Sub
End Class
