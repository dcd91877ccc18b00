' Mirrors the invoice held in Fatura_Baslik into other tables, posting it when kesin is 1 and
' reversing it when kesin is 0. belge_yansit fills one TERS_ISLEM record from the header, adds it
' with EKLE or removes the invoice's entries with ISLEM_SIL, and then calls BG.cari_guncelle with
' the header total and a code chosen by invoice type. stok_yansit copies the invoice's master and
' detail rows into stkhmas and stkhdet, sets a_kesin on the source rows, and passes each line's
' quantity to BG.stok_miktar and BG.depo_stok_miktar. Both methods read only the shared
' Fatura_Baslik, so it must hold the saved invoice, including a_id, before either is called, and a
' reversal reads the same header fields as the post that it undoes.
Partial Public Class X_Fatura

    ''' <summary>
    ''' kesin chooses the direction: 1 adds the current-account entry and 0 removes it, while any
    ''' other value builds the record and runs the lookup but changes nothing.
    ''' </summary>
    Public Sub belge_yansit(ByVal kesin As Long)
        ' Types 40 to 44, 69 and 96 write nothing to the current account, although stok_yansit
        ' still assigns each of them a stock direction.
        Select Case Fatura_Baslik.a_tur
            Case 40, 41, 42, 43, 44, 69, 96
                Exit Sub
        End Select

        ' The record copies the header's party, codes, date, description, total, due date, branch
        ' and currency fields, fixes T10_YER and T13_TIP to "FATURA", and links back to this
        ' invoice through its id and type.
        Dim veri_mas As New TERS_ISLEM
        Dim TABLO As New System.Data.DataTable
        Dim TAB_ODEME As New DataTable
        'CARİ MASTER KAYDI BASLIYOR
        veri_mas.T03_T_ID = Fatura_Baslik.a_cari_id
        veri_mas.T04_ISLEM_NO = Fatura_Baslik.a_kod
        veri_mas.T05_BELGE_NO = Fatura_Baslik.a_bno
        veri_mas.T06_REF_ID = Fatura_Baslik.a_cari_id
        veri_mas.T07_TARIH = Fatura_Baslik.a_tarih
        veri_mas.T08_ACK = Fatura_Baslik.a_ack
        veri_mas.T09_MEBLA = Fatura_Baslik.a_tuttop
        veri_mas.T10_YER = "FATURA"
        veri_mas.T11_YER_ID = Fatura_Baslik.a_id
        veri_mas.T12_YER_TUR = Fatura_Baslik.a_tur
        veri_mas.T13_TIP = "FATURA"
        veri_mas.T14_VTARIH = Fatura_Baslik.a_vadetarihi
        veri_mas.T15_D_ID = Fatura_Baslik.a_did
        veri_mas.T16_D_TUT = Fatura_Baslik.a_dtut
        ' With no foreign amount the entry is treated as local, with currency id 0, a foreign
        ' amount equal to the total and a rate of 1. Otherwise the rate is the total divided by
        ' the foreign amount, so a_tuttop 1000 with a_dtut 50 gives T17_D_KUR 20. The zero test is
        ' what keeps the division from running on a zero a_dtut.
        If veri_mas.T16_D_TUT = 0 Then veri_mas.T15_D_ID = 0 : veri_mas.T16_D_TUT = veri_mas.T09_MEBLA : veri_mas.T17_D_KUR = 1 Else veri_mas.T17_D_KUR = veri_mas.T09_MEBLA / veri_mas.T16_D_TUT
        veri_mas.T18_SUBE_ID = Fatura_Baslik.a_sube_id
        Dim strSQL As String = ""
        strSQL = "SELECT a_tur, a_id, a_cari, a_pesinat"
        strSQL = strSQL & " FROM " & KUL.tper & "takdet"
        strSQL = strSQL & " WHERE (a_tur = " & Fatura_Baslik.a_tur & ") AND (a_id = " & Fatura_Baslik.a_id & ")"
        TABLO = SQL_TABLO(strSQL, "T", False, False, False)
        'CARİ MASTER KAYDI BİTTİ
        'CARİ HAREKET KAYDI BASLIYOR
        If kesin = 1 Then
            ' Types 10, 11, 14, 16, 70 and 20 pass the header total with code B+. Types 12, 13,
            ' 17, 18, 21, 22, 54, 71 and 88 pass it with A+. Types 75 and 87 fall into empty cases
            ' and post nothing.
            Select Case Fatura_Baslik.a_tur
                Case 10, 11, 14, 16, 70
                    If veri_mas.EKLE(Fatura_Baslik.a_tur) Then
                        'Cari tablosunu güncelle
                        BG.cari_guncelle(Fatura_Baslik.a_cari_id, Fatura_Baslik.a_tuttop, "B+")
                        'Kasaya işle
                        If Fatura_Baslik.a_ka = "K" Then
                            Select Case Fatura_Baslik.a_katur
                                Case 1
                                Case 2
                                Case 3
                                Case 99
                                    'Geçici Cari
                                    Select Case Fatura_Baslik.a_dkatur
                                        Case 1
                                        Case 2
                                        Case 3
                                    End Select
                            End Select
                        End If
                    Else
                        SORU("Hata", "Faturanın Cari Hesap Dekont Hareketi Eklenemedi.", "T")
                    End If
                Case 12, 13
                    If veri_mas.EKLE(Fatura_Baslik.a_tur) Then
                        BG.cari_guncelle(Fatura_Baslik.a_cari_id, Fatura_Baslik.a_tuttop, "A+")
                        'Kasaya işle
                        If Fatura_Baslik.a_ka = "K" Then
                            Select Case Fatura_Baslik.a_katur
                                Case 1
                                Case 2
                                Case 3
                                Case 99
                                    'Geçici Cari
                            End Select
                        End If
                    Else
                        'HATA Cari DEKONT Hareketi Eklenemedi.
                        SORU("Hata", "Faturanın Cari Hesap Dekont Hareketi Eklenemedi.", "T")
                    End If
                Case 75
                Case 17, 18, 21, 22, 54, 71, 88
                    If veri_mas.EKLE(Fatura_Baslik.a_tur) Then
                        BG.cari_guncelle(Fatura_Baslik.a_cari_id, Fatura_Baslik.a_tuttop, "A+")
                        'Kasaya işle
                        If Fatura_Baslik.a_ka = "K" Then
                            Select Case Fatura_Baslik.a_katur
                                Case 1
                                Case 2
                                Case 3
                            End Select
                        End If
                    Else
                        SORU("Hata", "Faturanın Cari Hesap Dekont Hareketi Eklenemedi.", "T")
                    End If
                Case 20
                    If veri_mas.EKLE(Fatura_Baslik.a_tur) Then
                        'Cari tablosunu güncelle
                        BG.cari_guncelle(Fatura_Baslik.a_cari_id, Fatura_Baslik.a_tuttop, "B+")
                        'Kasaya işle
                        If Fatura_Baslik.a_ka = "K" Then
                            Select Case Fatura_Baslik.a_katur
                                Case 1
                                Case 2
                                Case 3
                            End Select
                        End If
                    Else
                        SORU("Hata", "Faturanın Cari Hesap Dekont Hareketi Eklenemedi.", "T")
                    End If
                Case 87
            End Select
        End If
        ' The reversal mirrors the post: ISLEM_SIL removes the entries for this type and id, and
        ' only if that succeeds is the balance call repeated with the matching minus code, B- or
        ' A-, and the same header total.
        If kesin = 0 Then
            Select Case Fatura_Baslik.a_tur
                Case 10, 11, 14, 16, 70
                    strSQL = ""
                    strSQL = "SELECT a_tur, a_id, a_bloke, a_yertur, a_yerid"
                    strSQL = strSQL & " FROM " & KUL.tper & "nakitgc"
                    strSQL = strSQL & " WHERE (a_tur = 65) AND (a_yertur = " & Fatura_Baslik.a_tur & ") AND (a_yerid = " & Fatura_Baslik.a_id & ")"
                    TAB_ODEME = SQL_TABLO(strSQL, "T", False, False, False)
                    If veri_mas.ISLEM_SIL(Fatura_Baslik.a_tur, Fatura_Baslik.a_id) Then
                        BG.cari_guncelle(Fatura_Baslik.a_cari_id, Fatura_Baslik.a_tuttop, "B-")
                        'Kasada Sil
                        If Fatura_Baslik.a_ka = "K" Then
                            'Eğer Başka Yerden de Hareket Görmüyorsa kasa Hareketinden Sil
                            Select Case Fatura_Baslik.a_katur
                                Case 1
                                Case 2
                                Case 3
                                Case 99
                                    'Geçici Cari
                            End Select
                        End If
                    Else
                        SORU("Hata", "Faturanın Cari Hesap Dekont Hareketi Silinemedi.", "T")
                    End If
                Case 12, 13
                    If veri_mas.ISLEM_SIL(Fatura_Baslik.a_tur, Fatura_Baslik.a_id) Then
                        BG.cari_guncelle(Fatura_Baslik.a_cari_id, Fatura_Baslik.a_tuttop, "A-")
                        'Kasada Sil
                        If Fatura_Baslik.a_ka = "K" Then
                            Select Case Fatura_Baslik.a_katur
                                Case 1
                                Case 2
                                Case 3
                                Case 99
                                    'Geçici Cari
                            End Select
                        End If
                    Else
                        SORU("Hata", "Faturanın Cari Hesap Dekont Hareketi Silinemedi.", "T")
                    End If
                Case 75
                ' For these types and for type 20, a failed ISLEM_SIL leaves the balance unchanged
                ' and shows no SORU message.
                Case 17, 18, 21, 22, 54, 71, 88
                    If veri_mas.ISLEM_SIL(Fatura_Baslik.a_tur, Fatura_Baslik.a_id) Then
                        BG.cari_guncelle(Fatura_Baslik.a_cari_id, Fatura_Baslik.a_tuttop, "A-")
                        'Kasada Sil
                        If Fatura_Baslik.a_ka = "K" Then
                            Select Case Fatura_Baslik.a_katur
                                Case 1
                                Case 2
                                Case 3
                            End Select
                        End If
                    End If
                Case 20
                    If veri_mas.ISLEM_SIL(Fatura_Baslik.a_tur, Fatura_Baslik.a_id) Then
                        BG.cari_guncelle(Fatura_Baslik.a_cari_id, Fatura_Baslik.a_tuttop, "B-")
                        'Kasada Sil
                        If Fatura_Baslik.a_ka = "K" Then
                            Select Case Fatura_Baslik.a_katur
                                Case 1
                                Case 2
                                Case 3
                            End Select
                        End If
                    End If
                Case 87
            End Select
        End If
        'CARİ HAREKET KAYDI BİTTİ
    End Sub
    ''' <summary>
    ''' With kesin 1 the invoice is copied into stkhmas and stkhdet and each line's quantity is
    ''' applied with a plus code. With kesin 0 those copies are deleted and the same quantities are
    ''' applied with a minus code.
    ''' </summary>
    Public Sub stok_yansit(ByVal kesin As Long)
        Dim TABLO As New System.Data.DataTable
        Dim gctur As String
        Dim tabi As Long = 0
        Dim strSQL As String
        Dim STOK_ID As Double
        Dim AMBAR_ID As Double
        Dim miktar As Double
        Dim TABMAS As String = ""
        Dim TABDET As String = ""
        ' Selects the source pair by type: 10, 11, 12, 13, 14, 16, 40, 41, 42, 70, 75 and 96 read
        ' stkcmas and stkcdet, and the rest read stkgmas and stkgdet. Every type that gets past
        ' the next Select is listed here, so TABMAS and TABDET are never empty when the SQL below
        ' runs.
        Select Case Fatura_Baslik.a_tur
            Case 10, 11, 12, 13, 14, 16, 40, 41, 42, 70, 75, 96
                TABMAS = KUL.tper & "stkcmas" : TABDET = KUL.tper & "stkcdet"
            Case 17, 18, 19, 20, 21, 22, 43, 44, 54, 69, 71, 87, 88
                TABMAS = KUL.tper & "stkgmas" : TABDET = KUL.tper & "stkgdet"
        End Select
        ' gctur is the letter written into a_gc, and it also picks the plus and minus codes. It
        ' does not follow the table pair: type 12 reads stkcmas yet gets "G", and type 20 reads
        ' stkgmas yet gets "C". Type 19 and any unlisted type leave here without touching the
        ' database.
        Select Case Fatura_Baslik.a_tur
            Case 10, 11, 14, 16, 40, 41, 42, 70, 75, 96
                gctur = "C"
            Case 12, 13
                gctur = "G"
            Case 17, 18, 21, 22, 43, 44, 54, 71, 87, 88
                gctur = "G"
            Case 20, 69
                gctur = "C"
            Case Else
                Exit Sub
        End Select
        'Stok Hareketlerini Kaldırıp Gönderilen Kayıtları o Yapıyor
        If kesin = 1 Then
            strSQL = ""
            strSQL = "INSERT INTO " & KUL.tper & "stkhmas"
            strSQL = strSQL & " (a_gc, a_tur, a_id, a_kod, a_bno, a_ack, a_tarih, a_cari_id, a_ambar_id, a_oplan_id, a_giskonto, a_isktop, a_kdvtop, a_tuttop, a_cuser, a_cdate, "
            strSQL = strSQL & " a_ctime, a_muser, a_mdate, a_mtime, a_bloke, a_kesin, a_fcari, a_fadres1, a_fadres2, a_fvno, a_fvda, a_ka, a_irsaliye, a_irsaliyetar, a_personel,"
            strSQL = strSQL & "  a_fattur, a_katur, a_kayer, a_taksay, a_dkatur, a_dkayer, a_dtaksay, a_harpuan, a_kdvtevora, a_kdvtevtut, a_otvtop, a_vadetarihi, a_kdvyuv, a_oivt, a_adresid"
            strSQL = strSQL & " , a_kalisktop, a_did, a_dkur, a_dtut, a_sube_id, a_fl_id, a_efat, a_yurtdisi )"
            strSQL = strSQL & " SELECT N'" & gctur & "' AS gc, a_tur, a_id, a_kod, a_bno, a_ack, a_tarih, a_cari_id, a_ambar_id, a_oplan_id, a_giskonto, a_isktop, a_kdvtop, a_tuttop, a_cuser, a_cdate, "
            strSQL = strSQL & " a_ctime, a_muser, a_mdate, a_mtime, a_bloke, 1 As a_kesin, a_fcari, a_fadres1, a_fadres2, a_fvno, a_fvda, a_ka, a_irsaliye, a_irsaliyetar, a_personel, a_fattur, a_katur, a_kayer, a_taksay, a_dkatur, a_dkayer, a_dtaksay, a_harpuan, a_kdvtevora, a_kdvtevtut, a_otvtop, a_vadetarihi, a_kdvyuv, a_oivt, a_adresid "
            strSQL = strSQL & " , a_kalisktop, a_did, a_dkur, a_dtut, a_sube_id, a_fl_id, a_efat, a_yurtdisi"
            strSQL = strSQL & " FROM " & TABMAS
            strSQL = strSQL & " WHERE (a_tur = " & Fatura_Baslik.a_tur & ") AND (a_id = " & Fatura_Baslik.a_id & ")"
            If SQL_KOS(strSQL) = True Then
                strSQL = ""
                ' The source master is flagged only after its copy exists, and
                ' Fatura_Baslik.a_kesin is set to 1 only when this UPDATE reports success.
                strSQL = "UPDATE " & TABMAS
                strSQL = strSQL & " SET "
                strSQL = strSQL & " a_kesin = 1 "
                strSQL = strSQL & " WHERE (a_tur = " & Fatura_Baslik.a_tur & ") AND (a_id = " & Fatura_Baslik.a_id & ")"
                If SQL_KOS(strSQL) = True Then
                    Fatura_Baslik.a_kesin = 1
                End If
                strSQL = ""
                strSQL = "INSERT INTO " & KUL.tper & "stkhdet"
                strSQL = strSQL & " (a_gc, a_tur, a_id, a_sira, a_sirano, a_tarih, a_cari_id, a_stok_id, a_ambar_id, a_mik, a_brmfiy, a_kdv, a_kdvtut, a_isk, a_isk1, a_isk2, a_isk3, a_isk4, a_isk5, a_isktut, a_tutar, a_ack, a_bloke, "
                strSQL = strSQL & " a_kesin, a_did, a_dtut, a_dkur, a_durum, a_atar, a_perid, a_otv, a_otvtut, a_masmer, a_masyer, a_fatfiyat, a_fateh, a_fattur, a_fatid ,"
                strSQL = strSQL & " a_sbrm, a_sbrmcrp, a_sbrmmik, a_sbrmfiy, a_oivy, a_oivt, a_indirim, a_gsisko, a_gsiskt, a_sube_id, a_asorti_mik, a_asorti_id, a_barkod, a_refsira )"
                ' Each source line becomes one stkhdet row with its a_sira and a_sirano unchanged,
                ' and a_kesin is forced to 1 whatever the source holds.
                strSQL = strSQL & " SELECT N'" & gctur & "' AS gc, a_tur, a_id, a_sira, a_sirano, a_tarih, a_cari_id, a_stok_id, a_ambar_id, a_mik, a_brmfiy, a_kdv, a_kdvtut, a_isk, a_isk1, a_isk2, a_isk3, a_isk4, a_isk5, a_isktut, a_tutar, a_ack, a_bloke, "
                strSQL = strSQL & " 1 As a_kesin, a_did, a_dtut, a_dkur, a_durum, a_atar, a_perid, a_otv, a_otvtut, a_masmer, a_masyer, a_fatfiyat, a_fateh, a_fattur, a_fatid, "
                strSQL = strSQL & " a_sbrm, a_sbrmcrp, a_sbrmmik, a_sbrmfiy, a_oivy, a_oivt, a_indirim, a_gsisko, a_gsiskt, a_sube_id, a_asorti_mik, a_asorti_id, a_barkod, a_refsira "
                strSQL = strSQL & " FROM " & TABDET
                strSQL = strSQL & " WHERE (a_tur = " & Fatura_Baslik.a_tur & ") AND (a_id = " & Fatura_Baslik.a_id & ")"
                If SQL_KOS(strSQL) = True Then
                    strSQL = ""
                    strSQL = "UPDATE " & TABDET
                    strSQL = strSQL & " SET "
                    strSQL = strSQL & " a_kesin = 1 "
                    strSQL = strSQL & " WHERE (a_tur = " & Fatura_Baslik.a_tur & ") AND (a_id = " & Fatura_Baslik.a_id & ")"
                    If SQL_KOS(strSQL) = True Then
                    End If
                    strSQL = ""
                    strSQL = "SELECT a_tur, a_id, a_sira, a_stok_id, a_ambar_id, a_mik"
                    strSQL = strSQL & " FROM " & TABDET
                    strSQL = strSQL & " WHERE (a_tur = " & Fatura_Baslik.a_tur & ") AND (a_id = " & Fatura_Baslik.a_id & ")"
                    TABLO = SQL_TABLO(strSQL, "T", False, False, False)
                    ' Each row passes its a_mik to both calls with the same code. For example, a
                    ' "G" invoice with lines of 5 and 3 calls each method twice with code G+,
                    ' first with 5 and then with 3.
                    For tabi = 0 To TABLO.Rows.Count - 1
                        STOK_ID = NULD(TABLO, tabi, "a_stok_id")
                        AMBAR_ID = NULD(TABLO, tabi, "a_ambar_id")
                        miktar = NULD(TABLO, tabi, "a_mik")
                        If gctur = "G" Then
                            BG.stok_miktar(STOK_ID, miktar, "G+")
                            BG.depo_stok_miktar(AMBAR_ID, STOK_ID, miktar, "G+")
                        End If
                        If gctur = "C" Then
                            BG.stok_miktar(STOK_ID, miktar, "C+")
                            BG.depo_stok_miktar(AMBAR_ID, STOK_ID, miktar, "C+")
                        End If
                    Next
                End If
            End If
        End If
        ' The reversal runs every step whatever the earlier results: the history rows are deleted
        ' first, then the source flags are reset to 0, and then the quantities are applied with
        ' minus codes.
        If kesin = 0 Then
            strSQL = ""
            ' Filtering on a_gc as well as type and id removes only the copies written with this
            ' invoice's direction letter, and the details are deleted before the master.
            strSQL = "DELETE FROM " & KUL.tper & "stkhdet"
            strSQL = strSQL & " WHERE (a_gc = N'" & gctur & "') AND (a_tur = " & Fatura_Baslik.a_tur & ") AND (a_id = " & Fatura_Baslik.a_id & ")"
            SQL_KOS(strSQL)
            strSQL = ""
            strSQL = "DELETE FROM " & KUL.tper & "stkhmas"
            strSQL = strSQL & " WHERE (a_gc = N'" & gctur & "') AND (a_tur = " & Fatura_Baslik.a_tur & ") AND (a_id = " & Fatura_Baslik.a_id & ")"
            SQL_KOS(strSQL)
            strSQL = ""
            strSQL = "UPDATE " & TABDET
            strSQL = strSQL & " SET "
            strSQL = strSQL & " a_kesin = 0 "
            strSQL = strSQL & " WHERE (a_tur = " & Fatura_Baslik.a_tur & ") AND (a_id = " & Fatura_Baslik.a_id & ")"
            If SQL_KOS(strSQL) = True Then
            End If
            strSQL = ""
            strSQL = "UPDATE " & TABMAS
            strSQL = strSQL & " SET "
            strSQL = strSQL & " a_kesin = 0 "
            strSQL = strSQL & " WHERE (a_tur = " & Fatura_Baslik.a_tur & ") AND (a_id = " & Fatura_Baslik.a_id & ")"
            ' As on the posting path, Fatura_Baslik.a_kesin follows the database only when the
            ' master UPDATE succeeds.
            If SQL_KOS(strSQL) = True Then
                Fatura_Baslik.a_kesin = 0
            End If
            strSQL = ""
            ' The minus codes use the quantities still in the source details, so the reversal
            ' cancels the post only if those lines are unchanged since posting.
            strSQL = "SELECT a_tur, a_id, a_sira, a_stok_id, a_ambar_id, a_mik"
            strSQL = strSQL & " FROM " & TABDET
            strSQL = strSQL & " WHERE (a_tur = " & Fatura_Baslik.a_tur & ") AND (a_id = " & Fatura_Baslik.a_id & ")"
            TABLO = SQL_TABLO(strSQL, "T", False, False, False)
            For tabi = 0 To TABLO.Rows.Count - 1
                STOK_ID = NULD(TABLO, tabi, "a_stok_id")
                AMBAR_ID = NULD(TABLO, tabi, "a_ambar_id")
                miktar = NULD(TABLO, tabi, "a_mik")
                If gctur = "G" Then
                    BG.stok_miktar(STOK_ID, miktar, "G-")
                    BG.depo_stok_miktar(AMBAR_ID, STOK_ID, miktar, "G-")
                End If
                If gctur = "C" Then
                    BG.stok_miktar(STOK_ID, miktar, "C-")
                    BG.depo_stok_miktar(AMBAR_ID, STOK_ID, miktar, "C-")
                End If
            Next
        End If
    End Sub
End Class
