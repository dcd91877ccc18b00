''' <summary>
''' A note diary form: the user picks a day on MonthCalendar1, and notes from tbl_user_not for a
''' date window are listed in DGV1, where they can be added, edited, deleted, copied and pasted.
''' Load builds the grid columns, sets the window length from parameter "043" and reads the user's
''' group a_tur to choose the filter, then calls NOT_BUL. Every write, filter change or date change
''' ends in NOT_BUL, which reloads the grid from the database. B_KAYIT and Button1 hide the form
''' rather than close it, so the public tarih field keeps its value afterwards. Button7 stores the
''' current row in the XX_ fields, and Button8 inserts those values again on the selected date.
''' </summary>
Public Class takvim

    ''' <summary>
    ''' Set to the calendar's short-date string by B_KAYIT_Click (also reached by Enter). Reset to
    ''' empty by Load and by Button1_Click (also reached by Escape).
    ''' </summary>
    Public tarih As String = ""
    ''' <summary>
    ''' Copy buffer filled by Button7_Click from the current grid row. Button8_Click reads only
    ''' XX_1SAAT and XX_2BILGILER, and inserts under the current user rather than XX_0USERID.
    ''' </summary>
    Public XX_0USERID As Long = 0
    Public XX_1SAAT As Long = 0
    Public XX_2BILGILER As String = ""
    ''' <summary>
    ''' Holds the current user's row from Load; only a_tur of row 0 is read.
    ''' </summary>
    Private AjandaDataTable As DataTable = New DataTable

    Public Sub New()
        InitializeComponent()
        ' Button5_Click has no Handles clause, so this line is its only link to the button.
        AddHandler Button5.Click, AddressOf Button5_Click
    End Sub

    ''' <summary>
    ''' Reloads DGV1 with notes dated between TbTarih1 and TbTarih2, joined to tbl_user for the
    ''' author's a_adi. RadioButton1 selects notes of all users and RadioButton2 only those of
    ''' KUL.KOD. If neither is checked, no WHERE is added and every note is returned. Rows are
    ''' sorted by date, then hour, then text.
    ''' </summary>
    Public Sub NOT_BUL()
        Dim BilTable As DataTable = New DataTable
        Dim sorgu As String = ""
        Dim DATE3 As String = ""
        ' A selection before 1900 skips the query, so the grid keeps its previous rows.
        If MonthCalendar1.SelectionStart.Year < 1900 Then
        Else
            DATE3 = TTAR.TR2UK(MonthCalendar1.SelectionStart.ToShortDateString)
            MonthCalendar1.Enabled = False
            sorgu = "SELECT tbl_user_not.a_id, tbl_user_not.a_userid, tbl_user_not.a_tarih, tbl_user_not.a_saat, tbl_user_not.a_not, tbl_user.a_adi"
            sorgu = sorgu + " FROM tbl_user_not LEFT OUTER JOIN"
            sorgu = sorgu + " tbl_user ON tbl_user_not.a_userid = tbl_user.a_id"
            If RadioButton1.Checked = True Then
                sorgu = sorgu + " WHERE (tbl_user_not.a_tarih Between N'" + TbTarih1.TarihUk + "' and N'" + TbTarih2.TarihUk + "')"
            End If
            If RadioButton2.Checked = True Then
                sorgu = sorgu + " WHERE (tbl_user_not.a_userid = " + KUL.KOD + ") AND (tbl_user_not.a_tarih Between N'" + TbTarih1.TarihUk + "' and N'" + TbTarih2.TarihUk + "')"
            End If
            sorgu = sorgu + " ORDER BY tbl_user_not.a_tarih, tbl_user_not.a_saat, tbl_user_not.a_not"
            BilTable = SQL_TABLO(B_SQL, sorgu, "bilgi", False, True, False)
            DGV1.DataSource = BilTable
            MonthCalendar1.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Cancel: tarih is emptied before hiding, so a blank value marks that no date was accepted.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        tarih = ""
        Me.Visible = False
    End Sub

    Private Sub takvim_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    End Sub

    Private Sub takvim_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim GR As New IZGARA2 : Dim Fnt As Font = New Font("Calibri", 9, FontStyle.Bold) : Dim I As Integer = 0 : Dim Sorgu As String = ""
        ' The DataPropertyName values (a_id, a_userid, a_saat, a_not, ...) match the columns
        ' NOT_BUL selects. The other handlers look cells up by these names, so renaming one breaks
        ' them.
        GR.Kolon_Ekle(DGV1, "T", 0, "K_ID", "a_id", 30, 50, "", "", 0, True, False, Color.White, Color.Blue, DataGridViewColumnSortMode.NotSortable, Fnt)
        GR.Kolon_Ekle(DGV1, "T", 1, "User_Id", "a_userid", 10, 50, "", "", 0, True, False, Color.White, Color.Blue, DataGridViewColumnSortMode.NotSortable, Fnt)
        GR.Kolon_Ekle(DGV1, "T", 2, "Tarih", "a_tarih", 100, 10, "", "", 0, True, True, Color.White, Color.Blue, DataGridViewColumnSortMode.NotSortable, Fnt)
        GR.Kolon_Ekle(DGV1, "T", 3, "Saat", "a_saat", 50, 2, "", "", 0, False, True, Color.White, Color.Blue, DataGridViewColumnSortMode.Automatic, Fnt)
        GR.Kolon_Ekle(DGV1, "T", 4, "Bilgiler", "a_not", 400, 510, "", "", 0, False, True, Color.White, Color.Blue, DataGridViewColumnSortMode.Automatic, Fnt)
        GR.Kolon_Ekle(DGV1, "T", 5, "Kullanıcı", "a_adi", 100, 50, "", "", 0, False, True, Color.White, Color.Blue, DataGridViewColumnSortMode.Automatic, Fnt)

        tarih = ""
        ' Wrapping plus a 120-pixel row height lets long, multi-line notes show in the grid.
        DGV1.Columns("a_not").DefaultCellStyle.WrapMode = DataGridViewTriState.True
        DGV1.RowTemplate.Height = 120
        ' The window spans Ara days from its start date. For example, Ara = 7 and a start of 1
        ' March gives an end of 8 March. A non-numeric parameter gives Val = 0, making both ends
        ' the same day.
        Dim Ara As Integer = Val(Parametre(-1, "043"))
        TbTarih1.TextBox1.Text = TTAR.b
        TbTarih2.TextBox1.Text = DateAdd(DateInterval.Day, Ara, CType(TbTarih1.TextBox1.Text, Date))


        Sorgu = "SELECT tbl_user.a_id, tbl_user.a_kod, tbl_user.a_adi, tbl_user_grp.a_tur"
        Sorgu = Sorgu + " FROM "
        Sorgu = Sorgu + " tbl_user LEFT OUTER JOIN"
        Sorgu = Sorgu + " tbl_user_grp ON tbl_user.a_grpid = tbl_user_grp.a_id"
        Sorgu = Sorgu + " WHERE(tbl_user.a_id = " & Val(KUL.KOD) & ")"

        AjandaDataTable = SQL_TABLO(B_SQL, Sorgu, "T", False, False, False)


        ' Group type 1 shows all users' notes and leaves the filter choice enabled. Any other type
        ' is fixed to the user's own notes, and GroupBox1 is disabled so the filter cannot change.
        If NULN(AjandaDataTable, 0, "a_tur") = 1 Then
            RadioButton1.Checked = True
            GroupBox1.Enabled = True
        Else
            RadioButton2.Checked = True
            GroupBox1.Enabled = False
        End If

        NOT_BUL()

        Lisan_Yukle("T-SET", Me)
    End Sub
    ''' <summary>
    ''' Accept: stores the selected day as a short-date string and hides the form.
    ''' </summary>
    Private Sub B_KAYIT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles B_KAYIT.Click
        tarih = MonthCalendar1.SelectionStart.ToShortDateString
        Me.Visible = False
    End Sub

    ''' <summary>
    ''' A new date moves the window start to the selection and recomputes the end exactly as Load
    ''' does, then reloads.
    ''' </summary>
    Private Sub MonthCalendar1_DateChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles MonthCalendar1.DateChanged
        Dim Ara As Integer = 0
        Ara = Val(Parametre(-1, "043"))
        TbTarih1.TextBox1.Text = MonthCalendar1.SelectionStart.ToShortDateString()
        TbTarih2.TextBox1.Text = DateAdd(DateInterval.Day, Ara, CType(TbTarih1.TextBox1.Text, Date))
        NOT_BUL()
    End Sub

    ''' <summary>
    ''' Enter acts as accept and Escape as cancel; other keys are left to the calendar.
    ''' </summary>
    Private Sub MonthCalendar1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MonthCalendar1.KeyDown
        If e.KeyCode = Keys.Enter Then
            B_KAYIT_Click(sender, e)
        ElseIf e.KeyCode = Keys.Escape Then
            Button1_Click(sender, e)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Adds a note; with empty text it only refocuses the box. The new id is MAX(a_id) + 1, so a
    ''' maximum of 41 gives 42. The date comes from the calendar selection, not from the TbTarih
    ''' range. The hour is Val of TextBox2, so "9a" becomes 9.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim EbTable As DataTable = New DataTable
        If TextBox1.Text = "" Then
            TextBox1.Focus()
        Else
            Dim EbID As Long : Dim Sql_Sorgu As String = ""
            Sql_Sorgu = "SELECT MAX(a_id) AS EbID"
            Sql_Sorgu = Sql_Sorgu + " FROM tbl_user_not"
            EbTable = SQL_TABLO(B_SQL, Sql_Sorgu, "T", False, False, False)
            EbID = NULN(EbTable, 0, "EbID") + 1
            Sql_Sorgu = ""
            Sql_Sorgu = "INSERT INTO tbl_user_not"
            Sql_Sorgu = Sql_Sorgu + " (a_id, a_userid, a_tarih, a_saat, a_not,a_firma)"
            Sql_Sorgu = Sql_Sorgu + " VALUES ("
            Sql_Sorgu = Sql_Sorgu + " " & EbID & ", "
            Sql_Sorgu = Sql_Sorgu + " " & Val(KUL.KOD) & ", "
            Sql_Sorgu = Sql_Sorgu + " N'" & TTAR.TR2UK(MonthCalendar1.SelectionStart.ToShortDateString) & "', "
            Sql_Sorgu = Sql_Sorgu + " " & Val(TextBox2.Text) & ", "
            Sql_Sorgu = Sql_Sorgu + " N'" & TIRNAK(TextBox1.Text) & "',"
            Sql_Sorgu = Sql_Sorgu + " " & KUL.FIRMA & ""
            Sql_Sorgu = Sql_Sorgu + " )"
            SQL_KOS(Sql_Sorgu, False)
            ' The text box is cleared, the list reloaded and focus returned so the next note can
            ' be typed at once.
            TextBox1.Text = ""

            NOT_BUL()

            TextBox1.Focus()
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = Len(TextBox1.Text)
        End If
    End Sub

    ''' <summary>
    ''' Only selected rows whose a_userid equals the current user are deleted; other users' rows are
    ''' skipped silently. Each row gets its own DELETE, followed by a single reload.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim I As Integer = 0 : Dim S As String
        For I = 0 To DGV1.Rows.Count - 1
            If DGV1.Rows(I).Selected = True Then
                If NULN(DGV1, I, "a_userid") = Val(KUL.KOD) Then
                    S = ""
                    S = "DELETE FROM tbl_user_not"
                    S = S + " WHERE(a_id = " & DGV1.Item("a_id", I).Value & ")"
                    SQL_KOS(S, False)
                End If
            End If
        Next
        NOT_BUL()
    End Sub

    Private Sub TextBox1_LostFocus(sender As Object, e As EventArgs) Handles TextBox1.LostFocus
        TextBox1.Text = TIRNAK(TextBox1.Text)
    End Sub

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged

    End Sub

    ''' <summary>
    ''' Enter moves from the note text to the hour box; Handled keeps the Enter out of the text.
    ''' </summary>
    Private Sub TextBox1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox1.KeyPress
        If e.KeyChar = ChrW(13) Then
            e.Handled = True
            TextBox2.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Enter in the hour box saves the note through the same path as Button3.
    ''' </summary>
    Private Sub TextBox2_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox2.KeyPress
        If e.KeyChar = ChrW(13) Then
            e.Handled = True
            Button3_Click(sender, e)
        End If
    End Sub


    ''' <summary>
    ''' Val reduces the text to its leading number, so "14:30" becomes 14.
    ''' </summary>
    Private Sub TextBox2_LostFocus(sender As Object, e As EventArgs) Handles TextBox2.LostFocus
        TextBox2.Text = Val(TextBox2.Text)
    End Sub

    Private Sub TextBox2_TextChanged(sender As Object, e As EventArgs) Handles TextBox2.TextChanged

    End Sub

    ''' <summary>
    ''' Writes back every grid row owned by the current user, selected or not. The hour goes through
    ''' Val. The text goes through TIRNAK, is cut to its first 510 characters and then trimmed; 510
    ''' is also the number given for a_not in Load.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim I As Integer = 0 : Dim S As String

        For I = 0 To DGV1.Rows.Count - 1
            If NULN(DGV1, I, "a_userid") = Val(KUL.KOD) Then
                S = ""
                S = "UPDATE tbl_user_not"
                S = S + " SET "
                S = S + " a_saat = " & Val(DGV1.Item("a_saat", I).Value) & " ,"
                S = S + " a_not = N'" & Trim(Mid(TIRNAK(DGV1.Item("a_not", I).Value), 1, 510)) & "' "
                S = S + " WHERE(a_id = " & DGV1.Item("a_id", I).Value & ")"
                SQL_KOS(S, False)
            End If
        Next

        NOT_BUL()

    End Sub

    ''' <summary>
    ''' The CheckedChanged handlers are empty, so these Click handlers are what reload the list when
    ''' the filter changes.
    ''' </summary>
    Private Sub RadioButton1_Click(sender As Object, e As EventArgs) Handles RadioButton1.Click
        NOT_BUL()
    End Sub

    Private Sub RadioButton2_Click(sender As Object, e As EventArgs) Handles RadioButton2.Click
        NOT_BUL()
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        NOT_BUL()
    End Sub

    Private Sub Button5_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' False includes the partly shown days of neighbouring months, so those days are bolded
        ' too.
        Dim Ara As SelectionRange = MonthCalendar1.GetDisplayRange(False)
        Dim NotTable As DataTable = New DataTable
        Dim Sorgu As String = "SELECT DISTINCT a_tarih FROM tbl_user_not WHERE a_tarih BETWEEN @Bas AND @Son"
        If RadioButton2.Checked = True Then Sorgu = Sorgu + " AND a_userid = @UserId"
        Using Da As New SqlClient.SqlDataAdapter(Sorgu, B_SQL)
            Da.SelectCommand.Parameters.AddWithValue("@Bas", Ara.Start.Date)
            Da.SelectCommand.Parameters.AddWithValue("@Son", Ara.End.Date)
            Da.SelectCommand.Parameters.AddWithValue("@UserId", CLng(Val(KUL.KOD)))
            Da.Fill(NotTable)
        End Using
        ' The old bold dates are cleared before the new ones are added, and UpdateBoldedDates
        ' repaints the calendar.
        MonthCalendar1.RemoveAllBoldedDates()
        For I As Integer = 0 To NotTable.Rows.Count - 1
            MonthCalendar1.AddBoldedDate(CDate(NULA(NotTable, I, "a_tarih")))
        Next
        MonthCalendar1.UpdateBoldedDates()
    End Sub

    ''' <summary>
    ''' Copies the current row into the XX_ fields. With no current cell, CurrentCell is Nothing;
    ''' the resulting exception is caught and a warning is shown instead.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        Try
            XX_0USERID = NULN(DGV1, DGV1.CurrentCell.RowIndex, "a_userid")
            XX_1SAAT = NULN(DGV1, DGV1.CurrentCell.RowIndex, "a_saat")
            XX_2BILGILER = NULA(DGV1, DGV1.CurrentCell.RowIndex, "a_not")

        Catch ex As Exception
            MKUTU("Kopyalanacak Veriler Seçilmemiş", "T", "Uyarı")
        End Try
    End Sub

    ''' <summary>
    ''' Pastes the copied hour and text as a new note for the current user on the selected day, with
    ''' the id taken as MAX(a_id) + 1 as in Button3_Click. If nothing was copied, the fields still
    ''' hold hour 0 and empty text, and those are inserted.
    ''' </summary>
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        Dim EbTable As DataTable = New DataTable
        Dim EbID As Long : Dim Sql_Sorgu As String = "" : EbTable = New DataTable
        EbID = 0
        Sql_Sorgu = ""
        Sql_Sorgu = "SELECT MAX(a_id) AS EbID"
        Sql_Sorgu = Sql_Sorgu + " FROM tbl_user_not"
        EbTable = SQL_TABLO(B_SQL, Sql_Sorgu, "T", False, False, False)
        EbID = NULN(EbTable, 0, "EbID") + 1
        Sql_Sorgu = ""
        Sql_Sorgu = "INSERT INTO tbl_user_not"
        Sql_Sorgu = Sql_Sorgu + " (a_id, a_userid, a_tarih, a_saat, a_not,a_firma)"
        Sql_Sorgu = Sql_Sorgu + " VALUES ("
        Sql_Sorgu = Sql_Sorgu + " " & EbID & ", "
        Sql_Sorgu = Sql_Sorgu + " " & Val(KUL.KOD) & ", "
        Sql_Sorgu = Sql_Sorgu + " N'" & TTAR.TR2UK(MonthCalendar1.SelectionStart.ToShortDateString) & "', "
        Sql_Sorgu = Sql_Sorgu + " " & XX_1SAAT & ", "
        Sql_Sorgu = Sql_Sorgu + " N'" & TIRNAK(XX_2BILGILER) & "',"
        Sql_Sorgu = Sql_Sorgu + " " & KUL.FIRMA & ""
        Sql_Sorgu = Sql_Sorgu + " )"
        SQL_KOS(Sql_Sorgu, False)
        NOT_BUL()

    End Sub

    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged

    End Sub

    Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton2.CheckedChanged

    End Sub

    Private Sub BtnYazdir_Click(sender As Object, e As EventArgs) Handles BtnYazdir.Click

    End Sub
End Class
