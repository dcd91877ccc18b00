''' <summary>
''' A drop-down style picker: the user ticks entries in CheckedListBox1, and the ticked names are
''' mirrored into an outside TextBox TX as a comma-separated list, or as "Tümü"/"Hiçbiri" after the
''' check-all and clear-all buttons. Each item's text holds an ID in its first four characters and a
''' name from the sixth character on; Oku splits these and X_Val turns the ID into a number.
''' Ticking, clicking or changing the selection rebuilds TX through Yenile and raises XX_OLAY.
''' Typing in TextBox2 runs BUL, which selects the first matching name and so takes the same
''' selection path. The form hides itself whenever it is deactivated.
''' </summary>
Public Class CBForm

    ''' <summary>
    ''' Assigned by the form's owner; the button handlers write to it with no guard, so it must be
    ''' set before they run.
    ''' </summary>
    Public TX As TextBox
    ''' <summary>
    ''' Names are always read from the sixth character whatever this width is, so the fifth
    ''' character acts as a separator.
    ''' </summary>
    Public Const ID_LEN As Integer = 4

    ''' <summary>
    ''' Index of the item whose tick is changing inside ItemCheck, and -1 at other times;
    ''' m_YeniSecim holds that item's new tick for Yenile.
    ''' </summary>
    Private m_DegisenIdx As Integer = -1
    Private m_YeniSecim As Boolean = False

    ''' <summary>
    ''' ID is the parsed item ID and AD the name part; SEC is the new tick in ItemCheck but the
    ''' selection state in the other two handlers.
    ''' </summary>
    Public Event XX_OLAY(ByVal ID As Long, ByVal AD As String, ByVal SEC As Boolean)

    ''' <summary>
    ''' Leading zeros are blanked one by one until the first other character, then the rest is
    ''' trimmed and read with Val; for example "0042" becomes "  42" and returns 42.
    ''' </summary>
    Public Function X_Val(ByVal G As String) As Long
        '===============================================================================
        'strYazi İçinden baştaki 0 ları atarak sayı döndürür.
        '===============================================================================

        Dim m_strKar As String = ""
        Dim X As Integer = 0
        Dim Arr() As Char

        m_strKar = Trim(G)
        If m_strKar = "" Then Return 0

        Arr = m_strKar.ToCharArray()
        For X = 0 To Arr.GetUpperBound(0)
            If Arr(X) = "0" Then
                Arr(X) = " "
            Else
                m_strKar = New String(Arr)
                m_strKar = Trim(m_strKar)
                Return Val(m_strKar)
            End If
        Next

        m_strKar = Arr.ToString
        m_strKar = Trim(m_strKar)
        Return Val(m_strKar)
    End Function

    Private Sub CBForm_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        Me.Visible = False
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim X As Integer = 0

        For X = 0 To CheckedListBox1.Items.Count - 1
            CheckedListBox1.SetItemChecked(X, True)
        Next
        ' Each SetItemChecked above raises ItemCheck, which rebuilds TX from the ticks, so the
        ' summary word is written only after the loop.
        TX.Text = "Tümü"
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim X As Integer = 0

        For X = 0 To CheckedListBox1.Items.Count - 1
            CheckedListBox1.SetItemChecked(X, False)
        Next
        TX.Text = "Hiçbiri"
    End Sub

    ''' <summary>
    ''' If "%" appears anywhere, every "%" is removed and the rest may match anywhere in the name
    ''' part; without it the text must match the start of the name. Only the first hit is selected,
    ''' which raises SelectedIndexChanged; with no hit the selection stays and False is returned.
    ''' </summary>
    Public Function BUL(ByVal Veri As String) As Boolean
        Dim Y As Integer = 0
        Dim TMS As String = ""
        Dim DevamEt As Boolean = False
        Dim VER As String = ""
        VER = Veri

        If InStr(VER, "%", CompareMethod.Binary) > 0 Then
            VER = VER.Replace("%", "")
            For Y = 0 To CheckedListBox1.Items.Count - 1
                TMS = CheckedListBox1.GetItemText(CheckedListBox1.Items(Y)).ToString
                TMS = Mid(TMS, 6, Len(TMS))

                If InStr(TMS, VER, CompareMethod.Binary) > 0 Then
                    DevamEt = True
                    CheckedListBox1.SelectedIndex = Y
                    Exit For
                End If
            Next
        Else
            For Y = 0 To CheckedListBox1.Items.Count - 1
                TMS = CheckedListBox1.GetItemText(CheckedListBox1.Items(Y)).ToString
                TMS = Mid(TMS, 6, Len(TMS))

                ' Empty search text matches the first item, since a zero-length Mid equals it.
                If Mid(TMS, 1, Len(Veri)) = Veri Then
                    DevamEt = True
                    CheckedListBox1.SelectedIndex = Y
                    Exit For
                End If
            Next
        End If

        Return DevamEt
    End Function

    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged
        BUL(TextBox2.Text)
    End Sub

    ''' <summary>
    ''' Splits "0042 Ankara" into ID "0042" (first ID_LEN characters, trimmed) and AD "Ankara" (from
    ''' the sixth). The selector is case-insensitive, and any value other than "ID" returns the
    ''' name.
    ''' </summary>
    Private Function Oku(ByVal V As String, ByVal AD_ID As String) As String
        Dim AD As String = ""
        Dim ID As String = ""
        Dim dUDeger As String = ""

        ID = Trim(Mid(V, 1, ID_LEN))
        AD = Trim(Mid(V, 6, Len(V)))
        dUDeger = AD
        If UCase(AD_ID) = "AD" Then
            dUDeger = AD
        ElseIf UCase(AD_ID) = "ID" Then
            dUDeger = ID
        Else
        End If
        Return dUDeger
    End Function

    Public Sub Yenile()
        Try
            Dim X As Integer = 0
            Dim TMS As String = ""

            X = 0
            TMS = ""
            TX.Text = ""
            For X = 0 To CheckedListBox1.Items.Count - 1
                TMS = CheckedListBox1.GetItemText(CheckedListBox1.Items(X)).ToString

                ' During ItemCheck the changing item still reports its old tick, so its new one
                ' comes from m_YeniSecim.
                If If(X = m_DegisenIdx, m_YeniSecim, CheckedListBox1.GetItemChecked(X)) = True Then
                    If TX.Text = "" Then
                        TX.Text = Oku(TMS, "AD")
                    Else
                        TX.Text = TX.Text & ", " & Oku(TMS, "AD")
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' ItemCheck fires before the check state changes, so this rebuild takes the changing item's
    ''' tick from e.NewValue; the MouseClick rebuild follows with the new ones.
    ''' </summary>
    Private Sub CheckedListBox1_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles CheckedListBox1.ItemCheck
        m_DegisenIdx = e.Index
        m_YeniSecim = (e.NewValue = CheckState.Checked)
        Yenile()
        ' Reset so that later rebuilds from MouseClick and SelectedIndexChanged read the real tick
        ' states.
        m_DegisenIdx = -1
        ' Raised only while an item is selected; it reports the item whose tick is changing.
        If CheckedListBox1.Text <> "" Then
            RaiseEvent XX_OLAY(X_Val(Oku(CheckedListBox1.GetItemText(CheckedListBox1.Items(e.Index)), "ID")), Oku(CheckedListBox1.GetItemText(CheckedListBox1.Items(e.Index)), "AD"), e.NewValue = CheckState.Checked)
        End If
    End Sub

    Private Sub CheckedListBox1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CheckedListBox1.MouseClick
        Yenile()
        If CheckedListBox1.Text <> "" Then
            RaiseEvent XX_OLAY(X_Val(Oku(CheckedListBox1.Text, "ID")), Oku(CheckedListBox1.Text, "AD"), CheckedListBox1.GetSelected(CheckedListBox1.SelectedIndex))
        End If
    End Sub

    Private Sub CheckedListBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckedListBox1.SelectedIndexChanged
        ' This also runs when BUL sets SelectedIndex, so typing in TextBox2 raises XX_OLAY for the
        ' found item.
        Yenile()
        If CheckedListBox1.Text <> "" Then
            RaiseEvent XX_OLAY(X_Val(Oku(CheckedListBox1.Text, "ID")), Oku(CheckedListBox1.Text, "AD"), CheckedListBox1.GetSelected(CheckedListBox1.SelectedIndex))
        End If
    End Sub

End Class
