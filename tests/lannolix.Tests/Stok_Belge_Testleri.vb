' Stock exit / entry documents (X_StokGC), warehouse transfers (X_DepoTransfer).
Public Class Stok_Belge_Testleri
    ''' <summary>
    ''' Session handle from Ortam.Yeni_Oturum. Every Ortam.Calistir and Ortam.Deger call in this
    ''' class passes it, so all SQL runs against the same session.
    ''' </summary>
    Private ReadOnly B As String

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test starts in its own session. That
    ''' session holds only stocks 1 (Kalem) and 2 (Silgi), and the Belge and Transfer helpers rely
    ''' on these two ids.
    ''' </summary>
    Public Sub New()
        B = Ortam.Yeni_Oturum()
        Ortam.Calistir(B, "INSERT INTO tbl_001_stok (a_id, a_kod, a_adi, a_birim) VALUES (1, N'S1', N'Kalem', N'Adet')")
        Ortam.Calistir(B, "INSERT INTO tbl_001_stok (a_id, a_kod, a_adi, a_birim) VALUES (2, N'S2', N'Silgi', N'Adet')")
    End Sub

    ''' <summary>
    ''' The argument is a table name with an optional WHERE clause, appended after "SELECT COUNT(*)
    ''' FROM ".
    ''' </summary>
    Private Function Say(ByVal Sql As String) As Integer
        Return CInt(Ortam.Deger(B, "SELECT COUNT(*) FROM " & Sql))
    End Function

    ''' <summary>
    ''' The argument is everything after SELECT, usually "column FROM table WHERE ...", and the
    ''' scalar comes back as a Double. It also serves for counts, as the exit-line check further
    ''' down shows.
    ''' </summary>
    Private Function Sayi(ByVal Sql As String) As Double
        Return CDbl(Ortam.Deger(B, "SELECT " & Sql))
    End Function

    ''' <summary>A document of type Tur in warehouse 1 dated 15.01.2024; line i is stock i+1, Miktar(i) units at 10.</summary>
    Private Function Belge(ByVal Tur As Long, ByVal ParamArray Miktar() As Double) As X_StokGC
        ' Line i gets Stok_Id i + 1, so Belge(1, 3, 2) yields stock 1 × 3 and stock 2 × 2 at 10
        ' each, an amount of 50. A third quantity would name stock 3, which the constructor never
        ' inserts.
        Dim G As New X_StokGC
        G.StokGC_Baslik.StokGC_Turu = Tur : G.StokGC_Baslik.Depo_Id = 1 : G.StokGC_Baslik.Tarihi = "15.01.2024"
        For i As Integer = 0 To Miktar.Length - 1
            G.StokGC_Satir_Ekle(New X_StokGC.Veri_Detay With {.Stok_Id = i + 1, .Satir_Islem_Birim_Miktari = Miktar(i), .Satir_Islem_Birim_Fiyati = 10})
        Next
        Return G
    End Function

    ''' <summary>
    ''' Builds a type 49 document moving 5 of stock 1 at 10 with 20% VAT from warehouse Cikis to
    ''' Giris. Passing 0 for either warehouse is how the missing-warehouse test provokes its errors.
    ''' </summary>
    Private Function Transfer(ByVal Cikis As Long, ByVal Giris As Long) As X_DepoTransfer
        Dim T As New X_DepoTransfer
        T.Belge_Baslik.Evrak_Turu = 49 : T.Belge_Baslik.Cikis_Depo_Id = Cikis : T.Belge_Baslik.Giris_Depo_Id = Giris : T.Belge_Baslik.Tarihi = "15.01.2024"
        T.Belge_Satir_Ekle(New X_DepoTransfer.Belge_Detay With {.Stok_Id = 1, .Satir_Islem_Birim_Miktari = 5, .Satir_Islem_Birim_Fiyati = 10, .Satir_Kdv_Orani = 20})
        Return T
    End Function

#Region "X_StokGC"
    <Fact>
    Public Sub StokGC_satir_eklenir_ve_hesaplanir()
        Dim G As New X_StokGC
        ' Adding a line before the header type is set fails, and the error text lands in
        ' Ortam.Mesajlar rather than in a return value.
        Assert.False(G.StokGC_Satir_Ekle(New X_StokGC.Veri_Detay With {.Stok_Id = 1}))
        Assert.Equal({"StokGC Başlık Türü Belirtilmemiş."}, Ortam.Mesajlar.ToArray())
        G.StokGC_Baslik.StokGC_Turu = 1
        ' Stock 99 was never inserted, so the line is rejected even though the type is now set.
        Assert.False(G.StokGC_Satir_Ekle(New X_StokGC.Veri_Detay With {.Stok_Id = 99}))
        Dim S As New X_StokGC.Veri_Detay With {.Stok_Id = 1, .Satir_Islem_Birim_Miktari = 24, .Satir_Islem_Birim_Fiyati = 10,
                                               .Satir_Kdv_Orani = 20, .Satir_Iskonto_1_Oran = 10, .Satir_Iskonto_2_Oran = 5}
        Assert.True(G.StokGC_Satir_Ekle(S))
        G.StokGC_Hesapla()
        Assert.Equal("Kalem", S.Satir_Aciklamasi)
        ' Trace: 24 × 10 = 240, and 10% off gives 216 (24 off). Then 5% of 216 is 10.8, so the
        ' discount total is 34.8 on a net of 205.2. VAT of 20% on 205.2 is 41.04, and 205.2 +
        ' 41.04 = 246.24.
        Assert.Equal(34.8, G.StokGC_Baslik.Iskonto_Toplam_Tutari, 6)
        Assert.Equal(41.04, G.StokGC_Baslik.Kdv_Toplam_Tutari, 6)
        Assert.Equal(246.24, G.StokGC_Baslik.Genel_Toplam, 6)
        ' With SF5 the amount 20.52 comes off the net before VAT and is spread over the lines as a
        ' rate: 20.52 / 205.2 = 10%. The net of 184.68 plus 36.936 VAT gives 221.616, held as
        ' 221.62.
        G.StokGC_Baslik.Genel_Iskontosu = 20.52 : G.StokGC_Baslik.Genel_Iskonto_Turu = "SF5"
        G.StokGC_Hesapla()
        Assert.Equal(10, S.Satir_Genel_İskonto_Orani, 6)
        Assert.Equal(221.62, G.StokGC_Baslik.Genel_Toplam, 6)
        ' F5: an amount off the total with VAT, taken once, and the same on a repeated computation.
        G.StokGC_Baslik.Genel_Iskontosu = 12.312 : G.StokGC_Baslik.Genel_Iskonto_Turu = "F5"
        G.StokGC_Hesapla() : G.StokGC_Hesapla()
        ' 12.312 is 5% of 246.24, and 246.24 − 12.312 = 233.928, held as 233.93. A second
        ' deduction would have left 221.62.
        Assert.Equal(233.93, G.StokGC_Baslik.Genel_Toplam, 6)
        ' The F5 amount stays on the header, yet with no lines the total comes out 0 rather than
        ' negative.
        G.StokGC_Satirlari_Temizle() : G.StokGC_Hesapla()
        Assert.Equal(0, G.StokGC_Baslik.Genel_Toplam)
        ' a line's amount keeps its cents
        G.StokGC_Satir_Ekle(New X_StokGC.Veri_Detay With {.Stok_Id = 1, .Satir_Islem_Birim_Miktari = 3, .Satir_Islem_Birim_Fiyati = 10.25}) : G.StokGC_Hesapla()
        ' 3 × 10.25 = 30.75; a six-place check would fail if the amount were rounded to whole
        ' units.
        Assert.Equal(30.75, G.StokGC_Satirlari(0).Satir_Tutar_Toplamı, 6)
    End Sub

    <Fact>
    Public Sub StokGC_cikis_belgesi_eklenir_stok_duser()
        ' Type 1 is written as an exit (a_gc 'C') in warehouse 1, with a_tuttop 3 × 10 + 2 × 10 =
        ' 50. With no prior entry, stock 1's remainder goes to −3, and warehouse 1's row for stock
        ' 2 records 2 out.
        Dim Id As Long = Belge(1, 3, 2).StokGC_Ekle()
        Assert.True(Id > 0)
        Assert.Equal(50.0, Sayi("a_tuttop FROM tbl_001_01_stkhmas WHERE a_tur = 1 AND a_gc = N'C' AND a_ambar_id = 1 AND a_id = " & Id))
        Assert.Equal(2, Say("tbl_001_01_stkhdet WHERE a_tur = 1 AND a_fatid = " & Id))
        Assert.Equal(-3.0, Sayi("a_kalan FROM tbl_001_stok WHERE a_id = 1"))
        Assert.Equal(2.0, Sayi("a_cikan FROM tbl_001_stokdeg WHERE a_ambid = 1 AND a_id = 2"))
    End Sub

    <Fact>
    Public Sub StokGC_giris_belgesi_bulunur()
        ' Type 6 raises a_giren instead, so it acts as an entry document.
        Dim Id As Long = Belge(6, 4).StokGC_Ekle()
        Dim G As New X_StokGC
        Assert.True(G.StokGC_Bul(6, Id))
        Assert.Equal(Id, G.StokGC_Baslik.StokGC_Id) : Assert.StartsWith("15.01.2024", G.StokGC_Baslik.Tarihi)
        Assert.Equal(4.0, G.StokGC_Satirlari.Single().Satir_Ana_Miktar)
        Assert.Equal(4.0, Sayi("a_giren FROM tbl_001_stok WHERE a_id = 1"))
        ' A failed lookup returns False and also resets the header id to 0.
        Assert.False(G.StokGC_Bul(6, Id + 1)) : Assert.Equal(0L, G.StokGC_Baslik.StokGC_Id)
    End Sub

    <Fact>
    Public Sub StokGC_guncellenir_yeni_satir_eklenir()
        Dim Id As Long = Belge(1, 3).StokGC_Ekle()
        Dim G As New X_StokGC
        ' Changes are made on the reloaded object, and StokGC_Guncelle writes the header, the
        ' edited line and the new line back under the same Id; 5 × 10 + 1 × 10 gives the 60
        ' checked below.
        G.StokGC_Bul(1, Id)
        G.StokGC_Baslik.Aciklaması = "Düzeltildi"
        G.StokGC_Satirlari(0).Satir_Islem_Birim_Miktari = 5
        G.StokGC_Satir_Ekle(New X_StokGC.Veri_Detay With {.Stok_Id = 2, .Satir_Islem_Birim_Miktari = 1, .Satir_Islem_Birim_Fiyati = 10})
        Assert.True(G.StokGC_Guncelle())
        Assert.Equal(60.0, Sayi("a_tuttop FROM tbl_001_01_stkhmas WHERE a_ack = N'Düzeltildi' AND a_id = " & Id))
        Assert.True(G.StokGC_Bul(1, Id))
        Assert.Equal({5.0, 1.0}, G.StokGC_Satirlari.Select(Function(S) S.Satir_Ana_Miktar).ToArray())
        Assert.Equal({1L, 2L}, G.StokGC_Satirlari.Select(Function(S) S.Satir_Sirasi).ToArray())
        ' a stored line sold in units of 4 pieces with no unit quantity keeps its 5 pieces: 1.25 units at 40
        Ortam.Calistir(B, "UPDATE tbl_001_01_stkhdet SET a_sbrmcrp = 4, a_sbrmmik = 0 WHERE a_sira = 1 AND a_id = " & Id)
        Assert.True(G.StokGC_Bul(1, Id)) : Assert.True(G.StokGC_Guncelle())
        ' a_mik stays 5, the unit quantity is 5 ÷ 4 = 1.25 and the unit price is 10 × 4 = 40.
        Assert.Equal({5.0, 1.25, 40.0}, {Sayi("a_mik FROM tbl_001_01_stkhdet WHERE a_sira = 1 AND a_id = " & Id), Sayi("a_sbrmmik FROM tbl_001_01_stkhdet WHERE a_sira = 1 AND a_id = " & Id), Sayi("a_sbrmfiy FROM tbl_001_01_stkhdet WHERE a_sira = 1 AND a_id = " & Id)})
        ' the new line is an exit like the others, as cost and last prices read it
        Assert.Equal(2.0, Sayi("COUNT(*) FROM tbl_001_01_stkhdet WHERE a_gc = N'C' AND a_id = " & Id))
        ' stock moves from 3 out to 5 out, also in the warehouse, and a delete brings it back
        Assert.Equal({5.0, 5.0, 1.0}, {Sayi("a_cikan FROM tbl_001_stok WHERE a_id = 1"), Sayi("a_cikan FROM tbl_001_stokdeg WHERE a_ambid = 1 AND a_id = 1"), Sayi("a_cikan FROM tbl_001_stok WHERE a_id = 2")})
        ' Deleting the updated document reverses the post-update quantities, not the original 3.
        Assert.True(G.StokGC_Sil())
        Assert.Equal({0.0, 0.0, 0.0}, {Sayi("a_cikan FROM tbl_001_stok WHERE a_id = 1"), Sayi("a_cikan FROM tbl_001_stokdeg WHERE a_ambid = 1 AND a_id = 1"), Sayi("a_cikan FROM tbl_001_stok WHERE a_id = 2")})
    End Sub

    <Fact>
    Public Sub StokGC_silinir_stok_geri_doner()
        Dim G As X_StokGC = Belge(1, 3)
        ' Two lines of stock 1 (3 and 2) add up to 5 out for that stock.
        G.StokGC_Satir_Ekle(New X_StokGC.Veri_Detay With {.Stok_Id = 1, .Satir_Islem_Birim_Miktari = 2})
        Dim Id As Long = G.StokGC_Ekle()
        Assert.Equal(5.0, Sayi("a_cikan FROM tbl_001_stok WHERE a_id = 1"))
        G = New X_StokGC
        G.StokGC_Bul(1, Id)
        Assert.True(G.StokGC_Sil())
        ' The tables held only this document, so header and lines both reach a count of 0.
        Assert.Equal(0, Say("tbl_001_01_stkhmas") + Say("tbl_001_01_stkhdet"))
        Assert.Equal(0.0, Sayi("a_cikan FROM tbl_001_stokdeg WHERE a_ambid = 1 AND a_id = 1"))
        Assert.Equal(0.0, Sayi("a_kalan FROM tbl_001_stok WHERE a_id = 1"))
        ' Exactly one log row is written, keyed by document type and id.
        Assert.Equal(1, Say("tbl_001_sillog WHERE a_tur = 1 AND a_evid = " & Id))
    End Sub

    <Fact>
    Public Sub StokGC_tek_satir_silinir_stoku_geri_doner()
        ' The lines are stock 1 × 3, stock 2 × 2, then stock 1 × 4, so stock 1 starts at 7 out.
        Dim G As X_StokGC = Belge(1, 3, 2)
        G.StokGC_Satir_Ekle(New X_StokGC.Veri_Detay With {.Stok_Id = 1, .Satir_Islem_Birim_Miktari = 4})
        Dim Id As Long = G.StokGC_Ekle()
        G = New X_StokGC
        G.StokGC_Bul(1, Id)
        ' Index 2 is the third line (stock 1 × 4). Removing it alone drops stock 1 from 7 to 3
        ' out, in both the stock row and the warehouse 1 row, and leaves stock 2 at 2.
        Assert.True(G.StokGC_Satir_Sil(G.StokGC_Satirlari(2)))
        Assert.Equal(2, Say("tbl_001_01_stkhdet"))
        Assert.Equal(3.0, Sayi("a_cikan FROM tbl_001_stok WHERE a_id = 1"))
        Assert.Equal(3.0, Sayi("a_cikan FROM tbl_001_stokdeg WHERE a_ambid = 1 AND a_id = 1"))
        Assert.Equal(2.0, Sayi("a_cikan FROM tbl_001_stok WHERE a_id = 2"))
    End Sub

    <Fact>
    Public Sub StokGC_maliyet_hesaplanir()
        ' The entries are 4 at 10 (40) and 2 at 16 (32), dated 15.01. The exit of 3 is dated
        ' 16.01, so it comes after both.
        Belge(6, 4).StokGC_Ekle()
        Dim G As X_StokGC = Belge(6, 2)
        G.StokGC_Satirlari(0).Satir_Islem_Birim_Fiyati = 16
        G.StokGC_Ekle()
        G = Belge(1, 3) : G.StokGC_Baslik.Tarihi = "16.01.2024"
        G.StokGC_Ekle()
        G.HIZ_MALIYET()
        Assert.Equal({"Maliyetlendirme Tamamlandı"}, Ortam.Mesajlar.ToArray())
        ' 14 = (1 × 10 + 2 × 16) / 3 is what remains if the exit draws the earliest entry first.
        ' 10 is what remains if it draws the latest first, leaving 3 at 10. 12 = (40 + 32) / 6.
        Assert.Equal(14.0, Sayi("a_mailkgilkc FROM tbl_001_stok WHERE a_id = 1"), 6)
        Assert.Equal(10.0, Sayi("a_masongilkc FROM tbl_001_stok WHERE a_id = 1"), 6)
        Assert.Equal(12.0, Sayi("a_mayuragort FROM tbl_001_stok WHERE a_id = 1"), 6)
    End Sub

    <Fact>
    Public Sub StokGC_boyutlu_satis_fisleri_acilir_ve_kaldirilir()
        ' Setup adds a numbering row for type 12 and sets parameter 079 to 1. Stock 2 points to
        ' stock 1 with reference type S and dimensions 200, 100 and 50, and stock 1 is priced 40.
        ' Document 5 of type 12 sells 3 of stock 2 from warehouse 1.
        Ortam.Calistir(B, "INSERT INTO tbl_001_01_maxid (a_id, a_adi, a_tur) VALUES (12, N'Satış Faturası', N'SCFAT')")
        Ortam.Calistir(B, "INSERT INTO tbl_001_parametre (a_sube_id, a_kod, a_deg) VALUES (-1, N'079', N'1')")
        Ortam.Calistir(B, "UPDATE tbl_001_stok SET a_reftip = N'S', a_refstokid = 1, a_xen = 200, a_xboy = 100, a_xyuk = 50 WHERE a_id = 2")
        Ortam.Calistir(B, "UPDATE tbl_001_stok SET a_afiyat = 40 WHERE a_id = 1")
        Ortam.Calistir(B, "INSERT INTO tbl_001_01_stkcdet (a_tur, a_id, a_sira, a_fattur, a_fatid, a_stok_id, a_ambar_id, a_mik) VALUES (12, 5, 1, 12, 5, 2, 1, 3)")
        Dim G As New X_StokGC
        ' Mode 1 creates two headers tagged BOYUT with source type 12 and id 5. One is a type 51
        ' entry of 3 of stock 1 at 3 × 40 = 120, the other a type 52 exit of stock 2 priced at 40.
        G.Boyut_Yansit(1, 12, 5)
        Assert.Equal(2, Say("tbl_001_01_stkhmas WHERE a_yer = N'BOYUT' AND a_yertur = 12 AND a_yerid = 5"))
        Assert.Equal(3.0, Sayi("a_giren FROM tbl_001_stok WHERE a_id = 1"))
        Assert.Equal(120.0, Sayi("a_tutar FROM tbl_001_01_stkhdet WHERE a_tur = 51"))
        Assert.Equal(40.0, Sayi("a_brmfiy FROM tbl_001_01_stkhdet WHERE a_tur = 52"))
        Assert.Equal(3.0, Sayi("a_cikan FROM tbl_001_stokdeg WHERE a_ambid = 1 AND a_id = 2"))
        ' Mode 0 removes both generated documents and reverses their quantities.
        G.Boyut_Yansit(0, 12, 5)
        Assert.Equal(0, Say("tbl_001_01_stkhmas") + Say("tbl_001_01_stkhdet"))
        Assert.Equal(0.0, Sayi("a_giren FROM tbl_001_stok WHERE a_id = 1") + Sayi("a_cikan FROM tbl_001_stok WHERE a_id = 2"))
    End Sub

    <Fact>
    Public Sub StokGC_hatalari()
        Dim G As X_StokGC = Belge(1, 3)
        G.StokGC_Baslik.Depo_Id = 0
        ' With no warehouse and KUL.ID_DEPO at 0, Ekle returns 0 and writes nothing.
        Assert.Equal(0L, G.StokGC_Ekle())
        Assert.Equal("Depo Seçilmemiş.  (StokGC_Baslik.a_ambar_id = 0)", G.Hata_text)
        Assert.Equal(0, Say("tbl_001_01_stkhmas"))
        Dim Id As Long
        Try
            ' KUL.ID_DEPO is shared state, and while it is 2 a header warehouse of 0 falls back to
            ' 2. The Finally restores 0 so later tests are unaffected.
            KUL.ID_DEPO = 2
            G = Belge(1, 3) : G.StokGC_Baslik.Depo_Id = 0
            Id = G.StokGC_Ekle()
        Finally
            KUL.ID_DEPO = 0
        End Try
        Assert.Equal(2.0, Sayi("a_ambar_id FROM tbl_001_01_stkhmas WHERE a_id = " & Id))
        Assert.Equal(3.0, Sayi("a_cikan FROM tbl_001_stokdeg WHERE a_ambid = 2 AND a_id = 1"))
        Assert.Equal(0L, Belge(5, 1).StokGC_Ekle())
        ' A document never found or added has no id, so update, delete and line delete each refuse
        ' with their own message.
        Dim Bos As New X_StokGC
        Assert.False(Bos.StokGC_Guncelle()) : Assert.Equal("Güncellenecek Evrak Seçilmemiş.", Bos.Hata_text)
        Assert.False(Bos.StokGC_Sil()) : Assert.Equal("Silinecek Evrak Seçilmemiş.", Bos.Hata_text)
        Assert.False(Bos.StokGC_Satir_Sil(New X_StokGC.Veri_Detay)) : Assert.Equal("Satırı Silinecek Evrak Seçilmemiş.", Bos.Hata_text)
        ' a_kesin = 1 marks every stored header as confirmed, which blocks the update below.
        Ortam.Calistir(B, "UPDATE tbl_001_01_stkhmas SET a_kesin = 1")
        G.StokGC_Bul(1, Id)
        Assert.False(G.StokGC_Guncelle()) : Assert.Equal("Onaylı Evrak Güncellenemez.", G.Hata_text)
        Try
            ' KUL.PRM_Silme is also shared: set to XL_Hayir it makes the delete fail, and it is
            ' reset to XL_Evet afterwards.
            KUL.PRM_Silme = XL_Hayir
            Assert.False(G.StokGC_Sil()) : Assert.Equal("Kayıt silme hakkınız yok.", G.Hata_text)
        Finally
            KUL.PRM_Silme = XL_Evet
        End Try
        ' Only the warehouse 2 document remains, since every other attempt wrote nothing.
        Assert.Equal(1, Say("tbl_001_01_stkhmas"))
    End Sub
#End Region

#Region "X_DepoTransfer"
    <Fact>
    Public Sub Transfer_satir_eklenir_ve_hesaplanir()
        Dim T As New X_DepoTransfer
        Assert.False(T.Belge_Satir_Ekle(New X_DepoTransfer.Belge_Detay With {.Stok_Id = 1}))
        Assert.Equal({"Evrak Başlık Türü Belirtilmemiş."}, Ortam.Mesajlar.ToArray())
        T = Transfer(1, 2)
        ' Stock 99 is rejected, so only the helper's line stays, as Single below confirms.
        Assert.False(T.Belge_Satir_Ekle(New X_DepoTransfer.Belge_Detay With {.Stok_Id = 99}))
        T.Belge_Hesapla()
        Assert.Equal(5.0, T.Belge_Satirlari.Single().Satir_Ana_Miktar)
        ' the line's 20% VAT is taken on 50 and counts in the totals
        Assert.Equal(10.0, T.Belge_Baslik.Kdv_Toplam_Tutari, 6)
        Assert.Equal(60.0, T.Belge_Baslik.Genel_Toplam, 6)
    End Sub

    <Fact>
    Public Sub Transfer_eklenir_depo_miktarlari_tasinir()
        Dim Id As Long = Transfer(1, 2).Belge_Ekle()
        Assert.True(Id > 0)
        ' There is one header of type 49, confirmed at once, with the out warehouse in a_ambar_id
        ' and the in warehouse in a_oplan_id.
        Assert.Equal(1, Say("tbl_001_01_stkhmas WHERE a_tur = 49 AND a_kesin = 1 AND a_ambar_id = 1 AND a_oplan_id = 2 AND a_id = " & Id))
        Assert.Equal(1, Say("tbl_001_01_stkhdet WHERE a_tur = 49 AND a_gc = N'C' AND a_ambar_id = 1 AND a_mik = 5"))
        ' The transfer is stored as a pair of lines: type 49 out of warehouse 1 and type 50 into
        ' warehouse 2, each for 5, so the warehouse remainders become −5 and +5.
        Assert.Equal(1, Say("tbl_001_01_stkhdet WHERE a_tur = 50 AND a_gc = N'G' AND a_ambar_id = 2 AND a_mik = 5"))
        Assert.Equal(-5.0, Sayi("a_kalan FROM tbl_001_stokdeg WHERE a_ambid = 1 AND a_id = 1"))
        Assert.Equal(5.0, Sayi("a_kalan FROM tbl_001_stokdeg WHERE a_ambid = 2 AND a_id = 1"))
        ' Without a date the transfer takes today's, also as its waybill and due dates.
        Dim T As X_DepoTransfer = Transfer(1, 2)
        T.Belge_Baslik.Tarihi = ""
        Id = T.Belge_Ekle()
        ' The filter a_irsaliyetar = a_tarih ties the waybill date to the document date, and the
        ' due date must equal today.
        Assert.Equal(Date.Today, Ortam.Deger(B, "SELECT a_vadetarihi FROM tbl_001_01_stkhmas WHERE a_irsaliyetar = a_tarih AND a_id = " & Id))
    End Sub

    <Fact>
    Public Sub Transfer_silinir_miktarlar_geri_doner()
        Dim T As New X_DepoTransfer
        Dim Id As Long = Transfer(1, 2).Belge_Ekle()
        ' Belge_Sil takes an id directly with no prior lookup; an id with no document returns
        ' False.
        Assert.False(T.Belge_Sil(Id + 1))
        Assert.True(T.Belge_Sil(Id))
        Assert.Equal(0, Say("tbl_001_01_stkhmas") + Say("tbl_001_01_stkhdet"))
        Assert.Equal(0.0, Sayi("a_kalan FROM tbl_001_stokdeg WHERE a_ambid = 1 AND a_id = 1"))
        Assert.Equal(0.0, Sayi("a_kalan FROM tbl_001_stokdeg WHERE a_ambid = 2 AND a_id = 1"))
    End Sub

    <Fact>
    Public Sub Transfer_depo_eksikse_yazilmaz()
        Dim T As X_DepoTransfer = Transfer(0, 2)
        ' Either missing warehouse fails before anything is written, including warehouse rows in
        ' tbl_001_stokdeg.
        Assert.Equal(0L, T.Belge_Ekle()) : Assert.Equal("Çıkış Depo Seçilmemiş.  (Belge_Baslik)", T.Hata_text)
        T = Transfer(1, 0)
        Assert.Equal(0L, T.Belge_Ekle()) : Assert.Equal("Giriş Depo Seçilmemiş.  (Belge_Baslik)", T.Hata_text)
        Assert.Equal(0, Say("tbl_001_01_stkhmas") + Say("tbl_001_01_stkhdet") + Say("tbl_001_stokdeg"))
    End Sub
#End Region
End Class
