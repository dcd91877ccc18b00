Imports lannolix.eyazdll4

' Customer, cash and bank vouchers on the stand-in: customer 1, cash box 1, bank 1
' (settles 5 days on, instalments by bankatakor), all in local money.
Public Class Dekont_Testleri
    ''' <summary>
    ''' The field initializer runs before the constructor body, so B already holds the new
    ''' connection when New seeds the data. xUnit builds a new instance of the class for each Fact,
    ''' so each test gets its own database, an empty message list and the answer XL_Evet.
    ''' </summary>
    Private ReadOnly B As String = Ortam.Yeni_Oturum()
    ''' <summary>
    ''' This is a prefix that the tests finish with a WHERE condition. It reads the side column that
    ''' the library wrote: "C" for credit and "G" for debit, as the asserts below compare it.
    ''' </summary>
    Private Const GC As String = "SELECT a_gc FROM tbl_001_01_nakitgc WHERE "

    ''' <summary>
    ''' Every helper below refers to id 1, so these rows must exist before any voucher is added.
    ''' Cash box and bank have a_isldov 0, which is local money. The bank settles 5 days on, and the
    ''' bankatakor row gives 3 instalments, which the card tests rely on.
    ''' </summary>
    Public Sub New()
        Ortam.Calistir(B, "INSERT INTO tbl_001_cari (a_id, a_kod, a_adi) VALUES (1, N'C1', N'Cari')")
        Ortam.Calistir(B, "INSERT INTO tbl_001_kasa (a_id, a_kod, a_isldov) VALUES (1, N'K1', 0)")
        Ortam.Calistir(B, "INSERT INTO tbl_001_banka (a_id, a_kod, a_isldov, a_hesgun, a_secenek, a_takor, a_serkdv) VALUES (1, N'B1', 0, 5, 2, 1, 0.5)")
        Ortam.Calistir(B, "INSERT INTO tbl_001_bankatakor (a_bankaid, a_taksay, a_oran, a_gun) VALUES (1, 3, 2, 0)")
    End Sub

    ''' <summary>Credit (a_abakiye) and debit (a_bbakiye) totals of row 1 of tbl_001_[Tablo].</summary>
    Private Function Bakiye(ByVal Tablo As String) As Double()
        ' SQL_TABLO and NULD come from the imported library and read through the session that
        ' Yeni_Oturum set. That is the same database as B. The result is {credit, debit}, so
        ' asserts compare it with two-element Double arrays.
        Dim T As DataTable = SQL_TABLO("SELECT a_abakiye, a_bbakiye FROM tbl_001_" & Tablo & " WHERE a_id = 1")
        Return {NULD(T, 0, "a_abakiye"), NULD(T, 0, "a_bbakiye")}
    End Function

    ''' <summary>
    ''' The condition "1 = 1" counts every voucher row. Tests use it to show that a rejected or
    ''' deleted voucher leaves nothing behind in tbl_001_01_nakitgc.
    ''' </summary>
    Private Function Sayi(ByVal Kosul As String) As Long
        Return CLng(Ortam.Deger(B, "SELECT COUNT(*) FROM tbl_001_01_nakitgc WHERE " & Kosul))
    End Function

    ''' <summary>
    ''' This returns the new voucher id. The rejection tests show that a refused voucher returns 0.
    ''' </summary>
    Private Function Cari_Dekont(ByVal Tur As Long, ByVal Tutar As Double) As Long
        Return New XCari.XCari_Hesap_Dekontlari With {.V01_Cari_Id = 1, .V05_Tarihi = "15.01.2024", .V07_Tutar = Tutar, .V08_IslemYeri = "CARI"}.Dekont_Ekle(Tur)
    End Function

    ''' <summary>
    ''' A cash voucher names both the cash box and the customer, because the cash tests expect a
    ''' mirror entry on the customer for types 29 and 30.
    ''' </summary>
    Private Function Kasa_Dekont(ByVal Tur As Long, ByVal Tutar As Double) As Long
        Return New XKasa_Dekontlari With {.V01_Cari_Id = 1, .V01_Kasa_Id = 1, .V05_Tarihi = "15.01.2024", .V07_Tutar = Tutar, .V08_IslemYeri = "KASA"}.Dekont_Ekle(Tur)
    End Function

    ' V04_RefId names the counter account (customer, or cash box for 25/26): Dekont_Sil reverses that one.
    Private Function Banka() As XBanka_Dekontlari
        ' The amount 100 and the ids of bank, customer and cash box are all set, so any type in
        ' Turler finds its counter account with no further setup.
        Return New XBanka_Dekontlari With {.V01_Banka_Id = 1, .V01_Cari_Id = 1, .V01_Kasa_Id = 1, .V04_RefId = 1, .V05_Tarihi = "15.01.2024", .V07_Tutar = 100, .V08_IslemYeri = "BANKA"}
    End Function

    <Fact>
    Public Sub Cari_dekontu_ekle()
        ' Type 23 credits 100 and type 24 debits 40. Their islemno is the new id with the prefix
        ' "A" or "B", and the customer ends at {100, 40}.
        Dim A As Long = Cari_Dekont(23, 100), Bo As Long = Cari_Dekont(24, 40)
        Assert.Equal("C", Ortam.Deger(B, GC & "a_tur = 23 AND a_islemno = N'A" & A & "'"))
        Assert.Equal("G", Ortam.Deger(B, GC & "a_tur = 24 AND a_islemno = N'B" & Bo & "'"))
        Assert.Equal({100.0, 40.0}, Bakiye("cari"))
    End Sub

    <Fact>
    Public Sub Cari_dekontu_bul()
        ' Dekont_Bul fills the object from the stored row. V10_YerId comes back as the voucher's
        ' own id, and the date comes back with a time part. Asking with the wrong type finds
        ' nothing.
        Dim Id As Long = Cari_Dekont(24, 40), D As New XCari.XCari_Hesap_Dekontlari
        Assert.True(D.Dekont_Bul(24, Id))
        Assert.Equal({1.0, 40.0, Id}, {D.V01_Cari_Id, D.V07_Tutar, D.V10_YerId})
        Assert.Equal("15.01.2024 00:00:00", D.V05_Tarihi)
        Assert.False(D.Dekont_Bul(23, Id))
    End Sub

    <Fact>
    Public Sub Cari_dekontu_duzelt()
        ' an edit of the amount alone keeps the stored currency, type and closing
        Dim Id As Long = New XCari.XCari_Hesap_Dekontlari With {.V01_Cari_Id = 1, .V05_Tarihi = "15.01.2024", .V07_Tutar = 100, .V08_IslemYeri = "CARI",
                                                                .V11_Dovid = 1, .V12_Dovkur = 20, .V17_BelgeTipi = "NAKİT", .V18_KapAc = "Kapalı", .V19_KapAcKasaId = 1}.Dekont_Ekle(23)
        ' Only the amount is set on this new object, yet the asserts expect the currency, type and
        ' closing of the stored row to stay. The foreign amount is recomputed as 150 / 20 = 7.5.
        Assert.True(New XCari.XCari_Hesap_Dekontlari With {.V07_Tutar = 150}.Dekont_Duzelt(23, Id))
        Assert.Equal({150.0, 0.0}, Bakiye("cari"))
        Assert.Equal(1L, Sayi("a_tur = 23 AND a_mebla = 150 AND a_did = 1 AND a_dtut = 7.5 AND a_tip = N'NAKİT' AND a_cka = N'Kapalı' AND a_ckasa_id = 1 AND a_islemno = N'A" & Id & "'"))
        ' a voucher loaded and then edited keeps what it held
        Ortam.Calistir(B, "UPDATE tbl_001_01_nakitgc SET a_tip = N'S' WHERE a_tur = 23 AND a_id = " & Id)
        ' a_tip was changed straight in the database. Loading the voucher before the edit carries
        ' that 'S' through, instead of a default.
        Dim D As New XCari.XCari_Hesap_Dekontlari
        D.Dekont_Bul(23, Id) : D.V07_Tutar = 120
        Assert.True(D.Dekont_Duzelt(23, Id))
        Assert.Equal(1L, Sayi("a_tur = 23 AND a_mebla = 120 AND a_tip = N'S'"))
    End Sub

    <Fact>
    Public Sub Cari_dekontu_sil()
        ' Deleting the only voucher returns the customer to {0, 0} and leaves the table empty.
        Dim Id As Long = Cari_Dekont(24, 40)
        Assert.True(New XCari.XCari_Hesap_Dekontlari().Dekont_Sil(24, Id))
        Assert.Equal({0.0, 0.0}, Bakiye("cari"))
        Assert.Equal(0L, Sayi("1 = 1"))
    End Sub

    <Fact>
    Public Sub Cari_dekontu_hatali_girisleri_reddeder()
        ' Each call fixes one more field, so each rejection adds exactly one message, in this
        ' order. An unknown type (29) is checked before the customer id.
        Dim D As New XCari.XCari_Hesap_Dekontlari
        Assert.Equal(0L, D.Dekont_Ekle(29))
        Assert.Equal(0L, D.Dekont_Ekle(23))
        D.V01_Cari_Id = 1
        Assert.Equal(0L, D.Dekont_Ekle(23))
        D.V08_IslemYeri = "CARI" : D.V05_Tarihi = "32.01.2024"
        Assert.Equal(0L, D.Dekont_Ekle(23))
        D.V05_Tarihi = "15.01.2024" : D.V16_VadeTarihi = "x"
        Assert.Equal(0L, D.Dekont_Ekle(23))
        D.V16_VadeTarihi = ""
        ' An empty due date passes the date check, so the amount of 0 is the next thing refused.
        Assert.Equal(0L, D.Dekont_Ekle(23))
        ' Id 9 was never written, so the edit and the delete each fail and add the not-found
        ' messages.
        Assert.False(D.Dekont_Duzelt(23, 9))
        Assert.False(D.Dekont_Sil(24, 9))
        Assert.Equal({"Hatalı İşlem Türü : 29 ", "Cari Hesap Id 0 (Sıfır) Olamaz.", "İşlem Yeri Boş Olamaz.", "İşlem Tarihi Hatalı",
                      "İşlem Vade Tarihi Hatalı", "Dikkat Tutar 0 Olamaz.", "Düzeltilecek Dekont Kaydı Bulunamadı.", "Silinecek Dekont Kaydı Bulunamadı."}, Ortam.Mesajlar.ToArray())
        Assert.Equal(0L, Sayi("1 = 1"))
    End Sub

    <Fact>
    Public Sub Kasa_dekontu_ekle()
        ' The cash box ends at credit 30 + 20 = 50 and debit 100 + 50 = 150. The customer gets
        ' only 100 from type 29 and 30 from type 30, so types 114 and 115 leave the customer
        ' untouched.
        Dim Id As Long = Kasa_Dekont(29, 100)
        Kasa_Dekont(30, 30) : Kasa_Dekont(114, 50) : Kasa_Dekont(115, 20)
        Assert.Equal({50.0, 150.0}, Bakiye("kasa"))
        Assert.Equal({100.0, 30.0}, Bakiye("cari"))
        ' A type 29 voucher is a debit on the cash box, and its islemno is "TA" plus the id.
        Assert.Equal("G", Ortam.Deger(B, GC & "a_tur = 29 AND a_kasa_id = 1 AND a_islemno = N'TA" & Id & "'"))
        ' the mirror entry on the customer, pointing back at the voucher
        Assert.Equal(1L, Sayi("a_tur = 29 AND a_cari_id = 1 AND a_mebla = 100 AND a_yertur = 29 AND a_yerid = " & Id))
    End Sub

    <Fact>
    Public Sub Kasa_dekontu_bul()
        ' Type 30 loads with islemno "TE" plus the id. Asking for it as type 29 fails.
        Dim Id As Long = Kasa_Dekont(30, 30), D As New XKasa_Dekontlari
        Assert.True(D.Dekont_Bul(30, Id))
        Assert.Equal({1.0, 1.0, 30.0}, {D.V01_Kasa_Id, D.V01_Cari_Id, D.V07_Tutar})
        Assert.Equal("TE" & Id, D.V02_IslemNosu)
        Assert.False(D.Dekont_Bul(29, Id))
    End Sub

    <Fact>
    Public Sub Kasa_dekontu_duzelt()
        ' on a cash box in currency 1, an edit of the amount alone keeps the currency
        Ortam.Calistir(B, "UPDATE tbl_001_kasa SET a_isldov = 1")
        ' The cash box was switched to currency 1 just before, so a voucher in currency 1 at rate
        ' 20 is accepted.
        Dim Id As Long = New XKasa_Dekontlari With {.V01_Cari_Id = 1, .V01_Kasa_Id = 1, .V05_Tarihi = "15.01.2024", .V07_Tutar = 100, .V08_IslemYeri = "KASA",
                                                    .V11_Dovid = 1, .V12_Dovkur = 20}.Dekont_Ekle(29)
        ' After the edit, both the cash row and the customer mirror hold 150, the currency and 150
        ' / 20 = 7.5. No second mirror row is added.
        Assert.True(New XKasa_Dekontlari With {.V07_Tutar = 150}.Dekont_Duzelt(29, Id))
        Assert.Equal({0.0, 150.0}, Bakiye("kasa"))
        Assert.Equal({150.0, 0.0}, Bakiye("cari"))
        Assert.Equal(1L, Sayi("a_tur = 29 AND a_kasa_id = 1 AND a_mebla = 150 AND a_did = 1 AND a_dtut = 7.5 AND a_id = " & Id))
        Assert.Equal(1L, Sayi("a_tur = 29 AND a_cari_id = 1 AND a_mebla = 150 AND a_did = 1"))
    End Sub

    <Fact>
    Public Sub Kasa_dekontu_sil()
        ' Deleting a type 30 voucher reverses both the cash box and the customer mirror, and
        ' removes both rows.
        Dim Id As Long = Kasa_Dekont(30, 30)
        Assert.True(New XKasa_Dekontlari().Dekont_Sil(30, Id))
        Assert.Equal({0.0, 0.0}, Bakiye("kasa"))
        Assert.Equal({0.0, 0.0}, Bakiye("cari"))
        Assert.Equal(0L, Sayi("1 = 1"))
    End Sub

    <Fact>
    Public Sub Kasa_dekontu_hatali_girisleri_ve_dovizi()
        ' Type 31 is rejected first. Type 29 also needs a customer, while type 114 goes on without
        ' one and stops at the cash box id.
        Dim D As New XKasa_Dekontlari
        Assert.Equal(0L, D.Dekont_Ekle(31))
        Assert.Equal(0L, D.Dekont_Ekle(29))
        Assert.Equal(0L, D.Dekont_Ekle(114))
        D.V01_Kasa_Id = 1
        Assert.Equal(0L, D.Dekont_Ekle(114))
        D.V08_IslemYeri = "KASA"
        Assert.Equal(0L, D.Dekont_Ekle(114))
        D.V05_Tarihi = "15.01.2024"
        Assert.Equal(0L, D.Dekont_Ekle(114))
        D.V07_Tutar = 1000 : D.V11_Dovid = 1 : D.V12_Dovkur = 20
        ' Currency 1 on a cash box with a_isldov 0 is refused with the currency message.
        Assert.Equal(0L, D.Dekont_Ekle(114))
        Assert.False(D.Dekont_Duzelt(114, 9))
        Assert.False(D.Dekont_Sil(115, 9))
        ' With X_Mesaj False, the second type 31 rejection shows no dialog. So the expected list
        ' holds "Hatalı İşlem Türü : 31" only once.
        D.X_Mesaj = False
        Assert.Equal(0L, D.Dekont_Ekle(31))
        Assert.Equal({"Hatalı İşlem Türü : 31 ", "Cari Hesap Id 0 (Sıfır) Olamaz.", "Kasa Hesap Id 0 (Sıfır) Olamaz.", "İşlem Yeri Boş Olamaz.", "İşlem Tarihi Hatalı",
                      "Dikkat Tutar 0 Olamaz.", "Seçilen Kasanın İşlem Döviz Cinsi Uygun Değil.", "Düzeltilecek Dekont Kaydı Bulunamadı.", "Silinecek Dekont Kaydı Bulunamadı."}, Ortam.Mesajlar.ToArray())
        ' a cash box of currency -1 takes any currency; the foreign amount is amount / rate
        Ortam.Calistir(B, "UPDATE tbl_001_kasa SET a_isldov = -1")
        ' This is the same object: amount 1000 at rate 20, which is accepted once a_isldov is -1.
        ' The stored foreign amount is 1000 / 20 = 50.
        Dim Id As Long = D.Dekont_Ekle(114)
        Assert.Equal(50.0, Ortam.Deger(B, "SELECT a_dtut FROM tbl_001_01_nakitgc WHERE a_tur = 114 AND a_kasa_id = 1 AND a_id = " & Id))
    End Sub

    ''' <summary>
    ''' A Kasa_Dekont is built from VERI fields rather than V properties. It carries the document it
    ''' belongs to, yer "FATURA" with yertur 10, and yerid set by the caller.
    ''' </summary>
    Private Function Kasa_Fisi(ByVal YerId As Long, ByVal Tutar As Double) As Kasa_Dekont
        Dim K As New Kasa_Dekont
        K.VERI.K04_a_kasa_id = 1 : K.VERI.K05_a_cari_id = 1 : K.VERI.K11_a_tarih = "15.01.2024" : K.VERI.K13_a_mebla = Tutar
        K.VERI.K15_a_yer = "FATURA" : K.VERI.K17_a_yertur = 10 : K.VERI.K16_a_yerid = YerId
        Return K
    End Function

    <Fact>
    Public Sub Kasa_tahsilat_ve_tediye_fisi_ekle()
        ' The collection (100) debits the cash box and credits the customer. The payment (40) does
        ' the opposite, giving {40, 100} and {100, 40}.
        Kasa_Fisi(7, 100).EKLE_Kasa_Tahsilat_Fisi("CARI")
        Kasa_Fisi(8, 40).EKLE_Kasa_Tediye_Fisi("CARI")
        Assert.Equal({40.0, 100.0}, Bakiye("kasa"))
        Assert.Equal({100.0, 40.0}, Bakiye("cari"))
        Assert.Equal("G", Ortam.Deger(B, GC & "a_tur = 29 AND a_kasa_id = 1 AND a_yerid = 7 AND a_islemno = N'0000000001'"))
        ' The payment's mirror on the customer is marked with a_yer 'KASA' and yertur 30.
        Assert.Equal(1L, Sayi("a_tur = 30 AND a_cari_id = 1 AND a_yer = N'KASA' AND a_yertur = 30 AND a_mebla = 40"))
    End Sub

    <Fact>
    Public Sub Kasa_tahsilat_ve_tediye_fisi_sil()
        Kasa_Fisi(7, 100).EKLE_Kasa_Tahsilat_Fisi("CARI")
        Kasa_Fisi(8, 40).EKLE_Kasa_Tediye_Fisi("CARI")
        ' The delete uses a new object built with the same yerid and amount, not an id returned
        ' from the insert. After it, only the payment's 40 stays on each side.
        Kasa_Fisi(7, 100).SIL_Kasa_Tahsilat_Fisi("CARI")
        Assert.Equal({40.0, 0.0}, Bakiye("kasa"))
        Assert.Equal({0.0, 40.0}, Bakiye("cari"))
        Kasa_Fisi(8, 40).SIL_Kasa_Tediye_Fisi("CARI")
        Assert.Equal({0.0, 0.0}, Bakiye("kasa"))
        Assert.Equal({0.0, 0.0}, Bakiye("cari"))
        Assert.Equal(0L, Sayi("1 = 1"))
    End Sub

    ' Type, the bank's side, then the counter account and its side (none for 66, 90, 91, 99).
    Private ReadOnly Turler As String() = {"25 A kasa B", "26 B kasa A", "27 B cari A", "28 A cari B", "66 A", "74 A cari B", "77 B cari A", "79 B cari A", "90 B", "91 A", "99 A"}

    <Fact>
    Public Sub Banka_dekontu_her_turu_ekler()
        ' Balances are reset for each type, because Bakiye reads absolute totals and the previous
        ' type's postings would otherwise add up.
        For Each S As String In Turler
            For Each T As String In {"banka", "cari", "kasa"}
                Ortam.Calistir(B, "UPDATE tbl_001_" & T & " SET a_abakiye = 0, a_bbakiye = 0")
            Next
            ' For example, "27 B cari A" gives type 27, a bank debit and a customer credit. Types
            ' with only two parts touch no counter account.
            Dim P As String() = S.Split(" "c), Tur As Long = CLng(P(0))
            Dim Id As Long = Banka().Dekont_Ekle(Tur)
            Assert.True(Id > 0, S)
            ' Side A is expected as 'C' and side B as 'G'.
            Assert.Equal(If(P(1) = "A", "C", "G"), Ortam.Deger(B, GC & "a_banka_id = 1 AND a_tur = " & Tur & " AND a_id = " & Id))
            Assert.Equal(If(P(1) = "A", {100.0, 0.0}, {0.0, 100.0}), Bakiye("banka"))
            For Each T As String In {"cari", "kasa"}
                ' Both cari and kasa are checked each round, so a type must move only the counter
                ' account that Turler names.
                Assert.Equal(If(P.Length > 2 AndAlso P(2) = T, If(P(3) = "A", {100.0, 0.0}, {0.0, 100.0}), {0.0, 0.0}), Bakiye(T))
            Next
        Next
    End Sub

    <Fact>
    Public Sub Kart_tahsilati_taksitlere_bolunur()
        ' Type 65 with three instalments writes a type 23 voucher for the customer, whose id is
        ' returned. It also writes three type 65 rows linked to it by a_kkt_mas.
        Dim D As XBanka_Dekontlari = Banka()
        D.V16_Cekim_Tur = 1 : D.V17_Cekim_Taksit = 3
        Dim Kay As Long = D.Dekont_Ekle(65)
        Assert.Equal(1L, Sayi("a_tur = 23 AND a_cari_id = 1 AND a_mebla = 100 AND a_id = " & Kay))
        Dim T As DataTable = SQL_TABLO("SELECT a_mebla, a_vtarih, a_bloke, a_taksay, a_kkt_komy FROM tbl_001_01_nakitgc WHERE a_tur = 65 AND a_kkt_mas = " & Kay & " ORDER BY a_id")
        Assert.Equal(3, T.Rows.Count)
        For i As Integer = 0 To 2
            ' 100 / 3 rounds to 33.33 twice, and the last instalment takes the rest, 33.34. The
            ' first due date is 22.01, five days on from 15.01, then monthly.
            Assert.Equal({{33.33, 33.33, 33.34}(i), 1, 3, 3.5}, {NULD(T, i, "a_mebla"), NULD(T, i, "a_bloke"), NULD(T, i, "a_taksay"), NULD(T, i, "a_kkt_komy")})
            Assert.Equal({"22.01.2024", "22.02.2024", "22.03.2024"}(i) & " 00:00:00", NULA(T, i, "a_vtarih"))
        Next
        ' the card collection is blocked: the bank balance waits, the customer is credited by the voucher 23
        Assert.Equal({0.0, 0.0}, Bakiye("banka"))
        Assert.Equal({100.0, 0.0}, Bakiye("cari"))
    End Sub

    <Fact>
    Public Sub Kart_tahsilati_esnek_taksitte_geri_odeme_gunlerini_izler()
        ' a_secenek 1 takes each instalment's day count from bankageriodeme instead. 15.01 plus 30
        ' days is 14.02, and plus 60 days is 15.03 in this leap year.
        Ortam.Calistir(B, "UPDATE tbl_001_banka SET a_secenek = 1")
        Ortam.Calistir(B, "INSERT INTO tbl_001_bankageriodeme (a_bankaid, a_taksay, a_oran, a_gun) VALUES (1, 1, 1, 30), (1, 2, 2, 60), (1, 3, 3, 90)")
        Dim Kay As Long = Banka().Dekont_Ekle(65)
        Dim T As DataTable = SQL_TABLO("SELECT a_vtarih, a_kkt_komy FROM tbl_001_01_nakitgc WHERE a_tur = 65 AND a_kkt_mas = " & Kay & " ORDER BY a_id")
        Assert.Equal(3, T.Rows.Count)
        ' 90 days on is a Sunday: moved to Monday
        For i As Integer = 0 To 2
            Assert.Equal({"14.02.2024", "15.03.2024", "15.04.2024"}(i) & " 00:00:00", NULA(T, i, "a_vtarih"))
            Assert.Equal(i + 2.5, NULD(T, i, "a_kkt_komy"))
        Next
    End Sub

    <Fact>
    Public Sub Komisyon_satiri_ekle()
        ' The first Dekont_Ekle only provides a type 65 row for the commission to point at. The
        ' commission is then 2.5% of 1000, which is 25.
        Dim D As XBanka_Dekontlari = Banka()
        D.Dekont_Ekle(65)
        Dim Id65 As Long = CLng(Ortam.Deger(B, "SELECT MAX(a_id) FROM tbl_001_01_nakitgc WHERE a_tur = 65"))
        D.V07_Tutar = 1000 : D.V22_KKT_Kom = 2.5
        Dim Id As Long = D.Komisyon_Ekle(Id65)
        ' The commission row is a blocked credit of type 66. It links back through yertur 65 and
        ' yerid, and its islemno is "KOM-" plus its id.
        Assert.Equal(1L, Sayi("a_tur = 66 AND a_gc = N'C' AND a_mebla = 25 AND a_bloke = 1 AND a_yertur = 65 AND a_yerid = " & Id65 & " AND a_islemno = N'KOM-" & Id & "'"))
        Assert.Equal({0.0, 0.0}, Bakiye("banka"))
        ' deleting it takes nothing off the bank
        Assert.True(New XBanka_Dekontlari().Dekont_Sil(66, Id))
        Assert.Equal({0.0, 0.0}, Bakiye("banka"))
    End Sub

    <Fact>
    Public Sub Vade_ve_tahsil_tarihleri()
        ' The bank's 5 days from 15.01 land on Saturday the 20th and move to Monday the 22nd. The
        ' call also stores the result in V05_TahsilTarihi.
        Dim D As XBanka_Dekontlari = Banka()
        ' 15.01.2024 is a Monday; the bank settles 5 days on, a Saturday, so on Monday the 22nd
        Assert.Equal(#1/22/2024#, CDate(D.Vade_Tahsil_TarihiBul()))
        Assert.Equal(#1/22/2024#, CDate(D.V05_TahsilTarihi))
        ' 12.01 is a Friday, and five days on is Wednesday the 17th, which needs no move.
        Assert.Equal(#1/17/2024#, CDate(D.Vade_Tahsil_TarihiBul(1, "12.01.2024")))
        ' "AY" counts months and "GUN" counts days. 15.01 plus 6 days is Sunday the 21st, which
        ' moves to Monday.
        Assert.Equal(#2/15/2024#, CDate(D.Vade_Tahsil_Tarihi_Dogrula("15.01.2024", "AY", 1)))
        Assert.Equal(#1/22/2024#, CDate(D.Vade_Tahsil_Tarihi_Dogrula("15.01.2024", "GUN", 6)))
        ' parameter 082 keeps weekend dates; no date is today
        Ortam.Calistir(B, "INSERT INTO tbl_001_parametre (a_sube_id, a_kod, a_deg) VALUES (-1, N'082', N'1')")
        Assert.Equal(#1/21/2024#, CDate(D.Vade_Tahsil_Tarihi_Dogrula("15.01.2024", "GUN", 6)))
        ' An unreadable start date gives today.
        Assert.Equal(Date.Today, CDate(D.Vade_Tahsil_Tarihi_Dogrula("x", "GUN", 0)))
    End Sub

    <Fact>
    Public Sub Banka_dekontu_bul()
        Dim D As XBanka_Dekontlari = Banka()
        ' V16_Cekim_Turu is the text member, different from the numeric V16_Cekim_Tur used by the
        ' card tests. Both it and the instalment count are read back by Dekont_Bul.
        D.V16_Cekim_Turu = "Taksit" : D.V17_Cekim_Taksit = 4
        Dim Id As Long = D.Dekont_Ekle(28)
        D = New XBanka_Dekontlari
        Assert.True(D.Dekont_Bul(28, Id))
        Assert.Equal({1.0, 1.0, 100.0, 4.0}, {D.V01_Banka_Id, D.V01_Cari_Id, D.V07_Tutar, D.V17_Cekim_Taksit})
        Assert.Equal({"Taksit", "22.01.2024 00:00:00"}, {D.V16_Cekim_Turu, D.V05_VadeTarihi})
        Assert.False(D.Dekont_Bul(27, Id))
    End Sub

    <Fact>
    Public Sub Banka_dekontu_duzelt()
        ' on a bank in currency 1, an edit of the amount alone keeps the currency
        Ortam.Calistir(B, "UPDATE tbl_001_banka SET a_isldov = 1")
        ' The bank was switched to currency 1 above, so a voucher at rate 20 is accepted.
        Dim D As XBanka_Dekontlari = Banka()
        D.V11_Dovid = 1 : D.V12_Dovkur = 20
        Dim Id As Long = D.Dekont_Ekle(27)
        Assert.True(New XBanka_Dekontlari With {.V07_Tutar = 150}.Dekont_Duzelt(27, Id))
        Assert.Equal({0.0, 150.0}, Bakiye("banka"))
        Assert.Equal({150.0, 0.0}, Bakiye("cari"))
        Assert.Equal(1L, Sayi("a_tur = 27 AND a_banka_id = 1 AND a_mebla = 150 AND a_did = 1 AND a_dtut = 7.5 AND a_id = " & Id))
        Assert.Equal(1L, Sayi("a_tur = 27 AND a_cari_id = 1 AND a_mebla = 150 AND a_did = 1"))
        ' a card collection row is blocked: an edit adds no mirror entry and moves no balance
        D = Banka() : D.V11_Dovid = 1 : D.V12_Dovkur = 20
        ' The card collection adds 100 to the customer through its type 23 voucher, so the
        ' customer reaches 150 + 100 = 250.
        D.Dekont_Ekle(65)
        Dim Id65 As Long = CLng(Ortam.Deger(B, "SELECT MAX(a_id) FROM tbl_001_01_nakitgc WHERE a_tur = 65"))
        ' Editing the blocked row to 80 leaves the bank at 150 and the customer at 250, and it
        ' keeps a single type 65 row.
        Assert.True(New XBanka_Dekontlari With {.V07_Tutar = 80}.Dekont_Duzelt(65, Id65))
        Assert.Equal({0.0, 150.0}, Bakiye("banka"))
        Assert.Equal({250.0, 0.0}, Bakiye("cari"))
        Assert.Equal(1L, Sayi("a_tur = 65"))
    End Sub

    <Fact>
    Public Sub Banka_dekontu_sil()
        ' Each type is added and deleted in turn. All three accounts must be back at zero before
        ' the next type, so no reset is needed.
        For Each S As String In Turler
            Dim Tur As Long = CLng(S.Split(" "c)(0))
            Assert.True(New XBanka_Dekontlari().Dekont_Sil(Tur, Banka().Dekont_Ekle(Tur)), S)
            For Each T As String In {"banka", "cari", "kasa"}
                Assert.Equal({0.0, 0.0}, Bakiye(T))
            Next
        Next
        ' with no reference given, the account that was posted is the one reversed
        For Each Tur As Long In {26, 27}
            ' With V04_RefId 0, the delete still has to find the cash box (26) or the customer
            ' (27) that the insert posted to.
            Dim D As XBanka_Dekontlari = Banka() : D.V04_RefId = 0
            Assert.True(New XBanka_Dekontlari().Dekont_Sil(Tur, D.Dekont_Ekle(Tur)))
            For Each T As String In {"banka", "cari", "kasa"}
                Assert.Equal({0.0, 0.0}, Bakiye(T))
            Next
        Next
        Assert.Equal(0L, Sayi("1 = 1"))
    End Sub

    <Fact>
    Public Sub Kart_tahsilati_yalniz_bloke_iken_butun_olarak_silinir()
        ' Three instalments give four rows: three of type 65 and one type 23 voucher. The test
        ' relies on the instalment ids being consecutive, starting at Ilk.
        Dim D As XBanka_Dekontlari = Banka()
        D.V17_Cekim_Taksit = 3
        D.Dekont_Ekle(65)
        Dim Ilk As Long = CLng(Ortam.Deger(B, "SELECT MIN(a_id) FROM tbl_001_01_nakitgc WHERE a_tur = 65"))
        ' While even one instalment is unblocked, deleting through any other instalment fails and
        ' all four rows stay.
        Ortam.Calistir(B, "UPDATE tbl_001_01_nakitgc SET a_bloke = 0 WHERE a_tur = 65 AND a_id = " & Ilk)
        Assert.False(New XBanka_Dekontlari().Dekont_Sil(65, Ilk + 1))
        Assert.Equal(4L, Sayi("1 = 1"))
        Ortam.Calistir(B, "UPDATE tbl_001_01_nakitgc SET a_bloke = 1")
        ' With every row blocked again, deleting through the second instalment removes the whole
        ' set, including the customer voucher. The first instalment is then gone too.
        Assert.True(New XBanka_Dekontlari().Dekont_Sil(65, Ilk + 1))
        Assert.Equal(0L, Sayi("1 = 1"))
        Assert.Equal({0.0, 0.0}, Bakiye("cari"))
        Assert.False(New XBanka_Dekontlari().Dekont_Sil(65, Ilk))
    End Sub

    <Fact>
    Public Sub Banka_dekontu_hatali_girisleri_reddeder()
        ' Types 27 and 26 fail on the customer and on the cash box. Type 90 has no counter
        ' account, so it goes on to the bank id and the later checks.
        Dim D As New XBanka_Dekontlari
        Assert.Equal(0L, D.Dekont_Ekle(67))
        Assert.Equal(0L, D.Dekont_Ekle(27))
        Assert.Equal(0L, D.Dekont_Ekle(26))
        Assert.Equal(0L, D.Dekont_Ekle(90))
        D.V01_Banka_Id = 1
        Assert.Equal(0L, D.Dekont_Ekle(90))
        D.V08_IslemYeri = "BANKA"
        Assert.Equal(0L, D.Dekont_Ekle(90))
        D.V05_Tarihi = "15.01.2024"
        Assert.Equal(0L, D.Dekont_Ekle(90))
        D.V07_Tutar = 10 : D.V11_Dovid = 1
        ' Currency 1 on a bank with a_isldov 0 is refused. Type 65 with an unknown id fails like
        ' any other delete.
        Assert.Equal(0L, D.Dekont_Ekle(90))
        Assert.False(D.Dekont_Duzelt(27, 9))
        Assert.False(D.Dekont_Sil(27, 9))
        Assert.False(D.Dekont_Sil(65, 9))
        Assert.Equal({"Hatalı İşlem Türü : 67 ", "Cari Hesap Id 0 (Sıfır) Olamaz.", "Kasa Id 0 (Sıfır) Olamaz.", "Banka Hesap Id 0 (Sıfır) Olamaz.", "İşlem Yeri Boş Olamaz.",
                      "İşlem Tarihi Hatalı", "Dikkat Tutar 0 Olamaz.", "Seçilen Bankanın İşlem Döviz Cinsi Uygun Değil.", "Düzeltilecek Dekont Kaydı Bulunamadı.", "Silinecek Dekont Kaydı Bulunamadı."}, Ortam.Mesajlar.ToArray())
        Assert.Equal(0L, Sayi("1 = 1"))
    End Sub

End Class
