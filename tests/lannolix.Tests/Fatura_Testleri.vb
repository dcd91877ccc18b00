Imports lannolix.eyazdll4

' Invoices and dispatches (X_Fatura) on the stand-in: build, totals, save, load, update, approve,
' un-approve, delete, delete a line, cost figures; then the rules and refusals they rest on.
Public Class Fatura_Testleri
    ''' <summary>
    ''' Session key set only by Hazirla. Each fact calls Hazirla first, because Sayi and the raw
    ''' inserts use B.
    ''' </summary>
    Private B As String

    ''' <summary>
    ''' Creates a fresh session with customer 1, warehouse 1, cash box 1, and stocks 1 (Kalem) and 2
    ''' (Defter) in Adet. Yeni points every header at customer 1 and warehouse 1, so those ids must
    ''' exist.
    ''' </summary>
    Private Sub Hazirla()
        B = Ortam.Yeni_Oturum()
        Ortam.Calistir(B, "INSERT INTO tbl_001_cari (a_id, a_kod, a_adi) VALUES (1, N'C1', N'Müşteri')")
        Ortam.Calistir(B, "INSERT INTO tbl_001_ambar (a_id, a_kod, a_adi) VALUES (1, N'D1', N'Merkez')")
        Ortam.Calistir(B, "INSERT INTO tbl_001_kasa (a_id, a_kod, a_adi) VALUES (1, N'K1', N'Kasa')")
        Ortam.Calistir(B, "INSERT INTO tbl_001_stok (a_id, a_kod, a_adi, a_birim) VALUES (1, N'S1', N'Kalem', N'Adet'), (2, N'S2', N'Defter', N'Adet')")
    End Sub

    ''' <summary>
    ''' Reads one scalar and converts it with Val. A NULL or missing row becomes an empty string and
    ''' so 0, which lets zero counts and cleared balances be asserted alike.
    ''' </summary>
    Private Function Sayi(ByVal Sql As String) As Double
        Return Val(Convert.ToString(Ortam.Deger(B, Sql)))
    End Function

    ''' <summary>
    ''' Rounds each actual value to two places and compares the lists in order, so 56.666… matches
    ''' 56.67. The two lists must have the same length.
    ''' </summary>
    Private Sub Esit(ByVal Beklenen() As Double, ByVal ParamArray Gercek() As Double)
        Assert.Equal(Beklenen, Gercek.Select(Function(X) Math.Round(X, 2)))
    End Sub

    ''' <summary>
    ''' Builds a line with only stock, quantity, price and VAT rate; Fatura_Satir_Ekle and
    ''' Fatura_Hesapla fill the unit, description and amounts.
    ''' </summary>
    Private Function Satir(ByVal Stok As Long, ByVal Mik As Double, ByVal Fiyat As Double, ByVal Kdv As Double) As X_Fatura.Veri_Detay
        Return New X_Fatura.Veri_Detay With {.Stok_Id = Stok, .Satir_Islem_Birim_Miktari = Mik, .Satir_Islem_Birim_Fiyati = Fiyat, .Satir_Kdv_Orani = Kdv}
    End Function

    ''' <summary>
    ''' Builds a header for customer 1 and warehouse 1 dated 15.01.2024. Lines go through
    ''' Fatura_Satir_Ekle so they take the stock card's defaults, and its result is ignored.
    ''' </summary>
    Private Function Yeni(ByVal Tur As Long, ByVal ParamArray S() As X_Fatura.Veri_Detay) As X_Fatura
        Dim F As New X_Fatura
        F.Fatura_Baslik.Fatura_Turu = Tur : F.Fatura_Baslik.Cari_Id = 1 : F.Fatura_Baslik.Depo_Id = 1 : F.Fatura_Baslik.Tarihi = "15.01.2024"
        For Each X As X_Fatura.Veri_Detay In S
            F.Fatura_Satir_Ekle(X)
        Next
        Return F
    End Function

    ''' <summary>
    ''' Ignores Fatura_Bul's result. A missing invoice yields an object with Fatura_Id 0, which the
    ''' refusals below rely on.
    ''' </summary>
    Private Function Yukle(ByVal Tur As Long, ByVal Id As Long) As X_Fatura
        Dim F As New X_Fatura
        F.Fatura_Bul(Tur, Id)
        Return F
    End Function

    ''' <summary>
    ''' Without a type the line is refused with one message, and stock 99 is refused without
    ''' another. An accepted line has quantity 0 raised to 1 and, on a foreign invoice, VAT and
    ''' special consumption rates zeroed. It takes the type, unit and description, and is appended
    ''' as the same object.
    ''' </summary>
    <Fact>
    Public Sub Fatura_Satir_Ekle_kart_varsayimlarini_alir()
        Hazirla()
        Dim F As New X_Fatura
        Assert.False(F.Fatura_Satir_Ekle(Satir(1, 1, 5, 20)))
        Assert.Equal({"Fatura Başlık Türü Belirtilmemiş."}, Ortam.Mesajlar.ToArray())
        F.Fatura_Baslik.Fatura_Turu = 11 : F.Fatura_Baslik.Yurtdisi_Faturasimi = 1
        Assert.False(F.Fatura_Satir_Ekle(Satir(99, 1, 5, 20)))
        Dim S As X_Fatura.Veri_Detay = Satir(1, 0, 5, 20)
        S.Satir_Ozel_Tuketim_Vergisi_Orani = 10
        Assert.True(F.Fatura_Satir_Ekle(S))
        Assert.Equal(1, Ortam.Mesajlar.Count)
        Esit({1, 0, 0, 11}, S.Satir_Islem_Birim_Miktari, S.Satir_Kdv_Orani, S.Satir_Ozel_Tuketim_Vergisi_Orani, S.Fatura_Turu)
        Assert.Equal({"Adet", "Kalem"}, {S.Satir_Islem_Birimi, S.Satir_Aciklamasi})
        Assert.Same(S, F.Fatura_Satirlari(0))
    End Sub

    <Fact>
    Public Sub Fatura_Hesapla_kademeli_iskonto_otv_oiv_doviz()
        Hazirla()
        Dim A As X_Fatura.Veri_Detay = Satir(1, 2, 100, 20), C As X_Fatura.Veri_Detay = Satir(2, 1, 50, 20)
        A.Satir_Iskonto_1_Oran = 10 : A.Satir_Iskonto_2_Oran = 10
        C.Satir_Ozel_Tuketim_Vergisi_Orani = 10 : C.Satir_Ozel_Iletisim_Vergi_Orani = 5 : C.Satir_Doviz_Id = 1 : C.Satir_Doviz_Kuru = 2
        Dim F As X_Fatura = Yeni(11, A, C)
        F.Fatura_Hesapla()
        Esit({38, 32.4, 194.4}, A.Satir_Iskonto_Tutari, A.Satir_Kdv_Tutari, A.Satir_Tutari)
        Esit({5, 2.5, 11, 68.5, 34.25}, C.Satir_Ozel_Tuketim_Vergisi_Tutari, C.Satir_Ozel_Iletisim_Vergi_Tutari, C.Satir_Kdv_Tutari, C.Satir_Tutari, C.Satir_Doviz_Tutari)
        Dim H As X_Fatura.Veri_Master = F.Fatura_Baslik
        Esit({38, 43.4, 5, 262.9}, H.Iskonto_Toplam_Tutari, H.Kdv_Toplam_Tutari, H.Ozel_Tuketim_Vergisi_Tutari, H.Genel_Toplam)
    End Sub

    <Fact>
    Public Sub Kdv_dahil_tur_ve_genel_iskonto()
        Hazirla()
        ' Type 10 reads the price as VAT-inclusive: 36.9 / 1.2 = 30.75 net and 6.15 VAT, with the
        ' total unchanged.
        Dim F As X_Fatura = Yeni(10, Satir(1, 1, 36.9, 20))
        F.Fatura_Hesapla()
        Esit({30.75, 6.15, 36.9}, F.Fatura_Satirlari(0).Satir_Tutar_Toplamı, F.Fatura_Baslik.Kdv_Toplam_Tutari, F.Fatura_Baslik.Genel_Toplam)
        ' 12 off a total of 120: 10 % of each line, taken once, and the same on every later computation.
        Dim G As X_Fatura = Yeni(11, Satir(1, 1, 100, 20))
        G.Fatura_Baslik.Genel_Iskontosu = 12
        G.Fatura_Hesapla()
        G.Fatura_Hesapla()
        ' Net 100 less the share of 10 is 90, VAT 20 % is 18, and the total is 108.
        Esit({10, 18, 108}, G.Fatura_Satirlari(0).Satir_Genel_İskonto_Tutari, G.Fatura_Baslik.Kdv_Toplam_Tutari, G.Fatura_Baslik.Genel_Toplam)
    End Sub

    <Fact>
    Public Sub Fatura_Ekle_cikis_ve_giris_tablolarina_yazar()
        Hazirla()
        ' Type 11 is written to the stkc tables and type 18 to the stkg tables. Here 2 × 100 + 20
        ' % = 240 and 3 × 10 + 10 % = 33 give 273. The header is not yet approved, and both lines
        ' point back through a_fattur and a_fatid.
        Dim F As X_Fatura = Yeni(11, Satir(1, 2, 100, 20), Satir(2, 3, 10, 10))
        Assert.Equal(1L, F.Fatura_Ekle())
        Esit({273, 0, 2, 33}, Sayi("SELECT a_tuttop FROM tbl_001_01_stkcmas WHERE a_tur = 11 AND a_id = 1"), Sayi("SELECT a_kesin FROM tbl_001_01_stkcmas"),
                     Sayi("SELECT COUNT(*) FROM tbl_001_01_stkcdet WHERE a_fattur = 11 AND a_fatid = 1"), Sayi("SELECT a_tutar FROM tbl_001_01_stkcdet WHERE a_sira = 2"))
        ' Half of the VAT of 100 withheld: taken off VAT and total, and stored.
        Dim G As X_Fatura = Yeni(18, Satir(1, 10, 50, 20))
        G.Fatura_Baslik.Kdv_Tevkifat_Orani = 50
        Assert.Equal(1L, G.Fatura_Ekle())
        ' 10 × 50 = 500 plus VAT 100 is 600. Withholding half of the 100 leaves 550, and the
        ' withheld 50 is stored and kept on the header.
        Esit({550, 50, 50, 10}, Sayi("SELECT a_tuttop FROM tbl_001_01_stkgmas WHERE a_tur = 18"), Sayi("SELECT a_kdvtevtut FROM tbl_001_01_stkgmas"),
                     G.Fatura_Baslik.Kdv_Tevkifat_Tuari, Sayi("SELECT a_mik FROM tbl_001_01_stkgdet WHERE a_id = 1"))
    End Sub

    <Fact>
    Public Sub Fatura_Bul_baslik_ve_satirlari_yukler()
        Hazirla()
        Dim Id As Long = Yeni(11, Satir(1, 2, 100, 20), Satir(2, 3, 10, 10)).Fatura_Ekle()
        Dim F As New X_Fatura
        ' Loaded lines carry X_SATIR_STATU 1 and a base quantity equal to the entered 2. An
        ' unknown id or a wrong type returns False, and the unknown id also resets Fatura_Id to 0.
        Assert.True(F.Fatura_Bul(11, Id))
        Esit({1, Id, 273, 2}, F.Fatura_Baslik.Cari_Id, F.Fatura_Baslik.Fatura_Id, F.Fatura_Baslik.Genel_Toplam, F.Fatura_Satirlari.Count)
        Esit({1, 2, 1}, F.Fatura_Satirlari(0).X_SATIR_STATU, F.Fatura_Satirlari(0).Satir_Ana_Miktar, F.Fatura_Satirlari(0).Stok_Id)
        Assert.False(F.Fatura_Bul(11, 99))
        Assert.Equal(0L, F.Fatura_Baslik.Fatura_Id)
        Assert.False(F.Fatura_Bul(5, Id))
    End Sub

    <Fact>
    Public Sub Fatura_Guncelle_satirlari_yazar_ve_ekler()
        Hazirla()
        Dim F As X_Fatura = Yukle(11, Yeni(11, Satir(1, 2, 100, 20), Satir(2, 3, 10, 10)).Fatura_Ekle())
        F.Fatura_Satirlari(0).Satir_Islem_Birim_Miktari = 3
        F.Fatura_Satir_Ekle(Satir(2, 1, 10, 10))
        Assert.True(F.Fatura_Guncelle())
        Esit({404, 3, 3, 11}, Sayi("SELECT a_tuttop FROM tbl_001_01_stkcmas"), Sayi("SELECT a_mik FROM tbl_001_01_stkcdet WHERE a_sira = 1"),
                     Sayi("SELECT COUNT(*) FROM tbl_001_01_stkcdet"), Sayi("SELECT a_tutar FROM tbl_001_01_stkcdet WHERE a_sira = 3"))
        ' A stored line of 3 pieces at 10 with a sale unit of 3 pieces and no sale-unit quantity: 1 unit at 30, still 3 pieces.
        Ortam.Calistir(B, "UPDATE tbl_001_01_stkcdet SET a_sbrmcrp = 3, a_sbrmmik = 0 WHERE a_sira = 2")
        ' Relies on the first invoice of a fresh session getting id 1.
        Assert.True(Yukle(11, 1).Fatura_Guncelle())
        Esit({3, 1, 30, 33}, Sayi("SELECT a_mik FROM tbl_001_01_stkcdet WHERE a_sira = 2"), Sayi("SELECT a_sbrmmik FROM tbl_001_01_stkcdet WHERE a_sira = 2"),
                     Sayi("SELECT a_sbrmfiy FROM tbl_001_01_stkcdet WHERE a_sira = 2"), Sayi("SELECT a_tutar FROM tbl_001_01_stkcdet WHERE a_sira = 2"))
    End Sub

    <Fact>
    Public Sub Onay_ve_iptali_cariye_taksite_ve_stoga_isler_ve_geri_alir()
        Hazirla()
        Dim F As X_Fatura = Yeni(10, Satir(1, 2, 120, 20))
        Dim Id As Long = F.Fatura_Ekle()
        ' The installment row for this invoice of 240 (2 × 120, VAT included) carries a down
        ' payment of 50 and a maturity difference of 10.
        Ortam.Calistir(B, "INSERT INTO tbl_001_01_takdet (a_tur, a_id, a_sira, a_cari, a_tutar, a_pesinat, a_vadefark, a_odenen) VALUES (10, " & Id & ", 1, 1, 240, 50, 10, 0)")
        ' Sets the cash box that takes the down payment. Box 1 ends with 50.
        KUL.ID_KASA = 1
        Assert.True(F.Fatura_Onayla())
        ' The same object is refused a second approval, and its entries stand once.
        Assert.False(F.Fatura_Onayla())
        Assert.Equal("Onaylı Evrak Tekrar Onaylanamaz.", F.Hata_text)
        ' 240 invoice + 10 maturity difference owed, 50 down payment paid into the cash box.
        Esit({200, 50, -2, -2, 4, 1, 1}, Sayi("SELECT a_bakiye FROM tbl_001_cari"), Sayi("SELECT a_bakiye FROM tbl_001_kasa"), Sayi("SELECT a_kalan FROM tbl_001_stok WHERE a_id = 1"),
                     Sayi("SELECT a_kalan FROM tbl_001_stokdeg WHERE a_id = 1 AND a_ambid = 1"), Sayi("SELECT COUNT(*) FROM tbl_001_01_nakitgc"),
                     Sayi("SELECT COUNT(*) FROM tbl_001_01_stkhdet WHERE a_gc = N'C'"), Sayi("SELECT a_kesin FROM tbl_001_01_stkcmas"))
        ' The sale leaves balance type B. The purchase below leaves A.
        Assert.Equal("B", Ortam.Deger(B, "SELECT a_bakiyetur FROM tbl_001_cari"))
        ' Cancelling the approval reverses every entry: balances, stock, cash movements and stock
        ' movement rows return to 0, and a_kesin returns to 0.
        Assert.True(F.Fatura_OnayIptal())
        Esit({0, 0, 0, 0, 0, 0, 0}, Sayi("SELECT a_bakiye FROM tbl_001_cari"), Sayi("SELECT a_bakiye FROM tbl_001_kasa"), Sayi("SELECT a_kalan FROM tbl_001_stok WHERE a_id = 1"),
                     Sayi("SELECT a_kalan FROM tbl_001_stokdeg WHERE a_id = 1"), Sayi("SELECT COUNT(*) FROM tbl_001_01_nakitgc"),
                     Sayi("SELECT COUNT(*) FROM tbl_001_01_stkhdet"), Sayi("SELECT a_kesin FROM tbl_001_01_stkcmas"))
        ' A purchase goes into stock and onto the customer's credit side.
        Dim A As X_Fatura = Yeni(18, Satir(2, 10, 50, 20))
        A.Fatura_Ekle()
        Assert.True(A.Fatura_Onayla())
        ' 10 × 50 + 20 % = 600 goes to the customer, and 10 pieces go into stock 2.
        Esit({10, 600}, Sayi("SELECT a_kalan FROM tbl_001_stok WHERE a_id = 2"), Sayi("SELECT a_bakiye FROM tbl_001_cari"))
        Assert.Equal("A", Ortam.Deger(B, "SELECT a_bakiyetur FROM tbl_001_cari"))
    End Sub

    <Fact>
    Public Sub Onay_kesilen_mali_parca_degeriyle_fise_yazar()
        Hazirla()
        Ortam.Calistir(B, "INSERT INTO tbl_001_01_maxid (a_id, a_adi, a_tur) VALUES (11, N'Toptan Satış Faturası', N'SCFAT')")
        Ortam.Calistir(B, "INSERT INTO tbl_001_parametre (a_sube_id, a_kod, a_deg) VALUES (-1, N'079', N'1')")
        Ortam.Calistir(B, "UPDATE tbl_001_stok SET a_reftip = N'S', a_refstokid = 1, a_xen = 200, a_xboy = 100, a_xyuk = 100 WHERE a_id = 2")
        Ortam.Calistir(B, "UPDATE tbl_001_stok SET a_afiyat = 40 WHERE a_id = 1")
        ' Stock 2 names stock 1 as its reference (a_reftip S). Approving the sale of 3 pieces also
        ' writes movement rows with a_tur 51, priced from stock 1's a_afiyat 40.
        Dim F As X_Fatura = Yeni(11, Satir(2, 3, 100, 20))
        F.Fatura_Ekle()
        Assert.True(F.Fatura_Onayla())
        ' 3 cut pieces of 2 units of the base item at 40 come in at 80 each, 240 in all.
        Esit({3, 80, 80, 240}, Sayi("SELECT a_mik FROM tbl_001_01_stkhdet WHERE a_tur = 51"), Sayi("SELECT a_brmfiy FROM tbl_001_01_stkhdet WHERE a_tur = 51"),
                     Sayi("SELECT a_sbrmfiy FROM tbl_001_01_stkhdet WHERE a_tur = 51"), Sayi("SELECT a_tutar FROM tbl_001_01_stkhdet WHERE a_tur = 51"))
    End Sub

    <Fact>
    Public Sub Fatura_Sil_siparis_bagini_ve_kayitlari_kaldirir()
        Hazirla()
        Ortam.Calistir(B, "INSERT INTO tbl_001_01_sipdet (a_tur, a_id, a_sira, a_stok_id, a_mik, a_kapamik) VALUES (60, 1, 1, 1, 5, 0)")
        Dim S As X_Fatura.Veri_Detay = Satir(1, 2, 100, 20)
        S.Siparis_Turu = 60 : S.Siparis_Id = 1 : S.Siparis_Sira = 1
        Dim F As X_Fatura = Yeni(11, S)
        Dim Id As Long = F.Fatura_Ekle()
        ' The line closes 2 of the 5 ordered and leaves one link row.
        Esit({2, 1}, Sayi("SELECT a_kapamik FROM tbl_001_01_sipdet"), Sayi("SELECT COUNT(*) FROM tbl_001_01_sipbag"))
        Ortam.Calistir(B, "INSERT INTO tbl_001_01_takdet (a_tur, a_id, a_sira, a_tutar) VALUES (11, " & Id & ", 1, 240)")
        ' Deleting reopens the order, removes the link, installments, lines and header, and logs
        ' one tbl_001_sillog row under the invoice id.
        Assert.True(Yukle(11, Id).Fatura_Sil())
        Esit({0, 0, 0, 0, 0, 1}, Sayi("SELECT a_kapamik FROM tbl_001_01_sipdet"), Sayi("SELECT COUNT(*) FROM tbl_001_01_sipbag"), Sayi("SELECT COUNT(*) FROM tbl_001_01_takdet"),
                     Sayi("SELECT COUNT(*) FROM tbl_001_01_stkcdet"), Sayi("SELECT COUNT(*) FROM tbl_001_01_stkcmas"), Sayi("SELECT COUNT(*) FROM tbl_001_sillog WHERE a_evid = " & Id))
    End Sub

    <Fact>
    Public Sub Fatura_Satir_Sil_kayitli_satiri_siler()
        Hazirla()
        Dim F As X_Fatura = Yukle(11, Yeni(11, Satir(1, 2, 100, 20), Satir(2, 3, 10, 10)).Fatura_Ekle())
        ' Removes the stored second line from the table, leaving only stock 1's line.
        Assert.True(F.Fatura_Satir_Sil(F.Fatura_Satirlari(1)))
        Esit({1, 1}, Sayi("SELECT COUNT(*) FROM tbl_001_01_stkcdet"), Sayi("SELECT a_stok_id FROM tbl_001_01_stkcdet"))
    End Sub

    <Fact>
    Public Sub HIZ_MALIYET_uc_yontemi_stok_kartina_yazar()
        Hazirla()
        Dim A As X_Fatura = Yeni(18, Satir(1, 10, 50, 20), Satir(1, 10, 60, 20))
        ' The purchase is dated 10.01, before the sale, which keeps Yeni's 15.01.
        A.Fatura_Baslik.Tarihi = "10.01.2024"
        A.Fatura_Ekle() : A.Fatura_Onayla()
        Dim F As X_Fatura = Yeni(11, Satir(1, 5, 100, 20))
        F.Fatura_Ekle() : F.Fatura_Onayla()
        F.HIZ_MALIYET()
        ' Left in stock 5 at 50 and 10 at 60 (first in, first out), 10 at 50 and 5 at 60 (last in), average 55; VAT is no cost.
        Esit({56.67, 53.33, 55}, Sayi("SELECT a_mailkgilkc FROM tbl_001_stok WHERE a_id = 1"), Sayi("SELECT a_masongilkc FROM tbl_001_stok WHERE a_id = 1"),
                     Sayi("SELECT a_mayuragort FROM tbl_001_stok WHERE a_id = 1"))
        ' The average is dated on the sale's 15.01.2024.
        Assert.Equal(#1/15/2024#, Ortam.Deger(B, "SELECT a_mayuragorttar FROM tbl_001_stok WHERE a_id = 1"))
        Assert.Equal({"Maliyetlendirme Tamamlandı"}, Ortam.Mesajlar.ToArray())
    End Sub

    <Fact>
    Public Sub Ekle_ve_Guncelle_retleri()
        Hazirla()
        Dim F As X_Fatura = Yeni(11, Satir(1, 1, 10, 20))
        ' Saving checks only for customer and warehouse ids of 0 and writes nothing when it
        ' refuses.
        F.Fatura_Baslik.Cari_Id = 0
        Assert.Equal(0L, F.Fatura_Ekle())
        Assert.Equal("Cari Seçilmemiş.  (Fatura_Baslik.a_cari_id = 0)", F.Hata_text)
        F = Yeni(18, Satir(1, 1, 10, 20))
        F.Fatura_Baslik.Depo_Id = 0
        Assert.Equal(0L, F.Fatura_Ekle())
        Assert.Equal("Depo Seçilmemiş.  (Fatura_Baslik.a_ambar_id = 0)", F.Hata_text)
        Assert.Equal(0, Sayi("SELECT COUNT(*) FROM tbl_001_01_stkgmas"))
        ' With KUL.ID_DEPO 1 the same object saves and takes warehouse 1, so a zero warehouse
        ' falls back to the user's.
        KUL.ID_DEPO = 1
        Assert.NotEqual(0L, F.Fatura_Ekle())
        Assert.Equal(1, Sayi("SELECT a_ambar_id FROM tbl_001_01_stkgmas"))
        Dim G As New X_Fatura
        ' Updating needs a loaded invoice and refuses one already approved.
        Assert.False(G.Fatura_Guncelle())
        Assert.Equal("Güncellenecek Evrak Seçilmemiş.", G.Hata_text)
        F.Fatura_Onayla()
        G = Yukle(18, F.Fatura_Baslik.Fatura_Id)
        Assert.False(G.Fatura_Guncelle())
        Assert.Equal("Onaylı Evrak Güncellenemez.", G.Hata_text)
    End Sub

    <Fact>
    Public Sub Onayla_retleri()
        Hazirla()
        ' Saves, then approves, and returns an empty string on success or the error text. The
        ' first invoice's approved 120 stays on the customer for the risk checks.
        Dim Ret = Function(F As X_Fatura) As String
                      F.Fatura_Ekle()
                      Return If(F.Fatura_Onayla(), "", F.Hata_text)
                  End Function
        Dim Ilk As X_Fatura = Yeni(11, Satir(1, 1, 100, 20))
        Ilk.Fatura_Baslik.Belge_Nosu = "A-1"
        Assert.Equal("", Ret(Ilk))
        Dim Bos As New X_Fatura
        Assert.False(Bos.Fatura_Onayla())
        Assert.Equal("Onaylanacak Evrak Seçilmemiş.", Bos.Hata_text)
        Dim Onayli As X_Fatura = Yukle(11, Ilk.Fatura_Baslik.Fatura_Id)
        Assert.False(Onayli.Fatura_Onayla())
        Assert.Equal("Onaylı Evrak Tekrar Onaylanamaz.", Onayli.Hata_text)
        Dim Ayni As X_Fatura = Yeni(11, Satir(1, 1, 100, 20))
        Ayni.Fatura_Baslik.Belge_Nosu = "A-1"
        Assert.Equal("Bu Belge nosu başka bir evrakta kullanılmış", Ret(Ayni))
        ' KUL permissions are shared, so each one is set back to XL_Evet right after its check.
        KUL.PRM_BelgeOnay = XL_Hayir
        Assert.Equal("Kullanıcınızın Belge Onaylama Hakkı yok.", Ret(Yeni(11, Satir(1, 1, 100, 20))))
        KUL.PRM_BelgeOnay = XL_Evet
        Dim Yok As X_Fatura = Yeni(11, Satir(1, 1, 100, 20))
        ' Id 9 exists nowhere. Saving only checks for 0, so the bad ids are caught at approval.
        Yok.Fatura_Baslik.Cari_Id = 9
        Assert.Equal("Cari Hesap Kodu Hatalı", Ret(Yok))
        Yok = Yeni(11, Satir(1, 1, 100, 20))
        Yok.Fatura_Baslik.Depo_Id = 9
        Assert.Equal("Depo Kodu Hatalı", Ret(Yok))
        ' Risk 2 stops, risk 1 asks (answered no); RiskLimit_Kontrol skips the check.
        Ortam.Calistir(B, "UPDATE tbl_001_cari SET a_risk = 2, a_risklim = 200")
        ' Balance 120 plus the new 120 is 240, over the limit of 200.
        Assert.Equal("Müşteri Risk Limitini Aşıyor", Ret(Yeni(11, Satir(1, 1, 100, 20))))
        Ortam.Calistir(B, "UPDATE tbl_001_cari SET a_risk = 1")
        Ortam.Cevap = XL_Hayir
        Assert.Equal("Müşteri Risk Limitini Aşıyor", Ret(Yeni(11, Satir(1, 1, 100, 20))))
        Assert.Equal({"Müşteri Risk Limitini Aşıyor İşleme Durduruluyor !", "Müşteri Risk Limitini Aşıyor İşleme Devamedilsin mi ?"}, Ortam.Mesajlar.ToArray())
        ' Neither refused approval left entries: balance, cash movements and stock movement
        ' headers still hold only the first invoice's.
        Esit({120, 1, 1}, Sayi("SELECT a_bakiye FROM tbl_001_cari"), Sayi("SELECT COUNT(*) FROM tbl_001_01_nakitgc"), Sayi("SELECT COUNT(*) FROM tbl_001_01_stkhmas"))
        Dim Atla As X_Fatura = Yeni(11, Satir(1, 1, 100, 20))
        Atla.Fatura_Baslik.RiskLimit_Kontrol = 1
        Assert.Equal("", Ret(Atla))
    End Sub

    <Fact>
    Public Sub OnayIptal_Sil_ve_Satir_Sil_retleri()
        Hazirla()
        Dim Bos As New X_Fatura
        ' Each operation on an unloaded invoice is refused with its own message.
        Assert.False(Bos.Fatura_OnayIptal())
        Assert.Equal("Onayı İptal Edilecek Evrak Seçilmemiş.", Bos.Hata_text)
        Assert.False(Bos.Fatura_Sil())
        Assert.Equal("Silinecek Evrak Seçilmemiş.", Bos.Hata_text)
        Assert.False(Bos.Fatura_Satir_Sil(New X_Fatura.Veri_Detay))
        Assert.Equal("Satırı Silinecek Evrak Seçilmemiş.", Bos.Hata_text)
        Dim F As X_Fatura = Yeni(11, Satir(1, 1, 100, 20))
        Dim Id As Long = F.Fatura_Ekle()
        ' A waybill line billed by this invoice.
        Ortam.Calistir(B, "INSERT INTO tbl_001_01_stkcdet (a_tur, a_id, a_sira, a_stok_id, a_mik, a_fattur, a_fatid) VALUES (40, 7, 1, 1, 1, 11, " & Id & ")")
        Dim G As X_Fatura = Yukle(11, Id)
        ' Cancelling the approval of an invoice not yet approved returns True. The waybill line
        ' loads among this invoice's lines but may not be deleted through it.
        Assert.True(G.Fatura_OnayIptal())
        Assert.False(G.Fatura_Satir_Sil(G.Fatura_Satirlari.First(Function(S) S.Fatura_Turu = 40)))
        Assert.Equal("Bağlı İrsaliye Satırı Silinemez.", G.Hata_text)
        ' Without delete permission, even an unapproved invoice is refused.
        KUL.PRM_Silme = XL_Hayir
        Assert.False(G.Fatura_Sil())
        Assert.Equal("Kayıt silme hakkınız yok.", G.Hata_text)
        KUL.PRM_Silme = XL_Evet
        ' Once approved, neither the invoice nor a line may be deleted until approval is
        ' cancelled.
        Assert.True(G.Fatura_Onayla())
        Assert.False(G.Fatura_Sil())
        Assert.Equal("Onaylı Evrak Silinemez. Önce Onayını Kaldırınız.", G.Hata_text)
        Assert.False(G.Fatura_Satir_Sil(G.Fatura_Satirlari(0)))
        Assert.Equal("Onaylı Evrakdan Satır Silinemez. Önce Onayını Kaldırınız.", G.Hata_text)
        KUL.PRM_BelgeIptal = XL_Hayir
        Assert.False(G.Fatura_OnayIptal())
        Assert.Equal("Kullanıcınızın Belge Onayı Kaldırma Hakkı yok.", G.Hata_text)
        KUL.PRM_BelgeIptal = XL_Evet
        ' A paid installment (a_odenen 10) blocks cancelling, so the balance of 120 and the header
        ' stay.
        Ortam.Calistir(B, "INSERT INTO tbl_001_01_takdet (a_tur, a_id, a_sira, a_tutar, a_odenen) VALUES (11, " & Id & ", 1, 120, 10)")
        Assert.False(G.Fatura_OnayIptal())
        Assert.Equal("Taksitli satış ile ödemesi olan evrak geri alınamaz. Önce ödemiyi iptal ediniz.", G.Hata_text)
        Esit({120, 1}, Sayi("SELECT a_bakiye FROM tbl_001_cari"), Sayi("SELECT COUNT(*) FROM tbl_001_01_stkcmas"))
    End Sub
End Class
