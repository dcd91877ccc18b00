''' <summary>
''' A user control for entering a date: a text box edited as a fixed ten-character mask, plus a date
''' picker that opens on F2. Yukle or Yukle2 must be called first to set the name, colours, maximum
''' length, initial text and owning form; Yukle2 also sets the focus targets. Each key in the text
''' box runs three steps in order: focus moves for Up, Down or Enter, then the late-bound form
''' callback, then the in-place mask editing. On leaving the box, the text is normalised through
''' tarih_mi and the form is notified. The picker and the text box copy their values to each other.
''' </summary>
Public Class Tbtextbox
    Inherits UserControl
    ''' <summary>
    ''' Late-bound focus targets: only their FOCUS method is called, and a missing target or method
    ''' is ignored by the surrounding Try blocks.
    ''' </summary>
    Public ENT_GIT, YUK_GIT As Object
    ''' <summary>
    ''' Late-bound owner whose LANNOLIX_ methods receive key and focus events; a form without them
    ''' still works because every call is wrapped in Try.
    ''' </summary>
    Public Frm As Object
    ''' <summary>
    ''' Passed as the first argument of every LANNOLIX_ callback, so one form handler can serve
    ''' several of these controls.
    ''' </summary>
    Public ADI As String = ""
    Public Renk_Aktif_Yazi, Renk_Aktif_Zemin, Renk_Pasif_Yazi, Renk_Pasif_Zemin As Color
    Function TText() As String
        Return TextBox1.Text
    End Function
    Function TarihUk() As String
        Return TTAR.TR2UK(TextBox1.Text)
    End Function
    Function TarihTr() As String
        Return TextBox1.Text
    End Function
    ''' <summary>
    ''' Leaves ENT_GIT and YUK_GIT unset, so Up, Down and Enter move no focus unless they are
    ''' assigned elsewhere. MaxBoy is a Long narrowed into the Integer MaxLength.
    ''' </summary>
    Public Sub Yukle(ByVal Ad As String, ByVal AYR As Color, ByVal AZR As Color, ByVal PYR As Color, ByVal PZR As Color, ByVal MaxBoy As Long, ByVal Deger As String, ByRef Tfrm As Form)
        ADI = Ad
        Renk_Aktif_Yazi = AYR : Renk_Aktif_Zemin = AZR : Renk_Pasif_Yazi = PYR : Renk_Pasif_Zemin = PZR
        TextBox1.MaxLength = MaxBoy
        TextBox1.Text = Deger
        Frm = Tfrm
    End Sub
    Public Sub Yukle2(ByVal Ad As String, ByVal A_Git As Object, ByVal Y_Git As Object, ByVal AYR As Color, ByVal AZR As Color, ByVal PYR As Color, ByVal PZR As Color, ByVal MaxBoy As Long, ByVal Deger As String, ByRef Tfrm As Form)
        ADI = Ad
        Renk_Aktif_Yazi = AYR : Renk_Aktif_Zemin = AZR : Renk_Pasif_Yazi = PYR : Renk_Pasif_Zemin = PZR
        TextBox1.MaxLength = MaxBoy
        TextBox1.Text = Deger
        Frm = Tfrm
        ENT_GIT = A_Git
        YUK_GIT = Y_Git
    End Sub

    ''' <summary>
    ''' Returns today's date through TTAR.KTAR when the text fails IsDate or when TTAR.SENE of its
    ''' KTAR form is below 1900 or above 2079; otherwise returns KTAR of the text itself.
    ''' </summary>
    Public Function tarih_mi(ByVal tx As TextBox) As String
        If Not IsDate(tx.Text) Then Return TTAR.KTAR(Date.Now.ToShortDateString.ToString())
        Dim STR As String = TTAR.KTAR(tx.Text)
        If TTAR.SENE(STR) < 1900 Then Return TTAR.KTAR(Date.Now.ToShortDateString.ToString())
        If TTAR.SENE(STR) > 2079 Then Return TTAR.KTAR(Date.Now.ToShortDateString.ToString())
        Return TTAR.KTAR(tx.Text)
    End Function


    ''' <summary>
    ''' Moves a one-character selection over positions 0 to 9, stepping over positions 2 and 5. For
    ''' example, Right from 1 lands on 3, and Left from 3 lands on 1. Every key that reaches here is
    ''' marked handled.
    ''' </summary>
    Public Sub KeyDown_DATE(ByVal veri As TextBox, ByRef e As System.Windows.Forms.KeyEventArgs)
        Dim Kod As Integer = e.KeyValue
        If e.KeyCode = Keys.F2 Then veri.Focus()
        If Kod = 39 And veri.SelectionStart < 9 Then 'SAĞ OK
            veri.SelectionStart += 1
            If veri.SelectionStart = 2 Then veri.SelectionStart = 3
            If veri.SelectionStart = 5 Then veri.SelectionStart = 6
            veri.SelectionLength = 1
        End If
        If Kod = 37 And veri.SelectionStart >= 1 Then 'SOL OK
            veri.SelectionStart -= 1
            If veri.SelectionStart = 5 Then veri.SelectionStart = 4
            If veri.SelectionStart = 2 Then veri.SelectionStart = 1
            veri.SelectionLength = 1
        End If


        e.Handled = True
    End Sub

    ''' <summary>
    ''' Plus and minus ask for a day count; the sign is forced, so "+" followed by -5 still adds
    ''' five days. A count of zero, which Val returns for empty or non-numeric input, changes
    ''' nothing and falls through.
    ''' </summary>
    Public Sub KeyPress_DATE(ByVal veri As TextBox, ByRef e As System.Windows.Forms.KeyPressEventArgs)
        Dim Kod As Integer = Asc(e.KeyChar)
        If Chr(Kod) = "+" Then
            Dim Y As Long = Val(InputBox("Tarihi Kaç Gün Arttırmak İstiyorsunuz ?", "Tarih Arttırımı"))
            If Y <> 0 Then
                If Y < 0 Then Y = Y * -1
                If IsDate(veri.Text) Then veri.Text = DateAdd("d", Y, veri.Text)
                e.Handled = True
                Exit Sub
            End If
        End If
        If Chr(Kod) = "-" Then
            Dim Y As Long = Val(InputBox("Tarihi Kaç Gün Azaltmak İstiyorsunuz ?", "Tarih Azaltımı"))
            If Y <> 0 Then
                If Y > 0 Then Y = Y * -1
                If IsDate(veri.Text) Then veri.Text = DateAdd("d", Y, veri.Text)
                e.Handled = True
                Exit Sub
            End If
        End If


        ' A digit overwrites the character at the cursor. Mid$ is 1-based, so SS+2 skips the old
        ' character. Example: "12.05.2020" with SS=0 and key 3 gives "" & "3" & "2.05.2020" =
        ' "32.05.2020", and the cursor moves to 1. At position 2 or 5 the digit is dropped and the
        ' cursor only steps past that slot.
        If Kod >= 48 And Kod <= 57 Then

            If veri.SelectionStart >= 10 Then e.Handled = True : Exit Sub
            If veri.SelectionStart = 2 Then veri.SelectionStart = 3 : e.Handled = True : Exit Sub
            If veri.SelectionStart = 5 Then veri.SelectionStart = 6 : e.Handled = True : Exit Sub
            Dim SS As Integer = veri.SelectionStart
            Dim Orta_Str As String = Mid$(veri.Text, 1, SS)
            Dim Degis_Str As String = Chr(Kod)
            Dim Son_Str As String = Mid$(veri.Text, SS + 2, 10)
            veri.Text = Orta_Str & Degis_Str & Son_Str
            veri.SelectionStart = SS
            If veri.SelectionStart < 9 Then
                veri.SelectionStart += 1
                If veri.SelectionStart = 2 Then veri.SelectionStart = 3
                If veri.SelectionStart = 5 Then veri.SelectionStart = 6
                veri.SelectionLength = 1
            End If
            If veri.SelectionStart = 9 Then
                veri.SelectionStart = 9 : veri.SelectionLength = 1
            End If
            If veri.SelectionStart > 9 Then
                veri.SelectionStart = 10 : veri.SelectionLength = 1
            End If


            e.Handled = True

        End If


        ' Backspace blanks the character at the cursor, not the one before it, then moves left
        ' while skipping positions 5 and 2.
        If Kod = 8 Then
            Dim SS As Integer = veri.SelectionStart
            Dim Orta_Str As String = Mid$(veri.Text, 1, SS)
            Dim Degis_Str As String = " "
            Dim Son_Str As String = Mid$(veri.Text, SS + 2, 10)
            veri.Text = Orta_Str & Degis_Str & Son_Str

            veri.SelectionStart = SS
            If veri.SelectionStart >= 1 Then
                veri.SelectionStart -= 1
                If veri.SelectionStart = 5 Then veri.SelectionStart = 4
                If veri.SelectionStart = 2 Then veri.SelectionStart = 1
                veri.SelectionLength = 1
            End If

            e.Handled = True


        End If
        ' Every other character is swallowed as well, so typing can only change the text through
        ' digits, backspace, plus and minus.
        e.Handled = True

    End Sub


    ''' <summary>
    ''' Replaces any text that is not a date with TTAR.b; Load does the same.
    ''' </summary>
    Private Sub Ttextbox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        If IsDate(Me.TextBox1.Text) = False Then Me.TextBox1.Text = TTAR.b
    End Sub

    Private Sub TTEXTBOX_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If IsDate(Me.TextBox1.Text) = False Then Me.TextBox1.Text = TTAR.b
    End Sub


    Private Sub TextBox1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.GotFocus
        Me.TextBox1.BackColor = Renk_Aktif_Zemin
        Me.TextBox1.ForeColor = Renk_Aktif_Yazi

    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub

    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        If e.KeyCode = Keys.Up Then
            Try : YUK_GIT.FOCUS() : Catch ex As Exception : End Try
            e.Handled = True
        End If
        If e.KeyCode = Keys.Down Then
            Try : ENT_GIT.FOCUS() : Catch ex As Exception : End Try
            e.Handled = True
        End If
        ' F4 opens the picker's dropdown. Exit Sub skips both the form callback and KeyDown_DATE
        ' for F2.
        If e.KeyCode = Keys.F2 Then DateTimePicker1.Focus() : SendKeys.Send("{F4}") : Exit Sub
        ' The form sees the event before KeyDown_DATE forces Handled to True.
        Try : Frm.LANNOLIX_KeyDown(ADI, sender, e) : Catch ex As Exception : End Try
        KeyDown_DATE(Me.TextBox1, e) : Exit Sub
    End Sub
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        ' Enter still continues to the form callback and to KeyPress_DATE, which swallows the
        ' character afterwards.
        If e.KeyChar = Chr(13) Then
            Try : ENT_GIT.FOCUS() : Catch ex As Exception : End Try
            e.Handled = True
        End If
        Try : Frm.LANNOLIX_KeyPress(ADI, sender, e) : Catch ex As Exception : End Try
        KeyPress_DATE(Me.TextBox1, e)
    End Sub

    Private Sub TextBox1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.LostFocus

        ' Normalising first means the colour change and the form callback both see the corrected
        ' text.
        Me.TextBox1.Text = tarih_mi(Me.TextBox1)

        Me.TextBox1.BackColor = Renk_Pasif_Zemin
        Me.TextBox1.ForeColor = Renk_Pasif_Yazi
        Me.TextBox1.Text = Me.TextBox1.Text.Replace("'", "´")
        Try : Frm.LANNOLIX_LostFocus(ADI, sender, e) : Catch ex As Exception : End Try
    End Sub


    Private Sub DateTimePicker1_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePicker1.CloseUp
        TextBox1.Focus()
    End Sub

    Private Sub DateTimePicker1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DateTimePicker1.MouseDown
        Try
            ' Syncs the picker to the typed date before it opens; if CDate fails, the picker keeps
            ' its previous value.
            DateTimePicker1.Value = CDate(TextBox1.Text)
        Catch ex As Exception

        End Try

    End Sub
    Private Sub DateTimePicker1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePicker1.Validated
        TextBox1.Text = DateTimePicker1.Value.ToShortDateString
    End Sub
    Private Sub DateTimePicker1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePicker1.ValueChanged
        ' Writes the culture-dependent short date format. The empty TextChanged handler means this
        ' write does not feed back into the picker.
        TextBox1.Text = DateTimePicker1.Value.ToShortDateString
    End Sub

End Class
