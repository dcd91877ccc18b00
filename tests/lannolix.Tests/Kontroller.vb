Imports System.Reflection
Imports lannolix.eyazdll4

' The hand of the control and dialog tests: a host form that records the LANNOLIX_ calls the controls make on it, and
' key and focus events raised through the controls' own handlers.
Public MustInherit Class El
    ''' <summary>
    ''' Ev docks every control it is given to the top and shows itself in the constructor. It
    ''' records each LANNOLIX_ call the controls make on it as one string in Cagrilar, so tests can
    ''' compare the exact sequence. Controls reach it through the form passed to their Yukle, Yukle2
    ''' and lannolix_Yukle methods.
    ''' </summary>
    Public Class Ev
        Inherits Form
        Public Cagrilar As New List(Of String)

        Public Sub New(ByVal ParamArray K() As Control)
            Width = 700 : Height = 300
            For Each C As Control In K
                C.Dock = DockStyle.Top : Controls.Add(C)
            Next
            ' The form is shown and the message queue pumped so that handles exist and layout has
            ' run before tests read editors, focus or cell rectangles.
            Show() : Application.DoEvents()
        End Sub

        Public Sub LANNOLIX_Click(ByVal Ad As String, ByVal S As Object, ByVal E As EventArgs)
            Cagrilar.Add("Click " & Ad)
        End Sub
        Public Sub LANNOLIX_KeyPress(ByVal Ad As String, ByVal S As Object, ByVal E As KeyPressEventArgs)
            ' The key is recorded by its character code: Enter is 13, Backspace 8, Esc 27 and "4"
            ' is 52.
            Cagrilar.Add("KeyPress " & Ad & " " & AscW(E.KeyChar))
        End Sub
        Public Sub LANNOLIX_LostFocus(ByVal Ad As String, ByVal S As Object, ByVal E As EventArgs)
            Cagrilar.Add("LostFocus " & Ad)
        End Sub
        Public Sub LANNOLIX_GridEnter(ByVal H As DataGridViewCell)
            ' Column and row index are joined without a separator, so column 1 of row 0 gives
            ' "Enter 10".
            Cagrilar.Add("Enter " & H.ColumnIndex & H.RowIndex)
        End Sub
        Public Sub LANNOLIX_GridKirilim(ByVal H As DataGridViewCell)
            Cagrilar.Add("Kirilim " & H.ColumnIndex & H.RowIndex)
        End Sub
        Public Sub LANNOLIX_GridHucreYeri(ByVal H As DataGridViewCell)
            Cagrilar.Add("Yer " & H.ColumnIndex & H.RowIndex)
        End Sub
    End Class

    ''' <summary>The control named Yol under C ("Panel2/TextBox1": the TextBox1 inside Panel2).</summary>
    Protected Shared Function Bul(Of T As Control)(ByVal C As Control, ByVal Yol As String) As T
        ' Each segment is searched among all descendants of the previous match, and the first hit
        ' is taken. A name with no match makes (0) throw IndexOutOfRangeException.
        For Each Ad As String In Yol.Split("/"c)
            C = C.Controls.Find(Ad, True)(0)
        Next
        Return CType(C, T)
    End Function

    ''' <summary>Runs a protected On.../Process... method of the control (its events and handlers run).</summary>
    Protected Shared Sub Cagir(ByVal C As Control, ByVal Ad As String, ByVal E As Object)
        ' Protected members are reached by reflection using the NonPublic and Instance flags. E is
        ' passed as the single argument, so a boxed Keys value suits ProcessDialogKey and a
        ' KeyEventArgs suits OnKeyDown.
        C.GetType().GetMethod(Ad, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(C, {E})
    End Sub

    ''' <summary>Types the characters into the control as key presses; True when the last was handled.</summary>
    Protected Shared Function Bas(ByVal C As Control, ByVal Metin As String) As Boolean
        ' Every character gets its own KeyPressEventArgs and runs the control's KeyPress handlers,
        ' but only the last Handled value is returned. Metin must not be empty, since E would
        ' otherwise stay Nothing.
        Dim E As KeyPressEventArgs = Nothing
        For Each Ch As Char In Metin
            E = New KeyPressEventArgs(Ch)
            Cagir(C, "OnKeyPress", E)
        Next
        Return E.Handled
    End Function

    Protected Shared Sub Tus(ByVal C As Control, ByVal K As Keys)
        ' Only KeyDown is raised, with no KeyPress or KeyUp, which is enough for the F3, Enter and
        ' Esc reactions the tests check.
        Cagir(C, "OnKeyDown", New KeyEventArgs(K))
    End Sub
End Class

' The grid TGrid and its typed cells, the date, time, phone, lookup and text boxes, the multi-select CbMs.
Public Class Kontroller
    Inherits El

    ''' <summary>
    ''' These are the background and text colours passed to every column and box in these tests.
    ''' </summary>
    Private Shared ReadOnly Beyaz As Color = Color.White, Siyah As Color = Color.Black

    ''' <summary>
    ''' Each column takes its type from the first row's value, with DBNull giving String. For
    ''' example, {12.5, "7"} yields a Double and a String column, and a later row may still hold
    ''' DBNull. At least one row is required.
    ''' </summary>
    Private Shared Function Tablo(ByVal Adlar As String, ByVal ParamArray Satirlar()() As Object) As DataTable
        Dim T As New DataTable
        Dim A() As String = Adlar.Split(","c)
        For i As Integer = 0 To A.Length - 1
            T.Columns.Add(A(i), If(IsDBNull(Satirlar(0)(i)), GetType(String), Satirlar(0)(i).GetType()))
        Next
        For Each S As Object() In Satirlar
            T.Rows.Add(S)
        Next
        Return T
    End Function

    ''' <summary>lannolix_Yukle, then one column per "CT name", in order.</summary>
    Private Shared Sub Kur(ByVal G As TGrid, ByVal F As Form, ByVal ParamArray K() As String)
        ' The first lannolix_Yukle flag is False here, so the grid is not read-only. Each spec is
        ' split on the space into a column type and a name; the name serves as both column name
        ' and header, and the column is added at position i.
        G.lannolix_Yukle(F, False, False, False, True, True, "G")
        For i As Integer = 0 To K.Length - 1
            Dim P() As String = K(i).Split(" "c)
            G.lannolix_Kolon_Ekle(P(0), i, P(1), P(1), 90, 50, "", "", 16, False, True, Beyaz, Siyah)
        Next
    End Sub

    ''' <summary>Makes the cell current (the grid opens its editor, ending the edit of the cell before) and gives the editor.</summary>
    Private Shared Function Duzenle(ByVal G As TGrid, ByVal Kolon As String, ByVal Satir As Integer) As Object
        ' Moving CurrentCell ends the edit in the previous cell, committing its editor's text, and
        ' the grid opens an editor on the new cell. Tests use this both to commit values and to
        ' reach editors.
        G.DGV.CurrentCell = G.DGV(Kolon, Satir)
        Return G.DGV.EditingControl
    End Function

#Region "TGrid"
    <Fact>
    Public Sub TGrid_kolon_turlerini_kurar()
        Dim G As New TGrid With {.Name = "G"}
        Using F As New Ev(G)
            ' With the first flag True, lannolix_SaltOkunurmu is True. Fifteen type codes are
            ' added, each named after itself, but the grid ends with fourteen columns, so one code
            ' adds none.
            G.lannolix_Yukle(F, True, False, False, True, True, "G")
            For Each CT As String In {"BT", "CB", "N", "L", "D", "R", "S", "T", "T0", "F3", "F3RO", "AY", "C", "CEH", "X"}
                G.lannolix_Kolon_Ekle(CT, 0, CT, CT, 50, 10, "", "", 16, False, True, Beyaz, Siyah)
            Next
            Dim K As DataGridViewColumnCollection = G.DGV.Columns
            Assert.Equal(14, K.Count)
            ' Each of these codes maps to its own column class, and R columns report Double as
            ' their value type.
            Assert.Equal({GetType(DataGridViewButtonColumn), GetType(DataGridViewCheckBoxColumn), GetType(TGrid.TarihKolonu), GetType(TGrid.NumaraKolonu),
                          GetType(TGrid.SayiKolonu), GetType(TGrid.YaziKolonu), GetType(TGrid.YaziKolonu0), GetType(TGrid.YaziKolonuBox), GetType(TGrid.YaziKolonuBoxRO)},
                         {"BT", "CB", "D", "R", "S", "T", "T0", "F3", "F3RO"}.Select(Function(A) K(A).GetType()).ToArray())
            Assert.Equal(GetType(Double), K("R").ValueType)
            ' AY combos hold 12 items and C combos 10, while CEH offers the empty, EVET and HAYIR
            ' choices.
            Assert.Equal({12, 10}, {CType(K("AY"), DataGridViewComboBoxColumn).Items.Count, CType(K("C"), DataGridViewComboBoxColumn).Items.Count})
            Assert.Equal({"", "EVET", "HAYIR"}, CType(K("CEH"), DataGridViewComboBoxColumn).Items.Cast(Of String).ToArray())
            Assert.True(G.lannolix_SaltOkunurmu)
            ' Added through lannolix_Kolon_Ekle2, a C column starts with "" and then "0", and it
            ' cannot be sorted.
            G.lannolix_Kolon_Ekle2("C", 0, "C2", "C2", 50, 10, "", "", 16, False, True, False, Beyaz, Siyah)
            Assert.Equal("|0", String.Join("|", CType(K("C2"), DataGridViewComboBoxColumn).Items.Cast(Of String).Take(2)))
            Assert.Equal(DataGridViewColumnSortMode.NotSortable, K("C2").SortMode)
            ' lannolix_Kolon_Ekle_VT fills the combo from the named table column, after the fixed
            ' items "", "." and "..".
            G.lannolix_Kolon_Ekle_VT("a_adi", Tablo("a_adi", {"Ankara"}, {"İzmir"}), "CT", 0, "Il", "Il", 50, 10, "", "", 16, False, True, Beyaz, Siyah)
            Assert.Equal({"", ".", "..", "Ankara", "İzmir"}, CType(K("Il"), DataGridViewComboBoxColumn).Items.Cast(Of String).ToArray())
            ' Calling lannolix_Yukle again drops all columns and clears the read-only state, so it
            ' must come before the columns are added.
            G.lannolix_Yukle(F, False, False, False, True, True, "G")
            Assert.Equal(0, K.Count)
            Assert.False(G.lannolix_SaltOkunurmu)
        End Using
    End Sub

    <Fact>
    Public Sub TGrid_tabloyu_adla_eslesen_kolonlara_yukler_ya_da_baglar()
        Dim G As New TGrid With {.Name = "G"}
        Using F As New Ev(G)
            ' Grid columns are matched to table columns by name. a_yok has no table column and
            ' stays Nothing, and the DBNull in a_bos also reads back as Nothing.
            Kur(G, F, "N a_ad", "N a_adet", "N a_tutar", "N a_tarih", "N a_bos", "N a_yok")
            Dim Dt As DataTable = Tablo("a_ad,a_adet,a_tutar,a_tarih,a_bos", {"Kalem", 5, 12.5, #1/15/2024#, DBNull.Value}, {"Silgi", 2, 1.0, #1/16/2024#, "x"})
            G.Yukle(Dt)
            Dim R As DataGridViewRow = G.DGV.Rows(0)
            Assert.Equal(New Object() {"Kalem", 5, 12.5, #1/15/2024#, Nothing, Nothing}, R.Cells.Cast(Of DataGridViewCell).Select(Function(H) H.Value).ToArray())
            Assert.Equal("x", G.DGV("a_bos", 1).Value)
            ' With row adding on, the rows load ahead of the new row
            G.DGV.AllowUserToAddRows = True
            ' Reloading replaces the rows instead of appending to them: the result is the same two
            ' rows plus the new-row slot, not four.
            G.Yukle(Dt)
            Assert.Equal({"Kalem", "Silgi", Nothing}, G.DGV.Rows.Cast(Of DataGridViewRow).Select(Function(S) S.Cells("a_ad").Value).ToArray())
            G.DGV.AllowUserToAddRows = False
            ' An empty clone leaves no rows.
            G.Yukle(Dt.Clone())
            Assert.Equal(0, G.DGV.RowCount)
            ' After Veri is set, the cells show the table's values, and Yukle then throws on the
            ' same grid.
            G.Veri = Dt
            Assert.Equal("Silgi", G.DGV("a_ad", 1).Value)
            Assert.ThrowsAny(Of Exception)(Sub() G.Yukle(Dt))
        End Using
    End Sub

    <Fact>
    Public Sub TGrid_Enter_saga_satir_sonunda_alta_son_hucrede_kirilima_gider()
        Dim G As New TGrid With {.Name = "G"}
        Using F As New Ev(G)
            Kur(G, F, "N a", "N b")
            G.Yukle(Tablo("a,b", {"1", "2"}, {"3", "4"}))
            F.Cagrilar.Clear()
            ' Four Enters on a 2 by 2 grid each raise GridEnter for the current cell, then move
            ' right, or to the next row's first cell at a row end, raising GridHucreYeri for the
            ' new cell. On the last cell, GridKirilim is raised and the cell stays put. The
            ' ProcessDataGridViewKey path gives the same Enter and Kirilim pair.
            For i As Integer = 1 To 4
                Cagir(G.DGV, "ProcessDialogKey", Keys.Enter)
            Next
            Cagir(G.DGV, "ProcessDataGridViewKey", New KeyEventArgs(Keys.Enter))
            Assert.Equal("Enter 00|Yer 10|Enter 10|Yer 01|Enter 01|Yer 11|Enter 11|Kirilim 11|Enter 11|Kirilim 11", String.Join("|", F.Cagrilar))
            ' Enter on a grid without rows, in both key paths
            G.Yukle(New DataTable)
            ' These calls pass as long as neither throws, since there is no current cell to
            ' report.
            Cagir(G.DGV, "ProcessDialogKey", Keys.Enter)
            Cagir(G.DGV, "ProcessDataGridViewKey", New KeyEventArgs(Keys.Enter))
        End Using
    End Sub

    <Fact>
    Public Sub TGrid_sayi_hucresi_bicimler_numara_hucresi_metni_tutar()
        Dim G As New TGrid With {.Name = "G"}, Diger As New TextBox
        Using F As New Ev(G, Diger)
            Kur(G, F, "S a_tutar", "R a_no")
            ' After loading, the grid opens the editor of the first cell, which shows 12.5
            ' unformatted. Typing 1234.5 and moving on stores "1,234.50" in the cell, with two
            ' decimals and grouping.
            G.Yukle(Tablo("a_tutar,a_no", {12.5, "7"}, {DBNull.Value, DBNull.Value}))
            Dim S As TGrid.SayiKolonu.SayiEditingControl = G.DGV.EditingControl
            Assert.Equal("12.5", S.TextBox1.Text)
            S.TextBox1.Text = "1234.5"
            Dim N As TGrid.NumaraKolonu.NumaraEditingControl = Duzenle(G, "a_no", 0)
            Assert.Equal("1,234.50", G.DGV("a_tutar", 0).Value)
            Assert.Equal("7", N.TextBox1.Text)
            ' The number cell keeps the text as typed except for the space: "1 234.5" is stored as
            ' "1234.5". Reopening the amount cell shows its formatted value.
            N.TextBox1.Text = "1 234.5"
            Assert.Equal("1,234.50", CType(Duzenle(G, "a_tutar", 0), TGrid.SayiKolonu.SayiEditingControl).TextBox1.Text)
            Duzenle(G, "a_no", 0)
            Assert.Equal("1234.5|1,234.50", G.DGV("a_no", 0).Value & "|" & G.DGV("a_tutar", 0).Value)
            ' Text that is not a number is stored as "0.00".
            CType(Duzenle(G, "a_tutar", 0), TGrid.SayiKolonu.SayiEditingControl).TextBox1.Text = "abc"
            Duzenle(G, "a_no", 0)
            Assert.Equal("0.00", G.DGV("a_tutar", 0).Value)
            ' a click on the empty number cell: its editor opens at 0 with the keys' focus, and Enter leaves it for the next one
            Diger.Focus()
            Dim Yer As Rectangle = G.DGV.GetCellDisplayRectangle(0, 1, False)
            ' The point 5 pixels inside row 1's first cell rectangle hits the amount cell. Enter
            ' then stores "0.00" there, and the a_no editor opens showing "0".
            Cagir(G.DGV, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, Yer.X + 5, Yer.Y + 5, 0))
            S = G.DGV.EditingControl
            Assert.Equal("0", S.TextBox1.Text)
            Assert.True(S.TextBox1.Focused)
            Cagir(G.DGV, "ProcessDialogKey", Keys.Enter)
            N = G.DGV.EditingControl
            Assert.Equal("0.00|0", G.DGV("a_tutar", 1).Value & "|" & N.TextBox1.Text)
            Assert.True(N.TextBox1.Focused)
        End Using
        Dim G2 As New TGrid With {.Name = "G2"}
        Using F As New Ev(G2)
            Kur(G2, F, "S a_tutar")
            ' Binding a table whose first cell is DBNull also opens the editor at "0".
            G2.Veri = Tablo("a_tutar", {DBNull.Value})
            Assert.Equal("0", CType(G2.DGV.EditingControl, TGrid.SayiKolonu.SayiEditingControl).TextBox1.Text)
        End Using
    End Sub

    <Fact>
    Public Sub TGrid_tarih_hucresi_TbTarih_ile_duzenlenir()
        Dim G As New TGrid With {.Name = "G"}
        Using F As New Ev(G)
            Kur(G, F, "D a_tarih", "N a_not")
            G.Yukle(Tablo("a_tarih,a_not", {"15.01.2024", "x"}))
            Dim T As TGrid.TarihKolonu.TarihEditingControl = G.DGV.EditingControl
            T.TextBox1.SelectionStart = 0
            ' Typing overwrites rather than inserts: "2" at position 0 turns "15.01.2024" into
            ' "25.01.2024". The change is committed when the next cell is entered.
            Bas(T.TextBox1, "2")
            Duzenle(G, "a_not", 0)
            Assert.Equal("25.01.2024", G.DGV("a_tarih", 0).Value)
        End Using
        Dim G2 As New TGrid With {.Name = "G2"}
        ' Binding a DBNull date shows a message box. Every 50 ms the timer closes any open form
        ' whose type is named MessageBoxForm and keeps its caption, so the modal box does not
        ' block the test. The non-empty caption proves the box appeared, and the editor then holds
        ' TTAR.b.
        Using F As New Ev(G2), Z As New Timer With {.Interval = 50, .Enabled = True}
            Dim Uyari As String = ""
            AddHandler Z.Tick, Sub()
                                   For Each M As Form In Application.OpenForms.Cast(Of Form).Where(Function(X) X.GetType().Name = "MessageBoxForm").ToList()
                                       Uyari = M.Text : M.Close()
                                   Next
                               End Sub
            Kur(G2, F, "D a_tarih")
            G2.Veri = Tablo("a_tarih", {DBNull.Value})
            Assert.Equal(TTAR.b, CType(G2.DGV.EditingControl, TGrid.TarihKolonu.TarihEditingControl).TextBox1.Text)
            Assert.NotEqual("", Uyari)
        End Using
    End Sub

    <Fact>
    Public Sub TGrid_yazi_ve_dugmeli_hucreler_duzenlenir_dugme_formu_cagirir()
        Dim G As New TGrid With {.Name = "G"}, G2 As New TGrid With {.Name = "G2"}
        Using F As New Ev(G, G2)
            Kur(G, F, "T a_not", "T0 a_ack", "F3 a_kod", "F3RO a_ad")
            Kur(G2, F, "F3 a_kod", "F3RO a_ad")
            G.Yukle(Tablo("a_not,a_ack,a_kod,a_ad", {"x", "y", "k", "a"}))
            Dim Y As TGrid.YaziKolonu.YaziEditingControl = G.DGV.EditingControl
            Y.Metin.Text = "yeni not"
            ' The T0 editor shows the cell text, and its Metin is read-only.
            Dim Y0 As TGrid.YaziKolonu0.YaziEditingControl0 = Duzenle(G, "a_ack", 0)
            Assert.Equal("y", Y0.Metin.Text)
            Assert.True(Y0.Metin.ReadOnly)
            Dim B As TGrid.YaziKolonuBox.YaziEditingControlBox = Duzenle(G, "a_kod", 0)
            ' In an F3 cell, the F3 key and the button each raise LANNOLIX_Click on the host, and
            ' so do both presses on the read-only F3RO button. That makes four clicks, each named
            ' "G" because Kur passes that name to both grids.
            Tus(B.TextBox1, Keys.F3)
            B.Button1.PerformClick()
            B.TextBox1.Text = "k2"
            Dim R As TGrid.YaziKolonuBoxRO.YaziEditingControlBox = Duzenle(G, "a_ad", 0)
            Assert.True(R.TextBox1.ReadOnly)
            R.Button1.PerformClick()
            R.Button1.PerformClick()
            ' Returning to a_not commits the last editor. The row then holds the edited note, the
            ' untouched read-only text and the typed code k2.
            Duzenle(G, "a_not", 0)
            Assert.Equal("yeni not|y|k2|a", String.Join("|", G.DGV.Rows(0).Cells.Cast(Of DataGridViewCell).Select(Function(H) H.Value)))
            Assert.Equal({"Click G", "Click G", "Click G", "Click G"}, F.Cagrilar.Where(Function(C) C.StartsWith("Click")).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub TGrid_olaylari_aktarir_cevrilemeyen_degeri_sessizce_reddeder()
        Dim G As New TGrid With {.Name = "G"}
        Using F As New Ev(G)
            Kur(G, F, "N a_adet", "N a_not")
            G.Veri = Tablo("a_adet,a_not", {5, "x"})
            Dim Olaylar As New List(Of String)
            ' Each move raises CellEndEdit for the cell being left, then
            ' xLANNOLIX_Aktif_Hucre_Degisti with that cell as Onceki while CurrentCell is already
            ' the new one.
            AddHandler G.xLANNOLIX_Aktif_Hucre_Degisti, Sub(s, e, Onceki) Olaylar.Add("Degisti " & Onceki.ColumnIndex & "->" & G.DGV.CurrentCell.ColumnIndex)
            AddHandler G.xLANNOLIX_CellEndEdit, Sub(s, e) Olaylar.Add("Bitti " & e.ColumnIndex)
            Duzenle(G, "a_not", 0)
            Duzenle(G, "a_adet", 0)
            Assert.Equal("Bitti 0|Degisti 0->1|Bitti 1|Degisti 1->0", String.Join("|", Olaylar))
            ' a_adet holds an Integer. After "abc" is typed and the grid is asked to leave the
            ' cell, it stays on column 0 with the value 5, and no exception reaches the test.
            CType(G.DGV.EditingControl, TextBox).Text = "abc"
            Duzenle(G, "a_not", 0)
            Assert.Equal(0, G.DGV.CurrentCell.ColumnIndex)
            Assert.Equal(5, G.DGV("a_adet", 0).Value)
        End Using
    End Sub
#End Region

#Region "Metin kutulari"
    <Fact>
    Public Sub Ttextbox_tarihi_ustune_yazarak_duzenler_gecersizi_bugune_cevirir()
        Dim T As New Ttextbox
        ' The box is given the text "x" before it is shown, and once it is on the form TText gives
        ' TTAR.b.
        T.TextBox1.Text = "x"
        Using F As New Ev(T)
            Assert.Equal(TTAR.b, T.TText())
            ' Yukle2 names the box "Tarih" for the host's LANNOLIX_ calls and starts it at
            ' 12.03.2010.
            T.Yukle2("Tarih", Nothing, Nothing, Beyaz, Beyaz, Siyah, Siyah, 10, "12.03.2010", F)
            T.TextBox1.SelectionStart = 3
            ' Digits overwrite in place, and the month is not checked while typing: "45" at
            ' position 3 gives 12.45.2010.
            Bas(T.TextBox1, "45")
            Assert.Equal("12.45.2010", T.TText())
            T.TextBox1.SelectionStart = 2
            ' A digit typed on the dot moves the caret past it to 3 and leaves the text unchanged.
            Bas(T.TextBox1, "9")
            Assert.Equal(3, T.TextBox1.SelectionStart)
            T.TextBox1.SelectionStart = 1
            ' Backspace with the caret at 1 turns the second character into a space, keeping the
            ' date's length.
            Bas(T.TextBox1, vbBack)
            Assert.Equal("1 .45.2010", T.TText())
            ' On losing focus, invalid text is replaced by TTAR.b. A valid date is kept, and
            ' TarihUk gives it as year-month-day.
            Cagir(T.TextBox1, "OnLostFocus", EventArgs.Empty)
            Assert.Equal(TTAR.b, T.TText())
            T.TextBox1.Text = "15.01.2024"
            Cagir(T.TextBox1, "OnLostFocus", EventArgs.Empty)
            Assert.Equal("2024-01-15", T.TarihUk())
            ' Each key press and lost focus was forwarded to the host: 52, 53 and 57 are "4", "5"
            ' and "9", and 8 is Backspace.
            Assert.Equal({"KeyPress Tarih 52", "KeyPress Tarih 53", "KeyPress Tarih 57", "KeyPress Tarih 8", "LostFocus Tarih", "LostFocus Tarih"}, F.Cagrilar.ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub Tbtextbox_takvimle_eslesir_yil_disini_bugune_cevirir()
        Dim T As New Tbtextbox
        Using F As New Ev(T)
            Dim Takvim As DateTimePicker = Bul(Of DateTimePicker)(T, "DateTimePicker1")
            T.TextBox1.Text = "15.01.2024"
            ' A mouse press on the picker copies the text box's date into it. After the picker
            ' changes, the text box's LostFocus takes the picker's date.
            Cagir(Takvim, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))
            Assert.Equal(#1/15/2024#, Takvim.Value.Date)
            Takvim.Value = #2/20/2024#
            Cagir(T.TextBox1, "OnLostFocus", EventArgs.Empty)
            Assert.Equal("20.02.2024", T.TText())
            T.TextBox1.Text = "01.01.1899"
            ' A year of 1899 is rejected on LostFocus and replaced by TTAR.b.
            Cagir(T.TextBox1, "OnLostFocus", EventArgs.Empty)
            Assert.Equal(TTAR.b, T.TText())
        End Using
    End Sub

    <Fact>
    Public Sub TbTarih_bos_maskeye_yazilir_gecersiz_tarihi_maskeye_cevirir()
        Dim T As New TbTarih
        T.TextBox1.Text = "x"
        Using F As New Ev(T)
            ' Invalid text shows as the empty mask "__.__.____".
            Assert.Equal("__.__.____", T.TText())
            ' A "+" key press is marked as handled.
            Assert.True(Bas(T.TextBox1, "+"))
            T.TextBox1.SelectionStart = 0
            ' Digits typed from position 0 fill the mask and step over the dots, so "15012024"
            ' gives 15.01.2024.
            Bas(T.TextBox1, "15012024")
            Assert.Equal("15.01.2024", T.TText())
            Cagir(T.TextBox1, "OnLostFocus", EventArgs.Empty)
            Assert.Equal("15.01.2024", T.TText())
            ' An impossible day and month, year 1899 and year 2080 are each cleared back to the
            ' empty mask on LostFocus.
            For Each Yanlis As String In {"32.13.2024", "01.01.1899", "01.01.2080"}
                T.TextBox1.Text = Yanlis
                Cagir(T.TextBox1, "OnLostFocus", EventArgs.Empty)
                Assert.Equal("__.__.____", T.TText())
            Next
        End Using
    End Sub

    <Fact>
    Public Sub TbTarih_deger_okur_yazar_gun_ekler()
        Dim T As New TbTarih
        Using F As New Ev(T)
            T.Deger_Ata("15.01.2024")
            ' Deger_Oku gives the date as a quoted year-month-day literal, or NULL when the text
            ' is not a date.
            Assert.Equal("'2024-01-15'", T.Deger_Oku())
            ' Twenty days after 15 January 2024 is 4 February 2024. The X_S members give
            ' zero-padded strings and the X_L members give unpadded numbers.
            Assert.Equal(#2/4/2024#, CDate(T.X_Gun_Ekle(20)))
            Assert.Equal("2024|01|15|2024|1|15", String.Join("|", T.X_SYil, T.X_SAy, T.X_SGun, T.X_LYil, T.X_LAy, T.X_LGun))
            T.Deger_Ata("abc")
            Assert.Equal("NULL", T.Deger_Oku())
            ' With no valid date, X_Gun_Ekle returns the empty mask.
            Assert.Equal("__.__.____", T.X_Gun_Ekle(20))
        End Using
    End Sub

    <Fact>
    Public Sub TBSaat_saati_ustune_yazar_Esc_geri_alir_gecersizi_bos_maske_yapar()
        Dim S As New TBSaat, K As TextBox = Bul(Of TextBox)(S, "TextBox1")
        K.Text = ""
        Using F As New Ev(S)
            ' With empty text, the box shows TTAR.SAAT() followed by ":00".
            Assert.Equal(TTAR.SAAT() & ":00", S.TText())
            S.Deger_Ata("09:15")
            ' Deger_Oku quotes the time with the fixed date 01.01.1900.
            Assert.Equal("'01.01.1900 09:15:00'", S.Deger_Oku())
            ' GotFocus remembers the text. After "1430" is typed over it to give 14:30:00, Esc
            ' puts the remembered text back.
            Cagir(K, "OnGotFocus", EventArgs.Empty)
            K.SelectionStart = 0
            Bas(K, "1430")
            Assert.Equal("14:30:00", S.TText())
            Bas(K, ChrW(27))
            Assert.Equal("09:15:00", S.TText())
            K.Text = "abc"
            ' Text that is not a time makes Deger_Oku give NULL after LostFocus.
            Cagir(K, "OnLostFocus", EventArgs.Empty)
            Assert.Equal("NULL", S.Deger_Oku())
        End Using
    End Sub

    <Fact>
    Public Sub TTelefon_numarayi_maskeler_eksik_haneyi_ham_birakir()
        Dim T As New TTelefon With {.XFormat = "KTEL"}, U As New TTelefon With {.XFormat = "UTEL"}
        Using F As New Ev(T, U)
            Dim Maske As MaskedTextBox = Bul(Of MaskedTextBox)(T, "MaskText")
            Assert.Equal("", T.Deger_Oku())
            ' With KTEL, ten digits are shown in the (532) 123 45 67 mask, and Deger_Oku drops the
            ' parentheses.
            T.X_Text = "5321234567"
            Assert.Equal("(532) 123 45 67", T.X_Text)
            Assert.Equal("532 123 45 67", T.Deger_Oku())
            ' Five digits are too few for the mask, so the mask is emptied and the raw text kept.
            T.X_Text = "12345"
            Assert.Equal("", Maske.Mask)
            Assert.Equal("12345", T.X_Text)
            Maske.Text = "(212) 555 00 11"
            ' Called directly, the public LostFocus handler keeps complete masked text as it was
            ' typed.
            T.Metin_LostFocus(Maske, EventArgs.Empty)
            Assert.Equal("(212) 555 00 11", T.X_Text)
            ' Esc gives back the text the box had on entry, Enter goes on to the next box
            Cagir(Maske, "OnGotFocus", EventArgs.Empty)
            Maske.Text = "(212) 555 00 15"
            Tus(Maske, Keys.Escape)
            Assert.Equal("(212) 555 00 11", T.X_Text)
            T.ENT_GIT = U
            Tus(Maske, Keys.Enter)
            Application.DoEvents()
            Assert.True(U.ContainsFocus)
            ' With UTEL, a 12-digit number is returned by Deger_Oku as 90 (532) 123 45 67,
            ' parentheses included.
            U.X_Text = "905321234567"
            Assert.Equal("90 (532) 123 45 67", U.Deger_Oku())
        End Using
    End Sub
#End Region

#Region "Secim ve dugmeli kutular"
    <Fact>
    Public Sub CbMs_doldurulur_acilir_ve_isaretlenir()
        Dim C As New CbMs
        Using F As New Ev(C)
            Dim Olaylar As New List(Of String)
            AddHandler C.X_OLAY, Sub(Id, Ad, Sec) Olaylar.Add(Id & " " & Ad)
            ' Ekle_Data replaces the earlier "Eski" entry. Items read as the id padded to four
            ' digits, a space and the name, and Ekle_Veri appends after them.
            C.Ekle_Veri(99, "Eski", False)
            C.Ekle_Data(Tablo("a_id,a_adi", {3, "Ankara"}, {15, "İzmir"}), "a_id", "a_adi", False)
            C.Ekle_Veri(7, "Bursa", True)
            Assert.Equal({"0003 Ankara", "0015 İzmir", "0007 Bursa"}, C.F.CheckedListBox1.Items.Cast(Of String).ToArray())
            ' Goster(5, 5) sets the asserted Top to the mouse Y plus 20.
            C.Goster(5, 5)
            Assert.True(C.F.Visible)
            Assert.Equal(Control.MousePosition.Y + 20, C.F.Top)
            Cagir(C, "OnLeave", EventArgs.Empty)
            Assert.False(C.F.Visible)
            ' With X_Yon "UST" and X_Yukseklik 200, Top becomes the mouse Y minus 205, which is
            ' the height plus 5 above the pointer.
            C.X_Yon = "UST" : C.X_Yukseklik = 200
            C.Goster(5, 5)
            Assert.Equal(Control.MousePosition.Y - 205, C.F.Top)
            ' After Button1 the text box reads "Tümü", and after Button2 no item is selected.
            Bul(Of Button)(C.F, "Button1").PerformClick()
            Assert.Equal("Tümü", Bul(Of TextBox)(C, "TextBox1").Text)
            Bul(Of Button)(C.F, "Button2").PerformClick()
            Assert.Equal(0L, C.X_Secilen_Adet)
            ' BUL matches "İz" and "%urs" but not the lowercase "iz".
            Assert.True(C.F.BUL("İz"))
            Assert.True(C.F.BUL("%urs"))
            Assert.False(C.F.BUL("iz"))
            ' X_Sec picks an item by id, and the text box lists the selected names.
            C.X_Sec(3, True)
            Assert.Equal("Ankara", Bul(Of TextBox)(C, "TextBox1").Text)
            ' A tick from the keyboard (no click follows) shows at once
            C.F.CheckedListBox1.SetItemChecked(1, True)
            Assert.Equal("Ankara, İzmir", Bul(Of TextBox)(C, "TextBox1").Text)
            ' X_OLAY reports the id unpadded, followed by the name.
            Assert.Equal({"15 İzmir", "7 Bursa", "3 Ankara"}, Olaylar.Distinct().ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub CbMs_secilenleri_verir_ve_degistirir()
        Dim C As New CbMs
        Using F As New Ev(C)
            ' A final Ekle_Data argument of True ticks every item. Unticking 7 leaves the ids "3,
            ' 15", and the names come back quoted and comma-joined.
            C.Ekle_Data(Tablo("a_id,a_adi", {3, "Ankara"}, {15, "İzmir"}, {7, "3M"}), "a_id", "a_adi", True)
            C.X_Sec(7, False)
            Assert.Equal("3, 15", C.X_Secilenler("ID"))
            Assert.Equal("'Ankara', 'İzmir'", C.X_Secilenler("AD"))
            Assert.Equal("Ankara, İzmir", Bul(Of TextBox)(C, "TextBox1").Text)
            ' These are the counts of ticked, unticked and all items.
            Assert.Equal({2L, 1L, 3L}, {C.X_Secilen_Adet, C.X_Secilmeyen_Adet, C.X_Toplam_Adet})
            ' X_Liste and X_Genel_Liste give the same ID, AD and DR data in item order.
            Assert.Equal("3 Ankara True|15 İzmir True|7 3M False", String.Join("|", C.X_Liste().Rows.Cast(Of DataRow).Select(Function(R) R("ID") & " " & R("AD") & " " & R("DR"))))
            Assert.Equal("3 Ankara True|15 İzmir True|7 3M False", String.Join("|", C.X_Genel_Liste().Select(Function(L) L.ID & " " & L.AD & " " & L.DR)))
            ' X_Val reads the number before the space, so "0042 Ankara" gives 42.
            Assert.Equal(42L, C.X_Val("0042 Ankara"))
            ' X_Temizle unticks all items, and the text then reads "Hiçbiri".
            C.X_Temizle()
            Assert.Equal("", C.X_Secilenler("ID"))
            Assert.Equal("Hiçbiri", Bul(Of TextBox)(C, "TextBox1").Text)
        End Using
    End Sub

    <Fact>
    Public Sub B_Text_dugme_ve_F3_formu_cagirir_Esc_geri_alir()
        Dim T As New B_Text
        Using F As New Ev(T)
            ' Yukle names the box "Cari" and starts it at C001; the button and the F3 key each
            ' raise LANNOLIX_Click.
            T.Yukle("Cari", Beyaz, Beyaz, Siyah, Siyah, 20, "C001", F)
            T.Button1.PerformClick()
            Tus(T.TextBox1, Keys.F3)
            ' GotFocus remembers C001, and Esc restores it; Esc's key press is still forwarded to
            ' the host.
            Cagir(T.TextBox1, "OnGotFocus", EventArgs.Empty)
            T.TextBox1.Text = "Ali'nin"
            Bas(T.TextBox1, ChrW(27))
            Assert.Equal("C001", T.Get_Text)
            T.TextBox1.Text = "Ali'nin"
            ' LostFocus replaces the apostrophe with ´ and is forwarded to the host as well.
            T.TextBox1_LostFocus(T.TextBox1, EventArgs.Empty)
            Assert.Equal("Ali´nin", T.TText())
            Assert.Equal({"Click Cari", "Click Cari", "KeyPress Cari 27", "LostFocus Cari"}, F.Cagrilar.ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub B_TextRO_salt_okunur_dugmesi_formu_cagirir()
        Dim T As New B_TextRO
        Using F As New Ev(T)
            T.Yukle("Stok", Beyaz, Beyaz, Siyah, Siyah, 20, "S01", F)
            ' The text is read-only, but the button and F3 still raise Click, and the text stays
            ' S01.
            Assert.True(T.TextBox1.ReadOnly)
            T.Button1.PerformClick()
            Tus(T.TextBox1, Keys.F3)
            Assert.Equal({"Click Stok", "Click Stok"}, F.Cagrilar.ToArray())
            Assert.Equal("S01", T.TText())
        End Using
    End Sub

    <Fact>
    Public Sub Tmetin0_salt_okunur_Enter_sonrakine_gecer_Esc_geri_alir()
        Dim T As New Tmetin0, Sonraki As New TextBox
        Using F As New Ev(T, Sonraki)
            ' Yukle2 receives Sonraki as the box to move to on Enter.
            T.Yukle2("Aciklama", Sonraki, Nothing, Beyaz, Beyaz, Siyah, Siyah, 100, "ilk", F)
            Assert.True(T.Metin.ReadOnly)
            ' GotFocus remembers "ilk", and Esc restores it even though the box is read-only.
            ' Enter is marked as handled and moves focus to Sonraki once the message queue is
            ' pumped.
            Cagir(T.Metin, "OnGotFocus", EventArgs.Empty)
            T.Metin.Text = "ikinci"
            Bas(T.Metin, ChrW(27))
            Assert.Equal("ilk", T.TText())
            Assert.True(Bas(T.Metin, vbCr))
            Application.DoEvents()
            Assert.True(Sonraki.Focused)
            ' A LostFocus report arrives between the Esc and Enter key presses.
            Assert.Equal({"KeyPress Aciklama 27", "LostFocus Aciklama", "KeyPress Aciklama 13"}, F.Cagrilar.ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub TransRichText_metin_degisince_ustundekini_yeniden_cizer()
        Dim P As New Panel With {.Height = 80}, T As New TransRichText With {.Dock = DockStyle.Fill}
        P.Controls.Add(T)
        Using F As New Ev(P)
            Dim Cizim As Integer = 0
            AddHandler P.Paint, Sub(s, e) Cizim += 1
            ' Assigning Text makes the parent panel repaint: Paint has already run by the time the
            ' assignment returns, with no DoEvents in between.
            T.Text = "Dikkat"
            Assert.True(Cizim > 0)
        End Using
    End Sub
#End Region

End Class
