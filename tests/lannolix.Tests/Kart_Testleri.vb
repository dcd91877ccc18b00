' Customer card (XCari.Cari_Kartlar), stock card (X_Stok), publisher and author (X_Yayin, X_Yazar).
Public Class Kart_Testleri
    ''' <summary>
    ''' Holds what Ortam.Yeni_Oturum returned in the constructor, and every Ortam.Calistir and
    ''' Ortam.Deger call in the class passes it first. xUnit creates a new instance of the class for
    ''' each Fact, so every test gets its own value from its own call.
    ''' </summary>
    Private ReadOnly B As String

    Public Sub New()
        B = Ortam.Yeni_Oturum()
        ' The tbl_user row with a_id 1 sets a_cekler, a_cduzelt, a_csiler and a_sduzelt to
        ' N'Evet', so inserts, updates and deletes pass their permission checks. The refusal tests
        ' switch single columns to N'Hayır': a_cekler blocks customer insert, a_csiler and
        ' a_cduzelt block customer delete and update, and a_sduzelt blocks stock update.
        Ortam.Calistir(B, "INSERT INTO tbl_user (a_id, a_cekler, a_cduzelt, a_csiler, a_sduzelt) VALUES (1, N'Evet', N'Evet', N'Evet', N'Evet')")
    End Sub

    ''' <summary>
    ''' Sql is appended after "FROM ", so callers pass a table name with an optional WHERE clause.
    ''' For example, Say("tbl_001_stokdeg WHERE a_id = 5") runs SELECT COUNT(*) FROM tbl_001_stokdeg
    ''' WHERE a_id = 5 and converts the scalar with CInt.
    ''' </summary>
    Private Function Say(ByVal Sql As String) As Integer
        Return CInt(Ortam.Deger(B, "SELECT COUNT(*) FROM " & Sql))
    End Function

    ''' <summary>
    ''' Builds an unsaved customer card. Tc defaults to "", which lets the duplicate-name and
    ''' permission tests add cards that have no identity number.
    ''' </summary>
    Private Function Cari(ByVal Kod As String, ByVal Ad As String, Optional ByVal Tc As String = "") As XCari.Cari_Kartlar
        Dim C As New XCari.Cari_Kartlar
        C.Cari_Hesap_Kodu = Kod : C.Cari_Hesap_Adi = Ad : C.Kimlik_TC_Kimlik_Nosu = Tc
        Return C
    End Function

    ''' <summary>
    ''' Only the code and barcode vary: the name is "Ad " plus the code (S1 gives "Ad S1"), the type
    ''' is "Mamul" and the unit "Adet". Each field-check test therefore blanks exactly one field on
    ''' an otherwise complete card.
    ''' </summary>
    Private Function Stok(ByVal Kod As String, Optional ByVal Barkod As String = "") As X_Stok
        Dim S As New X_Stok
        S.Stok_Kodu = Kod : S.Stok_Adi = "Ad " & Kod : S.Stok_Tur = "Mamul" : S.Stok_Birim = "Adet" : S.Stok_Barkod = Barkod
        Return S
    End Function

#Region "Cari"
    <Fact>
    Public Sub Cari_ekle_kart_ve_kimligi_yazar()
        ' Kayit_Ekle returns the new a_id, which is positive on success and 0L when refused. The
        ' identity number is stored in tbl_001_kimlik under the same a_id with a_tur = 2.
        Dim Id As Long = Cari("C1", "Ali Veli", "10000000146").Kayit_Ekle()
        Assert.True(Id > 0)
        Assert.Equal("Ali Veli", Ortam.Deger(B, "SELECT a_adi FROM tbl_001_cari WHERE a_kod = N'C1' AND a_id = " & Id))
        Assert.Equal("10000000146", Ortam.Deger(B, "SELECT a_tckimlik FROM tbl_001_kimlik WHERE a_tur = 2 AND a_id = " & Id))
        ' A successful insert adds nothing to Ortam.Mesajlar; the refusal tests use that list to
        ' count shown messages.
        Assert.Empty(Ortam.Mesajlar)
    End Sub

    <Fact>
    Public Sub Cari_kod_ve_id_ile_bulunur()
        Dim Id As Long = Cari("C1", "Ali Veli", "10000000146").Kayit_Ekle()
        Dim C As New XCari.Cari_Kartlar, D As New XCari.Cari_Kartlar
        ' Both lookups return True and fill the instance, ID included, and the identity number is
        ' read back from tbl_001_kimlik as well. An unknown code returns False.
        Assert.True(C.Kayit_Bul_KOD("C1"))
        Assert.Equal(Id, C.ID) : Assert.Equal("Ali Veli", C.Cari_Hesap_Adi) : Assert.Equal("10000000146", C.Kimlik_TC_Kimlik_Nosu)
        Assert.True(D.Kayit_Bul_ID(Id)) : Assert.Equal("C1", D.Cari_Hesap_Kodu)
        Assert.False(D.Kayit_Bul_KOD("YOK"))
    End Sub

    <Fact>
    Public Sub Cari_guncellenir()
        Dim C As XCari.Cari_Kartlar = Cari("C1", "Ali Veli", "10000000146")
        ' Kayit_Guncelle and Kayit_Sil act on a loaded record, so the card is first loaded by the
        ' id Kayit_Ekle returned. A card that was never loaded gets False from Kayit_Guncelle in
        ' Cari_guncelle_ve_sil_reddeder.
        C.Kayit_Bul_ID(C.Kayit_Ekle())
        C.Cari_Hesap_Adi = "Ali Can" : C.Kimlik_TC_Kimlik_Nosu = "12345678950"
        Assert.True(C.Kayit_Guncelle())
        Assert.Equal("Ali Can", Ortam.Deger(B, "SELECT a_adi FROM tbl_001_cari WHERE a_id = " & C.ID))
        Assert.Equal("12345678950", Ortam.Deger(B, "SELECT a_tckimlik FROM tbl_001_kimlik WHERE a_id = " & C.ID))
        ' There is still one identity row after the change, so the update rewrites the existing
        ' tbl_001_kimlik row instead of adding a second one.
        Assert.Equal(1, Say("tbl_001_kimlik"))
    End Sub

    <Fact>
    Public Sub Cari_silinir()
        Dim C As XCari.Cari_Kartlar = Cari("C1", "Ali Veli", "10000000146")
        C.Kayit_Bul_ID(C.Kayit_Ekle())
        Assert.True(C.Kayit_Sil())
        ' Deletion removes both the card row and its identity row. It also leaves exactly one
        ' tbl_001_sillog entry carrying module N'Cari Kartı' and the deleted code.
        Assert.Equal(0, Say("tbl_001_cari") + Say("tbl_001_kimlik"))
        Assert.Equal(1, Say("tbl_001_sillog WHERE a_modul = N'Cari Kartı' AND a_kod = N'C1'"))
    End Sub

    <Fact>
    Public Sub Cari_ekle_hatalari_kutu_ve_Hatalar_ile_doner()
        Cari("C1", "Ali", "10000000146").Kayit_Ekle()
        ' A refused insert must return 0L; Red then returns Hatalar, which holds the text of that
        ' refusal.
        Dim Red = Function(C As XCari.Cari_Kartlar) As String
                      Assert.Equal(0L, C.Kayit_Ekle())
                      Return C.Hatalar
                  End Function
        ' Because C1 with identity "10000000146" exists, each following card trips one check in
        ' turn. A code of one space counts as blank; then comes a blank name, then an identity
        ' number differing from the accepted one only in its last digit, which fails validation.
        ' Next is C1's identity number under a new code, and finally C1's own code.
        Assert.Equal("Cari Hesap Kodu Boş Olamaz.", Red(Cari(" ", "X")))
        Assert.Equal("Cari Hesap Adi Boş Olamaz.", Red(Cari("C2", "")))
        Assert.Equal("TC Kimlik Numarası Doğrulanamıyor", Red(Cari("C2", "X", "10000000147")))
        ' The duplicate-identity text continues with the owning card's code after a line break, so
        ' only its start is compared.
        Assert.StartsWith("TC kimlik nosu aynı olan başka bir cari hesap mevcut." & vbCrLf & " KOD : C1", Red(Cari("C2", "X", "10000000146")))
        Assert.Equal("Cari Hesap Kodu Aynı Olan Başka Bir Hesap var.", Red(Cari("C1", "X")))
        ' There are five refusals so far and five entries in Ortam.Mesajlar, the first being the
        ' blank-code text, so each refusal here was also shown as a message.
        Assert.Equal(5, Ortam.Mesajlar.Count)
        Assert.Equal("Cari Hesap Kodu Boş Olamaz.", Ortam.Mesajlar(0))
        ' With Uyar = 1 the duplicate-code refusal still happens but adds no message: the count
        ' rises from five to six only after the C3 permission refusal.
        Dim U As XCari.Cari_Kartlar = Cari("C1", "X") : U.Uyar = 1
        Red(U)
        ' With a_cekler at N'Hayır', even a card with a new code and name is refused with the
        ' permission text.
        Ortam.Calistir(B, "UPDATE tbl_user SET a_cekler = N'Hayır'")
        Assert.Equal("Cari kartı ekleme yetkiniz yok.", Red(Cari("C3", "Y")))
        Assert.Equal(6, Ortam.Mesajlar.Count)
        ' After all the refusals, the table holds only the first C1 row.
        Assert.Equal(1, Say("tbl_001_cari"))
    End Sub

    <Fact>
    Public Sub Cari_ayni_ad_sorulur_hayir_eklemez()
        Cari("C1", "Ali").Kayit_Ekle()
        ' When the name is already in use, Kayit_Ekle asks a question that Ortam answers from
        ' Ortam.Cevap. XL_Hayir cancels the insert and returns 0L, while XL_Evet goes on to insert
        ' C3. Both questions land in Ortam.Mesajlar and end with the existing card's code followed
        ' by "Devam edilsin mi ?".
        Ortam.Cevap = XL_Hayir
        Assert.Equal(0L, Cari("C2", "Ali").Kayit_Ekle())
        Ortam.Cevap = XL_Evet
        Assert.True(Cari("C3", "Ali").Kayit_Ekle() > 0)
        Assert.Equal(2, Ortam.Mesajlar.Count)
        Assert.EndsWith("Kodu : C1" & vbCrLf & "Devam edilsin mi ?", Ortam.Mesajlar(0))
        Assert.Equal(2, Say("tbl_001_cari"))
    End Sub

    <Fact>
    Public Sub Cari_guncelle_ve_sil_reddeder()
        Dim Id1 As Long = Cari("C1", "Ali").Kayit_Ekle(), Id2 As Long = Cari("C2", "Veli").Kayit_Ekle()
        ' A card that was never loaded has nothing to update, so Kayit_Guncelle returns False.
        Assert.False(New XCari.Cari_Kartlar().Kayit_Guncelle())
        ' Uyar = 1 keeps every refusal in this test out of Ortam.Mesajlar, which the Empty
        ' assertion at the end checks.
        Dim C As New XCari.Cari_Kartlar With {.Uyar = 1}
        ' Changing C2's code to C1 is refused as a duplicate code, just as it is on insert.
        C.Kayit_Bul_ID(Id2) : C.Cari_Hesap_Kodu = "C1"
        Assert.False(C.Kayit_Guncelle()) : Assert.StartsWith("Cari Hesap Kodu Aynı Olan Başka Bir Hesap var.", C.Hatalar)
        ' A non-zero a_bbakiye on C2 is enough for Kayit_Sil to refuse. The card is reloaded after
        ' the direct table update.
        Ortam.Calistir(B, "UPDATE tbl_001_cari SET a_bbakiye = 5 WHERE a_id = " & Id2)
        C.Kayit_Bul_ID(Id2)
        Assert.False(C.Kayit_Sil()) : Assert.Equal("İşlem görmüş kayıt silinemez.", C.Hatalar)
        ' A tbl_001_01_stkhmas row pointing at C1 through a_cari_id also blocks deletion. The
        ' refusal text quotes the name of the tbl_001_01_maxid row whose a_id matches the
        ' voucher's a_tur, which is 1 here.
        Ortam.Calistir(B, "INSERT INTO tbl_001_01_maxid (a_id, a_adi) VALUES (1, N'Stok Çıkış')")
        Ortam.Calistir(B, "INSERT INTO tbl_001_01_stkhmas (a_tur, a_id, a_kod, a_cari_id) VALUES (1, 7, N'F7', " & Id1 & ")")
        C.Kayit_Bul_ID(Id1)
        Assert.False(C.Kayit_Sil()) : Assert.Contains("Fiş Adı  : Stok Çıkış", C.Hatalar)
        ' C1 would otherwise hit the voucher refusal, yet with a_csiler and a_cduzelt at N'Hayır'
        ' both delete and update return the permission texts.
        Ortam.Calistir(B, "UPDATE tbl_user SET a_csiler = N'Hayır', a_cduzelt = N'Hayır'")
        Assert.False(C.Kayit_Sil()) : Assert.Equal("Cari kartı silme yetkiniz yok.", C.Hatalar)
        Assert.False(C.Kayit_Guncelle()) : Assert.Equal("Cari kartı düzeltme yetkiniz yok.", C.Hatalar)
        Assert.Equal(2, Say("tbl_001_cari")) : Assert.Empty(Ortam.Mesajlar)
    End Sub
#End Region

#Region "Stok"
    <Fact>
    Public Sub Stok_ekle_her_depoya_satir_acar()
        ' Two warehouses exist before the insert, and Kart_Ekle opens one tbl_001_stokdeg row per
        ' warehouse for the new stock id, hence the count of 2.
        Ortam.Calistir(B, "INSERT INTO tbl_001_ambar (a_id, a_adi) VALUES (1, N'Merkez')")
        Ortam.Calistir(B, "INSERT INTO tbl_001_ambar (a_id, a_adi) VALUES (2, N'Şube')")
        ' Kart_Ekle returns the new id as an Integer, or 0 when the insert is refused.
        Dim Id As Integer = Stok("S1", "4006381333931").Kart_Ekle()
        Assert.True(Id > 0)
        Assert.Equal("Ad S1", Ortam.Deger(B, "SELECT a_adi FROM tbl_001_stok WHERE a_kod = N'S1' AND a_barkod = N'4006381333931' AND a_id = " & Id))
        Assert.Equal(2, Say("tbl_001_stokdeg WHERE a_id = " & Id))
    End Sub

    <Fact>
    Public Sub Stok_kod_id_ve_barkodlarla_bulunur()
        ' Stok_1BirimBarkod gives the card a second barcode, B1. Together with the code, the main
        ' barcode 12345 and the lot name LOT1 added below, four different strings lead to the same
        ' card.
        Dim S As X_Stok = Stok("S1", "12345") : S.Stok_1BirimBarkod = "B1"
        Dim Id As Integer = S.Kart_Ekle()
        Ortam.Calistir(B, "INSERT INTO tbl_001_stoklot (a_sid, a_lotadi, a_bcarp) VALUES (" & Id & ", N'LOT1', 6)")
        Dim K As New X_Stok
        ' The Long overload finds a card by id, and the String overload accepts any of the four
        ' keys. KART_Temizle runs before each lookup to clear the previous result, so a lookup
        ' that finds nothing cannot pass on an old Stok_ID.
        Assert.True(K.Kart_Bul(CLng(Id))) : Assert.Equal("S1", K.Stok_Kodu)
        For Each Kod As String In {"S1", "12345", "B1", "LOT1"}
            K.KART_Temizle()
            Assert.True(K.Kart_Bul(Kod), Kod) : Assert.Equal(CLng(Id), K.Stok_ID)
        Next
        Try
            ' The TERAZI_25 settings are shared state, so the Finally block resets TERAZI_25 for
            ' other tests. With TERAZI_25 = "E", the 13-character barcode starting with 25
            ' resolves to S1, whose main barcode 12345 occupies characters 3 to 7.
            TERAZI_25 = "E" : TERAZI_25_BBAS = 3 : TERAZI_25_BMIK = 5 : TERAZI_25_MBAS = 8 : TERAZI_25_MMIK = 5 : TERAZI_25_GRAD = "GR"
            Assert.True(K.Kart_Bul("2512345012505")) : Assert.Equal("S1", K.Stok_Kodu)
            TERAZI_25 = ""
            ' With TERAZI_25 blank, the same barcode is not found and Stok_ID is left at 0L.
            Assert.False(K.Kart_Bul("2512345012505")) : Assert.Equal(0L, K.Stok_ID)
        Finally
            TERAZI_25 = ""
        End Try
        ' Kart_Bul_Barkod with 1 matches the 1st-unit barcode and the lot name but not the stock
        ' code; with 2, the code S1 matches as well.
        Assert.True(K.Kart_Bul_Barkod("B1", 1)) : Assert.True(K.Kart_Bul_Barkod("LOT1", 1))
        Assert.False(K.Kart_Bul_Barkod("S1", 1)) : Assert.True(K.Kart_Bul_Barkod("S1", 2))
    End Sub

    <Fact>
    Public Sub Stok_guncellenir()
        Dim K As New X_Stok, Id As Long = CLng(Stok("S1").Kart_Ekle())
        ' a_reftip is set in the table before Kart_Bul, so the card loads N'A'. The final query
        ' can then require that value next to the new name and price.
        Ortam.Calistir(B, "UPDATE tbl_001_stok SET a_reftip = N'A'")
        K.Kart_Bul(Id)
        K.Stok_Adi = "Yeni Ad" : K.Stok_SatFiyat = 12.5
        K.Kart_Guncelle()
        ' An empty Hata_Text marks a successful update.
        Assert.Equal("", K.Hata_Text)
        ' what was loaded and not changed stays
        Assert.Equal(12.5, Ortam.Deger(B, "SELECT a_sfiyat FROM tbl_001_stok WHERE a_adi = N'Yeni Ad' AND a_reftip = N'A' AND a_id = " & K.Stok_ID))
    End Sub

    <Fact>
    Public Sub Stok_barkod_bicimleri()
        Dim S As New X_Stok
        ' barkodKontrol returns the string "True" for an accepted barcode and a message otherwise.
        ' The accepted and rejected EAN13 and EAN8 pairs have the same length and differ only in
        ' the last digit. PLU needs 4 digits, TERAZİ 5 or 6, EAN14 needs 14 characters, INT2of5
        ' digits only, and an empty type accepts "ABC".
        Assert.Equal("True", S.barkodKontrol("4006381333931", "EAN13"))
        Assert.Equal("EAN13 formatında bir barkod olamalıdır.", S.barkodKontrol("4006381333932", "EAN13"))
        Assert.Equal("Barkod 13 basamaklı olmalıdır.", S.barkodKontrol("400638133393", "EAN13"))
        Assert.Equal("True", S.barkodKontrol("96385074", "EAN8"))
        Assert.Equal("EAN8 formatında bir barkod olamalıdır.", S.barkodKontrol("96385075", "EAN8"))
        Assert.Equal("Barkod nümerik olmalıdır.", S.barkodKontrol("9638507A", "EAN8"))
        Assert.Equal("True", S.barkodKontrol("1234", "PLU"))
        Assert.Equal("PLU için Barkod 4 basamaklı olmalıdır.", S.barkodKontrol("123", "PLU"))
        Assert.Equal("PLU için Barkod nümerik olmalıdır.", S.barkodKontrol("12A4", "PLU"))
        Assert.Equal("True", S.barkodKontrol("123456", "TERAZİ"))
        Assert.Equal("TERAZİ için Barkod 5 veya 6 basamaklı olmalıdır.", S.barkodKontrol("1234", "TERAZİ"))
        Assert.Equal("Barkod nümerik olmalıdır.", S.barkodKontrol("12A", "INT2of5"))
        Assert.Equal("Barkod 14 basamaklı olmalıdır.", S.barkodKontrol("123", "EAN14"))
        Assert.Equal("True", S.barkodKontrol("ABC", ""))
    End Sub

    <Fact>
    Public Sub Stok_ekle_hatalari()
        ' S1 owns main barcode 111 and 1st-unit barcode B1. A lot L9 and an asortment row with
        ' barcode AS1 are attached to it below, so a new card can collide with each kind of
        ' barcode.
        Dim S1 As X_Stok = Stok("S1", "111") : S1.Stok_1BirimBarkod = "B1"
        Dim Id As Integer = S1.Kart_Ekle()
        Ortam.Calistir(B, "INSERT INTO tbl_001_stoklot (a_sid, a_lotadi) VALUES (" & Id & ", N'L9')")
        Ortam.Calistir(B, "INSERT INTO tbl_001_stok_asortimas (a_id, a_adi, a_barkod, a_stok_id) VALUES (1, N'Seri', N'AS1', " & Id & ")")
        ' A refused Kart_Ekle must return 0; Red returns the Hata_Text it left behind.
        Dim Red = Function(S As X_Stok) As String
                      Assert.Equal(0, S.Kart_Ekle())
                      Return S.Hata_Text
                  End Function
        ' Stok("") gives a blank code. Each later card starts from a complete Stok("S2") and
        ' blanks or sets one field.
        Dim X As X_Stok = Stok("")
        Assert.Equal("Kod hanesini boş bırakamazssınız.", Red(X))
        X = Stok("S2") : X.Stok_Adi = ""
        Assert.Equal("İsim hanesini boş bırakamazssınız.", Red(X))
        X = Stok("S2") : X.Stok_Tur = ""
        Assert.Equal("Stok türü boş bırakamazssınız.", Red(X))
        X = Stok("S2") : X.Stok_Birim = ""
        Assert.Equal("Stok Ana Birimi Boş Olamaz.", Red(X))
        ' Equal main and 1st-unit barcodes on the same card are refused even though no other card
        ' uses B2.
        X = Stok("S2", "B2") : X.Stok_1BirimBarkod = "B2"
        Assert.Equal("Barkod ile 1.Birim Barkodu Aynı Olamaz!", Red(X))
        ' A collision with S1's main barcode and one with its 1st-unit barcode both give the text
        ' naming S1. A lot name and an asortment barcode get their own texts, the latter naming
        ' the asortment Seri.
        Assert.StartsWith("Bu Barkod Numarası S1 Nolu Stokta", Red(Stok("S2", "111")))
        X = Stok("S2") : X.Stok_1BirimBarkod = "B1"
        Assert.StartsWith("Bu Barkod Numarası S1 Nolu Stokta", Red(X))
        Assert.EndsWith("olan bir stok bu Ek barkodu kullanıyor.", Red(Stok("S2", "L9")))
        Assert.Equal("Asorti barkod çakışması Asorti : Seri", Red(Stok("S2", "AS1")))
        ' Reusing code S1 with no barcode is refused as a code repeat.
        Assert.Equal("Kod Tekrarı", Red(Stok("S1")))
        ' While the tbl_001_parametre row with a_kod N'084' and a_deg N'1' for a_sube_id -1 is
        ' present, Kart_Ekle checks the barcode against Stok_BarkodTuru. It returns
        ' barkodKontrol's EAN13 text when the final digit is wrong.
        Ortam.Calistir(B, "INSERT INTO tbl_001_parametre (a_sube_id, a_kod, a_deg) VALUES (-1, N'084', N'1')")
        X = Stok("S2", "4006381333932") : X.Stok_BarkodTuru = "EAN13"
        Assert.Equal("EAN13 formatında bir barkod olamalıdır.", Red(X))
        ' Of all the cards, only S1 was stored.
        Assert.Equal(1, Say("tbl_001_stok"))
    End Sub

    <Fact>
    Public Sub Stok_guncelle_hatalari()
        Dim K As New X_Stok
        ' A fresh X_Stok has no stock to update, so it gets the not-found text.
        K.Kart_Guncelle() : Assert.Equal("Güncellenecek Stok bulunamadı.", K.Hata_Text)
        Stok("S1", "111").Kart_Ekle()
        K = Stok("S2") : K.Kart_Ekle()
        ' K stays loaded as S2 after its insert, and changing its barcode to S1's 111 is refused
        ' just as an insert would be.
        K.Stok_Barkod = "111" : K.Kart_Guncelle() : Assert.StartsWith("Bu Barkod Numarası S1 Nolu Stokta", K.Hata_Text)
        ' The barcode still collides at this point, yet the blank-name text is returned, so the
        ' name is checked before the barcode.
        K.Stok_Adi = "" : K.Kart_Guncelle() : Assert.Equal("İsim hanesini boş bırakamazssınız.", K.Hata_Text)
        K.Stok_Adi = "Ad S2" : K.Stok_Barkod = ""
        ' The update's duplicate-code text is "Kod tekrarı " with a trailing space, unlike
        ' Kart_Ekle's "Kod Tekrarı".
        K.Stok_Kodu = "S1" : K.Kart_Guncelle() : Assert.Equal("Kod tekrarı ", K.Hata_Text)
        Ortam.Calistir(B, "UPDATE tbl_user SET a_sduzelt = N'Hayır'")
        ' With a_sduzelt at N'Hayır', even a fresh code S3 is refused.
        K.Stok_Kodu = "S3" : K.Kart_Guncelle() : Assert.Equal("Stok kartı düzelme yetkiniz yok.", K.Hata_Text)
        ' None of the refused updates reached the table: S2 keeps its name and its empty barcode.
        Assert.Equal(1, Say("tbl_001_stok WHERE a_kod = N'S2' AND a_adi = N'Ad S2' AND a_barkod = N''"))
    End Sub
#End Region

#Region "Yayınevi ve Yazar"
    <Fact>
    Public Sub Yayinevi_eklenir()
        Dim Y As New X_Yayin With {.Yayinci_Kodu = "Y1", .Yayinci_Adi = "Can Yayınları"}
        ' Kart_Ekle returns the new a_id as an Integer, or 0 on refusal.
        Dim Id As Integer = Y.Kart_Ekle()
        Assert.True(Id > 0)
        Assert.Equal("Can Yayınları", Ortam.Deger(B, "SELECT a_adi FROM tbl_001_yayinevi WHERE a_kod = N'Y1' AND a_id = " & Id))
    End Sub

    <Fact>
    Public Sub Yayinevi_id_kod_ve_adla_bulunur()
        Dim Id As Long = New X_Yayin With {.Yayinci_Kodu = "Y1", .Yayinci_Adi = "Can"}.Kart_Ekle()
        Dim Y As New X_Yayin
        ' Each finder returns True and fills the instance. A failed search by name resets
        ' Yayinci_ID to 0L and Yayinci_Kodu to "".
        Assert.True(Y.Kart_Bul_Id(Id)) : Assert.Equal("Y1", Y.Yayinci_Kodu)
        Assert.True(Y.Kart_Bul_Kod("Y1")) : Assert.Equal("Can", Y.Yayinci_Adi)
        Assert.True(Y.Kart_Bul_Ad("Can")) : Assert.Equal(Id, Y.Yayinci_ID)
        Assert.False(Y.Kart_Bul_Ad("Yok")) : Assert.Equal(0L, Y.Yayinci_ID) : Assert.Equal("", Y.Yayinci_Kodu)
    End Sub

    <Fact>
    Public Sub Yayinevi_guncellenir()
        Dim Y As New X_Yayin With {.Yayinci_Kodu = "Y1", .Yayinci_Adi = "Can"}
        Y.Kart_Ekle()
        ' Kart_Ekle leaves Yayinci_ID set on the instance, so Kart_Guncelle can follow on the same
        ' object without a lookup.
        Y.Yayinci_Adi = "Can Yayınları" : Y.Kart_Guncelle()
        Assert.Equal("", Y.Hata_Text)
        Assert.Equal("Can Yayınları", Ortam.Deger(B, "SELECT a_adi FROM tbl_001_yayinevi WHERE a_id = " & Y.Yayinci_ID))
    End Sub

    <Fact>
    Public Sub Yayinevi_hatalari_ve_kodsuz_numara()
        ' Ekle returns Hata_Text as an Object when Kart_Ekle returns 0 and the id otherwise, so
        ' one helper serves both the error checks and the success check.
        Dim Ekle = Function(Kod As String, Ad As String) As Object
                       Dim Y As New X_Yayin With {.Yayinci_Kodu = Kod, .Yayinci_Adi = Ad}
                       Dim Id As Integer = Y.Kart_Ekle()
                       Return If(Id = 0, CObj(Y.Hata_Text), Id)
                   End Function
        Ekle("Y1", "Can")
        Assert.Equal("Kod boş bırakılamaz.", Ekle("", "X"))
        Assert.Equal("Ad boş bırakılamaz.", Ekle("Y2", ""))
        Assert.Equal("Kod Tekrarı", Ekle("Y1", "X"))
        Assert.Equal("Ad Tekrarı", Ekle("Y2", "Can"))
        ' A code of "-1" is replaced by "YAY-" plus the new id, so a record with id 7 would be
        ' stored as YAY-7.
        Dim Id2 As Integer = Ekle("-1", "Kodsuz")
        Assert.Equal("YAY-" & Id2, Ortam.Deger(B, "SELECT a_kod FROM tbl_001_yayinevi WHERE a_id = " & Id2))
        Dim G As New X_Yayin
        G.Kart_Guncelle() : Assert.Equal("Güncellenecek Yayınevi bulunamadı.", G.Hata_Text)
        ' Updating to another publisher's code or name is refused with texts that end in a space.
        G.Kart_Bul_Id(Id2) : G.Yayinci_Kodu = "Y1" : G.Kart_Guncelle() : Assert.Equal("Kod tekrarı ", G.Hata_Text)
        G.Yayinci_Kodu = "Y2" : G.Yayinci_Adi = "Can" : G.Kart_Guncelle() : Assert.Equal("Ad tekrarı ", G.Hata_Text)
        ' Y1 and the automatically coded publisher are the only rows.
        Assert.Equal(2, Say("tbl_001_yayinevi"))
    End Sub

    <Fact>
    Public Sub Yazar_eklenir_kodsuz_numaralanir()
        ' As with publishers, a code of "-1" becomes "YAZ-" plus the new id. A second author with
        ' the same name is refused with 0 even under a new code.
        Dim Y As New X_Yazar With {.Yazar_Kodu = "-1", .Yazar_Adi = "Orhan Veli"}
        Dim Id As Integer = Y.Kart_Ekle()
        Assert.True(Id > 0)
        Assert.Equal("Orhan Veli", Ortam.Deger(B, "SELECT a_adi FROM tbl_001_yazar WHERE a_kod = N'YAZ-" & Id & "'"))
        Assert.Equal(0, New X_Yazar With {.Yazar_Kodu = "Z1", .Yazar_Adi = "Orhan Veli"}.Kart_Ekle())
    End Sub

    <Fact>
    Public Sub Yazar_id_kod_ve_adla_bulunur()
        Dim Id As Long = New X_Yazar With {.Yazar_Kodu = "Z1", .Yazar_Adi = "Sait"}.Kart_Ekle()
        Dim Y As New X_Yazar
        Assert.True(Y.Kart_Bul_Id(Id)) : Assert.Equal("Z1", Y.Yazar_Kodu)
        Assert.True(Y.Kart_Bul_Kod("Z1")) : Assert.Equal("Sait", Y.Yazar_Adi)
        Assert.True(Y.Kart_Bul_Ad("Sait")) : Assert.Equal(Id, Y.Yazar_ID)
        ' A failed search by code resets Yazar_ID to 0L.
        Assert.False(Y.Kart_Bul_Kod("Yok")) : Assert.Equal(0L, Y.Yazar_ID)
    End Sub

    <Fact>
    Public Sub Yazar_guncellenir()
        Dim Y As New X_Yazar With {.Yazar_Kodu = "Z1", .Yazar_Adi = "Sait"}
        Y.Kart_Ekle()
        ' The update works on the same instance right after the insert, because Kart_Ekle leaves
        ' Yazar_ID set.
        Y.Yazar_Adi = "Sait Faik" : Y.Kart_Guncelle()
        Assert.Equal("", Y.Hata_Text)
        Assert.Equal("Sait Faik", Ortam.Deger(B, "SELECT a_adi FROM tbl_001_yazar WHERE a_id = " & Y.Yazar_ID))
        Dim G As New X_Yazar
        ' A fresh X_Yazar has no record to update, so it gets the not-found text.
        G.Kart_Guncelle() : Assert.Equal("Güncellenecek Yazar bulunamadı.", G.Hata_Text)
    End Sub
#End Region
End Class
