''' <summary>
''' Records a stock transfer between two depots. The caller fills a header (Belge_Master) and a list
''' of lines (Belge_Detay). Belge_Hesapla derives the line amounts and the header totals. Belge_Ekle
''' then writes one stkhmas header row and, for each qualifying line, a 'C' type 49 row against the
''' header's a_ambar_id and a 'G' type 50 row against a_oplan_id, both keyed by the header's a_id
''' and the line's a_sira. Each successful detail insert is followed by BG.depo_stok_miktar with
''' "C+" or "G+", which Belge_Sil reverses with "C-" and "G-" before deleting the rows.
''' </summary>
Public Class X_DepoTransfer
    ''' <summary>
    ''' Created by the field initializer and created again by the constructor; Belge_Baslik_Temizle
    ''' clears this same object in place instead of replacing it.
    ''' </summary>
    Public Belge_Baslik As New Belge_Master
    ''' <summary>
    ''' Lines are held by reference, so the Belge_Detay objects a caller adds are the ones
    ''' Belge_Hesapla and Belge_Satir_Hesapla change.
    ''' </summary>
    Public Belge_Satirlari As New List(Of Belge_Detay)

    ''' <summary>
    ''' Set only on the failure paths of Belge_Ekle. Nothing in this class resets it on success, so
    ''' read it only after Belge_Ekle has returned 0.
    ''' </summary>
    Public Hata_text As String = ""
    ''' <summary>
    ''' Temizle zeroes every header field, a_id and a_tarih included, so the next Belge_Ekle gets a
    ''' fresh id and applies the date default again.
    ''' </summary>
    Public Sub Belge_Baslik_Temizle()
        Belge_Baslik.Temizle()
    End Sub
    ''' <summary>
    ''' Empties the list but leaves the header untouched; the header totals keep their old values
    ''' until Belge_Hesapla runs again.
    ''' </summary>
    Public Sub Belge_Satirlari_Temizle()
        Belge_Satirlari.Clear()
    End Sub
    Public Sub New()
        Belge_Baslik = New Belge_Master
        Belge_Satirlari = New List(Of Belge_Detay)
    End Sub
    ''' <summary>
    ''' Returns the new header a_id, or 0 on failure. Before the depot checks run, the header's
    ''' a_gc, a_tur, a_id, a_kod and a_bno, the totals and the line defaults have already been
    ''' changed, so a 0 return still leaves the in-memory document altered. Detail rows are written
    ''' only after the header INSERT succeeds. A failing detail DELETE, INSERT or stock update does
    ''' not change the return value.
    ''' </summary>
    Public Function Belge_Ekle() As Long
        Dim SQL_TEXT As String = ""
        ' A single STOK_BILGI is reused for every line; each line's BUL call replaces the previous
        ' lookup before SKART.S00_id is tested.
        Dim stk As New STOK_BILGI
        Dim SATIR As Long = 0
        ' Totals and line defaults must be computed before the header INSERT, which writes
        ' a_isktop, a_kdvtop, a_tuttop, a_otvtop and a_oivt. The header date default is applied
        ' first, so line dates, a_irsaliyetar and a_vadetarihi are filled from the header.
        If Belge_Baslik.a_tarih = "" Then Belge_Baslik.a_tarih = TTAR.b
        Belge_Hesapla()

        Belge_Baslik.a_gc = "C"
        Belge_Baslik.a_tur = 49
        ' The same a_id goes on the header, on the type 49 'C' rows and on the type 50 'G' rows.
        ' Belge_Sil depends on this when it finds the 'G' rows from a type 49 id.
        Belge_Baslik.a_id = TSAY.MAX_FIS_DEPO(49, 1)
        ' A blank a_kod becomes the numeric user code, a dash and the id: KUL.KOD "12" with a_id
        ' 340 gives "12-340". A blank a_bno then copies a_kod. Val turns a non-numeric code into
        ' 0, which would give "0-340".
        If Belge_Baslik.a_kod = "" Then
            Belge_Baslik.a_kod = Val(KUL.KOD) & "-" & Belge_Baslik.a_id
        End If
        If Belge_Baslik.a_bno = "" Then
            Belge_Baslik.a_bno = Belge_Baslik.a_kod
        End If

        If Belge_Baslik.a_cari_id = 0 Then
        End If

        ' a_ambar_id is the depot the 'C' rows and the "C+" stock change use. When it is 0 the
        ' method stops before any SQL is run.
        If Belge_Baslik.a_ambar_id = 0 Then
            Hata_text = "Çıkış Depo Seçilmemiş.  (Belge_Baslik)"
            Return 0
        End If

        ' a_oplan_id is the depot the 'G' rows and the "G+" stock change use. It is checked only
        ' for being non-zero, so it is not compared with a_ambar_id.
        If Belge_Baslik.a_oplan_id = 0 Then
            Hata_text = "Giriş Depo Seçilmemiş.  (Belge_Baslik)"
            Return 0
        End If

        SQL_TEXT = ""
        ' The row is inserted by INSERT … SELECT over literal values built by concatenation. Text
        ' values are wrapped in N'…' after SQL_METIN doubles their apostrophes, numbers are
        ' appended unquoted, and the table name is prefixed with KUL.tper.
        SQL_TEXT = "INSERT INTO " & KUL.tper & "stkhmas"
        SQL_TEXT = SQL_TEXT & " (a_gc, a_tur, a_id, a_yer, a_yertur, a_yerid, a_fl_id, a_kod, a_bno, a_ack, a_adresid, a_tarih, a_cari_id, a_ambar_id, a_oplan_id, a_giskonto, a_isktop, a_kdvtop, a_tuttop, a_cuser, a_cdate, a_ctime, a_muser, a_mdate, a_mtime, a_bloke, a_kesin, a_fcari, a_fadres1, a_fadres2, a_fvno, a_fvda, a_ka, a_irsaliye, a_irsaliyetar, a_vadetarihi, a_fattur, a_katur, a_kayer, a_taksay, a_dkatur, a_dkayer, a_dtaksay, a_harpuan, a_kdvtevora, a_kdvtevtut, a_otvtop, a_kdvyuv, a_oivt, a_sube_id, a_did, a_dkur, a_dtut) "
        SQL_TEXT = SQL_TEXT & " Select "
        SQL_TEXT = SQL_TEXT & " N'C' as a_gc,"
        SQL_TEXT = SQL_TEXT & " " & 49 & " as a_tur,"
        SQL_TEXT = SQL_TEXT & " " & Belge_Baslik.a_id & " as a_id,"
        SQL_TEXT = SQL_TEXT & " N'" & SQL_METIN(Belge_Baslik.a_yer) & "' as a_yer,"
        SQL_TEXT = SQL_TEXT & " " & Belge_Baslik.a_yertur & " as a_yertur,"
        SQL_TEXT = SQL_TEXT & " " & Belge_Baslik.a_yerid & " as a_yerid,"
        SQL_TEXT = SQL_TEXT & " " & Belge_Baslik.a_fl_id & " as a_fl_id,"
        SQL_TEXT = SQL_TEXT & " N'" & SQL_METIN(Belge_Baslik.a_kod) & "' as a_kod,"
        SQL_TEXT = SQL_TEXT & " N'" & SQL_METIN(Belge_Baslik.a_bno) & "' as a_bno,"
        SQL_TEXT = SQL_TEXT & " N'" & SQL_METIN(Belge_Baslik.a_ack) & "' as a_ack,"
        SQL_TEXT = SQL_TEXT & " " & Belge_Baslik.a_adresid & " as a_adresid,"
        ' The header date is passed through TTAR.TR2UK before quoting. The same conversion is
        ' applied to the creation and modification dates, the waybill date and the due date below.
        SQL_TEXT = SQL_TEXT & " N'" & TTAR.TR2UK(Belge_Baslik.a_tarih) & "' as a_tarih,"
        SQL_TEXT = SQL_TEXT & " " & Belge_Baslik.a_cari_id & " as a_cari_id,"
        SQL_TEXT = SQL_TEXT & " " & Belge_Baslik.a_ambar_id & " as a_ambar_id,"
        SQL_TEXT = SQL_TEXT & " " & Belge_Baslik.a_oplan_id & " as a_oplan_id,"
        SQL_TEXT = SQL_TEXT & " " & Belge_Baslik.a_giskonto & " as a_giskonto,"
        SQL_TEXT = SQL_TEXT & " " & Belge_Baslik.a_isktop & " as a_isktop,"
        SQL_TEXT = SQL_TEXT & " " & Belge_Baslik.a_kdvtop & " as a_kdvtop,"
        SQL_TEXT = SQL_TEXT & " " & Belge_Baslik.a_tuttop & " as a_tuttop,"
        ' The creation and modification stamps both take Val(KUL.KOD) and the current Date.Now, so
        ' they are equal on a newly inserted header. The a_cuser, a_cdate and a_ctime fields held
        ' on Belge_Baslik are not read.
        SQL_TEXT = SQL_TEXT & " " & Val(KUL.KOD) & " as a_cuser,"
        SQL_TEXT = SQL_TEXT & " N'" & TTAR.TR2UK(Date.Now.ToShortDateString) & "' as a_cdate,"
        SQL_TEXT = SQL_TEXT & " N'" & Date.Now.ToShortTimeString & "' as a_ctime,"
        SQL_TEXT = SQL_TEXT & " " & Val(KUL.KOD) & " as a_muser,"
        SQL_TEXT = SQL_TEXT & " N'" & TTAR.TR2UK(Date.Now.ToShortDateString) & "' as a_mdate,"
        SQL_TEXT = SQL_TEXT & " N'" & Date.Now.ToShortTimeString & "' as a_mtime,"
        ' a_bloke and a_kesin are written as the literals 0 and 1 whatever Belge_Baslik holds;
        ' both detail INSERTs do the same.
        SQL_TEXT = SQL_TEXT & " " & 0 & " as a_bloke,"
        SQL_TEXT = SQL_TEXT & " " & 1 & " as a_kesin,"
        SQL_TEXT = SQL_TEXT & " N'" & SQL_METIN(Belge_Baslik.a_fcari) & "' as a_fcari,"
        SQL_TEXT = SQL_TEXT & " N'" & SQL_METIN(Belge_Baslik.a_fadres1) & "' as a_fadres1,"
        SQL_TEXT = SQL_TEXT & " N'" & SQL_METIN(Belge_Baslik.a_fadres2) & "' as a_fadres2,"
        SQL_TEXT = SQL_TEXT & " N'" & SQL_METIN(Belge_Baslik.a_fvno) & "' as a_fvno,"
        SQL_TEXT = SQL_TEXT & " N'" & SQL_METIN(Belge_Baslik.a_fvda) & "' as a_fvda,"
        SQL_TEXT = SQL_TEXT & " N'" & SQL_METIN(Belge_Baslik.a_ka) & "' as a_ka,"
        SQL_TEXT = SQL_TEXT & " N'" & SQL_METIN(Belge_Baslik.a_irsaliye) & "' as a_irsaliye,"
        SQL_TEXT = SQL_TEXT & " N'" & TTAR.TR2UK(Belge_Baslik.a_irsaliyetar) & "' as a_irsaliyetar,"
        SQL_TEXT = SQL_TEXT & " N'" & TTAR.TR2UK(Belge_Baslik.a_vadetarihi) & "' as a_vadetarihi,"
        SQL_TEXT = SQL_TEXT & " " & Belge_Baslik.a_fattur & " as a_fattur,"
        SQL_TEXT = SQL_TEXT & " " & Belge_Baslik.a_katur & " as a_katur,"
        SQL_TEXT = SQL_TEXT & " " & Belge_Baslik.a_kayer & " as a_kayer,"
        SQL_TEXT = SQL_TEXT & " " & Belge_Baslik.a_taksay & " as a_taksay,"
        SQL_TEXT = SQL_TEXT & " " & Belge_Baslik.a_dkatur & " as a_dkatur,"
        SQL_TEXT = SQL_TEXT & " " & Belge_Baslik.a_dkayer & " as a_dkayer,"
        SQL_TEXT = SQL_TEXT & " " & Belge_Baslik.a_dtaksay & " as a_dtaksay,"
        SQL_TEXT = SQL_TEXT & " " & Belge_Baslik.a_harpuan & " as a_harpuan,"
        SQL_TEXT = SQL_TEXT & " " & Belge_Baslik.a_kdvtevora & " as a_kdvtevora,"
        SQL_TEXT = SQL_TEXT & " " & Belge_Baslik.a_kdvtevtut & " as a_kdvtevtut,"
        SQL_TEXT = SQL_TEXT & " " & Belge_Baslik.a_otvtop & " as a_otvtop,"
        SQL_TEXT = SQL_TEXT & " " & Belge_Baslik.a_kdvyuv & " as a_kdvyuv,"
        SQL_TEXT = SQL_TEXT & " " & Belge_Baslik.a_oivt & " as a_oivt,"
        ' A branch id of 0 is stored as SQL NULL rather than 0. The same rule applies to each
        ' line's a_sube_id and a_refsira in the detail rows.
        If Belge_Baslik.a_sube_id = 0 Then
            SQL_TEXT = SQL_TEXT & "  Null As a_sube_id, "
        Else
            SQL_TEXT = SQL_TEXT & "  " & Belge_Baslik.a_sube_id & " as a_sube_id, "
        End If
        SQL_TEXT = SQL_TEXT & " " & Belge_Baslik.a_did & " as a_did,"
        SQL_TEXT = SQL_TEXT & " " & Belge_Baslik.a_dkur & " as a_dkur,"
        SQL_TEXT = SQL_TEXT & " " & Belge_Baslik.a_dtut & " as a_dtut"


        ' When this header INSERT fails, no detail row is attempted; Hata_text is set and 0 is
        ' returned.
        If SQL_KOS(SQL_TEXT) = True Then
            ' a_sira is the list index plus one, and skipped lines still use up their index. With
            ' three lines where the second has a_mik 0, rows are written with a_sira 1 and 3 only.
            For SATIR = 0 To Belge_Satirlari.Count - 1
                stk.BUL(Belge_Satirlari(SATIR).a_stok_id)
                ' Same test as in Belge_Hesapla: a line is written only when its stock lookup
                ' leaves a non-zero S00_id and its base quantity is non-zero after calculation.
                If Val(stk.SKART.S00_id) <> 0 And Belge_Satirlari(SATIR).a_mik <> 0 Then
                    SQL_TEXT = ""
                    ' Any existing 'C' type 49 row with this id and a_sira is deleted before the
                    ' INSERT, so the new row does not sit beside an older one with the same key.
                    ' The outcome of this DELETE is not checked.
                    SQL_TEXT = "DELETE "
                    SQL_TEXT = SQL_TEXT & " FROM " & KUL.tper & "stkhdet"
                    SQL_TEXT = SQL_TEXT & " WHERE a_gc = N'C' and a_tur = 49 and a_id = " & Belge_Baslik.a_id & " and a_sira = " & (SATIR + 1) & ""
                    If SQL_KOS(SQL_TEXT) = True Then
                    End If

                    SQL_TEXT = ""
                    ' The 'C' row takes a_tarih, a_cari_id and a_ambar_id from the header, not
                    ' from the line. It points to itself through a_fattur 49 and a_fatid equal to
                    ' the header id. Every other value comes from the line as Belge_Hesapla left
                    ' it.
                    SQL_TEXT = "INSERT INTO " & KUL.tper & "stkhdet"
                    SQL_TEXT = SQL_TEXT & " (a_gc, a_tur, a_id, a_sira, a_tarih, a_cari_id, a_stok_id, a_ambar_id, a_mik, a_brmfiy, a_kdv, a_kdvtut, a_isk, a_isk1, a_isk2, a_isk3, a_isk4, a_isk5, a_isktut, a_tutar, a_ack, a_otv, a_otvtut, a_perid, a_bloke, a_kesin, a_fattur, a_fatid, a_sbrm, a_sbrmcrp, a_sbrmmik, a_sbrmfiy,  "
                    SQL_TEXT = SQL_TEXT & "  a_oivy, a_oivt, a_indirim, a_gsisko, a_gsiskt, a_did, a_dtut, a_dkur, a_fatfiyat, a_sube_id, a_refsira)"
                    SQL_TEXT = SQL_TEXT & " Select "
                    SQL_TEXT = SQL_TEXT & " N'C' as a_gc,"
                    SQL_TEXT = SQL_TEXT & " " & 49 & " as a_tur,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Baslik.a_id & " as a_id,"
                    SQL_TEXT = SQL_TEXT & " " & (SATIR + 1) & " as a_sira,"
                    SQL_TEXT = SQL_TEXT & " N'" & TTAR.TR2UK(Belge_Baslik.a_tarih) & "' as a_tarih,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Baslik.a_cari_id & " as a_cari_id,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_stok_id & " as a_stok_id,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Baslik.a_ambar_id & " as a_ambar_id,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_mik & " as a_mik,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_brmfiy & " as a_brmfiy,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_kdv & " as a_kdv,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_kdvtut & " as a_kdvtut,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_isk & " as a_isk,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_isk1 & " as a_isk1,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_isk2 & " as a_isk2,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_isk3 & " as a_isk3,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_isk4 & " as a_isk4,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_isk5 & " as a_isk5,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_isktut & " as a_isktut,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_tutar & " as a_tutar,"
                    SQL_TEXT = SQL_TEXT & " N'" & SQL_METIN(Belge_Satirlari(SATIR).a_ack) & "' as a_ack,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_otv & " as a_otv,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_otvtut & " as a_otvtut,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_perid & " as a_perid,"
                    SQL_TEXT = SQL_TEXT & " " & 0 & " as a_bloke,"
                    SQL_TEXT = SQL_TEXT & " " & 1 & " as a_kesin, "
                    SQL_TEXT = SQL_TEXT & " " & 49 & " as a_fattur,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Baslik.a_id & " as a_fatid,"
                    SQL_TEXT = SQL_TEXT & " N'" & SQL_METIN(Belge_Satirlari(SATIR).a_sbrm) & "' as a_sbrm,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_sbrmcrp & " as a_sbrmcrp,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_sbrmmik & " as a_sbrmmik,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_sbrmfiy & " as a_sbrmfiy,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_oivy & " as a_oivy,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_oivt & " as a_oivt,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_indirim & " as a_indirim,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_gsisko & " as a_gsisko,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_gsiskt & " as a_gsiskt,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_did & " as a_did,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_dtut & " as a_dtut,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_dkur & " as a_dkur,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_fatfiyat & " As a_fatfiyat, "
                    If Belge_Satirlari(SATIR).a_sube_id = 0 Then
                        SQL_TEXT = SQL_TEXT & "  Null As a_sube_id, "
                    Else
                        SQL_TEXT = SQL_TEXT & "  " & Belge_Satirlari(SATIR).a_sube_id & " as a_sube_id, "
                    End If

                    If Belge_Satirlari(SATIR).a_refsira = 0 Then
                        SQL_TEXT = SQL_TEXT & "  Null As a_refsira "
                    Else
                        SQL_TEXT = SQL_TEXT & "  " & Belge_Satirlari(SATIR).a_refsira & " as a_refsira "
                    End If
                    If SQL_KOS(SQL_TEXT) = True Then
                        ' The exit-depot stock change runs only if this row was inserted. It uses
                        ' mode "C+", the header's a_ambar_id and the line's base quantity a_mik,
                        ' which are the same values Belge_Sil reverses with "C-".
                        BG.depo_stok_miktar(Belge_Baslik.a_ambar_id, Belge_Satirlari(SATIR).a_stok_id, Belge_Satirlari(SATIR).a_mik, "C+")
                    End If


                    SQL_TEXT = ""
                    SQL_TEXT = "DELETE "
                    SQL_TEXT = SQL_TEXT & " FROM " & KUL.tper & "stkhdet"
                    ' The entry-side row for the same line shares a_id and a_sira but has a_gc 'G'
                    ' and a_tur 50. Any old copy is deleted first, as for the 'C' row.
                    SQL_TEXT = SQL_TEXT & " WHERE a_gc = N'G' and a_tur = 50 and a_id = " & Belge_Baslik.a_id & " and a_sira = " & (SATIR + 1) & ""
                    If SQL_KOS(SQL_TEXT) = True Then
                    End If
                    SQL_TEXT = ""
                    ' The column list and values are identical to the 'C' INSERT except a_gc 'G',
                    ' a_tur 50, a_fattur 50, and a_ambar_id taken from the header's a_oplan_id.
                    ' When a column is added, both blocks must change together.
                    SQL_TEXT = "INSERT INTO " & KUL.tper & "stkhdet"
                    SQL_TEXT = SQL_TEXT & " (a_gc, a_tur, a_id, a_sira, a_tarih, a_cari_id, a_stok_id, a_ambar_id, a_mik, a_brmfiy, a_kdv, a_kdvtut, a_isk, a_isk1, a_isk2, a_isk3, a_isk4, a_isk5, a_isktut, a_tutar, a_ack, a_otv, a_otvtut, a_perid, a_bloke, a_kesin, a_fattur, a_fatid, a_sbrm, a_sbrmcrp, a_sbrmmik, a_sbrmfiy,  "
                    SQL_TEXT = SQL_TEXT & "  a_oivy, a_oivt, a_indirim, a_gsisko, a_gsiskt, a_did, a_dtut, a_dkur, a_fatfiyat, a_sube_id, a_refsira)"
                    SQL_TEXT = SQL_TEXT & " Select "
                    SQL_TEXT = SQL_TEXT & " N'G' as a_gc,"
                    SQL_TEXT = SQL_TEXT & " " & 50 & " as a_tur,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Baslik.a_id & " as a_id,"
                    SQL_TEXT = SQL_TEXT & " " & (SATIR + 1) & " as a_sira,"
                    SQL_TEXT = SQL_TEXT & " N'" & TTAR.TR2UK(Belge_Baslik.a_tarih) & "' as a_tarih,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Baslik.a_cari_id & " as a_cari_id,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_stok_id & " as a_stok_id,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Baslik.a_oplan_id & " as a_ambar_id,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_mik & " as a_mik,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_brmfiy & " as a_brmfiy,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_kdv & " as a_kdv,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_kdvtut & " as a_kdvtut,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_isk & " as a_isk,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_isk1 & " as a_isk1,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_isk2 & " as a_isk2,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_isk3 & " as a_isk3,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_isk4 & " as a_isk4,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_isk5 & " as a_isk5,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_isktut & " as a_isktut,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_tutar & " as a_tutar,"
                    SQL_TEXT = SQL_TEXT & " N'" & SQL_METIN(Belge_Satirlari(SATIR).a_ack) & "' as a_ack,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_otv & " as a_otv,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_otvtut & " as a_otvtut,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_perid & " as a_perid,"
                    SQL_TEXT = SQL_TEXT & " " & 0 & " as a_bloke,"
                    SQL_TEXT = SQL_TEXT & " " & 1 & " as a_kesin, "
                    SQL_TEXT = SQL_TEXT & " " & 50 & " as a_fattur,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Baslik.a_id & " as a_fatid,"
                    SQL_TEXT = SQL_TEXT & " N'" & SQL_METIN(Belge_Satirlari(SATIR).a_sbrm) & "' as a_sbrm,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_sbrmcrp & " as a_sbrmcrp,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_sbrmmik & " as a_sbrmmik,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_sbrmfiy & " as a_sbrmfiy,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_oivy & " as a_oivy,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_oivt & " as a_oivt,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_indirim & " as a_indirim,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_gsisko & " as a_gsisko,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_gsiskt & " as a_gsiskt,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_did & " as a_did,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_dtut & " as a_dtut,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_dkur & " as a_dkur,"
                    SQL_TEXT = SQL_TEXT & " " & Belge_Satirlari(SATIR).a_fatfiyat & " As a_fatfiyat, "
                    If Belge_Satirlari(SATIR).a_sube_id = 0 Then
                        SQL_TEXT = SQL_TEXT & "  Null As a_sube_id, "
                    Else
                        SQL_TEXT = SQL_TEXT & "  " & Belge_Satirlari(SATIR).a_sube_id & " as a_sube_id, "
                    End If

                    If Belge_Satirlari(SATIR).a_refsira = 0 Then
                        SQL_TEXT = SQL_TEXT & "  Null As a_refsira "
                    Else
                        SQL_TEXT = SQL_TEXT & "  " & Belge_Satirlari(SATIR).a_refsira & " as a_refsira "
                    End If
                    If SQL_KOS(SQL_TEXT) = True Then
                        ' The "G+" change on a_oplan_id depends only on this INSERT. The 'C' and
                        ' 'G' blocks run independently, so one side can succeed while the other
                        ' does not.
                        BG.depo_stok_miktar(Belge_Baslik.a_oplan_id, Belge_Satirlari(SATIR).a_stok_id, Belge_Satirlari(SATIR).a_mik, "G+")
                    End If

                End If
            Next

            ' The header id is returned once the header row exists, whether or not each line's
            ' rows and stock changes succeeded.
            Return Belge_Baslik.a_id
        Else
            Hata_text = "INSERT stkcdet"
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Doubles every apostrophe so the value can sit inside N'…' in the built SQL: it's becomes
    ''' it''s. No other character is changed.
    ''' </summary>
    Private Function SQL_METIN(ByVal Deger As String) As String
        Return Replace(Deger, "'", "''")
    End Function
    ''' <summary>
    ''' Adds a caller-built line. The header must already have Evrak_Turu set, otherwise MKUTU shows
    ''' a message and False is returned. STK.BUL must find Stok_Id, otherwise False is returned with
    ''' no message. The object itself is stored, so later calculations change the caller's instance.
    ''' </summary>
    Public Function Belge_Satir_Ekle(ByVal Sat As Belge_Detay) As Boolean
        If Belge_Baslik.Evrak_Turu = 0 Then MKUTU("Evrak Başlık Türü Belirtilmemiş.", "T", "Hata") : Return False

        Dim STK As New STOK_BILGI
        If STK.BUL(Sat.Stok_Id) = False Then Return False

        ' a_tur and a_id are copied from the header when the line is added. a_id is still 0 then,
        ' because only Belge_Ekle assigns it, and the detail INSERTs write their own literals for
        ' these columns.
        Sat.a_tur = Belge_Baslik.Evrak_Turu
        Sat.a_id = Belge_Baslik.Evrak_Id
        ' A unit quantity of 0 becomes 1, a blank unit becomes "Adet", and a blank description
        ' becomes the stock card's S02_adi. The property setters cut the unit to 30 characters and
        ' the description to 100.
        If Sat.Satir_Islem_Birim_Miktari = 0 Then Sat.Satir_Islem_Birim_Miktari = 1
        If Trim(Sat.Satir_Islem_Birimi) = "" Then Sat.Satir_Islem_Birimi = "Adet"
        If Sat.Satir_Aciklamasi = "" Then Sat.Satir_Aciklamasi = STK.SKART.S02_adi

        Belge_Satirlari.Add(Sat)
        Return True
    End Function
    ''' <summary>
    ''' Fills defaults on the header and on every line, recomputes each line through
    ''' Belge_Satir_Hesapla, then sums the line amounts into the header totals. It needs neither the
    ''' depot ids nor a_id, which lets Belge_Ekle call it before validating.
    ''' </summary>
    Public Sub Belge_Hesapla()
        Dim STK As New STOK_BILGI
        Dim SATIR As Long = 0
        Dim BR_TOP_KDV As Double
        Dim BR_TOP_ISK As Double
        Dim BR_TOP_TUT As Double
        Dim BR_TOP_OTV As Double
        Dim BR_TOP_OIV As Double

        ' Blank waybill and due dates take the header date. If a_tarih is also blank they stay
        ' blank, which is why Belge_Ekle fills a_tarih before calling this.
        If Belge_Baslik.a_irsaliyetar = "" Then Belge_Baslik.a_irsaliyetar = Belge_Baslik.a_tarih
        If Belge_Baslik.a_vadetarihi = "" Then Belge_Baslik.a_vadetarihi = Belge_Baslik.a_tarih

        For SATIR = 0 To Belge_Satirlari.Count - 1
            ' Every line's a_cari_id is overwritten with the header's; the line date and a_atar
            ' take the header date only when blank.
            Belge_Satirlari(SATIR).a_cari_id = Belge_Baslik.a_cari_id
            If Belge_Satirlari(SATIR).a_tarih = "" Then Belge_Satirlari(SATIR).a_tarih = Belge_Baslik.a_tarih
            If Belge_Satirlari(SATIR).a_atar = "" Then Belge_Satirlari(SATIR).a_atar = Belge_Baslik.a_tarih

            STK.BUL(Belge_Satirlari(SATIR).a_stok_id)
            ' A line whose a_mik is still 0, as Belge_Satir_Ekle leaves it since it sets only the
            ' unit quantity, skips this block on its first pass. Belge_Satir_Hesapla then derives
            ' a_mik from the unit fields (for example 3 × 1 = 3), so Belge_Ekle's own check sees
            ' 3.
            If Val(STK.SKART.S00_id) <> 0 And Belge_Satirlari(SATIR).a_mik <> 0 Then
                ' Without a currency id the rate is forced to 1. With a currency id and a rate of
                ' 0, a_dtut is set to 0 here, and Belge_Satir_Hesapla later raises the 0 rate to
                ' 1.
                If Belge_Satirlari(SATIR).a_did = 0 Then
                    Belge_Satirlari(SATIR).a_dkur = 1
                    Belge_Satirlari(SATIR).a_dtut = Belge_Satirlari(SATIR).a_tutar
                Else
                    If Belge_Satirlari(SATIR).a_dkur = 0 Then
                        Belge_Satirlari(SATIR).a_dtut = 0
                    Else
                        Belge_Satirlari(SATIR).a_dtut = Belge_Satirlari(SATIR).a_tutar / Belge_Satirlari(SATIR).a_dkur
                    End If
                End If
                ' A blank unit takes the stock card's S03_birim with multiplier 1 and copies the
                ' base figures. a_mik 5 at a_brmfiy 10 gives a_sbrmmik 5 and a_sbrmfiy 10, which
                ' Belge_Satir_Hesapla turns back into 5 × 1 and 10 / 1.
                If Belge_Satirlari(SATIR).a_sbrm = "" Then
                    Belge_Satirlari(SATIR).a_sbrm = STK.SKART.S03_birim
                    Belge_Satirlari(SATIR).a_sbrmcrp = 1
                    Belge_Satirlari(SATIR).a_sbrmmik = Belge_Satirlari(SATIR).a_mik
                    Belge_Satirlari(SATIR).a_sbrmfiy = Belge_Satirlari(SATIR).a_brmfiy
                End If

                ' a_sbrmcrp has no public setter, so lines built through the properties start with
                ' multiplier 0. Such a line gets multiplier 1, and its unit quantity and unit
                ' price are replaced by a_mik and a_brmfiy.
                If Belge_Satirlari(SATIR).a_sbrmcrp = 0 Then
                    Belge_Satirlari(SATIR).a_sbrmcrp = 1
                    Belge_Satirlari(SATIR).a_sbrmmik = Belge_Satirlari(SATIR).a_mik
                    Belge_Satirlari(SATIR).a_sbrmfiy = Belge_Satirlari(SATIR).a_brmfiy
                End If
                If Belge_Satirlari(SATIR).a_sbrmmik = 0 Then
                    Belge_Satirlari(SATIR).a_sbrmmik = Belge_Satirlari(SATIR).a_mik * Belge_Satirlari(SATIR).a_sbrmcrp
                    Belge_Satirlari(SATIR).a_sbrmfiy = Belge_Satirlari(SATIR).a_brmfiy / Belge_Satirlari(SATIR).a_sbrmcrp
                End If
                ' The line depot defaults to the header's a_ambar_id. Belge_Ekle writes the
                ' header's depot ids into the rows regardless of this field.
                If Belge_Satirlari(SATIR).a_ambar_id = 0 Then
                    Belge_Satirlari(SATIR).a_ambar_id = Belge_Baslik.a_ambar_id
                End If
            End If
            ' Runs for every line, including lines that failed the stock-card and quantity test
            ' above.
            Belge_Satir_Hesapla(SATIR)
        Next

        ' Header totals are sums over lines whose a_refsira is 0; a line referring to another row
        ' through a_refsira is left out. Two lines with a_tutar 212.4 and 50, both with a_refsira
        ' 0, give a_tuttop 262.4.
        BR_TOP_KDV = 0
        BR_TOP_ISK = 0
        BR_TOP_TUT = 0
        BR_TOP_OIV = 0
        BR_TOP_OTV = 0
        For SATIR = 0 To Belge_Satirlari.Count - 1
            If Belge_Satirlari(SATIR).a_refsira = 0 Then
                BR_TOP_KDV = BR_TOP_KDV + Belge_Satirlari(SATIR).a_kdvtut
                BR_TOP_ISK = BR_TOP_ISK + Belge_Satirlari(SATIR).a_isktut
                BR_TOP_TUT = BR_TOP_TUT + Belge_Satirlari(SATIR).a_tutar
                BR_TOP_OTV = BR_TOP_OTV + Belge_Satirlari(SATIR).a_otvtut
                BR_TOP_OIV = BR_TOP_OIV + Belge_Satirlari(SATIR).a_oivt

                Belge_Baslik.a_kdvtop = BR_TOP_KDV
                Belge_Baslik.a_isktop = BR_TOP_ISK
                Belge_Baslik.a_tuttop = BR_TOP_TUT
                Belge_Baslik.a_otvtop = BR_TOP_OTV
                Belge_Baslik.a_oivt = BR_TOP_OIV
            End If
        Next
    End Sub
    ''' <summary>
    ''' Recalculates one line from its unit quantity, unit price, discount rates, KDV, ÖTV and ÖİV rates
    ''' and exchange rate, and stores the amounts back on the line. SATIR is a zero-based index into
    ''' Belge_Satirlari.
    ''' </summary>
    Public Sub Belge_Satir_Hesapla(ByVal SATIR As Long)
        Dim BR_ANA_MIK As Double = 0
        Dim BR_ANA_BRMFIY As Double = 0
        Dim BR_ANA_TUTAR As Double = 0
        Dim BR_KDV As Double = 0
        Dim BR_KDV_TUT As Double = 0
        Dim BR_ISK As Double = 0
        Dim BR_ISK1 As Double = 0
        Dim BR_ISK2 As Double = 0
        Dim BR_ISK3 As Double = 0
        Dim BR_ISK4 As Double = 0
        Dim BR_ISK5 As Double = 0
        Dim BR_INDIRIM As Double = 0
        Dim BR_GIS_ISKORAN As Double = 0
        Dim BR_GIS_ISKTUT As Double = 0


        Dim BR_ISK_TUT As Double = 0
        Dim BR_SAT_KDV_TUT As Double = 0
        Dim BR_TUT As Double = 0
        Dim BR_SATIR_TUT As Double = 0
        Dim v_BR_TUTKDVHARIC As Double = 0
        Dim BR_TUTKDVHARIC_KISMI As Double = 0
        Dim BR_OTV As Double = 0
        Dim BR_OTV_TUT As Double = 0
        Dim BR_OIV As Double = 0
        Dim BR_OIV_TUT As Double = 0
        Dim SBRM As String = ""
        Dim BR_DKUR As Double = 0 : Dim BR_DTUT As Double = 0
        ' A multiplier and a rate of 0 are raised to 1 first, so the base-price division and the
        ' final a_dtut division below always have a non-zero divisor.
        If Belge_Satirlari(SATIR).a_sbrmcrp = 0 Then Belge_Satirlari(SATIR).a_sbrmcrp = 1
        If Belge_Satirlari(SATIR).a_dkur = 0 Then Belge_Satirlari(SATIR).a_dkur = 1


        ' The base quantity and base price are always rebuilt from the unit fields, overwriting
        ' any earlier a_mik and a_brmfiy. 2 units with multiplier 12 at unit price 60 give a_mik
        ' 24 and a_brmfiy 5.
        Belge_Satirlari(SATIR).a_mik = Belge_Satirlari(SATIR).a_sbrmmik * Belge_Satirlari(SATIR).a_sbrmcrp
        Belge_Satirlari(SATIR).a_brmfiy = Belge_Satirlari(SATIR).a_sbrmfiy / Belge_Satirlari(SATIR).a_sbrmcrp

        BR_DKUR = Belge_Satirlari(SATIR).a_dkur
        BR_DTUT = Belge_Satirlari(SATIR).a_dtut

        BR_ANA_MIK = Belge_Satirlari(SATIR).a_mik

        BR_ANA_BRMFIY = Belge_Satirlari(SATIR).a_brmfiy

        ' BR_SAT_KDV_TUT holds the KDV rate a_kdv, which is used as a percentage in the KDV step.
        ' The other rate variables also hold percentages, except BR_INDIRIM, which is an amount.
        BR_SAT_KDV_TUT = Belge_Satirlari(SATIR).a_kdv
        BR_ISK = Belge_Satirlari(SATIR).a_isk
        BR_ISK1 = Belge_Satirlari(SATIR).a_isk1
        BR_ISK2 = Belge_Satirlari(SATIR).a_isk2
        BR_ISK3 = Belge_Satirlari(SATIR).a_isk3
        BR_ISK4 = Belge_Satirlari(SATIR).a_isk4
        BR_ISK5 = Belge_Satirlari(SATIR).a_isk5
        BR_OTV = Belge_Satirlari(SATIR).a_otv
        BR_OIV = Belge_Satirlari(SATIR).a_oivy
        BR_INDIRIM = Belge_Satirlari(SATIR).a_indirim
        BR_GIS_ISKORAN = Belge_Satirlari(SATIR).a_gsisko
        BR_ANA_BRMFIY = BR_ANA_BRMFIY


        ' The gross amount is quantity times base price. v_BR_TUTKDVHARIC keeps the value from
        ' before the kurus call and later becomes the KDV base; BR_TUT, after kurus, feeds the
        ' discounts and ÖTV.
        BR_TUT = BR_ANA_MIK * BR_ANA_BRMFIY
        v_BR_TUTKDVHARIC = BR_TUT

        BR_TUT = kurus(BR_TUT, 2)

        ' With no a_indirim amount, a_isk is applied as a percentage. Otherwise the amount is
        ' turned into that percentage: gross 200 with a_indirim 30 gives BR_ISK 30 / 2 = 15 and a
        ' discount of 30. Then a_indirim is reset to 0 and a_isk is stored as 15, so the next
        ' calculation takes the percentage path with the same result.
        If BR_INDIRIM = 0 Then
            BR_ISK_TUT = BR_TUT / 100 * BR_ISK
            BR_ISK_TUT = kurus(BR_ISK_TUT, 2)
            BR_TUTKDVHARIC_KISMI = BR_TUT - BR_ISK_TUT
        Else
            If BR_TUT / 100 = 0 Then
                BR_ISK = 0
            Else
                BR_ISK = BR_INDIRIM / (BR_TUT / 100)
            End If
            BR_ISK_TUT = BR_TUT / 100 * BR_ISK
            BR_ISK_TUT = kurus(BR_ISK_TUT, 2)
            BR_TUTKDVHARIC_KISMI = BR_TUT - BR_ISK_TUT
            Belge_Satirlari(SATIR).a_indirim = 0
            Belge_Satirlari(SATIR).a_isk = BR_ISK
        End If
        ''''''''' iskonto hesabı
        BR_ISK_TUT = BR_ISK_TUT + BR_TUTKDVHARIC_KISMI / 100 * BR_ISK1
        ' This step and the four after it apply a_isk1 to a_isk5, each to what earlier discounts
        ' leave, with kurus applied to the running total each time. Gross 200 with a_isk 10 and
        ' a_isk1 10 gives 20, then 20 + 180 / 100 × 10 = 38, leaving 162.
        BR_ISK_TUT = kurus(BR_ISK_TUT, 2)
        BR_TUTKDVHARIC_KISMI = BR_TUT - BR_ISK_TUT

        BR_ISK_TUT = BR_ISK_TUT + BR_TUTKDVHARIC_KISMI / 100 * BR_ISK2
        BR_ISK_TUT = kurus(BR_ISK_TUT, 2)
        BR_TUTKDVHARIC_KISMI = BR_TUT - BR_ISK_TUT

        BR_ISK_TUT = BR_ISK_TUT + BR_TUTKDVHARIC_KISMI / 100 * BR_ISK3
        BR_ISK_TUT = kurus(BR_ISK_TUT, 2)
        BR_TUTKDVHARIC_KISMI = BR_TUT - BR_ISK_TUT

        BR_ISK_TUT = BR_ISK_TUT + BR_TUTKDVHARIC_KISMI / 100 * BR_ISK4
        BR_ISK_TUT = kurus(BR_ISK_TUT, 2)
        BR_TUTKDVHARIC_KISMI = BR_TUT - BR_ISK_TUT

        BR_ISK_TUT = BR_ISK_TUT + BR_TUTKDVHARIC_KISMI / 100 * BR_ISK5
        BR_ISK_TUT = kurus(BR_ISK_TUT, 2)
        BR_TUTKDVHARIC_KISMI = BR_TUT - BR_ISK_TUT

        ' The general rate a_gsisko applies to the remainder after all six line discounts: 162 at
        ' 5 gives 8.1. It is kept apart in a_gsiskt, and a_gsiskt is reset to 0 when the rate is
        ' 0.
        If BR_GIS_ISKORAN <> 0 Then
            BR_GIS_ISKTUT = BR_TUTKDVHARIC_KISMI / 100 * BR_GIS_ISKORAN
            BR_GIS_ISKTUT = kurus(BR_GIS_ISKTUT, 2)
            Belge_Satirlari(SATIR).a_gsiskt = BR_GIS_ISKTUT
        Else
            BR_GIS_ISKTUT = 0
            Belge_Satirlari(SATIR).a_gsiskt = BR_GIS_ISKTUT
        End If

        BR_TUTKDVHARIC_KISMI = BR_TUT - (BR_ISK_TUT + BR_GIS_ISKTUT)

        ' ÖTV and ÖİV are both charged on the amount after every discount: 200 − 38 − 8.1 = 153.9
        ' at an ÖTV of 10 gives 15.39.
        BR_OTV_TUT = ((BR_TUT - (BR_ISK_TUT + BR_GIS_ISKTUT)) / 100) * BR_OTV
        BR_OTV_TUT = kurus(BR_OTV_TUT, 2)

        BR_OIV_TUT = ((BR_TUT - (BR_ISK_TUT + BR_GIS_ISKTUT)) / 100) * BR_OIV
        BR_OIV_TUT = kurus(BR_OIV_TUT, 2)

        ' ÖTV is added both to the gross and to the KDV base, so KDV is charged on an amount that
        ' includes ÖTV. ÖİV is not added to either.
        BR_TUT = BR_TUT + BR_OTV_TUT
        v_BR_TUTKDVHARIC = v_BR_TUTKDVHARIC + BR_OTV_TUT

        ' KDV is the base (gross from before kurus, plus ÖTV) minus all discounts, taken as a
        ' percentage: (200 − 20) / 100 × 18 = 32.4 when there is no ÖTV or general discount.
        BR_KDV_TUT = ((v_BR_TUTKDVHARIC - (BR_ISK_TUT + BR_GIS_ISKTUT)) / 100) * BR_SAT_KDV_TUT

        BR_KDV_TUT = kurus(BR_KDV_TUT, 2)

        ' The line total is gross plus ÖTV, KDV and ÖİV, minus all discounts. a_mik 10 at a_brmfiy
        ' 20 with a_isk 10 and a_kdv 18, all other rates 0, gives 200 + 32.4 − 20 = 212.4.
        BR_SATIR_TUT = BR_TUT + BR_KDV_TUT + BR_OIV_TUT - (BR_ISK_TUT + BR_GIS_ISKTUT)

        Belge_Satirlari(SATIR).a_kdvtut = BR_KDV_TUT
        ' The stored discount amount includes the general discount, so a_isktut here and the
        ' header's a_isktop count both kinds together.
        Belge_Satirlari(SATIR).a_isktut = (BR_ISK_TUT + BR_GIS_ISKTUT)
        Belge_Satirlari(SATIR).a_tutar = BR_SATIR_TUT   ' TOPLAM SATIR TUTARI
        Belge_Satirlari(SATIR).a_otvtut = BR_OTV_TUT
        Belge_Satirlari(SATIR).a_oivt = BR_OIV_TUT

        ' The foreign-currency amount is the line total divided by the rate: 212.4 at rate 2 gives
        ' 106.2, and at the forced rate 1 it stays 212.4.
        Belge_Satirlari(SATIR).a_dtut = BR_SATIR_TUT / Belge_Satirlari(SATIR).a_dkur
        Belge_Satirlari(SATIR).a_dtut = kurus(Belge_Satirlari(SATIR).a_dtut, 2)
    End Sub
    ''' <summary>
    ''' Holds one stkhmas header. Belge_Ekle and Belge_Hesapla work on the Friend fields directly.
    ''' The public properties wrap those fields, cut strings with Mid to fixed lengths, and make the
    ''' computed or stamped values read-only.
    ''' </summary>
    Public Class Belge_Master

        Public ReadOnly Property Giris_Cikis() As String
            Get
                Return a_gc
            End Get
        End Property
        ''' <summary>
        ''' Belge_Satir_Ekle refuses lines while this is 0. Belge_Ekle later sets a_tur to 49
        ''' whatever the caller chose.
        ''' </summary>
        Public Property Evrak_Turu() As Long
            Get
                Return a_tur
            End Get
            Set(ByVal value As Long)
                a_tur = value
            End Set
        End Property
        ''' <summary>
        ''' a_id is assigned only by Belge_Ekle, so this is 0 until the document is written and then
        ''' equals Belge_Ekle's return value.
        ''' </summary>
        Public ReadOnly Property Evrak_Id() As Long
            Get
                Return a_id
            End Get
        End Property
        ''' <summary>
        ''' Mid(value, 1, 50) keeps at most the first 50 characters. The default a_kod built in
        ''' Belge_Ekle is assigned to the field directly and is not cut.
        ''' </summary>
        Public Property Islem_Nosu() As String
            Get
                Return a_kod
            End Get
            Set(ByVal value As String)
                a_kod = Mid(value, 1, 50)
            End Set
        End Property
        Public Property Belge_Nosu() As String
            Get
                Return a_bno
            End Get
            Set(ByVal value As String)
                a_bno = Mid(value, 1, 50)
            End Set
        End Property
        Public Property Irsaliye_Nosu() As String
            Get
                Return a_irsaliye
            End Get
            Set(ByVal value As String)
                a_irsaliye = Mid(value, 1, 50)
            End Set
        End Property
        Public Property Vade_Tarihi() As String
            Get
                Return a_vadetarihi
            End Get
            Set(ByVal value As String)
                a_vadetarihi = Mid(value, 1, 10)
            End Set
        End Property
        Public Property Irsaliye_Tarihi() As String
            Get
                Return a_irsaliyetar
            End Get
            Set(ByVal value As String)
                a_irsaliyetar = Mid(value, 1, 10)
            End Set
        End Property
        Public Property Fatura_Baglantisi() As Long
            Get
                Return a_fatbag
            End Get
            Set(ByVal value As Long)
                a_fatbag = value
            End Set
        End Property
        Public Property Aciklaması() As String
            Get
                Return a_ack
            End Get
            Set(ByVal value As String)
                a_ack = Mid(value, 1, 100)
            End Set
        End Property
        ''' <summary>
        ''' Dates are strings of at most 10 characters, passed through TTAR.TR2UK when written.
        ''' Belge_Ekle replaces a blank value with TTAR.b.
        ''' </summary>
        Public Property Tarihi() As String
            Get
                Return a_tarih
            End Get
            Set(ByVal value As String)
                a_tarih = Mid(value, 1, 10)
            End Set
        End Property
        Public Property Cari_Id() As Long
            Get
                Return a_cari_id
            End Get
            Set(ByVal value As Long)
                a_cari_id = value
            End Set
        End Property
        ''' <summary>
        ''' Must be non-zero for Belge_Ekle to proceed. It is written as a_ambar_id on the header
        ''' and on every 'C' row, and Belge_Sil reads it back for the "C-" reversal.
        ''' </summary>
        Public Property Cikis_Depo_Id() As Long
            Get
                Return a_ambar_id
            End Get
            Set(ByVal value As Long)
                a_ambar_id = value
            End Set
        End Property
        ''' <summary>
        ''' Must be non-zero for Belge_Ekle to proceed. It is written as a_oplan_id on the header
        ''' and as a_ambar_id on every 'G' row, and Belge_Sil reads it back for the "G-" reversal.
        ''' </summary>
        Public Property Giris_Depo_Id() As Long
            Get
                Return a_oplan_id
            End Get
            Set(ByVal value As Long)
                a_oplan_id = value
            End Set
        End Property
        Public Property Genel_Iskontosu() As Double
            Get
                Return a_giskonto
            End Get
            Set(ByVal value As Double)
                a_giskonto = value
            End Set
        End Property
        ''' <summary>
        ''' This and the other read-only totals are filled by Belge_Hesapla from the lines, not by
        ''' the caller.
        ''' </summary>
        Public ReadOnly Property Iskonto_Toplam_Tutari() As Double
            Get
                Return a_isktop
            End Get
        End Property
        Public ReadOnly Property Kdv_Toplam_Tutari() As Double
            Get
                Return a_kdvtop
            End Get
        End Property
        Public ReadOnly Property Ozel_Tuketim_Vergisi_Tutari() As Double
            Get
                Return a_otvtop
            End Get
        End Property
        Public ReadOnly Property Genel_Toplam() As Double
            Get
                Return a_tuttop
            End Get
        End Property
        Public ReadOnly Property Ekleyen_User_Id() As Long
            Get
                Return a_cuser
            End Get
        End Property
        Public ReadOnly Property Eklendigi_Tarih() As String
            Get
                Return a_cdate
            End Get
        End Property
        Public ReadOnly Property Eklendigi_Saat() As String
            Get
                Return a_ctime
            End Get
        End Property
        Public ReadOnly Property Guncelleyen_User_Id() As Long
            Get
                Return a_muser
            End Get
        End Property
        Public ReadOnly Property Guncelleme_Tarih() As String
            Get
                Return a_mdate
            End Get
        End Property
        Public ReadOnly Property Guncelleme_Saat() As String
            Get
                Return a_mtime
            End Get
        End Property
        Public ReadOnly Property Bloke() As Long
            Get
                Return a_bloke
            End Get
        End Property
        Public ReadOnly Property Kesin() As Long
            Get
                Return a_kesin
            End Get
        End Property
        Public Property Cikti_Turu() As String
            Get
                Return a_ciktur
            End Get
            Set(ByVal value As String)
                a_ciktur = Mid(value, 1, 20)
            End Set
        End Property
        Public Property Fatura_Cari_Adi() As String
            Get
                Return a_fcari
            End Get
            Set(ByVal value As String)
                a_fcari = Mid(value, 1, 50)
            End Set
        End Property
        Public Property Fatura_Cari_AdresSat1() As String
            Get
                Return a_fadres1
            End Get
            Set(ByVal value As String)
                a_fadres1 = Mid(value, 1, 50)
            End Set
        End Property
        Public Property Fatura_Cari_AdresSat2() As String
            Get
                Return a_fadres2
            End Get
            Set(ByVal value As String)
                a_fadres2 = Mid(value, 1, 50)
            End Set
        End Property
        Public Property Fatura_Cari_VergiNo() As String
            Get
                Return a_fvno
            End Get
            Set(ByVal value As String)
                a_fvno = Mid(value, 1, 50)
            End Set
        End Property
        Public Property Fatura_Cari_VergiDairesi() As String
            Get
                Return a_fvda
            End Get
            Set(ByVal value As String)
                a_fvda = Mid(value, 1, 50)
            End Set
        End Property
        ''' <summary>
        ''' Kept to a single character.
        ''' </summary>
        Public Property Acik_Kapali() As String
            Get
                Return a_ka
            End Get
            Set(ByVal value As String)
                a_ka = Mid(value, 1, 1)
            End Set
        End Property
        Public Property Personel_Id() As Long
            Get
                Return a_personel
            End Get
            Set(ByVal value As Long)
                a_personel = value
            End Set
        End Property
        Public ReadOnly Property Muhasebe_Fis_Turu() As Long
            Get
                Return mf_tur
            End Get
        End Property
        Public ReadOnly Property Muhasebe_Fis_Id() As Long
            Get
                Return mf_id
            End Get
        End Property
        Public Property Fatura_Grup_Turu() As Long
            Get
                Return a_fattur
            End Get
            Set(ByVal value As Long)
                a_fattur = value
            End Set
        End Property
        Public Property Kapama_Turu() As Long
            Get
                Return a_katur
            End Get
            Set(ByVal value As Long)
                a_katur = value
            End Set
        End Property
        Public Property Kapama_Yeri() As Long
            Get
                Return a_kayer
            End Get
            Set(ByVal value As Long)
                a_kayer = value
            End Set
        End Property
        Public Property Kapama_Taksit_Sayisi() As Long
            Get
                Return a_taksay
            End Get
            Set(ByVal value As Long)
                a_taksay = value
            End Set
        End Property
        Public Property Komisyon_Tutari() As Double
            Get
                Return a_komtut
            End Get
            Set(ByVal value As Double)
                a_komtut = value
            End Set
        End Property
        Public Property Puan_Kapama_Turu() As Long
            Get
                Return a_dkatur
            End Get
            Set(ByVal value As Long)
                a_dkatur = value
            End Set
        End Property
        Public Property Puan_Kapama_Yeri() As Long
            Get
                Return a_dkayer
            End Get
            Set(ByVal value As Long)
                a_dkayer = value
            End Set
        End Property
        Public Property Puan_Kapama_Taksit_Sayisi() As Long
            Get
                Return a_dtaksay
            End Get
            Set(ByVal value As Long)
                a_dtaksay = value
            End Set
        End Property
        Public ReadOnly Property Hareket_Puani() As Double
            Get
                Return a_harpuan
            End Get
        End Property
        Public Property Kdv_Tevkifat_Orani() As Double
            Get
                Return a_kdvtevora
            End Get
            Set(ByVal value As Double)
                a_kdvtevora = value
            End Set
        End Property
        Public ReadOnly Property Kdv_Tevkifat_Tuari() As Double
            Get
                Return a_kdvtevtut
            End Get
        End Property
        Public ReadOnly Property Yazdirma_Sayisi() As Long
            Get
                Return a_yazsay
            End Get
        End Property
        Public ReadOnly Property Indirim_Toplam_Tutari() As Double
            Get
                Return a_indirtop
            End Get
        End Property
        Public ReadOnly Property Masraf_Toplam_Tutari() As Double
            Get
                Return a_masraftop
            End Get
        End Property
        Public ReadOnly Property Kdv_Yuvarlama_Tutari() As Double
            Get
                Return a_kdvyuv
            End Get
        End Property
        Public Property Islem_Yeri() As String
            Get
                Return a_yer
            End Get
            Set(ByVal value As String)
                a_yer = Mid(value, 1, 50)
            End Set
        End Property
        Public Property Islem_Yeri_Id() As Long
            Get
                Return a_yerid
            End Get
            Set(ByVal value As Long)
                a_yerid = value
            End Set
        End Property
        Public Property Islem_Yeri_Tur() As Long
            Get
                Return a_yertur
            End Get
            Set(ByVal value As Long)
                a_yertur = value
            End Set
        End Property
        ''' <summary>
        ''' Belge_Hesapla replaces a_oivt with the sum of the lines' a_oivt amounts, so when any
        ''' line has a_refsira 0, a value set here is not what Belge_Ekle writes.
        ''' </summary>
        Public Property Ozel_Iletisim_Vergi_Orani() As Double
            Get
                Return a_oivt
            End Get
            Set(ByVal value As Double)
                a_oivt = value
            End Set
        End Property
        Public Property Adres_Id() As Long
            Get
                Return a_adresid
            End Get
            Set(ByVal value As Long)
                a_adresid = value
            End Set
        End Property
        Public Property Siparis_Nosu() As String
            Get
                Return a_sipno
            End Get
            Set(ByVal value As String)
                a_sipno = Mid(value, 1, 50)
            End Set
        End Property
        Public Property Doviz_Id() As Long
            Get
                Return a_did
            End Get
            Set(ByVal value As Long)
                a_did = value
            End Set
        End Property
        Public ReadOnly Property Doviz_Tutari() As Double
            Get
                Return a_dtut
            End Get
        End Property
        Public Property Doviz_Kuru() As Double
            Get
                Return a_dkur
            End Get
            Set(ByVal value As Double)
                a_dkur = value
            End Set
        End Property
        Public ReadOnly Property Kalem_Iskonto_Tutari() As Double
            Get
                Return a_kalisktop
            End Get
        End Property
        ''' <summary>
        ''' A value of 0 is written to stkhmas as NULL.
        ''' </summary>
        Public Property Sube_Id() As Long
            Get
                Return a_sube_id
            End Get
            Set(ByVal value As Long)
                a_sube_id = value
            End Set
        End Property
        Public Property Vardiya_Id() As Long
            Get
                Return a_var_id
            End Get
            Set(ByVal value As Long)
                a_var_id = value
            End Set
        End Property
        Public Property Fiyat_Listesi_Id() As Long
            Get
                Return a_fl_id
            End Get
            Set(ByVal value As Long)
                a_fl_id = value
            End Set
        End Property
        ''' <summary>
        ''' These fields are read and written directly by X_DepoTransfer, bypassing the property
        ''' setters and their Mid length limits.
        ''' </summary>
        Friend a_gc As String = ""
        Friend a_tur As Long = 0
        Friend a_id As Long = 0
        Friend a_kod As String = ""
        Friend a_bno As String = ""
        Friend a_irsaliye As String = ""
        Friend a_vadetarihi As String = ""
        Friend a_irsaliyetar As String = ""
        Friend a_fatbag As Long = 0
        Friend a_ack As String = ""
        Friend a_tarih As String = ""
        Friend a_cari_id As Long = 0
        Friend a_ambar_id As Long = 0
        Friend a_oplan_id As Long = 0
        Friend a_giskonto As Double = 0
        Friend a_isktop As Double = 0
        Friend a_kdvtop As Double = 0
        Friend a_otvtop As Double = 0
        Friend a_tuttop As Double = 0
        Friend a_cuser As Long = 0
        Friend a_cdate As String = ""
        Friend a_ctime As String = ""
        Friend a_muser As Long = 0
        Friend a_mdate As String = ""
        Friend a_mtime As String = ""
        Friend a_bloke As Long = 0
        Friend a_kesin As Long = 0
        Friend a_ciktur As String = ""
        Friend a_fcari As String = ""
        Friend a_fadres1 As String = ""
        Friend a_fadres2 As String = ""
        Friend a_fvno As String = ""
        Friend a_fvda As String = ""
        Friend a_ka As String = ""
        Friend a_personel As Long = 0
        Friend mf_tur As Long = 0
        Friend mf_id As Long = 0
        Friend a_fattur As Long = 0
        Friend a_katur As Long = 0
        Friend a_kayer As Long = 0
        Friend a_taksay As Long = 0
        Friend a_komtut As Double = 0
        Friend a_dkatur As Long = 0
        Friend a_dkayer As Long = 0
        Friend a_dtaksay As Long = 0
        Friend a_harpuan As Double = 0
        Friend a_kdvtevora As Double = 0
        Friend a_kdvtevtut As Double = 0
        Friend a_yazsay As Long = 0
        Friend a_indirtop As Double = 0
        Friend a_masraftop As Double = 0
        Friend a_kdvyuv As Double = 0
        Friend a_yer As String = ""
        Friend a_yerid As Long = 0
        Friend a_yertur As Long = 0
        Friend a_oivt As Double = 0
        Friend a_adresid As Long = 0
        Friend a_sipno As String = ""
        Friend a_did As Long = 0
        Friend a_dtut As Double = 0
        Friend a_dkur As Double = 0
        Friend a_kalisktop As Double = 0
        Friend a_sube_id As Long = 0
        Friend a_var_id As Long = 0
        Friend a_fl_id As Long = 0

        ''' <summary>
        ''' Resets every field to "" or 0. Belge_Ekle then applies its date, code and
        ''' document-number defaults afresh.
        ''' </summary>
        Friend Sub Temizle()
            a_gc = ""
            a_tur = 0
            a_id = 0
            a_kod = ""
            a_bno = ""
            a_irsaliye = ""
            a_vadetarihi = ""
            a_irsaliyetar = ""
            a_fatbag = 0
            a_ack = ""
            a_tarih = ""
            a_cari_id = 0
            a_ambar_id = 0
            a_oplan_id = 0
            a_giskonto = 0
            a_isktop = 0
            a_kdvtop = 0
            a_otvtop = 0
            a_tuttop = 0
            a_cuser = 0
            a_cdate = ""
            a_ctime = ""
            a_muser = 0
            a_mdate = ""
            a_mtime = ""
            a_bloke = 0
            a_kesin = 0
            a_ciktur = ""
            a_fcari = ""
            a_fadres1 = ""
            a_fadres2 = ""
            a_fvno = ""
            a_fvda = ""
            a_ka = ""
            a_personel = 0
            mf_tur = 0
            mf_id = 0
            a_fattur = 0
            a_katur = 0
            a_kayer = 0
            a_taksay = 0
            a_komtut = 0
            a_dkatur = 0
            a_dkayer = 0
            a_dtaksay = 0
            a_harpuan = 0
            a_kdvtevora = 0
            a_kdvtevtut = 0
            a_yazsay = 0
            a_indirtop = 0
            a_masraftop = 0
            a_kdvyuv = 0
            a_yer = ""
            a_yerid = 0
            a_yertur = 0
            a_oivt = 0
            a_adresid = 0
            a_sipno = ""
            a_did = 0
            a_dtut = 0
            a_dkur = 0
            a_kalisktop = 0
            a_sube_id = 0
            a_var_id = 0
            a_fl_id = 0
        End Sub
    End Class
    ''' <summary>
    ''' Holds one transfer line, whose values are written to both the 'C' row and the 'G' row. The
    ''' amount properties are read-only because Belge_Satir_Hesapla derives them from the unit
    ''' quantity, unit price, rates and currency fields.
    ''' </summary>
    Public Class Belge_Detay
        Public Property Siparis_Turu() As Long
            Get
                Return x_sip_tur
            End Get
            Set(ByVal value As Long)
                x_sip_tur = value
            End Set
        End Property
        Public Property Siparis_Id() As Long
            Get
                Return x_sip_id
            End Get
            Set(ByVal value As Long)
                x_sip_id = value
            End Set
        End Property
        Public Property Siparis_Sira() As Long
            Get
                Return x_sip_sira
            End Get
            Set(ByVal value As Long)
                x_sip_sira = value
            End Set
        End Property

        Public ReadOnly Property X_SATIR_STATU() As Long
            Get
                Return x_statu
            End Get
        End Property

        Public ReadOnly Property Giris_Cikis() As String
            Get
                Return a_gc
            End Get
        End Property
        Public ReadOnly Property Evrak_Turu() As Long
            Get
                Return a_tur
            End Get
        End Property
        Public ReadOnly Property Evrak_Id() As Long
            Get
                Return a_id
            End Get
        End Property
        Public ReadOnly Property Satir_Sirasi() As Long
            Get
                Return a_sira
            End Get
        End Property
        Public ReadOnly Property Tarihi() As String
            Get
                Return a_tarih
            End Get
        End Property
        Public ReadOnly Property Cari_Id() As Long
            Get
                Return a_cari_id
            End Get
        End Property
        ''' <summary>
        ''' Looked up by Belge_Satir_Ekle, Belge_Hesapla and Belge_Ekle. A line whose lookup leaves
        ''' S00_id at 0 is not written.
        ''' </summary>
        Public Property Stok_Id() As Long
            Get
                Return a_stok_id
            End Get
            Set(ByVal value As Long)
                a_stok_id = value
            End Set
        End Property
        Public Property Depo_Id() As Long
            Get
                Return a_ambar_id
            End Get
            Set(ByVal value As Long)
                a_ambar_id = value
            End Set
        End Property
        ''' <summary>
        ''' Derived: Belge_Satir_Hesapla sets a_mik to a_sbrmmik × a_sbrmcrp, and Belge_Ekle skips
        ''' the line when the result is 0.
        ''' </summary>
        Public ReadOnly Property Satir_Ana_Miktar() As Double
            Get
                Return a_mik
            End Get
        End Property
        Public ReadOnly Property Satir_Ana_Birim_Fiyati() As Double
            Get
                Return a_brmfiy
            End Get
        End Property

        Public Property Satir_Kdv_Orani() As Double
            Get
                Return a_kdv
            End Get
            Set(ByVal value As Double)
                a_kdv = value
            End Set
        End Property
        Public ReadOnly Property Satir_Kdv_Tutari() As Double
            Get
                Return a_kdvtut
            End Get
        End Property
        ''' <summary>
        ''' The numbering runs one ahead of the field: _1 maps to a_isk, _2 to a_isk1, and so on up
        ''' to _6 on a_isk5. Belge_Satir_Hesapla applies them in that order, each to the amount left
        ''' after the earlier ones.
        ''' </summary>
        Public Property Satir_Iskonto_1_Oran() As Double
            Get
                Return a_isk
            End Get
            Set(ByVal value As Double)
                a_isk = value
            End Set
        End Property
        Public Property Satir_Iskonto_2_Oran() As Double
            Get
                Return a_isk1
            End Get
            Set(ByVal value As Double)
                a_isk1 = value
            End Set
        End Property
        Public Property Satir_Iskonto_3_Oran() As Double
            Get
                Return a_isk2
            End Get
            Set(ByVal value As Double)
                a_isk2 = value
            End Set
        End Property
        Public ReadOnly Property Satir_Iskonto_Tutari() As Double
            Get
                Return a_isktut
            End Get
        End Property
        Public Property Satir_Ozel_Tuketim_Vergisi_Orani() As Double
            Get
                Return a_otv
            End Get
            Set(ByVal value As Double)
                a_otv = value
            End Set
        End Property
        Public ReadOnly Property Satir_Ozel_Tuketim_Vergisi_Tutari() As Double
            Get
                Return a_otvtut
            End Get
        End Property
        Public ReadOnly Property Satir_Tutari() As Double
            Get
                Return a_tutar
            End Get
        End Property
        Public Property Satir_Aciklamasi() As String
            Get
                Return a_ack
            End Get
            Set(ByVal value As String)
                a_ack = Mid(value, 1, 100)
            End Set
        End Property
        Public Property Satir_Durumu() As String
            Get
                Return a_durum
            End Get
            Set(ByVal value As String)
                a_durum = Mid(value, 1, 30)
            End Set
        End Property
        Public Property Satir_Personel_Id() As Long
            Get
                Return a_perid
            End Get
            Set(ByVal value As Long)
                a_perid = value
            End Set
        End Property
        Public Property Satir_Durum_Tarihi() As String
            Get
                Return a_atar
            End Get
            Set(ByVal value As String)
                a_atar = Mid(value, 1, 10)
            End Set
        End Property
        Public ReadOnly Property Bloke() As Long
            Get
                Return a_bloke
            End Get
        End Property
        Public ReadOnly Property Kesin() As Long
            Get
                Return a_kesin
            End Get
        End Property
        Public Property Satir_Doviz_Id() As Long
            Get
                Return a_did
            End Get
            Set(ByVal value As Long)
                a_did = value
            End Set
        End Property
        Public ReadOnly Property Satir_Doviz_Tutari() As Double
            Get
                Return a_dtut
            End Get
        End Property
        Public Property Satir_Doviz_Kuru() As Double
            Get
                Return a_dkur
            End Get
            Set(ByVal value As Double)
                a_dkur = value
            End Set
        End Property
        ''' <summary>
        ''' This is an amount, not a rate. Belge_Satir_Hesapla converts a non-zero value into the
        ''' first discount rate a_isk and then resets it to 0.
        ''' </summary>
        Public ReadOnly Property Satir_Indirim_Tutari() As Double
            Get
                Return a_indirim
            End Get
        End Property
        Public ReadOnly Property Satir_Masraf_Tutar() As Double
            Get
                Return a_masraf
            End Get
        End Property
        Public Property Satir_Iskonto_4_Oran() As Double
            Get
                Return a_isk3
            End Get
            Set(ByVal value As Double)
                a_isk3 = value
            End Set
        End Property
        Public Property Satir_Iskonto_5_Oran() As Double
            Get
                Return a_isk4
            End Get
            Set(ByVal value As Double)
                a_isk4 = value
            End Set
        End Property
        Public Property Satir_Iskonto_6_Oran() As Double
            Get
                Return a_isk5
            End Get
            Set(ByVal value As Double)
                a_isk5 = value
            End Set
        End Property
        Public Property Masref_Merkezi() As Long
            Get
                Return a_masmer
            End Get
            Set(ByVal value As Long)
                a_masmer = value
            End Set
        End Property
        Public Property Masref_Yeri() As Long
            Get
                Return a_masyer
            End Get
            Set(ByVal value As Long)
                a_masyer = value
            End Set
        End Property
        Public Property Fatura_Fiyat() As Double
            Get
                Return a_fatfiyat
            End Get
            Set(ByVal value As Double)
                a_fatfiyat = value
            End Set
        End Property
        Public Property Fatura_Cikti() As String
            Get
                Return a_fateh
            End Get
            Set(ByVal value As String)
                a_fateh = Mid(value, 1, 5)
            End Set
        End Property
        Public ReadOnly Property Bagli_Fatura_Turu() As Long
            Get
                Return a_fattur
            End Get
        End Property
        Public ReadOnly Property Bagli_Fatura_Id() As Long
            Get
                Return a_fatid
            End Get
        End Property
        Public Property Satir_Islem_Birimi() As String
            Get
                Return a_sbrm
            End Get
            Set(ByVal value As String)
                a_sbrm = Mid(value, 1, 30)
            End Set
        End Property
        ''' <summary>
        ''' Starts at 0 because it has no setter. Belge_Hesapla or Belge_Satir_Hesapla raises it to
        ''' 1, and it multiplies the unit quantity into a_mik.
        ''' </summary>
        Public ReadOnly Property Satir_Islem_Birim_Carpani() As Double
            Get
                Return a_sbrmcrp
            End Get
        End Property
        ''' <summary>
        ''' The main quantity input. With multiplier 1 it becomes a_mik unchanged; Belge_Satir_Ekle
        ''' defaults it to 1.
        ''' </summary>
        Public Property Satir_Islem_Birim_Miktari() As Double
            Get
                Return a_sbrmmik
            End Get
            Set(ByVal value As Double)
                a_sbrmmik = value
            End Set
        End Property
        Public Property Satir_Islem_Birim_Fiyati() As Double
            Get
                Return a_sbrmfiy
            End Get
            Set(ByVal value As Double)
                a_sbrmfiy = value
            End Set
        End Property
        Public Property Satir_Ozel_Iletisim_Vergi_Orani() As Double
            Get
                Return a_oivy
            End Get
            Set(ByVal value As Double)
                a_oivy = value
            End Set
        End Property
        Public ReadOnly Property Satir_Ozel_Iletisim_Vergi_Tutari() As Double
            Get
                Return a_oivt
            End Get
        End Property
        ''' <summary>
        ''' Applied after all six line discount rates, on the amount they leave.
        ''' </summary>
        Public Property Satir_Genel_İskonto_Orani() As Double
            Get
                Return a_gsisko
            End Get
            Set(ByVal value As Double)
                a_gsisko = value
            End Set
        End Property
        ''' <summary>
        ''' Recomputed from a_gsisko on every calculation, so a value set here is replaced.
        ''' </summary>
        Public Property Satir_Genel_İskonto_Tutari() As Double
            Get
                Return a_gsiskt
            End Get
            Set(ByVal value As Double)
                a_gsiskt = value
            End Set
        End Property
        ''' <summary>
        ''' A non-zero a_refsira keeps the line out of the header totals and is written to both
        ''' detail rows; 0 is written as NULL.
        ''' </summary>
        Public ReadOnly Property Satir_Bagli_Satir_Id() As Long
            Get
                Return a_refsira
            End Get
        End Property
        Public ReadOnly Property Satir_Sube_Id() As Long
            Get
                Return a_sube_id
            End Get
        End Property

        ''' <summary>
        ''' These fields mirror stkhdet columns and are set directly by X_DepoTransfer during
        ''' calculation and insertion.
        ''' </summary>
        Friend a_gc As String = ""
        Friend a_tur As Long = 0
        Friend a_id As Long = 0
        Friend a_sira As Long = 0
        Friend a_tarih As String = ""
        Friend a_cari_id As Long = 0
        Friend a_stok_id As Long = 0
        Friend a_ambar_id As Long = 0
        Friend a_mik As Double = 0
        Friend a_brmfiy As Double = 0
        Friend a_kdv As Double = 0
        Friend a_kdvtut As Double = 0
        Friend a_isk As Double = 0
        Friend a_isk1 As Double = 0
        Friend a_isk2 As Double = 0
        Friend a_isktut As Double = 0
        Friend a_otv As Double = 0
        Friend a_otvtut As Double = 0
        Friend a_tutar As Double = 0
        Friend a_ack As String = ""
        Friend a_durum As String = ""
        Friend a_perid As Long = 0
        Friend a_atar As String = ""
        Friend a_bloke As Long = 0
        Friend a_kesin As Long = 0
        Friend a_did As Long = 0
        Friend a_dtut As Double = 0
        Friend a_dkur As Double = 0
        Friend a_indirim As Double = 0
        Friend a_masraf As Double = 0
        Friend a_isk3 As Double = 0
        Friend a_isk4 As Double = 0
        Friend a_isk5 As Double = 0
        Friend a_masmer As Long = 0
        Friend a_masyer As Long = 0
        Friend a_fatfiyat As Double = 0
        Friend a_fateh As String = ""
        Friend a_fattur As Long = 0
        Friend a_fatid As Long = 0
        Friend a_sbrm As String = ""
        Friend a_sbrmcrp As Double = 0
        Friend a_sbrmmik As Double = 0
        Friend a_sbrmfiy As Double = 0
        Friend a_oivy As Double = 0
        Friend a_oivt As Double = 0
        Friend a_gsisko As Double = 0
        Friend a_gsiskt As Double = 0
        Friend a_refsira As Long = 0
        Friend a_sube_id As Long = 0
        Friend x_statu As Long = 0
        Friend x_sip_tur As Long = 0
        Friend x_sip_id As Long = 0
        Friend x_sip_sira As Long = 0
    End Class
    ''' <summary>
    ''' Removes a transfer by its type 49 id, reversing each line's stock changes before the header
    ''' row is deleted. It returns False only when no 'C' type 49 header exists for the id;
    ''' otherwise it returns True whatever the DELETE results are.
    ''' </summary>
    Public Function Belge_Sil(ByVal Tur_49_Id As Long) As Boolean
        Dim SQL_TEXT As String = ""
        Dim SATIR As Long = 0
        Dim dt1 As New DataTable
        Dim dt2 As New DataTable

        SQL_TEXT = ""
        SQL_TEXT = "SELECT a_gc, a_tur, a_id, a_ambar_id, a_oplan_id"
        SQL_TEXT = SQL_TEXT & " FROM " & KUL.tper & "stkhmas"
        SQL_TEXT = SQL_TEXT & " WHERE (a_gc = N'C') AND (a_tur = 49) AND (a_id = " & Tur_49_Id & ")"
        dt1 = SQL_TABLO_2005(B_SQL, SQL_TEXT, "T", False, False, False, False)
        If dt1.Rows.Count = 0 Then
            Return False
        End If

        ' Lines are found from the 'C' rows only. Each row's a_sira then reaches the paired 'G'
        ' type 50 row, so a 'G' row with no 'C' partner is not visited.
        SQL_TEXT = "SELECT a_gc, a_tur, a_id, a_sira, a_stok_id, a_ambar_id, a_mik"
        SQL_TEXT = SQL_TEXT & " FROM " & KUL.tper & "stkhdet"
        SQL_TEXT = SQL_TEXT & " WHERE (a_gc = N'C') AND (a_tur = 49) AND (a_id = " & Tur_49_Id & ")"
        dt2 = SQL_TABLO_2005(B_SQL, SQL_TEXT, "T", False, False, False, False)

        For SATIR = 0 To dt2.Rows.Count - 1

            SQL_TEXT = ""
            SQL_TEXT = "DELETE "
            SQL_TEXT = SQL_TEXT & " FROM " & KUL.tper & "stkhdet"
            SQL_TEXT = SQL_TEXT & " WHERE a_gc = N'C' and a_tur = 49 and a_id = " & Tur_49_Id & " and a_sira = " & NULN(dt2, SATIR, "a_sira") & ""
            If SQL_KOS(SQL_TEXT) = True Then
                ' "C-" is applied on the header's a_ambar_id only when this DELETE succeeds, using
                ' the quantity read before the row was removed.
                BG.depo_stok_miktar(NULN(dt1, 0, "a_ambar_id"), NULN(dt2, SATIR, "a_stok_id"), NULD(dt2, SATIR, "a_mik"), "C-")
            End If

            SQL_TEXT = ""
            SQL_TEXT = "DELETE "
            SQL_TEXT = SQL_TEXT & " FROM " & KUL.tper & "stkhdet"
            SQL_TEXT = SQL_TEXT & " WHERE a_gc = N'G' and a_tur = 50 and a_id = " & Tur_49_Id & " and a_sira = " & NULN(dt2, SATIR, "a_sira") & ""
            If SQL_KOS(SQL_TEXT) = True Then
                ' The 'G' reversal uses the header's a_oplan_id and the a_mik read from the 'C'
                ' row, which is the same quantity Belge_Ekle writes to both rows.
                BG.depo_stok_miktar(NULN(dt1, 0, "a_oplan_id"), NULN(dt2, SATIR, "a_stok_id"), NULD(dt2, SATIR, "a_mik"), "G-")
            End If
        Next

        SQL_TEXT = ""
        ' The header is deleted last, after all of its lines; the result of this DELETE does not
        ' affect the return value.
        SQL_TEXT = "DELETE "
        SQL_TEXT = SQL_TEXT & " FROM " & KUL.tper & "stkhmas"
        SQL_TEXT = SQL_TEXT & " WHERE a_gc = N'C' and a_tur = 49 and a_id = " & Tur_49_Id & ""
        If SQL_KOS(SQL_TEXT) = True Then
        End If
        Return True
    End Function
End Class
