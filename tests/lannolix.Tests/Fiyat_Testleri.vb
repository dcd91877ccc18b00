Imports lannolix.eyazdll4

' Price lookups on the stand-in. Stock 1 sells at 100 (VAT 20 % not included, discount 10 %), other
' price 1 is 80 (discount 5 %); customer 1; user 1.
Public Class Fiyat_Testleri
    Private ReadOnly B As String = Ortam.Yeni_Oturum()

    Public Sub New()
        Ortam.Calistir(B, "INSERT INTO tbl_001_stok (a_id, a_kod, a_sfiyat, a_afiyat, a_sakdvor, a_alkdvor, a_kdvdh, a_sisk, a_son, a_aon, a_ofiyat1, a_ofiyisk1) VALUES (1, N'S1', 100, 60, 20, 10, N'H', 10, 0, 1, 80, 5)")
        Ortam.Calistir(B, "INSERT INTO tbl_001_cari (a_id, a_kod, a_adi) VALUES (1, N'C1', N'Cari')")
        Ortam.Calistir(B, "INSERT INTO tbl_user (a_id, a_sfiyon) VALUES (1, 17)")
        Ortam.Calistir(B, "INSERT INTO tbl_001_flistem (a_id, a_subeid, a_c_id, a_aktif, a_hgrp, a_btarih, a_starih) VALUES (5, 0, 0, N'E', N'', '2024-01-01', '2024-12-31 23:59:00')")
        Ortam.Calistir(B, "INSERT INTO tbl_001_flisted (a_fid, a_sid, a_sfiyat, a_sdoviz, a_afiyat, a_adoviz) VALUES (5, 1, 90, 0, 50, 0)")
    End Sub

    ''' <summary>Sets the price route to the given steps (a_statu 1 stops after that step) and looks the price up.</summary>
    Private Function Fiyat(ByVal Rota As String, Optional ByVal Tur As Long = 10, Optional ByVal AlSat As String = "SAT", Optional ByVal Liste As Long = 0, Optional ByVal Kul As Integer = 0) As X_Fiyat_Bilgi
        Ortam.Calistir(B, "DELETE FROM tbl_001_fiyatrota")
        Dim A As String() = Rota.Split(","c)
        For i As Integer = 0 To A.Length - 1
            Ortam.Calistir(B, "INSERT INTO tbl_001_fiyatrota (a_id, a_sira, a_statu) VALUES (" & Val(A(i).TrimEnd("!"c)) & ", " & i & ", " & If(A(i).EndsWith("!"), 1, 0) & ")")
        Next
        ST_KART.BUL(1)
        Dim F As New X_Fiyat_Bilgi With {.Fil_AL_SAT = AlSat, .Fil_Tur = Tur, .Fil_Cari_Id = 1, .Fil_Isl_Tarih = "15.01.2024", .Fil_STB = ST_KART, .Fil_F_List_Id = Liste, .Fil_Kul_Kod = Kul}
        F.X_Fiyat_Getir()
        Return F
    End Function

    <Fact>
    Public Sub Fiyat_stok_kartindan_listeden_ve_cari_ondegerinden_gelir()
        ' stock card: a VAT-inclusive sales invoice (10) adds the VAT, another document (11) does not
        Dim F As X_Fiyat_Bilgi = Fiyat("2")
        Assert.Equal({120.0, 108.0, 10.0}, {F.RET_Fiyat, F.RET_Fiyat_Isk, F.RET_Isk1})
        Assert.Equal("STOK", F.RET_Yer_Ad)
        Assert.Equal(100.0, Fiyat("2", 11).RET_Fiyat)
        ' the branch's price list comes before the stock card
        F = Fiyat("4,2")
        Assert.Equal({108.0, 5.0}, {F.RET_Fiyat, F.RET_Yer_Id})
        Assert.Equal("FLISTE", F.RET_Yer_Ad)
        ' the customer's default sales price (other price 1) comes first when it is switched on
        Ortam.Calistir(B, "UPDATE tbl_001_cari SET a_sonk = 1, a_son = 16")
        F = Fiyat("1,4,2")
        Assert.Equal({96.0, 5.0, 91.2}, {F.RET_Fiyat, F.RET_Isk1, F.RET_Fiyat_Isk})
        Assert.Equal("CARI", F.RET_Yer_Ad)
    End Sub

    <Fact>
    Public Sub Fiyat_kullanici_seviyesi_kart_listesi_ve_alis()
        ' user 1's level 17 is the other price 1
        Assert.Equal(96.0, Fiyat("3,2", Kul:=1).RET_Fiyat)
        ' the stock card's own sales list 7
        Ortam.Calistir(B, "UPDATE tbl_001_stok SET a_flkul = N'E', a_sfliste = 7")
        Ortam.Calistir(B, "INSERT INTO tbl_001_flisted (a_fid, a_sid, a_sfiyat, a_sdoviz) VALUES (7, 1, 95, 0)")
        Dim F As X_Fiyat_Bilgi = Fiyat("5,2")
        Assert.Equal({114.0, 7.0}, {F.RET_Fiyat, F.RET_Yer_Id})
        ' and its own purchase list 8 for a purchase
        Ortam.Calistir(B, "UPDATE tbl_001_stok SET a_afliste = 8")
        Ortam.Calistir(B, "INSERT INTO tbl_001_flisted (a_fid, a_sid, a_afiyat, a_adoviz) VALUES (8, 1, 40, 0)")
        F = Fiyat("5,2", 17, "AL")
        Assert.Equal({40.0, 8.0}, {F.RET_Fiyat, F.RET_Yer_Id})
        ' a purchase skips the user level and takes the list's purchase price, a purchase invoice (17) without VAT
        F = Fiyat("3,4", 17, "AL", Kul:=1)
        Assert.Equal({50.0, 5.0}, {F.RET_Fiyat, F.RET_Yer_Id})
    End Sub

    <Fact>
    Public Sub Fiyat_protokolden_gelir_olmayinca_sonraki_adima_gecer()
        ' protocols of step 6: 3 of the customer and the stock (70), 4 of the customer's group and a stock group (other
        ' price 1), 5 of the customer and the stock outside its dates
        Ortam.Calistir(B, "UPDATE tbl_001_stok SET a_grup1 = N'G1'")
        Ortam.Calistir(B, "UPDATE tbl_001_cari SET a_hgrp = N'TOPTAN'")
        Ortam.Calistir(B, "INSERT INTO tbl_001_stokfiypro (a_id, a_tur, a_btarih, a_starih, a_tumcari, a_tumstok, a_stok_id, a_cari_id, a_cgrup, a_grup1, a_fiyat, a_fiypol, a_isk) VALUES " &
                          "(3, N'Satış', '2024-01-01', '2024-12-31', 0, 0, 1, 1, N'', N'', 70, 0, 5), (4, N'Satış', '2024-01-01', '2024-12-31', 0, 0, 0, 0, N'TOPTAN', N'G1', 0, 16, 0), " &
                          "(5, N'Satış', '2023-01-01', '2023-12-31', 0, 0, 1, 1, N'', N'', 50, 0, 0)")
        Ortam.Calistir(B, "INSERT INTO tbl_001_stokfiyprosube (a_pro_id, a_sube_id) VALUES (3, 1), (4, 1), (5, 1)")
        Dim F As X_Fiyat_Bilgi = Fiyat("6,2")
        Assert.Equal({84.0, 5.0, 79.8, 3.0}, {F.RET_Fiyat, F.RET_Isk1, F.RET_Fiyat_Isk, F.RET_Yer_Id})
        Assert.Equal("PROTOKOL", F.RET_Yer_Ad)
        ' without 3: the group's protocol by other price 1, not 5, which is outside its dates
        Ortam.Calistir(B, "DELETE FROM tbl_001_stokfiypro WHERE a_id = 3")
        F = Fiyat("6,2")
        Assert.Equal({96.0, 4.0}, {F.RET_Fiyat, F.RET_Yer_Id})
        ' no protocol valid on the date: the next step
        Ortam.Calistir(B, "DELETE FROM tbl_001_stokfiypro WHERE a_id = 4")
        Assert.Equal(120.0, Fiyat("6,2").RET_Fiyat)
        ' a step marked a_statu 1 ends the route even without a price
        F = Fiyat("6!,2")
        Assert.Equal({0.0, 1.0}, {F.RET_Fiyat, F.RET_DovizKur})
    End Sub

    <Fact>
    Public Sub Fiyat_verilen_liste_ve_cariye_ozel_liste()
        Ortam.Calistir(B, "INSERT INTO tbl_001_flistem (a_id, a_subeid, a_c_id, a_aktif, a_btarih, a_starih) VALUES (6, 0, 1, N'E', '2024-01-01', '2024-12-31 23:59:00')")
        Ortam.Calistir(B, "INSERT INTO tbl_001_flisted (a_fid, a_sid, a_sfiyat, a_sdoviz) VALUES (6, 1, 85, 0)")
        Assert.Equal(6L, Fiyat("4").RET_Yer_Id)
        ' a given list wins over the route, and without the stock on it there is no price
        Assert.Equal(108.0, Fiyat("2", Liste:=5).RET_Fiyat)
        Assert.Equal(0.0, Fiyat("2", Liste:=8).RET_Fiyat)
    End Sub

    <Fact>
    Public Sub Fiyat_sabit_kaynakli_belge_turleri()
        Ortam.Calistir(B, "INSERT INTO tbl_001_01_stkhdet (a_tur, a_id, a_sira, a_stok_id, a_gc, a_mik, a_tutar, a_tarih, a_cari_id) VALUES (1, 1, 1, 1, N'C', 2, 250, '2024-01-10', 1), (6, 1, 1, 1, N'G', 4, 200, '2024-01-11', 1)")
        ' 13: the last net sales price, 20: the last net purchase price from this customer, whatever the route
        Dim F As X_Fiyat_Bilgi = Fiyat("2", 13)
        Assert.Equal(125.0, F.RET_Fiyat)
        Assert.Equal("Son Satış Net Fiyat", F.RET_Yer_Ad)
        F = Fiyat("2", 20)
        Assert.Equal({50.0, 1.0}, {F.RET_Fiyat, F.RET_Yer_Id})
    End Sub

    <Fact>
    Public Sub Fiyat_dovizli_satis_fiyati()
        Ortam.Calistir(B, "UPDATE tbl_001_stok SET a_sfiyat = 10, a_sfkurid = 1")
        Ortam.Calistir(B, "INSERT INTO tbl_dovkur (a_did, a_spalis, a_tarih) VALUES (1, 30, '2024-01-01')")
        Dim F As X_Fiyat_Bilgi = Fiyat("2", 11)
        Assert.Equal({300.0, 10.0, 30.0, 1.0}, {F.RET_Fiyat, F.RET_DovizFiyat, F.RET_DovizKur, F.RET_DovizID})
    End Sub

    <Fact>
    Public Sub Devre_disi_lookup_protokolu_once_dener()
        Ortam.Calistir(B, "INSERT INTO tbl_001_stokfiypro (a_id, a_tur, a_btarih, a_starih, a_tumcari, a_tumstok, a_stok_id, a_cari_id, a_fiyat, a_isk, a_isk1) VALUES (3, N'Satış', '2024-01-01', '2024-12-31', 0, 0, 1, 1, 70, 5, 2)")
        Ortam.Calistir(B, "INSERT INTO tbl_001_stokfiyprosube (a_pro_id, a_sube_id) VALUES (3, 1)")
        ST_KART.BUL(1)
        Dim F As New X_Fiyat_Bilgi With {.Fil_AL_SAT = "SAT", .Fil_Tur = 10, .Fil_Cari_Id = 1, .Fil_Isl_Tarih = "15.01.2024", .Fil_STB = ST_KART}
        F.Devre_Disi_X_Fiyat_Getir()
        Assert.Equal({84.0, 5.0, 2.0, 3.0}, {F.RET_Fiyat, F.RET_Isk1, F.RET_Isk2, F.RET_Yer_Id})
        Assert.Equal("PROTOKOL", F.RET_Yer_Ad)
        ' without a protocol: the branch's price list, then the stock card's sales policy
        Ortam.Calistir(B, "DELETE FROM tbl_001_stokfiypro")
        F.Devre_Disi_X_Fiyat_Getir()
        Assert.Equal({108.0, 5.0}, {F.RET_Fiyat, F.RET_Yer_Id})
        Ortam.Calistir(B, "DELETE FROM tbl_001_flistem")
        F.Devre_Disi_X_Fiyat_Getir()
        Assert.Equal(120.0, F.RET_Fiyat)
        Assert.Equal("STOK", F.RET_Yer_Ad)
    End Sub

End Class
