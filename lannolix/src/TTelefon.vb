' Wraps a MaskedTextBox for phone numbers in one of two layouts, a 10-digit one and a 12-digit one
' with a leading 90, and switches the mask on and off depending on the digit count. Load turns the
' XFormat code into a mask pattern, and Yukle2 then supplies the name, colours, starting text,
' host form and neighbour controls. The X_Text property writes through Ata and reads through Oku.
' Each inner-box event is re-raised as an xLANNOLIX_ event and also forwarded, late-bound, to the
' host form's LANNOLIX_ handler together with ADI. Enter, Up and Down move focus to the ENT_GIT or
' YUK_GIT control.
Imports System
Public Class TTelefon
    ''' <summary>
    ''' These events pass through the inner box's own sender and args, so handlers see MaskText
    ''' rather than this control as sender.
    ''' </summary>
    Public Event xLANNOLIX_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event xLANNOLIX_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event xLANNOLIX_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
    Public Event xLANNOLIX_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
    Public Event xLANNOLIX_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
    Public Event xLANNOLIX_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
    Public Event xLANNOLIX_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
    ''' <summary>
    ''' ENT_GIT and YUK_GIT are late-bound focus targets: Enter and Down go to ENT_GIT, Up goes to
    ''' YUK_GIT; a Nothing target makes FOCUS throw, and that is swallowed.
    ''' </summary>
    Public ENT_GIT As Object
    Public YUK_GIT As Object
    Public Frm As Object
    Public ADI As String = ""
    Public XFormat As String = ""
    Public Renk_Aktif_Yazi As Color = New Color
    Public Renk_Aktif_Zemin As Color = New Color
    Public Renk_Pasif_Yazi As Color = New Color
    Public Renk_Pasif_Zemin As Color = New Color
    ''' <summary>
    ''' Text captured on GotFocus, so that Esc can restore what the user found on entering.
    ''' </summary>
    Public ILK_VERI As String = ""

    Public Property X_Text() As String
        Get
            Dim Geri As String = ""
            Try
                ' Oku yields the underscore placeholder instead of "" for an empty box; only a
                ' thrown exception gives "".
                Geri = Oku()
            Catch Ex As Exception
                Geri = ""
            End Try
            Return Geri
        End Get
        Set(value As String)
            Dim DNew As String = ""
            Try
                ' Ata may clear the mask before returning, so the assignment below stores raw text
                ' when the digit count doesn't fit the layout.
                DNew = Ata(value)
                Me.MaskText.Text = DNew
            Catch Ex As Exception
                Me.MaskText.Text = ""
            End Try

        End Set
    End Property

    ''' <summary>
    ''' Returns the text to store and sets the mask to suit it. Spaces and parentheses are stripped
    ''' and the remaining characters counted: with "(999) 000 00 00", "(532) 123 45 67" becomes
    ''' "5321234567" (10), so the mask is kept and the digits returned; "12345" (5) clears the mask
    ''' and returns the input unchanged. An XFormat that matches neither pattern returns "" and
    ''' leaves the mask alone.
    ''' </summary>
    Private Function Ata(Deger As String) As String
        Dim Geri As String = ""
        Dim Eski_Deger As String = Deger
        Geri = ""


        ' Empty input resets the mask to XFormat, in case an earlier short value had removed it.
        If Deger = "" Then
            MaskText.Mask = XFormat
            Geri = ""
            Return Geri : Exit Function
        End If

        Deger = Deger.Replace(" ", "")
        Deger = Deger.Replace("(", "")
        Deger = Deger.Replace(")", "")

        If Me.XFormat = "90 (999) 000 00 00" Then
            If Not Deger.Length = 12 Then
                MaskText.Mask = ""
                Geri = Eski_Deger : Return Geri : Exit Function

            Else
                MaskText.Mask = XFormat
                Geri = Deger
                Return Geri : Exit Function
            End If
        End If
        If Me.XFormat = "(999) 000 00 00" Then
            If Not Deger.Length = 10 Then
                MaskText.Mask = ""
                Geri = Eski_Deger : Return Geri : Exit Function

            Else
                MaskText.Mask = XFormat
                Geri = Deger
                Return Geri : Exit Function
            End If
        End If
        Return Geri
    End Function

    ''' <summary>
    ''' Public value reader: the underscore prompt form, the space-filled form and "" all count as
    ''' no number. For the 10-digit layout, parentheses are removed but spaces kept, so "(532) 123
    ''' 45 67" gives "532 123 45 67"; the 12-digit layout's text is returned unchanged.
    ''' </summary>
    Public Function Deger_Oku() As String
        Dim Geri As String = ""

        If XFormat = "90 (999) 000 00 00" Then
            If MaskText.Text = "__ (___) ___ __ __" Then
                Geri = ""
                Return Geri : Exit Function
            End If
            If MaskText.Text = "   (   )        " Then
                Geri = ""
                Return Geri : Exit Function
            End If
            If MaskText.Text = "" Then
                Geri = ""
                Return Geri : Exit Function
            End If
            Geri = MaskText.Text
            Return Geri : Exit Function
        End If
        If XFormat = "(999) 000 00 00" Then
            If MaskText.Text = "(___) ___ __ __" Then
                Geri = ""
                Return Geri : Exit Function
            End If
            If MaskText.Text = "(   )        " Then
                Geri = ""
                Return Geri : Exit Function
            End If
            If MaskText.Text = "" Then
                Geri = ""
                Return Geri : Exit Function
            End If
            Geri = MaskText.Text
            Geri = Geri.Replace("(", "")
            Geri = Geri.Replace(")", "")
            Return Geri : Exit Function
        End If
        Return Geri
    End Function

    ''' <summary>
    ''' Same empty checks as Deger_Oku, but an empty box yields the layout's underscore placeholder
    ''' and filled text keeps its parentheses.
    ''' </summary>
    Private Function Oku() As String
        Dim Geri As String = ""
        If XFormat = "90 (999) 000 00 00" Then
            If MaskText.Text = "__ (___) ___ __ __" Then
                Geri = "__ (___) ___ __ __"
                Return Geri : Exit Function
            End If
            If MaskText.Text = "   (   )        " Then
                Geri = "__ (___) ___ __ __"
                Return Geri : Exit Function
            End If
            If MaskText.Text = "" Then
                Geri = "__ (___) ___ __ __"
                Return Geri : Exit Function
            End If
            Geri = MaskText.Text
            Return Geri : Exit Function
        End If
        If XFormat = "(999) 000 00 00" Then
            If MaskText.Text = "(___) ___ __ __" Then
                Geri = "(___) ___ __ __"
                Return Geri : Exit Function
            End If
            If MaskText.Text = "(   )        " Then
                Geri = "(___) ___ __ __"
                Return Geri : Exit Function
            End If
            If MaskText.Text = "" Then
                Geri = "(___) ___ __ __"
                Return Geri : Exit Function
            End If
            Geri = MaskText.Text
            Return Geri : Exit Function
        End If
        Return Geri
    End Function

    ''' <summary>
    ''' The mask is set before the text so Deger is laid into the mask positions. This relies on
    ''' Load having already turned XFormat into a pattern. Tfrm becomes Frm, the late-bound receiver
    ''' of every forwarded event.
    ''' </summary>
    Public Sub Yukle2(ByVal Ad As String, ByVal A_Git As Object, ByVal Y_Git As Object, ByVal AYR As Color, ByVal AZR As Color, ByVal PYR As Color, ByVal PZR As Color, ByVal Deger As String, ByRef Tfrm As Form)
        ADI = Ad
        Renk_Aktif_Yazi = AYR
        Renk_Aktif_Zemin = AZR
        Renk_Pasif_Yazi = PYR
        Renk_Pasif_Zemin = PZR
        MaskText.Mask = XFormat
        MaskText.Text = Deger
        Frm = Tfrm
        ENT_GIT = A_Git
        YUK_GIT = Y_Git
    End Sub

    ''' <summary>
    ''' Switches to the active colours and snapshots the text for Esc.
    ''' </summary>
    Private Sub Metin_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MaskText.GotFocus
        MaskText.BackColor = Renk_Aktif_Zemin
        MaskText.ForeColor = Renk_Aktif_Yazi
        ILK_VERI = MaskText.Text
        RaiseEvent xLANNOLIX_GotFocus(sender, e)
        Try
            ' Frm is late-bound, so the host form must offer LANNOLIX_GotFocus(name, sender, e).
            ' If it does not, or Frm is Nothing, the exception is swallowed. The same applies to
            ' each Frm call below.
            Frm.LANNOLIX_GotFocus(ADI, sender, e)
        Catch Ex As Exception

        End Try
    End Sub

    Public Sub Metin_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MaskText.LostFocus
        MaskText.BackColor = Renk_Pasif_Zemin
        MaskText.ForeColor = Renk_Pasif_Yazi
        ' Apostrophes are swapped for an acute accent before the text is examined.
        MaskText.Text = MaskText.Text.Replace("'", "´")

        Dim Str_A As String
        Str_A = ""
        Str_A = Me.MaskText.Text
        Str_A = Str_A.Replace(" ", "")
        Str_A = Str_A.Replace("(", "")
        Str_A = Str_A.Replace(")", "")

        If Me.XFormat = "90 (999) 000 00 00" Then

            ' A full digit count re-applies the mask, which Ata may have removed, and reloads the
            ' bare digits: "905321234567" (12) becomes "90 (532) 123 45 67". Other counts leave
            ' the text as typed.
            If Str_A.Length = 12 Then
                MaskText.Mask = XFormat
                Me.MaskText.Text = Str_A
            End If
        End If

        If Me.XFormat = "(999) 000 00 00" Then
            If Str_A.Length = 10 Then
                MaskText.Mask = XFormat
                Me.MaskText.Text = Str_A
            End If
        End If

        RaiseEvent xLANNOLIX_LostFocus(sender, e)
        Try
            Frm.LANNOLIX_LostFocus(ADI, sender, e)
        Catch ex As Exception
        End Try
    End Sub

    Public Sub Metin_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles MaskText.KeyPress
        ' Esc (27) puts back the text saved on GotFocus.
        If e.KeyChar = ChrW(27) Then
            MaskText.Text = ILK_VERI
        End If

        ' Enter (13) jumps to ENT_GIT, and Handled stops the box from processing the key itself.
        If e.KeyChar = ChrW(13) Then
            Try
                ENT_GIT.FOCUS()
            Catch ex As Exception
            End Try
            e.Handled = True
        End If

        ' The host and form still receive the key after the Esc and Enter handling above.
        RaiseEvent xLANNOLIX_KeyPress(sender, e)
        Try
            Frm.LANNOLIX_KeyPress(ADI, sender, e)
        Catch ex As Exception
        End Try
    End Sub

    Public Sub Metin_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MaskText.KeyDown
        ' Mono's MaskedTextBox raises no KeyPress, so Esc and Enter take the KeyPress path from here.
        If Type.GetType("Mono.Runtime") IsNot Nothing AndAlso (e.KeyCode = Keys.Escape Or e.KeyCode = Keys.Enter) Then Metin_KeyPress(sender, New KeyPressEventArgs(ChrW(e.KeyCode)))
        ' Up and Down move between fields in the same way as Enter, using the two neighbour
        ' targets.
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
        RaiseEvent xLANNOLIX_KeyDown(sender, e)
        Try
            Frm.LANNOLIX_KeyDown(ADI, sender, e)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Metin_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MaskText.TextChanged
        RaiseEvent xLANNOLIX_TextChanged(sender, e)
        Try
            Frm.LANNOLIX_TextChanged(ADI, sender, e)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Metin_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MaskText.KeyUp
        RaiseEvent xLANNOLIX_KeyUp(sender, e)
        Try
            Frm.LANNOLIX_KeyUp(ADI, sender, e)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Metin_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MaskText.MouseDown
        ' Mouse-down is only re-raised as an event and is not forwarded to Frm.
        RaiseEvent xLANNOLIX_MouseDown(sender, e)
    End Sub

    Private Sub TTelefon_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Maps the XFormat code to a pattern: "UTEL" gives the 12-digit layout, and "KTEL" or any
        ' other value gives the 10-digit one. Ata, Oku, Deger_Oku and LostFocus compare XFormat
        ' with these exact pattern strings, so they depend on this mapping having run.
        If XFormat = "KTEL" Then
            XFormat = "(999) 000 00 00"
        ElseIf XFormat = "UTEL" Then
            XFormat = "90 (999) 000 00 00"
        Else
            XFormat = "(999) 000 00 00"
        End If
        MaskText.Mask = XFormat
    End Sub

    Private Sub MaskText_MaskInputRejected(sender As Object, e As MaskInputRejectedEventArgs) Handles MaskText.MaskInputRejected

    End Sub
End Class
