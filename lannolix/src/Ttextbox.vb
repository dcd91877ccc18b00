''' <summary>
''' A reusable date-entry box that wraps TextBox1 and keeps its text in a fixed dd.mm.yyyy layout,
''' edited one character at a time in overwrite mode. The host calls Yukle or Yukle2 to set the
''' name, focus colours, maximum length, starting text and owning form. Yukle2 also sets the
''' controls that Enter, Down and Up move focus to. Each key goes first to the navigation checks,
''' then to the xLANNOLIX events, then late-bound to the host form's LANNOLIX_ handlers, and last to
''' KeyDown_DATE or KeyPress_DATE, which mark it handled. On leaving the box, the text is replaced
''' with today's date when it is not a valid date or its year is out of range.
''' </summary>
Public Class Ttextbox
    ''' <summary>
    ''' Focus targets are held as Object so any control can be given. FOCUS is called late-bound,
    ''' and a Try in the key handlers ignores the call when the target is Nothing or has no such
    ''' method.
    ''' </summary>
    Public ENT_GIT As Object
    Public YUK_GIT As Object
    ''' <summary>
    ''' Host form whose LANNOLIX_KeyDown, LANNOLIX_KeyPress and LANNOLIX_LostFocus are called
    ''' late-bound, with ADI as the first argument.
    ''' </summary>
    Public Frm As Object
    Public ADI As String = ""
    ''' <summary>
    ''' GotFocus applies the Aktif pair and LostFocus applies the Pasif pair. These stay at the
    ''' default Color value until Yukle or Yukle2 sets them.
    ''' </summary>
    Public Renk_Aktif_Yazi As Drawing.Color
    Public Renk_Aktif_Zemin As Drawing.Color
    Public Renk_Pasif_Yazi As Drawing.Color
    Public Renk_Pasif_Zemin As Drawing.Color
    Function TText() As String
        Return TextBox1.Text
    End Function
    ''' <summary>
    ''' Only this getter converts the text, through TTAR.TR2UK. TText and TarihTr both return the
    ''' raw text.
    ''' </summary>
    Function TarihUk() As String
        Return TTAR.TR2UK(TextBox1.Text)
    End Function
    Function TarihTr() As String
        Return TextBox1.Text
    End Function
    Public Sub Yukle(ByVal Ad As String, ByVal AYR As Drawing.Color, ByVal AZR As Drawing.Color, ByVal PYR As Drawing.Color, ByVal PZR As Drawing.Color, ByVal MaxBoy As Long, ByVal Deger As String, ByRef Tfrm As System.Windows.Forms.Form)
        ADI = Ad
        Renk_Aktif_Yazi = AYR
        Renk_Aktif_Zemin = AZR
        Renk_Pasif_Yazi = PYR
        Renk_Pasif_Zemin = PZR
        TextBox1.MaxLength = MaxBoy
        TextBox1.Text = Deger
        Frm = Tfrm
    End Sub
    ''' <summary>
    ''' Does what Yukle does and also sets the two focus targets. After Yukle alone, ENT_GIT and
    ''' YUK_GIT stay Nothing, so Enter, Up and Down move focus nowhere.
    ''' </summary>
    Public Sub Yukle2(ByVal Ad As String, ByVal A_Git As Object, ByVal Y_Git As Object, ByVal AYR As Drawing.Color, ByVal AZR As Drawing.Color, ByVal PYR As Drawing.Color, ByVal PZR As Drawing.Color, ByVal MaxBoy As Long, ByVal Deger As String, ByRef Tfrm As System.Windows.Forms.Form)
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
    ''' <summary>
    ''' Returns TTAR.KTAR of today's short date when the text is not a date, or when TTAR.SENE of
    ''' its KTAR form is below 1900 or above 2079. Otherwise it returns TTAR.KTAR of the text, so
    ''' every result passes through KTAR.
    ''' </summary>
    Function tarih_mi(ByVal tx As TextBox) As String
        Dim girilenTarih As String
        If IsDate(tx.Text) = False Then
            Return TTAR.KTAR(Date.Now.ToShortDateString.ToString)
        End If
        girilenTarih = TTAR.KTAR(tx.Text)
        If TTAR.SENE(girilenTarih) < 1900 Then
            Return TTAR.KTAR(Date.Now.ToShortDateString.ToString)
        End If
        If TTAR.SENE(girilenTarih) > 2079 Then
            Return TTAR.KTAR(Date.Now.ToShortDateString.ToString)
        End If
        Return TTAR.KTAR(tx.Text)
    End Function
    ''' <summary>
    ''' Right arrow (39) moves the caret right only while it is below 9, and left arrow (37) moves
    ''' it left only from 1 or more. Both skip the dots at 2 and 5 and select one character.
    ''' e.Handled is set for every key, and F2 just refocuses the box.
    ''' </summary>
    Public Sub KeyDown_DATE(ByVal veri As TextBox, ByRef e As System.Windows.Forms.KeyEventArgs)
        Dim Kod As Integer
        Kod = e.KeyValue
        If e.KeyCode = Windows.Forms.Keys.F2 Then veri.Focus()
        ' Example: a caret at 4 becomes 5, which is a dot, so it lands on 6, the first year digit.
        If Kod = 39 And veri.SelectionStart < 9 Then
            veri.SelectionStart = veri.SelectionStart + 1
            If veri.SelectionStart = 2 Then
                veri.SelectionStart = 3
            End If
            If veri.SelectionStart = 5 Then
                veri.SelectionStart = 6
            End If
            veri.SelectionLength = 1
        End If
        'sag ok
        If Kod = 37 And veri.SelectionStart >= 1 Then
            ' Example: a caret at 6 becomes 5, a dot, so it lands on 4, the last month digit.
            veri.SelectionStart = veri.SelectionStart - 1
            If veri.SelectionStart = 5 Then
                veri.SelectionStart = 4
            End If
            If veri.SelectionStart = 2 Then
                veri.SelectionStart = 1
            End If
            veri.SelectionLength = 1
        End If
        'sol ok
        e.Handled = True
    End Sub
    Public Sub KeyPress_DATE(ByVal veri As TextBox, ByRef e As System.Windows.Forms.KeyPressEventArgs)
        Dim Kod As Integer
        Dim S As String
        Dim Sonra As String
        Dim Onc As String
        Dim Gun_art As Long
        ' Only +, -, the digits 48 to 57 and backspace 8 change the text. Any other character
        ' falls through to the final e.Handled and is dropped, and so does a + or - whose prompt
        ' gave 0.
        Kod = Asc(e.KeyChar)
        If Chr(Kod) = "+" Then
            Gun_art = Val(InputBox("Tarihi Kaç Gün Arttırmak İstiyorsunuz ?", "Tarih Arttırımı"))
            ' Val gives 0 for an empty or non-numeric reply, so cancelling the prompt leaves the
            ' date unchanged.
            If Gun_art <> 0 Then
                ' The key sets the sign, not the reply: + followed by a reply of -3 still adds 3
                ' days.
                If Gun_art < 0 Then
                    Gun_art = Gun_art * -1
                End If
                ' DateAdd returns a Date, which is turned back into text implicitly. Text that is
                ' not a date is left as it is.
                If IsDate(veri.Text) Then veri.Text = DateAdd("d", Gun_art, veri.Text)
                e.Handled = True
                Exit Sub
            End If
        End If
        If Chr(Kod) = "-" Then
            Gun_art = Val(InputBox("Tarihi Kaç Gün Azaltmak İstiyorsunuz ?", "Tarih Azaltımı"))
            If Gun_art <> 0 Then
                If Gun_art > 0 Then
                    Gun_art = Gun_art * -1
                End If
                If IsDate(veri.Text) Then veri.Text = DateAdd("d", Gun_art, veri.Text)
                e.Handled = True
                Exit Sub
            End If
        End If
        'inputbox penceresini cagýrýr...
        If Kod >= 48 And Kod <= 57 Then
            ' Index 10 is past the last year digit, so no digit is written there.
            If veri.SelectionStart >= 10 Then
                e.Handled = True
                Exit Sub
            End If
            ' A digit typed on a dot is not written. The caret only moves past the dot, and the
            ' key is lost.
            If veri.SelectionStart = 2 Then
                veri.SelectionStart = 3
                e.Handled = True
                Exit Sub
            End If
            If veri.SelectionStart = 5 Then
                veri.SelectionStart = 6
                e.Handled = True
                Exit Sub
            End If
            'aradaki noktalira atlariyor...
            Dim Secim As Integer = veri.SelectionStart
            ' Mid is 1-based, so Onc keeps indexes 0 to Secim-1 and Sonra starts after the
            ' character at Secim. Example: "12.05.2024" with the caret at 3 and key 7 gives
            ' "12.75.2024", and the caret then moves to 4.
            Onc = Mid(veri.Text, 1, Secim)
            S = Chr(Kod)
            Sonra = Mid(veri.Text, Secim + 2, 10)
            veri.Text = Onc & S & Sonra
            ' Assigning Text resets the caret, so the saved position is restored before stepping
            ' right.
            veri.SelectionStart = Secim
            'burasi yaziyoru ve bir saga atliyor
            If veri.SelectionStart < 9 Then
                veri.SelectionStart = veri.SelectionStart + 1
                If veri.SelectionStart = 2 Then
                    veri.SelectionStart = 3
                End If
                If veri.SelectionStart = 5 Then
                    veri.SelectionStart = 6
                End If
                veri.SelectionLength = 1
            End If
            ' At caret 9, the last year digit, the caret stays put and the next digit overwrites
            ' that digit again.
            If veri.SelectionStart = 9 Then
                veri.SelectionStart = 9
                veri.SelectionLength = 1
            End If
            If veri.SelectionStart > 9 Then
                veri.SelectionStart = 10
                veri.SelectionLength = 1
            End If
            e.Handled = True
        End If
        ' 0...9 arasini deger alir ve yerine cikti verir...
        If Kod = 8 Then
            Dim Secim As Integer = veri.SelectionStart
            ' Backspace blanks the character under the caret, not the one before it, then steps
            ' left past any dot. Example: "12.05.2024" with the caret at 4 gives "12.0 .2024" with
            ' the caret at 3.
            Onc = Mid(veri.Text, 1, Secim)
            S = " "
            Sonra = Mid(veri.Text, Secim + 2, 10)
            veri.Text = Onc & S & Sonra
            veri.SelectionStart = Secim
            If veri.SelectionStart >= 1 Then
                veri.SelectionStart = veri.SelectionStart - 1
                If veri.SelectionStart = 5 Then
                    veri.SelectionStart = 4
                End If
                If veri.SelectionStart = 2 Then
                    veri.SelectionStart = 1
                End If
                veri.SelectionLength = 1
            End If
            e.Handled = True
        End If
        'backspace' siliyorum..
        e.Handled = True
    End Sub
    Private Sub Ttextbox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        If IsDate(TextBox1.Text) = False Then
            ' Both the control's Load and Click replace non-date text with TTAR.b.
            TextBox1.Text = TTAR.b
            Exit Sub
        End If
    End Sub

    Private Sub TTEXTBOX_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If IsDate(TextBox1.Text) = False Then
            TextBox1.Text = TTAR.b
            Exit Sub
        End If
    End Sub
    ' Textbox içindeki Tarih deðiþkenin etrafýný tamamen saran kod... 

    ' deðiþkenleri tarih... (gg.aa.yyyy)
    Private Sub TextBox1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.GotFocus
        TextBox1.BackColor = Renk_Aktif_Zemin
        TextBox1.ForeColor = Renk_Aktif_Yazi
        ' Handlers of these events receive TextBox1 as sender, not this control.
        RaiseEvent xLANNOLIX_GotFocus(sender, e)
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        RaiseEvent xLANNOLIX_TextChanged(sender, e)
    End Sub

    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown

        If e.KeyCode = Windows.Forms.Keys.Up Then
            ' Handled is set even when the focus call fails.
            Try : YUK_GIT.FOCUS() : Catch ex As Exception : End Try
            e.Handled = True
        End If
        If e.KeyCode = Windows.Forms.Keys.Down Then
            Try : ENT_GIT.FOCUS() : Catch ex As Exception : End Try
            e.Handled = True
        End If

        RaiseEvent xLANNOLIX_KeyDown(sender, e)
        ' Frm is Object, so this call is late-bound. The Try drops the call when the host form has
        ' no LANNOLIX_KeyDown. ADI tells the host which box sent the key.
        Try : Frm.LANNOLIX_KeyDown(ADI, sender, e) : Catch ex As Exception : End Try
        ' Runs after the events and the host call, so those see e.Handled as the arrow checks left
        ' it. KeyDown_DATE then sets it for every key.
        KeyDown_DATE(TextBox1, e)
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress

        ' Enter (13) moves focus to ENT_GIT, and KeyPress_DATE later drops the character.
        If e.KeyChar = ChrW(13) Then
            Try : ENT_GIT.FOCUS() : Catch ex As Exception : End Try
            e.Handled = True
        End If

        RaiseEvent xLANNOLIX_KeyPress(sender, e)
        Try : Frm.LANNOLIX_KeyPress(ADI, sender, e) : Catch ex As Exception : End Try
        KeyPress_DATE(TextBox1, e)
    End Sub

    Private Sub TextBox1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.LostFocus
        ' The date check runs before the colour change and the apostrophe swap, so the swap acts
        ' on the checked text. Each Text assignment raises TextChanged.
        TextBox1.Text = tarih_mi(TextBox1)
        TextBox1.BackColor = Renk_Pasif_Zemin
        TextBox1.ForeColor = Renk_Pasif_Yazi
        ' Replaces each apostrophe (character 39) with an acute accent.
        TextBox1.Text = TextBox1.Text.Replace(Chr(39), "´")
        RaiseEvent xLANNOLIX_LostFocus(sender, e)
        Try : Frm.LANNOLIX_LostFocus(ADI, sender, e) : Catch ex As Exception : End Try
    End Sub


    Private Sub TextBox1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyUp
        RaiseEvent xLANNOLIX_KeyUp(sender, e)
    End Sub

    Private Sub TextBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox1.MouseDown
        RaiseEvent xLANNOLIX_MouseDown(sender, e)
    End Sub

    Public Event xLANNOLIX_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event xLANNOLIX_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event xLANNOLIX_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    Public Event xLANNOLIX_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
    Public Event xLANNOLIX_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    Public Event xLANNOLIX_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event xLANNOLIX_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
End Class
