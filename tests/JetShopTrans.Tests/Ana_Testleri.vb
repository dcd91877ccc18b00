Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports JetShopTrans
Imports lannolix.eyazdll4

' The program's form Ana, created as the program creates it (New, Show: Ana_Load reads Kopru.ini in the
' working directory), on a head-office and a branch database of the stand-in.
Public Class Ana_Testleri
    Implements IDisposable

    ''' <summary>
    ''' Ac fills all three fields, so every test starts with its own pair of databases and its own
    ''' form. Merkez is the head office's connection string and Sube the branch's.
    ''' </summary>
    Dim F As Ana, Merkez As String, Sube As String

    ''' <summary>
    ''' Call Ac first in every test. It builds both connection strings and moves the process into a
    ''' fresh folder. Unless Ini is False, it writes Kopru.ini before the form is created and shown,
    ''' because the form reads the file while loading.
    ''' </summary>
    Sub Ac(Optional ByVal Ini As Boolean = True)
        Merkez = Yeni_Oturum() : Sube = Yeni_Veritabani()
        ' The relative path Kopru.ini used below resolves against this new GUID-named temp folder,
        ' which keeps each test's ini file apart from the others.
        Environment.CurrentDirectory = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "jst-" & Guid.NewGuid.ToString("N"))).FullName
        If Ini Then File.WriteAllLines("Kopru.ini", {Satir(Sube), Satir(Merkez), "001;10;1;"})
        F = New Ana
        F.Show()
    End Sub

    ''' <summary>
    ''' Reduces a connection string to the ini layout of data source, catalog, user id and password
    ''' joined by ';'. Example: Data Source=h, Initial Catalog=d, User ID=u, Password=p gives
    ''' h;d;u;p.
    ''' </summary>
    Shared Function Satir(ByVal Baglanti As String) As String
        Dim B As New SqlClient.SqlConnectionStringBuilder(Baglanti)
        Return B.DataSource & ";" & B.InitialCatalog & ";" & B.UserID & ";" & B.Password
    End Function

    Sub Tikla(ByVal Olay As String)
        ' Calls a private instance handler of Ana by name, with a Nothing sender and
        ' EventArgs.Empty, as a click or tick would, without needing the control to be visible or
        ' enabled. A misspelt name makes GetMethod return Nothing and this line throw, and an
        ' exception inside the handler arrives wrapped in TargetInvocationException.
        GetType(Ana).GetMethod(Olay, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(F, {Nothing, EventArgs.Empty})
    End Sub

    Function K(ByVal Ad As String) As Control
        ' Searches all nested controls by Name and takes the first match. A name that matches
        ' nothing throws IndexOutOfRangeException instead of returning Nothing.
        Return F.Controls.Find(Ad, True)(0)
    End Function

    Function T1() As Thread
        ' Reads Ana's private instance field T1 by reflection, and the callers use the result as a
        ' Thread. If the field is renamed, GetField returns Nothing and this line throws.
        Return GetType(Ana).GetField("T1", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(F)
    End Function

    Shared Function Say(ByVal Baglanti As String, ByVal Tablo As String, Optional ByVal Kosul As String = "1 = 1") As Integer
        ' Tablo and Kosul are pasted into the SQL as raw fragments, and the default condition 1 =
        ' 1 counts every row. Example: Say(Merkez, "tbl_x", "a_id = 6") sends SELECT COUNT(*) FROM
        ' tbl_x WHERE a_id = 6.
        Return CInt(Deger(Baglanti, "SELECT COUNT(*) FROM " & Tablo & " WHERE " & Kosul))
    End Function

    Function Log() As String
        Dim T = SQL_TABLO_2005(Merkez, "SELECT a_not FROM tbl_001_JetTrans_Log ORDER BY a_id")
        ' Joins every a_not in a_id order with '|'. A single Contains can then check that two
        ' messages were written back to back, as in "1 Adet Cari Aktarılacak |1 Adet Cari
        ' Aktarıldı. ". The trailing spaces inside the messages must match exactly.
        Return String.Join("|", T.Rows.Cast(Of DataRow).Select(Function(R) CStr(R(0))))
    End Function

    Shared Sub Bekle(ByVal Kosul As Func(Of Boolean))
        Dim Son = Now.AddSeconds(30)
        ' Polls every 20 ms for at most 30 seconds and calls DoEvents each time, so the form's
        ' timer and any work posted to the UI thread run while the test waits. A timeout returns
        ' silently, so the assertion that follows is what fails.
        Do Until Kosul() OrElse Now > Son
            Application.DoEvents() : Thread.Sleep(20)
        Loop
    End Sub

    Sub Tablolar()
        Tikla("Tablo_Olustur_Click")
        ' Clearing Mesajlar after the table-creation handler means later checks of Mesajlar.Last,
        ' or of an empty list, see only messages from the step under test.
        Mesajlar.Clear()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closing goes through Kapat_Click, which sets STATU to 2 and lets the thread end, as the
        ' Kapat test checks. A form that is already disposed, as at the end of that test, is
        ' skipped.
        If F IsNot Nothing AndAlso Not F.IsDisposed Then Tikla("Kapat_Click")
    End Sub

    <Fact>
    Public Sub Acilis_tanimlari_okur_ve_servisi_baslatir()
        Ac()
        Assert.Equal(New SqlClient.SqlConnectionStringBuilder(Merkez).InitialCatalog, K("EDB").Text)
        Assert.Equal("10", K("SNQ").Text)
        ' B_SQL and T_SQL both take the head office's connection and L_SQL the branch's. Later
        ' tests swap L_SQL to point the form's transfers at another branch database.
        Assert.Equal(Merkez, B_SQL) : Assert.Equal(Sube, L_SQL) : Assert.Equal(Merkez, T_SQL)
        Assert.Equal("tbl_001_", KUL.tfrm_L) : Assert.Equal(1, KUL.ID_SUBE) : Assert.Equal(10, F.SENK)
        Assert.Equal({"a_id", "a_tarih", "a_not"}, CType(K("DGV1"), DataGridView).Columns.Cast(Of DataGridViewColumn).Select(Function(C) C.DataPropertyName).ToArray)
        Assert.True(T1.IsAlive)
    End Sub

    <Fact>
    Public Sub Tanimsiz_acilis_uyarir_ve_acik_kalir()
        Ac(False)
        ' The warning must be the only message, and the form stays visible with T1 never started.
        Assert.Equal({"Tanımlar bulunamadı. Bağlantı Ayarlarını Kontrol Ediniz. "}, Mesajlar.ToArray)
        Assert.True(F.Visible)
        Assert.Equal(ThreadState.Unstarted, T1.ThreadState)
        ' Alan and Ayar pair by index across eleven values. The four branch values from
        ' Satir(Sube) go to WIP, WDB, WUN and WPW, the four head-office values to EIP, EDB, EUN
        ' and EPW, and then 001, 10 and 1 go to ESN, SNQ and ESID.
        Dim Alan = {"WIP", "WDB", "WUN", "WPW", "EIP", "EDB", "EUN", "EPW", "ESN", "SNQ", "ESID"}, Ayar = (Satir(Sube) & ";" & Satir(Merkez) & ";001;10;1").Split(";"c)
        For i = 0 To 10
            K(Alan(i)).Text = Ayar(i)
        Next
        ' Saving comes first, then the tables are created, because the queue insert below needs
        ' tbl_001_JetTrans_cari.
        Tikla("Kaydet_Click") : Tablolar()
        Calistir(Merkez, "INSERT INTO tbl_001_cari (a_id, a_kod, a_adi) VALUES (7, N'C7', N'Ali'); INSERT INTO tbl_001_JetTrans_cari (a_sube_id, a_ref_id, a_tarih) VALUES (1, 7, GETDATE())")
        ' SENK is in seconds: the ini's 10 becomes SENK = 10, and Kaydet refuses less than 10.
        ' Setting it to 1 once the thread runs lets a pass come well within Bekle's 30-second
        ' limit.
        Bekle(Function() T1.IsAlive) : Thread.Sleep(600)
        F.SENK = 1
        Tikla("ServisBD_Click")
        Bekle(Function() Log().Contains("Cari Aktarıldı"))
        Assert.Contains("1 Adet Cari Aktarılacak |1 Adet Cari Aktarıldı. ", Log)
        Assert.Equal("Ali", Deger(Sube, "SELECT a_adi FROM tbl_001_cari WHERE a_id = 7"))
    End Sub

    <Fact>
    Public Sub Kaydet_10_saniyeden_azi_reddeder_yoksa_yazar()
        Ac()
        ' Eski keeps the file's text so the test can show that a refused save leaves the file
        ' unchanged.
        Dim Eski = File.ReadAllText("Kopru.ini")
        K("SNQ").Text = "9"
        Tikla("Kaydet_Click")
        Assert.Equal("Senktron 10 Saniyeden Az olmamalıdır. ", Mesajlar.Last)
        Assert.Equal(Eski, File.ReadAllText("Kopru.ini"))
        K("SNQ").Text = "30" : K("ESID").Text = "2" : K("ESN").Text = "002"
        Tikla("Kaydet_Click")
        Assert.Equal("Tanımlar kaydedildi. ", Mesajlar.Last)
        Dim S = File.ReadAllLines("Kopru.ini")
        ' A successful save does not use the three-line layout Ac writes. It writes eleven lines,
        ' and the third still holds code;interval;branch id;.
        Assert.Equal(11, S.Length)
        Assert.Equal("002;30;2;", S(2))
        Assert.Equal(30, F.SENK) : Assert.Equal(2, KUL.ID_SUBE)
        ' Changing the firm code moves KUL.tfrm to tbl_002_ while KUL.tfrm_L stays tbl_001_, so
        ' the two prefixes are set separately.
        Assert.Equal("tbl_002_", KUL.tfrm) : Assert.Equal("tbl_001_", KUL.tfrm_L)
    End Sub

    <Fact>
    Public Sub Servis_dugmesi_calistirir_ve_durdurur()
        Ac()
        Tikla("ServisBD_Click")
        ' Each call toggles STATU between 0 and 1, and Label2 and the button text follow it.
        Assert.Equal(1, F.STATU) : Assert.Equal("ÇALIŞIYOR", K("Label2").Text) : Assert.Equal("Servisi DURDUR", K("ServisBD").Text)
        Tikla("ServisBD_Click")
        Assert.Equal(0, F.STATU) : Assert.Equal("DURUYOR", K("Label2").Text) : Assert.Equal("Servisi ÇALIŞTIR", K("ServisBD").Text)
    End Sub

    <Fact>
    Public Sub Zamanli_servis_kuyruktaki_kayitlari_aktarir()
        Ac() : Tablolar()
        ' The two arrays pair by index. Queue depo goes with table tbl_001_ambar, and the user
        ' queue and table have no firm prefix, which is why index 7 uses tbl_ in place of
        ' tbl_001_.
        Dim Kuyruk = {"stok", "cari", "kasa", "banka", "depo", "personel", "sube", "user"}, Tablo = {"tbl_001_stok", "tbl_001_cari", "tbl_001_kasa", "tbl_001_banka", "tbl_001_ambar", "tbl_001_personel", "tbl_001_sube", "tbl_user"}
        For i = 0 To 7
            Calistir(Merkez, "INSERT INTO " & Tablo(i) & " (a_id, a_kod) VALUES (5, N'K5'), (6, N'K6')")
            ' Each queue gets one row for branch 1 with record 5 and one for branch 2 with record
            ' 6. Only the branch-1 row should be transferred and removed.
            Calistir(Merkez, "INSERT INTO " & If(i = 7, "tbl_", "tbl_001_") & "JetTrans_" & Kuyruk(i) & " (a_sube_id, a_ref_id, a_tarih) VALUES (1, 5, GETDATE()), (2, 6, GETDATE())")
        Next
        Bekle(Function() T1.IsAlive) : Thread.Sleep(600)
        F.SENK = 1
        Tikla("ServisBD_Click")
        ' Waits until the user queue, the last in the list, has no branch-1 row while STATU is
        ' still 1, then stops the service.
        Bekle(Function() Say(Merkez, "tbl_JetTrans_user", "a_sube_id = 1") = 0 AndAlso F.STATU = 1)
        Tikla("ServisBD_Click")
        ' In every table record 5 reaches the branch and record 6 does not, and each queue keeps
        ' exactly one row, the branch-2 one.
        For i = 0 To 7
            Assert.Equal("K5", Deger(Sube, "SELECT a_kod FROM " & Tablo(i) & " WHERE a_id = 5"))
            Assert.Equal(0, Say(Sube, Tablo(i), "a_id = 6"))
            Assert.Equal(1, Say(Merkez, If(i = 7, "tbl_", "tbl_001_") & "JetTrans_" & Kuyruk(i)))
        Next
        Assert.Contains("1 Adet Stok Aktarıldı. |1 Adet Kasa Aktarılacak ", Log)
        ' A stop pressed while a pass runs holds when the pass ends.
        Calistir(Merkez, "INSERT INTO tbl_JetTrans_user (a_sube_id, a_ref_id, a_tarih) VALUES (1, 5, GETDATE())")
        Tikla("ServisBD_Click")
        ' The click above starts the service again. STATU 3 is the state the test waits for so
        ' that the next click lands while a pass is running.
        Bekle(Function() F.STATU = 3)
        Tikla("ServisBD_Click")
        Bekle(Function() Say(Merkez, "tbl_JetTrans_user", "a_sube_id = 1") = 0)
        Dim Son = Now.AddSeconds(1)
        ' Waiting a full second after the queue empties means STATU is checked after the pass has
        ' ended, not during its last steps.
        Bekle(Function() Now > Son)
        Assert.Equal(0, F.STATU)
    End Sub

    <Fact>
    Public Sub Kapanan_servisin_uyarisi_arayuz_is_parcaciginda_cikar()
        Ac()
        Bekle(Function() T1.IsAlive)
        F.STATU = 2
        ' The test thread sleeps without pumping messages. A warning raised straight from the
        ' worker thread would appear in Mesajlar during this sleep, while one posted to the UI
        ' thread appears only once Bekle calls DoEvents.
        Thread.Sleep(1500)
        Assert.Empty(Mesajlar)
        Bekle(Function() Mesajlar.Count > 0)
        Assert.Equal({"Servis Kapatıldı. Yazılımı Yeniden Başlatınız."}, Mesajlar.ToArray)
        ' The thread must end within 5 seconds after STATU becomes 2.
        Assert.True(T1.Join(5000))
    End Sub

    <Fact>
    Public Sub Log_listesi_zamanlayici_ve_temizleme()
        Ac() : Tablolar()
        ' The fixed date checks the grid's format: 2024-01-15 17:30:05 must show as 15.01.2024
        ' 17:30:05.
        Calistir(Merkez, "INSERT INTO tbl_001_JetTrans_Log (a_tarih, a_not) VALUES ('2024-01-15 17:30:05', N'sıfır')")
        ' The quotes check that Log_Yaz stores such text unchanged.
        F.Log_Yaz("deneme 'bir'")
        Tikla("Log_Bul_Click")
        Dim G = CType(K("DGV1"), DataGridView)
        ' The grid lists newest first: the row from Log_Yaz is row 0 and the inserted row is row
        ' 1.
        Assert.Equal("deneme 'bir'", G.Rows(0).Cells("a_not").Value)
        Assert.Equal("15.01.2024 17:30:05", G.Rows(1).Cells("a_tarih").FormattedValue)
        F.STATU = 2 : F.Log_Yaz("iki")
        ' A tick with STATU 2 shows KAPANMIŞ and HATA and also refreshes the grid, which puts
        ' "iki" on top.
        Tikla("Timer1_Tick")
        Assert.Equal("KAPANMIŞ", K("Label2").Text) : Assert.Equal("HATA", K("ServisBD").Text)
        Assert.Equal("iki", G.Rows(0).Cells("a_not").Value)
        Bekle(Function() Mesajlar.Count > 0)
        ' Ortam.Cevap sets the answer the next question receives. The closed state's warning is
        ' waited for and cleared first, so the list below holds only the delete messages.
        Mesajlar.Clear() : Ortam.Cevap = XL_Hayir
        Tikla("Log_Sil_Click")
        ' With the answer No all three rows stay: the inserted one, "deneme 'bir'" and "iki".
        Assert.Equal(3, Say(Merkez, "tbl_001_JetTrans_Log"))
        Ortam.Cevap = XL_Evet
        Tikla("Log_Sil_Click")
        Assert.Equal(0, Say(Merkez, "tbl_001_JetTrans_Log"))
        ' Both attempts ask the same question, and only the accepted one adds the confirmation.
        Assert.Equal({"Log Kayıtları Silinsin mi ?", "Log Kayıtları Silinsin mi ?", "Log Tabloları Temizlendi. "}, Mesajlar.ToArray)
    End Sub

    <Fact>
    Public Sub Yonetim_tablolarini_olusturur()
        Ac()
        Ortam.Cevap = XL_Hayir
        Tikla("Tablo_Olustur_Click")
        ' With the answer No no table is made, so querying the log table fails with SqlException.
        Assert.Throws(Of SqlClient.SqlException)(Sub() Say(Merkez, "tbl_001_JetTrans_Log"))
        Ortam.Cevap = XL_Evet
        Tikla("Tablo_Olustur_Click")
        Assert.Equal("Yönetimsel Tablolar Oluşturuldu. ", Mesajlar.Last)
        For Each T In {"Log", "stok", "cari", "kasa", "banka", "depo", "personel", "sube"}
            ' Each firm queue and the log table exist and start empty.
            Assert.Equal(0, Say(Merkez, "tbl_001_JetTrans_" & T))
        Next
        ' The insert and both counts succeed only if the unprefixed tables tbl_JetTrans_sipdet,
        ' _user and _sipmas exist. A total of 0 also shows that the sipdet row adds nothing to the
        ' other two.
        Calistir(Merkez, "INSERT INTO tbl_JetTrans_sipdet (a_sube_id, a_ref_id, a_ref_tur, a_tarih) VALUES (1, 2, 33, GETDATE())")
        Assert.Equal(0, Say(Merkez, "tbl_JetTrans_user") + Say(Merkez, "tbl_JetTrans_sipmas"))
    End Sub

    <Fact>
    Public Sub Tetikleri_olusturur_ve_siler()
        Ac()
        ' In LIKE, the underscore of TG_ matches any single character, so the pattern counts names
        ' starting with TG, then any one character, and ending in JetTrans.
        Dim Tetik = Function() Say(Merkez, "__nesne", "tur = 'TRIGGER' AND ad LIKE 'TG_%JetTrans'")
        Tikla("Tetik_Olustur_Click")
        ' Creating gives 16 triggers, and a refused delete below leaves all 16.
        Assert.Equal(16, Tetik())
        Assert.Equal("Tablo Tetikleri Oluşturuldu ", Mesajlar.Last)
        Ortam.Cevap = XL_Hayir
        Tikla("Tetik_Sil_Click")
        Assert.Equal(16, Tetik())
        Ortam.Cevap = XL_Evet
        Tikla("Tetik_Sil_Click")
        Assert.Equal(0, Tetik())
        Assert.Equal("Tablo Tetikleri Silindi. ", Mesajlar.Last)
    End Sub

    <Fact>
    Public Sub Elle_tam_aktarim_merkezden_subeye_kopyalar()
        Ac() : Tablolar()
        Calistir(Merkez, "INSERT INTO tbl_001_stok (a_id, a_kod, a_adi, a_sfiyat) VALUES (5, N'S5', N'Kalem', 12.5)")
        Calistir(Merkez, "INSERT INTO tbl_001_stoklot (a_sid, a_lotadi, a_bcarp) VALUES (5, N'BRK5', 6)")
        Calistir(Merkez, "INSERT INTO tbl_001_stokdeg (a_ambid, a_id, a_kalan) VALUES (1, 5, 3)")
        Calistir(Merkez, "INSERT INTO tbl_001_stokparti (a_tur, a_id, a_sira, a_stok_id, a_lotno, a_giren) VALUES (1, 9, 1, 5, N'L1', 4)")
        Calistir(Merkez, "INSERT INTO tbl_001_cari (a_id, a_kod, a_adi) VALUES (7, N'C7', N'Ali')")
        Calistir(Merkez, "INSERT INTO tbl_001_kasa (a_id, a_kod, a_adi) VALUES (2, N'K2', N'Merkez Kasa')")
        Calistir(Merkez, "INSERT INTO tbl_001_banka (a_id, a_kod, a_adi, a_hesgun) VALUES (3, N'B3', N'Banka', 1)")
        Calistir(Merkez, "INSERT INTO tbl_001_bankatakor (a_bankaid, a_taksay, a_oran) VALUES (3, 3, 2.5)")
        Calistir(Merkez, "INSERT INTO tbl_001_bankageriodeme (a_bankaid, a_taksay, a_oran, a_gun) VALUES (3, 3, 1, 30)")
        Calistir(Merkez, "INSERT INTO tbl_001_ambar (a_id, a_kod, a_adi) VALUES (1, N'D1', N'Depo')")
        Calistir(Merkez, "INSERT INTO tbl_001_personel (a_id, a_kod, a_adi) VALUES (4, N'P4', N'Veli')")
        Calistir(Merkez, "INSERT INTO tbl_001_sube (a_id, a_kod, a_adi) VALUES (1, N'SB1', N'Şube')")
        Calistir(Merkez, "INSERT INTO tbl_001_sube_banka VALUES (3, 1); INSERT INTO tbl_001_sube_kasa VALUES (2, 1); INSERT INTO tbl_001_sube_kul VALUES (1, 1)")
        Calistir(Merkez, "INSERT INTO tbl_user (a_id, a_kod, a_adi) VALUES (1, N'admin', N'Yönetici')")
        Calistir(Merkez, "INSERT INTO tbl_userfrm (a_userid, a_firma) VALUES (1, 1)")
        ' With STATU 1 the manual run refuses and copies nothing. With STATU 0 it runs, copies
        ' every table checked below and leaves STATU at 0.
        F.STATU = 1
        Tikla("Senkron_Test_Click")
        Assert.Equal("Servis zaten çalışıyor. Manuel Tekrar çalıştırılamaz. Önce çalışan Servisi Durdurunuz.", Mesajlar.Last)
        Assert.Equal(0, Say(Sube, "tbl_001_stok"))
        F.STATU = 0
        Tikla("Senkron_Test_Click")
        Assert.Equal("Aktarıldı.", Mesajlar.Last)
        Assert.Equal(12.5, CDbl(Deger(Sube, "SELECT a_sfiyat FROM tbl_001_stok WHERE a_id = 5")))
        For Each S In {"tbl_001_stoklot WHERE a_lotadi = 'BRK5'", "tbl_001_stokdeg WHERE a_kalan = 3", "tbl_001_stokparti WHERE a_lotno = 'L1'",
                       "tbl_001_cari WHERE a_adi = 'Ali'", "tbl_001_kasa WHERE a_id = 2", "tbl_001_banka WHERE a_hesgun = 1",
                       "tbl_001_bankatakor WHERE a_oran = 2.5", "tbl_001_bankageriodeme WHERE a_gun = 30", "tbl_001_ambar WHERE a_id = 1",
                       "tbl_001_personel WHERE a_adi = 'Veli'", "tbl_001_sube WHERE a_adi = 'Şube'", "tbl_001_sube_banka WHERE a_bankaid = 3",
                       "tbl_001_sube_kasa WHERE a_kasaid = 2", "tbl_001_sube_kul WHERE a_userid = 1", "tbl_user WHERE a_kod = 'admin'",
                       "tbl_userfrm WHERE a_userid = 1"}
            ' Each entry is a table plus its condition. S is passed as the assertion message, so a
            ' failure names the entry.
            Assert.True(1 = CInt(Deger(Sube, "SELECT COUNT(*) FROM " & S)), S)
        Next
        Assert.Equal(0, F.STATU)
        Assert.Contains("1 Adet Kullanıcı Aktarıldı. ", Log)
    End Sub

    <Fact>
    Public Sub Sube_siparisi_merkeze_fisiyle_gider()
        Ac() : Tablolar()
        Calistir(Sube, "INSERT INTO tbl_001_01_sipmas (a_tur, a_id, a_bno, a_tarih, a_cari_id, a_tuttop, a_did, a_dtut, a_dkur, a_sube_id, a_cuser, a_cdate, a_ctime, a_sip_aktarim) VALUES (33, 4, N'B-4', '2024-01-15', 7, 150, 0, 0, 1, 1, 1, '2024-01-15', '1900-01-01 10:20:00', 0)")
        Calistir(Sube, "INSERT INTO tbl_001_01_sipdet (a_tur, a_id, a_sira, a_stok_id, a_mik, a_brmfiy, a_sip_aktarim) VALUES (33, 4, 1, 5, 2, 50, 0), (33, 4, 2, 6, 1, 50, 0)")
        ' The head office already holds order 33/20, so the branch's order 4 arrives as id 21, the
        ' next one, and the log records tsaymax: 21.
        Calistir(Merkez, "INSERT INTO tbl_001_01_sipmas (a_tur, a_id) VALUES (33, 20)")
        F.Senkron_Full(0)
        Assert.Equal("B-4", Deger(Merkez, "SELECT a_bno FROM tbl_001_01_sipmas WHERE a_tur = 33 AND a_id = 21"))
        Assert.Equal(2, Say(Merkez, "tbl_001_01_sipdet", "a_tur = 33 AND a_id = 21"))
        ' A kind-24 cash entry referring to order 21 of kind 33 carries the order's total of 150,
        ' with a_islemno @000000001.
        Assert.Equal(150.0, CDbl(Deger(Merkez, "SELECT a_mebla FROM tbl_001_01_nakitgc WHERE a_tur = 24 AND a_ref_id = 21 AND a_yertur = 33")))
        Assert.Equal("@000000001", Deger(Merkez, "SELECT a_islemno FROM tbl_001_01_nakitgc WHERE a_tur = 24 AND a_ref_id = 21"))
        ' One header and two lines at the branch are all flagged a_sip_aktarim = 1, which gives 3.
        Assert.Equal(3, Say(Sube, "tbl_001_01_sipmas", "a_sip_aktarim = 1") + Say(Sube, "tbl_001_01_sipdet", "a_sip_aktarim = 1"))
        Assert.Contains("tsaymax: 21", Log)
        ' A header that the head office refuses (here for a document number that it already holds) goes again with its lines on the next pass.
        Calistir(Merkez, "CREATE UNIQUE INDEX IX_bno ON tbl_001_01_sipmas (a_bno); UPDATE tbl_001_01_sipmas SET a_bno = N'B-5' WHERE a_id = 20")
        Calistir(Sube, "INSERT INTO tbl_001_01_sipmas (a_tur, a_id, a_bno, a_sip_aktarim) VALUES (33, 5, N'B-5', 0); INSERT INTO tbl_001_01_sipdet (a_tur, a_id, a_sira, a_stok_id, a_sip_aktarim) VALUES (33, 5, 1, 6, 0)")
        ' This pass fails on the unique index because head-office order 20 holds B-5. After order
        ' 20 is renamed, the second pass sends order 5.
        F.Senkron_Sipmas(0)
        Calistir(Merkez, "UPDATE tbl_001_01_sipmas SET a_bno = N'M-20' WHERE a_id = 20")
        F.Senkron_Sipmas(0)
        ' Order 5's line lands under id 23 and none under id 22. The head office then holds 3
        ' lines in all: two from order 21 and one from 23.
        Assert.Equal({0, 1, 3}, {Say(Merkez, "tbl_001_01_sipdet", "a_id = 22"), Say(Merkez, "tbl_001_01_sipdet", "a_id = 23"), Say(Merkez, "tbl_001_01_sipdet")})
    End Sub

    <Fact>
    Public Sub Kapat_servisi_durdurur_ve_formu_birakir()
        Ac()
        Bekle(Function() T1.IsAlive)
        ' T is taken before closing, so the join below checks the thread that was running.
        Dim T = T1()
        Tikla("Kapat_Click")
        Assert.Equal(2, F.STATU)
        Assert.True(T.Join(5000))
        Assert.True(F.IsDisposed)
    End Sub

    <Fact>
    Public Sub Vade_tarihi_url_ve_baslik()
        Ac()
        Calistir(Merkez, "INSERT INTO tbl_001_banka (a_id, a_hesgun) VALUES (3, 1)")
        ' Bank 3 has a_hesgun 1. 12.01.2024, a Friday, gives Monday the 15th, and 10.01.2024, a
        ' Wednesday, gives the 11th. So one day is added, and a result on a weekend moves on to
        ' Monday.
        Assert.Equal(#1/15/2024#, CDate(F.Vade_Tahsil_TarihiBul(3, "12.01.2024")))
        Assert.Equal(#1/11/2024#, CDate(F.Vade_Tahsil_TarihiBul(3, "10.01.2024")))
        Dim Yarin = Today.AddDays(1)
        ' Text that is not a date counts from today: the result is tomorrow, moved to Monday when
        ' tomorrow is Saturday (+2) or Sunday (+1).
        Assert.Equal(Yarin.AddDays(If(Yarin.DayOfWeek = DayOfWeek.Saturday, 2, If(Yarin.DayOfWeek = DayOfWeek.Sunday, 1, 0))), CDate(F.Vade_Tahsil_TarihiBul(3, "tarih yok")))
        ' Turkish letters become ASCII (Ç→c, ğ→g, ı→i), spaces become hyphens, and brackets and
        ' apostrophes are dropped, all in lower case.
        Assert.Equal("cay-bardagi-6li", F.URL_Olustur("Çay Bardağı (6'lı)"))
        ' Each word gets a capital first letter and lower-case rest with Turkish casing, so ÇAY
        ' gives Çay and ŞİŞE gives Şişe.
        Assert.Equal("Çay Bardağı Şişe", F.Text_Baslik("ÇAY bardağı ŞİŞE"))
    End Sub
    ''' <summary>
    ''' Builds one basket with id Id for customer CariId. Its line sells 2 of stock 5 at 59 with
    ''' a_dikim 10, and stock 8 has the code DIK that tbl_jettanim lists for Dikim. The payments 100
    ''' cash to safe 2 plus 28 by card in 2 instalments through bank 3 make 128, the same as 2 × 59
    ''' + 10, and a third payment row of kind 3 has amount 0.
    ''' </summary>
    Sub Sepet(ByVal CariId As Integer, Optional ByVal Id As Integer = 1)
        Calistir(Merkez, "INSERT INTO tbl_001_stok (a_id, a_kod, a_adi, a_birim, a_sakdvor) VALUES (5, N'S5', N'Kumaş', N'Metre', 18), (8, N'DIK', N'Dikim', N'Adet', 18)")
        Calistir(Merkez, "INSERT INTO tbl_001_cari (a_id, a_kod, a_adi) VALUES (7, N'C7', N'Ali')")
        Calistir(Merkez, "INSERT INTO tbl_001_ambar (a_id, a_kod) VALUES (1, N'D1'); INSERT INTO tbl_001_kasa (a_id, a_kod) VALUES (2, N'K2')")
        Calistir(Merkez, "INSERT INTO tbl_001_banka (a_id, a_kod, a_hesgun, a_tekor, a_takor) VALUES (3, N'B3', 1, 1.5, 3)")
        Calistir(Sube, "INSERT INTO tbl_jettanim (a_id, a_adi, a_deg) VALUES (1, N'Dikim', N'DIK')")
        Calistir(Sube, "INSERT INTO tbl_001_jetsepetmas (a_id, a_kod, a_tarih, a_cari_id, a_ambar_id, a_durum, a_aktar) VALUES (" & Id & ", N'SP1', '2024-01-12', " & CariId & ", 1, 3, 0)")
        Calistir(Sube, "INSERT INTO tbl_001_jetsepetdet (a_id, a_masid, a_sira, a_stok_id, a_ambar_id, a_mik, a_brmfiy, a_kdv, a_dikim, a_siparis_ver) VALUES (1, " & Id & ", 1, 5, 1, 2, 59, 18, 10, 0)")
        Calistir(Sube, "INSERT INTO tbl_001_jetsepettahsil (a_id, a_masid, a_tur, a_kasa_id, a_banka_id, a_mebla, a_tek_tak, a_tak_say, a_aktar) VALUES (1, " & Id & ", 1, 2, 0, 100, N'', 0, 0), (2, " & Id & ", 2, 0, 3, 28, N'TAKSİT', 2, 0), (3, " & Id & ", 3, 0, 0, 0, N'', 0, 0)")
    End Sub

    <Fact>
    Public Sub Sepet_onayli_fatura_ve_tahsilat_olur()
        Ac() : Tablolar() : Sepet(7)
        F.Senkron_SHOP(0)
        Assert.Empty(Mesajlar)
        Assert.Equal(1, Say(Merkez, "tbl_001_01_stkcmas", "a_tur = 10 AND a_cari_id = 7 AND a_kesin <> 0"))
        Assert.Equal(2, Say(Merkez, "tbl_001_01_stkcdet", "a_tur = 10"))
        ' The sewing charge becomes its own invoice line on stock 8 at price 10, which is why the
        ' invoice has two lines.
        Assert.Equal(1, Say(Merkez, "tbl_001_01_stkcdet", "a_stok_id = 8 AND a_brmfiy = 10"))
        ' The cash of 100 is booked as kind 29 and the card's 28 as kind 65.
        Assert.Equal(100.0, CDbl(Deger(Merkez, "SELECT a_mebla FROM tbl_001_01_nakitgc WHERE a_tur = 29")))
        Assert.Equal(28.0, CDbl(Deger(Merkez, "SELECT SUM(a_mebla) FROM tbl_001_01_nakitgc WHERE a_tur = 65")))
        ' An instalment draw (TAK) in 2 takes the bank's instalment commission.
        Assert.Equal(1, Say(Merkez, "tbl_001_01_nakitgc", "a_tur = 65 AND a_tektal = 1 AND a_taksay = 2 AND a_kkt_komy = 3"))
        ' Two closing rows for invoice kind 10, one for each payment with a non-zero amount.
        Assert.Equal(2, Say(Merkez, "tbl_001_01_faturakapat", "a_ftur = 10"))
        Assert.Equal(3, Say(Sube, "tbl_001_jetsepettahsil", "a_aktar = 1"))
        ' a_tah_tur records the kind each payment became, 0 for the zero payment, while all three
        ' rows are still flagged a_aktar = 1.
        Assert.Equal("29,65,0", String.Join(",", SQL_TABLO_2005(Sube, "SELECT a_tah_tur FROM tbl_001_jetsepettahsil ORDER BY a_id").Rows.Cast(Of DataRow).Select(Function(R) R(0))))
        Assert.Equal(1, Say(Sube, "tbl_001_jetsepetmas", "a_aktar = 1"))
        Assert.Contains("1 Adet Sepet Aktarıldı. ", Log)
    End Sub

    <Fact>
    Public Sub Siparisli_sepet_sonrakileri_durdurmaz_tahsilati_siparis_faturasini_kapatir()
        ' Sepet makes the sales basket with id 2. Basket 1, added below, is order-only, since both
        ' its lines have a_siparis_ver 1, and it comes first by id.
        Ac() : Tablolar() : Sepet(7, 2)
        Calistir(Sube, "INSERT INTO tbl_001_jetsepetmas (a_id, a_kod, a_tarih, a_cari_id, a_ambar_id, a_durum, a_aktar) VALUES (1, N'SP0', '2024-01-12', 7, 1, 3, 0)")
        Calistir(Sube, "INSERT INTO tbl_001_jetsepetdet (a_id, a_masid, a_sira, a_stok_id, a_ambar_id, a_mik, a_brmfiy, a_kdv, a_siparis_ver, a_siparis_durum, a_siparis_id, a_siparis_sira) VALUES (11, 1, 1, 5, 1, 1, 59, 18, 1, 1, 4, 1), (12, 1, 2, 5, 1, 1, 59, 18, 1, 1, 4, 2)")
        Calistir(Sube, "INSERT INTO tbl_001_jetsepettahsil (a_id, a_masid, a_tur, a_kasa_id, a_banka_id, a_mebla, a_tek_tak, a_aktar) VALUES (11, 1, 4, 2, 0, 40, N'', 0), (12, 1, 5, 0, 3, 30, N'TEK', 0)")
        ' Head-office order 33/4 has two lines of quantity 1, none closed yet. The lines of basket
        ' 1 point at them through a_siparis_id 4 and a_siparis_sira 1 and 2.
        Calistir(Merkez, "INSERT INTO tbl_001_01_sipdet (a_tur, a_id, a_sira, a_stok_id, a_mik, a_kapamik) VALUES (33, 4, 1, 5, 1, 0), (33, 4, 2, 5, 1, 0)")
        F.Senkron_SHOP(0)
        ' The order-only basket doesn't stop the sales basket after it; its cash (kind 4) and card (kind 5) payments are booked once, against its order invoice.
        Assert.Equal(2, Say(Merkez, "tbl_001_01_stkcmas", "a_kesin <> 0 AND a_tur IN (10, 75)"))
        ' Cash to safe 2 appears in a_id order as 100 from basket 2, then 40 from basket 1.
        Assert.Equal("100,40", String.Join(",", SQL_TABLO_2005(Merkez, "SELECT a_mebla FROM tbl_001_01_nakitgc WHERE a_tur = 29 AND a_kasa_id = 2 ORDER BY a_id").Rows.Cast(Of DataRow).Select(Function(R) R(0))))
        Assert.Equal(1, Say(Merkez, "tbl_001_01_faturakapat", "a_ftur = 75 AND a_fid = 1 AND a_tutar = 40"))
        Assert.Equal(1, Say(Merkez, "tbl_001_01_faturakapat", "a_ftur = 75 AND a_fid = 1 AND a_etur = 65 AND a_tutar = 30"))
        Assert.Equal("29,65", String.Join(",", SQL_TABLO_2005(Sube, "SELECT a_tah_tur FROM tbl_001_jetsepettahsil WHERE a_masid = 1 AND a_aktar = 1 ORDER BY a_id").Rows.Cast(Of DataRow).Select(Function(R) R(0))))
        Assert.Equal(2, Say(Sube, "tbl_001_jetsepetmas", "a_aktar = 1"))
        ' The order invoice's lines close the order lines that the basket lines name.
        Assert.Equal(2, Say(Merkez, "tbl_001_01_sipbag", "a_siptur = 33 AND a_sipid = 4 AND a_sipsira = a_fissira AND a_fistur = 75"))
        Assert.Equal(2, Say(Merkez, "tbl_001_01_sipdet", "a_tur = 33 AND a_id = 4 AND a_kapamik = 1"))
    End Sub

    <Fact>
    Public Sub Carisiz_sepet_durur_ve_isaretlenmez()
        ' Sepet puts customer 0 on basket 2. Basket 3, added below, is order-only and also has
        ' customer 0, while basket 1 has customer 7 and 40 in cash.
        Ac() : Tablolar() : Sepet(0, 2)
        Calistir(Sube, "INSERT INTO tbl_001_jetsepetmas (a_id, a_kod, a_tarih, a_cari_id, a_ambar_id, a_durum, a_aktar) VALUES (1, N'SP0', '2024-01-12', 7, 1, 3, 0), (3, N'SP3', '2024-01-12', 0, 1, 3, 0)")
        Calistir(Sube, "INSERT INTO tbl_001_jetsepetdet (a_id, a_masid, a_sira, a_stok_id, a_ambar_id, a_mik, a_brmfiy, a_kdv, a_siparis_ver, a_siparis_durum) VALUES (11, 1, 1, 5, 1, 1, 59, 18, 0, 0), (31, 3, 1, 5, 1, 1, 59, 18, 1, 1)")
        Calistir(Sube, "INSERT INTO tbl_001_jetsepettahsil (a_id, a_masid, a_tur, a_kasa_id, a_mebla, a_aktar) VALUES (11, 1, 1, 2, 40, 0)")
        F.Senkron_SHOP(0)
        ' One error message for each of the two baskets without a customer.
        Assert.Equal({"Hata : Cari Seçilmemiş.  (Fatura_Baslik.a_cari_id = 0)", "Hata : Cari Seçilmemiş.  (Fatura_Baslik.a_cari_id = 0)"}, Mesajlar.ToArray)
        ' The baskets without a customer (a sales one and an order one) stop alone: the basket before them keeps its invoice and cash and is flagged, so the next pass doesn't book them again.
        Assert.Equal(1, Say(Merkez, "tbl_001_01_stkcmas"))
        Assert.Equal(1, Say(Merkez, "tbl_001_01_nakitgc", "a_tur = 29 AND a_kasa_id = 2 AND a_mebla = 40"))
        ' Neither the card payment (kind 65) nor the cash of 100 from basket 2 reaches the head
        ' office.
        Assert.Equal(0, Say(Merkez, "tbl_001_01_nakitgc", "a_tur = 65 OR a_mebla = 100"))
        Assert.Equal("1", String.Join(",", SQL_TABLO_2005(Sube, "SELECT a_id FROM tbl_001_jetsepetmas WHERE a_aktar = 1").Rows.Cast(Of DataRow).Select(Function(R) R(0))))
        Assert.Equal(0, Say(Sube, "tbl_001_jetsepettahsil", "a_masid = 2 AND a_aktar = 1"))
        Assert.Contains("3 Adet Sepet Aktarılacak |1 Adet Sepet Aktarıldı. ", Log)
    End Sub
    <Fact>
    Public Sub Yon_subeden_merkeze_ve_var_olan_kayit_guncellenir()
        Ac() : Tablolar()
        Calistir(Sube, "INSERT INTO tbl_001_stok (a_id, a_kod, a_adi) VALUES (5, N'S5', N'Yeni'); INSERT INTO tbl_001_cari (a_id, a_kod, a_adi) VALUES (7, N'C7', N'Ali')")
        ' The branch queue lists record 5 with kind 2, the stock card, and record 7 with kind 1,
        ' the customer. Both rows must be consumed by the branch-to-head-office passes.
        Calistir(Sube, "INSERT INTO tbl_001_JetTrans (a_refid, a_reftur) VALUES (5, 2), (7, 1)")
        Calistir(Merkez, "INSERT INTO tbl_001_stok (a_id, a_kod, a_adi) VALUES (5, N'S5', N'Eski')")
        Calistir(Sube, "INSERT INTO tbl_001_stoklot (a_sid, a_lotadi) VALUES (5, N'SB5')") : Calistir(Merkez, "INSERT INTO tbl_001_stoklot (a_sid, a_lotadi) VALUES (5, N'MK5')")
        F.Senkron_Stok(0, Ana.AktarimTuru.SubedenMerkeze)
        F.Senkron_Cari(0, Ana.AktarimTuru.SubedenMerkeze)
        ' Sending a card to the head office leaves the branch's own barcodes as they are.
        Assert.Equal("SB5", Deger(Sube, "SELECT a_lotadi FROM tbl_001_stoklot WHERE a_sid = 5"))
        Assert.Equal("Yeni", Deger(Merkez, "SELECT a_adi FROM tbl_001_stok WHERE a_id = 5"))
        Assert.Equal("Ali", Deger(Merkez, "SELECT a_adi FROM tbl_001_cari WHERE a_id = 7"))
        ' The existing head-office stock 5 is updated rather than duplicated, which leaves one
        ' stock and one customer.
        Assert.Equal(2, Say(Merkez, "tbl_001_stok") + Say(Merkez, "tbl_001_cari"))
        Assert.Equal(0, Say(Sube, "tbl_001_JetTrans"))
        Calistir(Merkez, "UPDATE tbl_001_cari SET a_adi = N'Ali Veli'; INSERT INTO tbl_001_JetTrans_cari (a_sube_id, a_ref_id) VALUES (1, 7)")
        F.Senkron_Cari(0)
        ' In the default direction the customer change queued at the head office overwrites the
        ' branch's row, without adding a second one.
        Assert.Equal("Ali Veli", Deger(Sube, "SELECT a_adi FROM tbl_001_cari"))
        Assert.Equal(1, Say(Sube, "tbl_001_cari"))
        ' A branch database that can't take a change (here one without its tables) leaves it queued for the next pass.
        Calistir(Merkez, "INSERT INTO tbl_001_ambar (a_id, a_kod) VALUES (1, N'D1'); INSERT INTO tbl_001_JetTrans_stok (a_sube_id, a_ref_id) VALUES (1, 5); INSERT INTO tbl_001_JetTrans_cari (a_sube_id, a_ref_id) VALUES (1, 7); INSERT INTO tbl_001_JetTrans_depo (a_sube_id, a_ref_id) VALUES (1, 1)")
        ' L_SQL is a shared setting read by the form's transfers. Pointing it at catalog BOS,
        ' which has no tables, makes every branch write fail, and it is set back before the retry.
        L_SQL = New SqlClient.SqlConnectionStringBuilder(Sube) With {.InitialCatalog = "BOS"}.ConnectionString
        F.Senkron_Stok(0) : F.Senkron_Cari(0) : F.Senkron_Depo(0)
        L_SQL = Sube
        Assert.Equal({1, 1, 1}, {Say(Merkez, "tbl_001_JetTrans_stok"), Say(Merkez, "tbl_001_JetTrans_cari"), Say(Merkez, "tbl_001_JetTrans_depo")})
        F.Senkron_Stok(0) : F.Senkron_Cari(0) : F.Senkron_Depo(0)
        ' The retry against the real branch delivers all three changes and empties the queues.
        Assert.Equal("D1", Deger(Sube, "SELECT a_kod FROM tbl_001_ambar WHERE a_id = 1"))
        Assert.Equal(0, Say(Merkez, "tbl_001_JetTrans_stok") + Say(Merkez, "tbl_001_JetTrans_cari") + Say(Merkez, "tbl_001_JetTrans_depo"))
        ' So does a user that the branch can't take.
        Calistir(Merkez, "INSERT INTO tbl_user (a_id, a_kod) VALUES (5, N'K5'); INSERT INTO tbl_JetTrans_user (a_sube_id, a_ref_id) VALUES (1, 5)")
        L_SQL = New SqlClient.SqlConnectionStringBuilder(Sube) With {.InitialCatalog = "BOS"}.ConnectionString
        F.Senkron_User(0)
        L_SQL = Sube
        Assert.Equal(1, Say(Merkez, "tbl_JetTrans_user"))
    End Sub

    <Fact>
    Public Sub Tam_aktarimda_her_siparis_kendi_satirlariyla_gider()
        Ac() : Tablolar()
        Calistir(Sube, "INSERT INTO tbl_001_01_sipmas (a_tur, a_id, a_bno, a_sip_aktarim) VALUES (33, 4, N'B-4', 0), (33, 5, N'B-5', 0)")
        Calistir(Sube, "INSERT INTO tbl_001_01_sipdet (a_tur, a_id, a_sira, a_stok_id, a_sip_aktarim) VALUES (33, 4, 1, 5, 0), (33, 5, 1, 6, 0), (33, 5, 2, 7, 0)")
        ' Argument 1 runs the full transfer. Each order must arrive with only its own lines: B-4
        ' with stock 5, and B-5 with 6 and 7 in a_sira order.
        F.Senkron_Sipmas(1)
        Dim Satirlar = Function(Bno As String) String.Join(",", SQL_TABLO_2005(Merkez, "SELECT D.a_stok_id FROM tbl_001_01_sipdet D JOIN tbl_001_01_sipmas M ON M.a_tur = D.a_tur AND M.a_id = D.a_id WHERE M.a_bno = '" & Bno & "' ORDER BY D.a_sira").Rows.Cast(Of DataRow).Select(Function(R) R(0)))
        Assert.Equal("5", Satirlar("B-4"))
        Assert.Equal("6,7", Satirlar("B-5"))
        ' A second full transfer sends no order again.
        F.Senkron_Sipmas(1)
        Assert.Equal({2, 3}, {Say(Merkez, "tbl_001_01_sipmas"), Say(Merkez, "tbl_001_01_sipdet")})
    End Sub
End Class
