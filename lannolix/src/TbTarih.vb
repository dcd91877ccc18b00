Imports bririrex
Imports bririrex.TTAR

Partial Public Class TbTarih
    ''' <summary>
    ''' Only Yukle2 sets these. Down and Enter focus ENT_GIT and Up focuses YUK_GIT through a
    ''' late-bound FOCUS call whose exceptions are swallowed, so leaving them Nothing makes those
    ''' keys do nothing.
    ''' </summary>
    Public ENT_GIT As Object
    Public YUK_GIT As Object
    ''' <summary>
    ''' Key and focus-loss handlers call LANNOLIX_KeyDown, LANNOLIX_KeyPress and LANNOLIX_LostFocus
    ''' on this object by late binding, passing ADI so one form method can tell several controls
    ''' apart. A missing method or a Nothing form is ignored by the empty Catch blocks.
    ''' </summary>
    Public Frm As Object
    Public ADI As String = ""
    ''' <summary>
    ''' GotFocus applies the active colors and LostFocus applies the passive ones. Each stays a
    ''' default New Color() until Yukle or Yukle2 supplies a value.
    ''' </summary>
    Public Renk_Aktif_Yazi As Color = New Color()
    Public Renk_Aktif_Zemin As Color = New Color()
    Public Renk_Pasif_Yazi As Color = New Color()
    Public Renk_Pasif_Zemin As Color = New Color()
    ''' <summary>
    ''' The X_ properties reparse the current text on every read, so they reflect edits immediately.
    ''' The S variants return String and the L variants return Long.
    ''' </summary>
    Public ReadOnly Property X_SYil() As String
        Get
            X_SYil = S_SENE(TextBox1.Text)
        End Get
    End Property
    Public ReadOnly Property X_SAy() As String
        Get
            X_SAy = S_AY(TextBox1.Text)
        End Get
    End Property
    Public ReadOnly Property X_SGun() As String
        Get
            X_SGun = S_GUN(TextBox1.Text)
        End Get
    End Property
    Public ReadOnly Property X_LYil() As Long
        Get
            X_LYil = SENE(TextBox1.Text)
        End Get
    End Property
    Public ReadOnly Property X_LAy() As Long
        Get
            X_LAy = AY(TextBox1.Text)
        End Get
    End Property
    Public ReadOnly Property X_LGun() As Long
        Get
            X_LGun = GUN(TextBox1.Text)
        End Get
    End Property
    ''' <summary>
    ''' Adds Gun days to the parsed text and returns the result converted to String, without
    ''' changing TextBox1. If CDate fails, for example on the empty mask, the current text comes
    ''' back unchanged, just as it would for Gun = 0.
    ''' </summary>
    Public Function X_Gun_Ekle(ByVal Gun As Long) As String
        Dim GelenTarih As String = ""
        Dim GidenTarih As String = ""

        GelenTarih = TextBox1.Text
        Try
            GidenTarih = DateAdd(DateInterval.Day, Gun, CDate(TextBox1.Text))
        Catch ex As Exception
            Return TextBox1.Text
        End Try
        Return GidenTarih
    End Function
    Public Sub Deger_Ata(ByVal T As String)

        ' Storing the value through tarih_kontrol shows an invalid or out-of-range string as the
        ' empty mask rather than raw.
        TextBox1.Text = tarih_kontrol(T)
    End Sub
    ''' <summary>
    ''' Returns the bare word NULL for the empty mask; any other text is converted by TTAR.TR2UK and
    ''' wrapped in single quotes.
    ''' </summary>
    Public Function Deger_Oku() As String

        If (TextBox1.Text = "__.__.____") Then
            Deger_Oku = "NULL"
        Else
            Deger_Oku = "'" + TTAR.TR2UK(TextBox1.Text) + "'"
        End If

    End Function
    Public Function TText() As String


        TText = TextBox1.Text
    End Function
    Public Function TarihUk() As String


        TarihUk = TTAR.TR2UK(TextBox1.Text)
    End Function
    Public Function TarihTr() As String


        TarihTr = TextBox1.Text
    End Function
    ''' <summary>
    ''' Leaves ENT_GIT and YUK_GIT untouched; use Yukle2 when Up, Down and Enter should move focus.
    ''' </summary>
    Public Sub Yukle(ByVal Ad As String, ByVal AYR As Color, ByVal AZR As Color, ByVal PYR As Color, ByVal PZR As Color, ByVal MaxBoy As Long, ByVal Deger As String, ByRef Tfrm As Form)
        ADI = Ad
        Renk_Aktif_Yazi = AYR
        Renk_Aktif_Zemin = AZR
        Renk_Pasif_Yazi = PYR
        Renk_Pasif_Zemin = PZR
        TextBox1.MaxLength = MaxBoy
        TextBox1.Text = Deger
        Frm = Tfrm

    End Sub
    Public Sub Yukle2(ByVal Ad As String, ByVal A_Git As Object, ByVal Y_Git As Object, ByVal AYR As Color, ByVal AZR As Color, ByVal PYR As Color, ByVal PZR As Color, ByVal MaxBoy As Long, ByVal Deger As String, ByRef Tfrm As Form)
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
    ''' tarih_mi and tarih_kontrol apply the same check, one to a TextBox's text and one to a
    ''' string. The value is rejected if IsDate fails; otherwise it is formatted with TTAR.KTAR and
    ''' rejected if SENE of that result is below 1900 or above 2079.
    ''' </summary>
    Public Function tarih_mi(ByVal tx As TextBox) As String
        If IsDate(tx.Text) = False Then
            tarih_mi = "__.__.____"
        Else
            tarih_mi = TTAR.KTAR(tx.Text)
            If SENE(tarih_mi) < 1900 Then
                tarih_mi = "__.__.____"
            Else
                If SENE(tarih_mi) > 2079 Then
                    tarih_mi = "__.__.____"
                Else
                    tarih_mi = TTAR.KTAR(tx.Text)
                End If
            End If
        End If
    End Function
    Public Function tarih_kontrol(ByVal tx As String) As String
        If IsDate(tx) = False Then
            tarih_kontrol = "__.__.____"
        Else
            tarih_kontrol = TTAR.KTAR(tx)
            If SENE(tarih_kontrol) < 1900 Then
                tarih_kontrol = "__.__.____"
            Else
                If SENE(tarih_kontrol) > 2079 Then
                    tarih_kontrol = "__.__.____"
                Else
                    tarih_kontrol = TTAR.KTAR(tx)
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Moves the caret one cell within the mask, skipping the separator indexes 2 and 5, and
    ''' selects one character so the next digit overwrites it.
    ''' </summary>
    Public Sub KeyDown_DATE(ByVal veri As TextBox, ByRef e As System.Windows.Forms.KeyEventArgs)
        Dim key As Integer
        key = e.KeyValue

        If (e.KeyCode = Keys.F2) Then
            veri.Focus()
        End If

        ' Right acts only while the caret is before index 9. For example, from 1 it becomes 2, a
        ' dot, so it jumps to 3.
        If (key = Keys.Right) And (veri.SelectionStart < 9) Then

            veri.SelectionStart = veri.SelectionStart + 1

            If veri.SelectionStart = 2 Then veri.SelectionStart = 3
            If veri.SelectionStart = 5 Then veri.SelectionStart = 6
            veri.SelectionLength = 1

        End If


        ' Left mirrors this: from 6 it becomes 5 and jumps to 4, and from 3 it becomes 2 and jumps
        ' to 1.
        If (key = Keys.Left) And (veri.SelectionStart >= 1) Then

            veri.SelectionStart = veri.SelectionStart - 1
            If veri.SelectionStart = 5 Then veri.SelectionStart = 4
            If veri.SelectionStart = 2 Then veri.SelectionStart = 1

            veri.SelectionLength = 1

        End If
        ' Marking the key handled stops the TextBox's own caret movement from running after this
        ' one.
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Overwrites rather than inserts, so the text keeps its ten-character length. When the current
    ''' text passes tarih_mi, plus and minus prompt for a day count.
    ''' </summary>
    Public Sub KeyPress_DATE(ByVal veri As TextBox, ByRef e As System.Windows.Forms.KeyPressEventArgs)

        Dim ch As Integer
        Dim onceki, ayni, sonraki As String
        Dim pos As Integer
        Dim ARTTIRILACAK_GUN As Long
        ch = Asc(e.KeyChar)

        If tarih_mi(TextBox1) <> "__.__.____" Then
            If Chr(ch) = "+" Then
                ' Val returns 0 for a blank or non-numeric answer, which leaves the date alone;
                ' the key is then swallowed by the last line. The sign is forced positive here and
                ' negative for minus, so answering -5 after + still adds 5 days.
                ARTTIRILACAK_GUN = Val(InputBox("Tarihi Kaç Gün Arttırmak İstiyorsunuz ?", "Tarih Arttırımı"))
                If ARTTIRILACAK_GUN <> 0 Then
                    If ARTTIRILACAK_GUN < 0 Then
                        ARTTIRILACAK_GUN = ARTTIRILACAK_GUN * -1
                    End If
                    veri.Text = DateAdd("d", ARTTIRILACAK_GUN, veri.Text)
                    e.Handled = True
                    Exit Sub
                End If
            End If

            If Chr(ch) = "-" Then
                ARTTIRILACAK_GUN = Val(InputBox("Tarihi Kaç Gün Azaltmak İstiyorsunuz ?", "Tarih Azaltımı"))
                If ARTTIRILACAK_GUN <> 0 Then
                    If ARTTIRILACAK_GUN > 0 Then
                        ARTTIRILACAK_GUN = ARTTIRILACAK_GUN * -1
                    End If
                    veri.Text = DateAdd("d", ARTTIRILACAK_GUN, veri.Text)
                    e.Handled = True

                    Exit Sub


                End If
            End If
        End If

        ' Character codes 48 to 57 are digits. A digit typed on a separator cell only moves the
        ' caret past it and is dropped, and one typed at index 10 or later is ignored.
        If ((ch >= 48) And (ch <= 57)) Then

            If (veri.SelectionStart >= 10) Then
                e.Handled = True
                Exit Sub
            End If

            If (veri.SelectionStart = 2) Then
                veri.SelectionStart = 3
                e.Handled = True
                Exit Sub
            End If

            If (veri.SelectionStart = 5) Then
                veri.SelectionStart = 6
                e.Handled = True
                Exit Sub
            End If

            pos = veri.SelectionStart

            ' Mid is 1-based, so onceki is the first pos characters and sonraki starts just after
            ' the character at index pos, which gets replaced. For example, "__.__.____" with pos
            ' 0 and key 1 gives "1_.__.____".
            onceki = Mid(veri.Text, 1, pos)
            ayni = Chr(ch)
            sonraki = Mid(veri.Text, pos + 2, 10)

            veri.Text = onceki + ayni + sonraki


            ' Assigning Text resets the caret, so it is put back at pos before advancing. From pos
            ' 1 it advances to 2 and skips to 3.
            veri.SelectionStart = pos

            If (veri.SelectionStart < 9) Then

                veri.SelectionStart = veri.SelectionStart + 1

                If veri.SelectionStart = 2 Then veri.SelectionStart = 3
                If veri.SelectionStart = 5 Then veri.SelectionStart = 6
                veri.SelectionLength = 1

            End If

            ' Once the caret reaches the year's last digit it stays at 9, or is clamped to 10,
            ' with a one-character selection.
            If (veri.SelectionStart = 9) Then

                veri.SelectionStart = 9
                veri.SelectionLength = 1

            End If

            If (veri.SelectionStart > 9) Then

                veri.SelectionStart = 10
                veri.SelectionLength = 1

            End If

            e.Handled = True

        End If

        ' Backspace writes a space over the character at the caret and steps left with the same
        ' separator skipping. For example, at pos 4 the fifth character becomes a space and the
        ' caret moves to 3.
        If (ch = 8) Then

            pos = veri.SelectionStart

            onceki = Mid(veri.Text, 1, pos)
            ayni = " "
            sonraki = Mid(veri.Text, pos + 2, 10)

            veri.Text = onceki + ayni + sonraki


            veri.SelectionStart = pos

            If (veri.SelectionStart >= 1) Then

                veri.SelectionStart = veri.SelectionStart - 1

                If veri.SelectionStart = 5 Then veri.SelectionStart = 4
                If veri.SelectionStart = 2 Then veri.SelectionStart = 1

                veri.SelectionLength = 1

            End If

            e.Handled = True

        End If
        ' Every key is marked handled, so the TextBox never applies keystrokes itself; only the
        ' edits above reach the text.
        e.Handled = True
    End Sub
    Private Sub Ttextbox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        TextBox1.Text = tarih_mi(TextBox1)
    End Sub
    ''' <summary>
    ''' Load and Click both normalise whatever text is present through tarih_mi.
    ''' </summary>
    Private Sub TTEXTBOX_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TextBox1.Text = tarih_mi(TextBox1)
    End Sub
    Private Sub TextBox1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.GotFocus
        TextBox1.BackColor = Renk_Aktif_Zemin
        TextBox1.ForeColor = Renk_Aktif_Yazi
        RaiseEvent xLANNOLIX_GotFocus(sender, e)
    End Sub

    ''' <summary>
    ''' Each xLANNOLIX event re-raises the matching TextBox1 event with TextBox1 as sender.
    ''' </summary>
    Public Event xLANNOLIX_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Public Event xLANNOLIX_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Public Event xLANNOLIX_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    Public Event xLANNOLIX_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
    Public Event xLANNOLIX_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    Public Event xLANNOLIX_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Public Event xLANNOLIX_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event xLANNOLIX_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

        RaiseEvent xLANNOLIX_TextChanged(sender, e)
    End Sub
    ''' <summary>
    ''' Up and Down move focus but still fall through to the forwarding and caret logic below.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        If e.KeyCode = Keys.Up Then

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

        ' F2 moves focus to the picker, seeds it from the text when that parses, and sends F4 so
        ' its calendar drops open. F2 is then not forwarded to subscribers or Frm.
        If e.KeyCode = Keys.F2 Then
            DateTimePicker1.Focus()
            Try
                DateTimePicker1.Value = CDate(TextBox1.Text)
            Catch ex As Exception

            End Try
            SendKeys.Send("{F4}")

        Else


            ' Subscribers and Frm see the key before KeyDown_DATE sets Handled, so they can
            ' inspect or change e first.
            RaiseEvent xLANNOLIX_KeyDown(sender, e)
            Try
                Frm.LANNOLIX_KeyDown(Me.ADI, sender, e)
            Catch ex As Exception

            End Try

            KeyDown_DATE(TextBox1, e)

        End If


    End Sub
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        ' Enter moves focus to ENT_GIT, and the key still passes through the forwarding and
        ' KeyPress_DATE below.
        If e.KeyChar = Chr(13) Then
            Try
                ENT_GIT.FOCUS()
            Catch ex As Exception

            End Try
            e.Handled = True
        End If

        RaiseEvent xLANNOLIX_KeyPress(sender, e)
        Try
            Frm.LANNOLIX_KeyPress(Me.ADI, sender, e)
        Catch ex As Exception

        End Try
        KeyPress_DATE(TextBox1, e)

    End Sub
    Private Sub TextBox1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.LostFocus
        ' The text is normalised first, then any apostrophe becomes ´; the event and
        ' Frm.LANNOLIX_LostFocus see the final text and passive colors.
        TextBox1.Text = tarih_mi(TextBox1)
        TextBox1.BackColor = Renk_Pasif_Zemin
        TextBox1.ForeColor = Renk_Pasif_Yazi
        TextBox1.Text = TextBox1.Text.Replace("'", "´")
        RaiseEvent xLANNOLIX_LostFocus(sender, e)
        Try
            Frm.LANNOLIX_LostFocus(Me.ADI, sender, e)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returning focus to TextBox1 makes GotFocus reapply the active colors.
    ''' </summary>
    Private Sub DateTimePicker1_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePicker1.CloseUp
        TextBox1.Focus()
    End Sub

    ''' <summary>
    ''' MouseDown and ValueChanged copy the picker's value into the text as ToShortDateString, which
    ''' follows the current culture's short date format. MouseMove goes the other way, reseeding the
    ''' picker whenever the text parses.
    ''' </summary>
    Private Sub DateTimePicker1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DateTimePicker1.MouseDown

        TextBox1.Text = DateTimePicker1.Value.ToShortDateString
    End Sub

    Private Sub DateTimePicker1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DateTimePicker1.MouseMove

        Try
            DateTimePicker1.Value = CDate(TextBox1.Text)
        Catch ex As Exception

        End Try


    End Sub

    Private Sub DateTimePicker1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePicker1.ValueChanged
        TextBox1.Text = DateTimePicker1.Value.ToShortDateString
    End Sub

    ''' <summary>
    ''' The remaining TextBox1 handlers only forward their event.
    ''' </summary>
    Private Sub TextBox1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyUp
        RaiseEvent xLANNOLIX_KeyUp(sender, e)
    End Sub

    Private Sub TextBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox1.MouseDown
        RaiseEvent xLANNOLIX_MouseDown(sender, e)
    End Sub

    Private Sub TextBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox1.MouseUp
        RaiseEvent xLANNOLIX_MouseUp(sender, e)
    End Sub
End Class
