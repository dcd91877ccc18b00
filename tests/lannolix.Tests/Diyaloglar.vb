Imports System.IO
Imports lannolix.eyazdll4

' The agenda takvim on tbl_user_not, the news panel, the record info A_INFO and the bilgi dialog.
Public Class Diyaloglar
    Inherits El

    ''' <summary>
    ''' Key handed to every Calistir and Deger call in this class, so a fact's inserts and counts
    ''' reach one session. xUnit builds a new instance for each fact, so each fact starts with its
    ''' own value.
    ''' </summary>
    Private B As String = Yeni_Oturum()

    ''' <summary>
    ''' Today plus N days as a yyyy-MM-dd string, used both inside inserted literals and in Say
    ''' conditions. Now.Date drops the time of day, so Gun(0) is simply today's date.
    ''' </summary>
    Private Function Gun(ByVal N As Integer) As String
        Return Now.Date.AddDays(N).ToString("yyyy-MM-dd")
    End Function

    ''' <summary>Users Ali (group a_tur 1) and Veli, notes today (Ali), tomorrow (Veli), in 30 days (Ali); range 7 days.</summary>
    Private Function Ajanda() As takvim
        ' Ali's group 1 has a_tur 1 and Veli's group 2 has a_tur 0. The first fact expects the
        ' group 1 user to see every user's notes, and the group 2 user only his own with GroupBox1
        ' disabled.
        Calistir(B, "INSERT INTO tbl_user (a_id, a_kod, a_adi, a_grpid) VALUES (1, 'U1', 'Ali', 1), (2, 'U2', 'Veli', 2)")
        Calistir(B, "INSERT INTO tbl_user_grp (a_id, a_tur) VALUES (1, 1), (2, 0)")
        Calistir(B, "INSERT INTO tbl_001_parametre (a_sube_id, a_kod, a_deg) VALUES (-1, '043', '7')")
        ' All three notes carry a_firma 1. The note 30 days ahead lies outside the list opened on
        ' today, so a fresh form shows only the first two rows.
        Calistir(B, "INSERT INTO tbl_user_not (a_id, a_userid, a_tarih, a_saat, a_not, a_firma) VALUES (1, 1, '" & Gun(0) & "', 9, 'Ali notu', 1)," &
                 " (2, 2, '" & Gun(1) & "', 10, 'Veli notu', 1), (3, 1, '" & Gun(30) & "', 8, 'Uzak', 1)")
        Return Ac()
    End Function

    ''' <summary>
    ''' Show plus DoEvents lets the form's load work and queued window messages run before callers
    ''' read its controls. The caller owns the form and disposes it through Using.
    ''' </summary>
    Private Function Ac() As takvim
        Dim T As New takvim
        T.Show() : Application.DoEvents()
        Return T
    End Function

    ''' <summary>
    ''' Pairs the a_not and a_adi cells of each DGV1 row in grid order and joins the pairs with "|".
    ''' An empty grid gives an empty string, so one assertion checks the whole list.
    ''' </summary>
    Private Function Notlar(ByVal T As takvim) As String
        Return String.Join("|", Bul(Of DataGridView)(T, "DGV1").Rows.Cast(Of DataGridViewRow).Select(Function(R) R.Cells("a_not").Value & "/" & R.Cells("a_adi").Value))
    End Function

    ''' <summary>
    ''' Kosul is pasted into the SQL as it stands, so callers pass raw conditions with SQL quoting.
    ''' "1 = 1" counts every note.
    ''' </summary>
    Private Function Say(ByVal Kosul As String) As Integer
        Return CInt(Deger(B, "SELECT COUNT(*) FROM tbl_user_not WHERE " & Kosul))
    End Function

    <Fact>
    Public Sub Takvim_acilir_ve_araliktaki_notlari_listeler()
        Using T As takvim = Ajanda()
            Assert.Equal("Ali notu/Ali|Veli notu/Veli", Notlar(T))
            Assert.Equal(TTAR.b, Bul(Of TbTarih)(T, "TbTarih1").TText())
            ' RadioButton2 narrows the list to the current user's notes, so Veli's note for
            ' tomorrow drops out.
            Bul(Of RadioButton)(T, "RadioButton2").PerformClick()
            Assert.Equal("Ali notu/Ali", Notlar(T))
            Dim M As MonthCalendar = Bul(Of MonthCalendar)(T, "MonthCalendar1")
            ' After Button5, today, which holds Ali's note, is bolded, and tomorrow, which holds
            ' only Veli's, is not.
            Bul(Of Button)(T, "Button5").PerformClick()
            Assert.Contains(Now.Date, M.BoldedDates)
            Assert.DoesNotContain(Now.Date.AddDays(1), M.BoldedDates)
            ' Choosing the day 25 days ahead reloads the list: the note at 30 days falls in and
            ' today's note falls out.
            M.SetDate(Now.Date.AddDays(25))
            Assert.Equal("Uzak/Ali", Notlar(T))
        End Using
        ' The new KUL.KOD takes effect on the next form opened. For Veli, whose group has a_tur 0,
        ' only his note shows and RadioButton1 and GroupBox1 are off.
        KUL.KOD = "2"
        Using T As takvim = Ac()
            Assert.Equal("Veli notu/Veli", Notlar(T))
            Assert.False(Bul(Of RadioButton)(T, "RadioButton1").Checked)
            Assert.False(Bul(Of GroupBox)(T, "GroupBox1").Enabled)
        End Using
    End Sub

    ''' <summary>
    ''' B_KAYIT and Enter store the selected date in tarih and hide the form. Escape empties tarih
    ''' and hides it. Because the form is hidden rather than disposed, it can be shown again inside
    ''' one Using.
    ''' </summary>
    <Fact>
    Public Sub Takvim_tarih_secer_ya_da_bos_kapanir()
        Using T As takvim = Ajanda()
            Dim M As MonthCalendar = Bul(Of MonthCalendar)(T, "MonthCalendar1")
            M.SetDate(Now.Date.AddDays(3))
            Bul(Of Button)(T, "B_KAYIT").PerformClick()
            Assert.Equal(Now.Date.AddDays(3), CDate(T.tarih))
            Assert.False(T.Visible)
            T.Show()
            Tus(M, Keys.Escape)
            Assert.Equal("", T.tarih)
            Assert.False(T.Visible)
            T.Show()
            Tus(M, Keys.Enter)
            Assert.Equal(Now.Date.AddDays(3), CDate(T.tarih))
        End Using
    End Sub

    ''' <summary>
    ''' Button3 saves a note for the current user (a_userid 1) on the selected day with the next
    ''' a_id, 4. Straight quotes are stored as ´ and the text box is cleared, so a second click with
    ''' empty text inserts nothing.
    ''' </summary>
    <Fact>
    Public Sub Takvim_not_ekler_bos_notu_eklemez()
        Using T As takvim = Ajanda()
            Dim Metin As TextBox = Bul(Of TextBox)(T, "Panel2/TextBox1"), Saat As TextBox = Bul(Of TextBox)(T, "TextBox2")
            Metin.Text = "Toplantı 'A'" : Saat.Text = "14"
            Bul(Of Button)(T, "Button3").PerformClick()
            Assert.Equal(1, Say("a_id = 4 AND a_userid = 1 AND a_saat = 14 AND a_not = N'Toplantı ´A´' AND a_firma = 1 AND a_tarih = '" & Gun(0) & "'"))
            Assert.Equal("Ali notu/Ali|Toplantı ´A´/Ali|Veli notu/Veli", Notlar(T))
            Assert.Equal("", Metin.Text)
            Bul(Of Button)(T, "Button3").PerformClick()
            Assert.Equal(4, Say("1 = 1"))
            ' The non-numeric hour "x" is saved as 0, and Enter in the hour box saves the note
            ' just as Button3 does, taking a_id 5.
            Metin.Text = "Arama" : Saat.Text = "x"
            Bas(Saat, vbCr)
            Assert.Equal(1, Say("a_id = 5 AND a_saat = 0 AND a_not = N'Arama'"))
        End Using
    End Sub

    ''' <summary>
    ''' Every listed row is selected, yet Button2 deletes only the current user's. Note 1 goes and
    ''' Veli's note 2 stays. Note 3, 30 days ahead, was never in the grid and stays too.
    ''' </summary>
    <Fact>
    Public Sub Takvim_secili_notlardan_yalniz_kendi_notlarini_siler()
        Using T As takvim = Ajanda()
            For Each R As DataGridViewRow In Bul(Of DataGridView)(T, "DGV1").Rows
                R.Selected = True
            Next
            Bul(Of Button)(T, "Button2").PerformClick()
            Assert.Equal("Veli notu/Veli", Notlar(T))
            Assert.Equal(2, Say("a_id IN (2, 3)"))
            Assert.Equal(0, Say("a_id = 1"))
        End Using
    End Sub

    ''' <summary>
    ''' Button4 saves only edits to the current user's rows. Row 0 gets hour 11 and its
    ''' 600-character note cut to 510, while the edit on Veli's row 1 is dropped.
    ''' </summary>
    <Fact>
    Public Sub Takvim_kendi_notlarindaki_degisikligi_kaydeder()
        Using T As takvim = Ajanda()
            Dim G As DataGridView = Bul(Of DataGridView)(T, "DGV1")
            G("a_saat", 0).Value = 11 : G("a_not", 0).Value = New String("x"c, 600)
            G("a_not", 1).Value = "Değişti"
            Bul(Of Button)(T, "Button4").PerformClick()
            Assert.Equal(1, Say("a_id = 1 AND a_saat = 11 AND LEN(a_not) = 510"))
            Assert.Equal(1, Say("a_id = 2 AND a_not = N'Veli notu'"))
        End Using
    End Sub

    ''' <summary>
    ''' Button7 on a day without notes reports that nothing is chosen. With the current cell on
    ''' Veli's note it copies that note, and Button8 pastes it on the selected day as a_id 4 for the
    ''' current user, keeping hour 10 and the text.
    ''' </summary>
    <Fact>
    Public Sub Takvim_notu_kopyalayip_secili_gune_yapistirir()
        Using T As takvim = Ajanda()
            Dim M As MonthCalendar = Bul(Of MonthCalendar)(T, "MonthCalendar1")
            M.SetDate(Now.Date.AddDays(-20))
            Bul(Of Button)(T, "Button7").PerformClick()
            Assert.Equal({"Kopyalanacak Veriler Seçilmemiş"}, Mesajlar.ToArray())
            M.SetDate(Now.Date)
            Bul(Of DataGridView)(T, "DGV1").CurrentCell = Bul(Of DataGridView)(T, "DGV1")("a_not", 1)
            Bul(Of Button)(T, "Button7").PerformClick()
            M.SetDate(Now.Date.AddDays(5))
            Bul(Of Button)(T, "Button8").PerformClick()
            Assert.Equal(1, Say("a_id = 4 AND a_userid = 1 AND a_saat = 10 AND a_not = N'Veli notu' AND a_tarih = '" & Gun(5) & "'"))
            Assert.Equal("Veli notu/Ali", Notlar(T))
        End Using
    End Sub

    <Fact>
    Public Sub Haber_paneli_en_yeni_on_haberi_dizer_adres_yoksa_uyari_cizer()
        ' The twelve items are dated 1 to 12 January. The panel keeps the ten newest, newest
        ' first, so Haber 12 leads and Haber 3 is tenth, each below the one before.
        Dim Dosya As String = Path.GetTempFileName()
        File.WriteAllText(Dosya, "<rss><channel>" & String.Concat(Enumerable.Range(1, 12).Select(Function(i) "<item><title>Haber " & i & "</title><link>http://127.0.0.1/" & i &
            "</link><pubDate>" & New Date(2024, 1, i).ToString("r") & "</pubDate></item>")) & "</channel></rss>")
        ' HABER_ADRES is set before each New because the panel reads it while being built. It is
        ' emptied again for the second panel.
        HABER_ADRES = Dosya
        Using H As New HaberNesnesi With {.Width = 400}
            Assert.Equal(10, H.Controls.Count)
            Assert.Equal("Haber 12", H.Haberler(0).LinkLabel1.Text)
            Assert.Equal("Haber 3", H.Haberler(9).LinkLabel1.Text)
            Assert.True(H.Haberler(9).Top > H.Haberler(8).Bottom)
        End Using
        HABER_ADRES = ""
        ' With no address, Haberler stays Nothing and a pixel of colour 160,160,160 is expected on
        ' the middle row. Assigning Haberler later builds one control per item.
        Using H As New HaberNesnesi With {.Size = New Size(400, 100)}
            Assert.Null(H.Haberler)
            Dim Resim As New Bitmap(400, 100)
            H.DrawToBitmap(Resim, New Rectangle(0, 0, 400, 100))
            Assert.Contains(Enumerable.Range(0, 400).Select(Function(x) Resim.GetPixel(x, 50).ToArgb()), Function(R) R = Color.FromArgb(160, 160, 160).ToArgb())
            H.Haberler = New List(Of SiteHaber) From {New SiteHaber}
            Assert.Equal(1, H.Controls.Count)
        End Using
    End Sub

    ''' <summary>
    ''' The dictionary row maps Kapat to Close. Button2 reads Close because L_LISAN is a_english
    ''' when the form is shown, and setting it back afterwards does not retranslate.
    ''' </summary>
    <Fact>
    Public Sub Kayit_bilgisi_olusturan_ve_degistireni_gosterir()
        Calistir(B, "INSERT INTO tbl_user (a_id, a_kod, a_adi) VALUES (1, 'U1', 'Ali'), (2, 'U2', 'Veli')")
        Calistir(B, "INSERT INTO tbl_001_cari (a_id, a_cuser, a_cdate, a_ctime, a_muser, a_mdate, a_mtime) VALUES" &
                 " (5, 1, '2024-01-15', '2024-01-15 10:20:30', 2, '2024-02-01', '2024-02-01 08:05:00'), (6, 1, '2024-01-15', '2024-01-15 10:20:30', 9, '2024-02-01', NULL)")
        Calistir(B, "INSERT INTO tbl_sozluk (a_turkce, a_english) VALUES ('Kapat', 'Close')")
        L_LISAN = "a_english"
        Using A As New A_INFO
            A.Show() : Application.DoEvents()
            L_LISAN = "a_turkce"
            Dim Etiketler As Func(Of String) = Function() String.Join("|", {"CKOD", "CAD", "CTAR", "CSAAT", "MKOD", "MAD", "MTAR", "MSAAT"}.Select(Function(Ad) Bul(Of Label)(A, Ad).Text))
            Assert.Equal("Close", Bul(Of Button)(A, "Button2").Text)
            ' Record 5 fills creator and modifier code, name, date (dd.MM.yyyy) and time (with a
            ' leading space). Record 6 has modifier 9, who is not a user, and a NULL time, and
            ' Kart_Bilgi then leaves all eight labels empty.
            A.Kart_Bilgi("tbl_001_cari", 5)
            Assert.Equal("U1|Ali|15.01.2024| 10:20:30|U2|Veli|01.02.2024| 08:05:00", Etiketler())
            A.Kart_Bilgi("tbl_001_cari", 6)
            Assert.Equal("|||||||", Etiketler())
            ' Hareket_Bilgi2 on the same record still shows the creator and the modify date, and
            ' blanks the unknown modifier and the NULL time.
            A.Hareket_Bilgi2("tbl_001_cari", 0, 6)
            Assert.Equal("U1|Ali|15.01.2024| 10:20:30|||01.02.2024|", Etiketler())
            Bul(Of Button)(A, "Button2").PerformClick()
            Assert.True(A.IsDisposed)
        End Using
    End Sub

    ''' <summary>
    ''' Cevap is the answer the next dialogs return. MKUTU with EH and SORU with HE return it, a
    ''' plain T box returns XL_Tamam whatever Cevap holds, and each text is recorded in Mesajlar.
    ''' </summary>
    <Fact>
    Public Sub Bilgi_mesaji_gosterir_ve_basilan_dugmeyi_dondurur()
        Cevap = XL_Hayir
        Assert.Equal(XL_Hayir, MKUTU("Kayıt silinsin mi?", "EH", "Uyarı"))
        Assert.Equal(XL_Tamam, MKUTU("Kaydedildi", "T", "Bilgi"))
        Cevap = XL_Evet
        Assert.Equal(XL_Evet, SORU("Uyarı", "Devam?", "HE"))
        Assert.Equal({"Kayıt silinsin mi?", "Kaydedildi", "Devam?"}, Mesajlar.ToArray())
        L_LISAN = "a_english"
        ' Captions follow L_LISAN at Show, and the title Uyarı turns red. Cagir raises
        ' OnLinkClicked by name because LinkLabel has no PerformClick. The link copies METIN, and
        ' BHAYIR stores XL_Hayir in CIKAN and hides the form.
        Using F As New bilgi With {.Tag = "elle"}
            F.BASLIK.Text = "Uyarı" : F.METIN.Text = "Dikkat"
            F.Show()
            L_LISAN = "a_turkce"
            Assert.Equal(Color.Red, F.BASLIK.ForeColor)
            Assert.Equal("&Yes|&No", F.BEVET.Text & "|" & F.BHAYIR.Text)
            Cagir(F.LinkLabel1, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(F.LinkLabel1.Links(0)))
            Assert.Equal("Dikkat", Clipboard.GetText())
            F.BHAYIR.PerformClick()
            Assert.Equal(XL_Hayir, F.CIKAN)
            Assert.False(F.Visible)
        End Using
    End Sub

End Class
