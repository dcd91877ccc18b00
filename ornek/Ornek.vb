Imports lannolix
Imports lannolix.eyazdll4

Module Ornek
    Sub Main(ByVal Args() As String)
        ' The connection and the session, as the program sets them: firm 001, period 01, user 1.
        B_SQL = If(Args.Length > 0, Args(0), "Data Source=127.0.0.1,14330;Integrated Security=False;Initial Catalog=ERP;User ID=sa;Password=x")
        ' KUL.tfrm and KUL.tper are prefixes joined to table names, so KUL.tfrm & "cari" reads
        ' tbl_001_cari; the INSERTs below name tbl_001_ tables outright and must change with the
        ' prefix.
        KUL.tfrm = "tbl_001_" : KUL.tper = "tbl_001_01_" : KUL.KOD = "1"
        ' Writes UTF-8 without a byte order mark, so the Turkish letters in the messages print as
        ' they are.
        Console.OutputEncoding = New Text.UTF8Encoding(False)

        ' The customer, the warehouse and the two stock cards that the invoice uses, when missing.
        If VT_BILGI(KUL.tfrm & "cari", "a_id", "a_kod", 1) = "" Then SQL_KOS("INSERT INTO tbl_001_cari (a_id, a_kod, a_adi) VALUES (1, N'C1', N'Örnek Müşteri')")
        If VT_BILGI(KUL.tfrm & "ambar", "a_id", "a_kod", 1) = "" Then SQL_KOS("INSERT INTO tbl_001_ambar (a_id, a_kod, a_adi) VALUES (1, N'D1', N'Merkez')")
        If VT_BILGI(KUL.tfrm & "stok", "a_id", "a_kod", 1) = "" Then SQL_KOS("INSERT INTO tbl_001_stok (a_id, a_kod, a_adi, a_birim) VALUES (1, N'S1', N'Kalem', N'Adet')")
        If VT_BILGI(KUL.tfrm & "stok", "a_id", "a_kod", 2) = "" Then SQL_KOS("INSERT INTO tbl_001_stok (a_id, a_kod, a_adi, a_birim) VALUES (2, N'S2', N'Defter', N'Adet')")

        ' A wholesale invoice (type 11, prices without VAT) of two lines.
        Dim F As New X_Fatura
        F.Fatura_Baslik.Fatura_Turu = 11
        F.Fatura_Baslik.Cari_Id = 1
        F.Fatura_Baslik.Depo_Id = 1
        F.Fatura_Baslik.Tarihi = TTAR.BUGUN_TR
        F.Fatura_Satir_Ekle(New X_Fatura.Veri_Detay With {.Stok_Id = 1, .Satir_Islem_Birim_Miktari = 2, .Satir_Islem_Birim_Fiyati = 100, .Satir_Kdv_Orani = 20})
        F.Fatura_Satir_Ekle(New X_Fatura.Veri_Detay With {.Stok_Id = 2, .Satir_Islem_Birim_Miktari = 3, .Satir_Islem_Birim_Fiyati = 10, .Satir_Kdv_Orani = 10, .Satir_Iskonto_1_Oran = 10})

        ' A returned id of 0 means the invoice was not saved, and F.Hata_text holds the reason;
        ' approval is only tried on a saved invoice.
        Dim Id As Long = F.Fatura_Ekle()
        If Id = 0 Then
            Console.WriteLine("Kaydedilmedi: " & F.Hata_text)
            Return
        End If
        Console.WriteLine("Fatura " & Id & ": iskonto " & F.Fatura_Baslik.Iskonto_Toplam_Tutari & ", KDV " & F.Fatura_Baslik.Kdv_Toplam_Tutari & ", toplam " & F.Fatura_Baslik.Genel_Toplam)
        ' Fatura_Onayla gives False on failure, again with the reason in F.Hata_text, and the
        ' program stops before reading any balances.
        If Not F.Fatura_Onayla() Then
            Console.WriteLine("Onaylanmadı: " & F.Hata_text)
            Return
        End If
        ' The balance, its side and the stock left are read back from the database rows after
        ' approval, not from F.
        Console.WriteLine("Onaylandı. Cari bakiye " & VT_BILGI(KUL.tfrm & "cari", "a_id", "a_bakiye", 1) & " " & VT_BILGI(KUL.tfrm & "cari", "a_id", "a_bakiyetur", 1) &
                          ", Kalem stoğu " & VT_BILGI(KUL.tfrm & "stok", "a_id", "a_kalan", 1))
    End Sub
End Module
