Partial Public Class X_Fatura

    ''' <summary>
    ''' Writes the invoice held in Fatura_Baslik and Fatura_Satirlari to the database and returns
    ''' the new Fatura_Baslik.a_id, or 0 on any stop. On a stop, Hata_text is set on most paths. The
    ''' type code a_tur picks one of two table pairs: stkcmas/stkcdet with a_gc "C", or
    ''' stkgmas/stkgdet with a_gc "G". Each statement is built as a string and run through SQL_KOS.
    ''' Fatura_Baslik is changed in place (a_id, a_gc, a_efat, defaults, tax totals), so the caller
    ''' sees those values after the call even when it returns 0.
    ''' </summary>
    Public Function Fatura_Ekle() As Long
        Dim SqlCumle As String = ""
        Dim k As Long
        ' Created once and reused for every row lookup in the loops below. BUL is called again on
        ' each iteration before SKART is read.
        Dim StokBil As New bririrex.STOK_BILGI
        k = 0
        ' Fatura_Hesapla runs before anything else. The zeroing on a_yurtdisi = 1 just below
        ' therefore comes after it, and the zeroed totals are what get written to the header.
        Fatura_Hesapla()

        ' Only the header tax totals are cleared here. The per-row a_kdvtut, a_otvtut and a_oivt
        ' in Fatura_Satirlari are left as they are and are written unchanged.
        If Fatura_Baslik.a_yurtdisi = 1 Then
            Fatura_Baslik.a_kdvtevora = 0
            Fatura_Baslik.a_kdvtevtut = 0
            Fatura_Baslik.a_kdvtop = 0
            Fatura_Baslik.a_kdvyuv = 0
            Fatura_Baslik.a_otvtop = 0
            Fatura_Baslik.a_oivt = 0
        End If

        ' a_efat comes from EFatura_Kontrol only for type codes 10, 11 and 13, and is forced to 0
        ' for every other code. This runs before the empty-date default is applied further down,
        ' so EFatura_Kontrol sees a_tarih exactly as the caller left it, possibly empty.
        Select Case Fatura_Baslik.a_tur
            Case Is = 10, 11, 13
                Fatura_Baslik.a_efat = EFatura_Kontrol(Fatura_Baslik.a_tarih, Fatura_Baslik.a_cari_id)
            Case Else
                Fatura_Baslik.a_efat = 0
        End Select

        ' Each code in this first list leads to the stkcmas/stkcdet tables. The inner Select
        ' covers every code of this Case, split between two numbering sources, so a_id is always
        ' assigned before it is used below.
        Select Case Fatura_Baslik.a_tur
            Case Is = 10, 11, 12, 13, 14, 16, 40, 41, 42, 70, 75, 96
                Fatura_Baslik.a_gc = "C"
                Select Case Fatura_Baslik.a_tur
                    Case Is = 10, 11, 12, 13, 14, 16, 70, 75
                        Fatura_Baslik.a_id = TSAY.MAX_FIS_SCFAT(Fatura_Baslik.a_tur, 1)
                    Case Is = 40, 41, 42, 96
                        Fatura_Baslik.a_id = TSAY.MAX_FIS_SCIRS(Fatura_Baslik.a_tur, 1)
                End Select
                ' The default code joins the numeric value of KUL.KOD with the new id. For
                ' example, with KUL.KOD "7" and a_id 125, a_kod becomes "7-125". It must run after
                ' a_id is assigned and before a_bno, which copies it.
                If Fatura_Baslik.a_kod = "" Then Fatura_Baslik.a_kod = Val(KUL.KOD) & "-" & Fatura_Baslik.a_id
                If Fatura_Baslik.a_bno = "" Then Fatura_Baslik.a_bno = Fatura_Baslik.a_kod
                ' An empty date falls back to TTAR.BUGUN_TR. Every date written below then goes
                ' through TTAR.TR2UK, so this default must be in the form that TR2UK accepts.
                If Fatura_Baslik.a_tarih = "" Then Fatura_Baslik.a_tarih = TTAR.BUGUN_TR

                ' This check comes after a_id, a_kod and a_bno have already been set on
                ' Fatura_Baslik. A rejected header therefore leaves those fields filled in, but no
                ' SQL has run yet.
                If Fatura_Baslik.a_cari_id = 0 Then
                    Hata_text = "Cari Seçilmemiş.  (Fatura_Baslik.a_cari_id = 0)"
                    Return 0
                End If

                ' Only the header warehouse falls back to KUL.ID_DEPO. Each row is written with
                ' its own a_ambar_id, with no fallback.
                If Fatura_Baslik.a_ambar_id = 0 Then
                    If KUL.ID_DEPO <> 0 Then
                        Fatura_Baslik.a_ambar_id = KUL.ID_DEPO
                    Else
                        Hata_text = "Depo Seçilmemiş.  (Fatura_Baslik.a_ambar_id = 0)"
                        Return 0
                    End If
                End If

                SqlCumle = ""
                ' KUL.tper is prefixed to every table name in this method. The statement is INSERT
                ' ... SELECT over literal values, each one aliased with its column name. The
                ' column list and the select list must stay in the same order, so a new column has
                ' to be added at the same position in both.
                SqlCumle = "INSERT INTO " & KUL.tper & "stkcmas"
                SqlCumle = SqlCumle & " (a_tur, a_id, a_fl_id, a_kod, a_bno, a_ack, a_adresid, a_tarih, a_cari_id, a_ambar_id, a_giskonto, a_isktop, a_kdvtop, a_tuttop,"
                SqlCumle = SqlCumle & "  a_cuser, a_cdate, a_ctime, a_muser, a_mdate, a_mtime, a_bloke, a_kesin, a_fcari, a_fadres1, a_fadres2, a_fvno, a_fvda, a_ka, "
                SqlCumle = SqlCumle & " a_irsaliye, a_irsaliyetar, a_vadetarihi, a_fattur, a_katur, a_kayer, a_taksay, a_dkatur, a_dkayer, a_dtaksay, a_harpuan, a_kdvtevora, "
                SqlCumle = SqlCumle & " a_kdvtevtut, a_otvtop, a_kdvyuv, a_oivt, a_sube_id, a_did, a_dkur, a_dtut, a_efat, a_yurtdisi) "
                SqlCumle = SqlCumle & " Select "
                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_tur & " as a_tur,"
                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_id & " as a_id,"
                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_fl_id & " as a_fl_id,"
                ' Text values are wrapped as N'...' with each single quote doubled, so a'b is sent
                ' as N'a''b'. Numeric fields are concatenated bare, so their string form must
                ' already be a valid SQL literal.
                SqlCumle = SqlCumle & " N'" & Replace(Fatura_Baslik.a_kod, "'", "''") & "' as a_kod,"
                SqlCumle = SqlCumle & " N'" & Replace(Fatura_Baslik.a_bno, "'", "''") & "' as a_bno,"
                SqlCumle = SqlCumle & " N'" & Replace(Fatura_Baslik.a_ack, "'", "''") & "' as a_ack,"
                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_adresid & " as a_adresid,"
                SqlCumle = SqlCumle & " N'" & Replace(TTAR.TR2UK(Fatura_Baslik.a_tarih), "'", "''") & "' as a_tarih,"
                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_cari_id & " as a_cari_id,"
                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_ambar_id & " as a_ambar_id,"
                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_giskonto & " as a_giskonto,"
                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_isktop & " as a_isktop,"
                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_kdvtop & " as a_kdvtop,"
                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_tuttop & " as a_tuttop,"
                ' The creating and modifying user and stamps are filled from the same sources, so
                ' on insert a_cuser equals a_muser and a_cdate/a_ctime equal a_mdate/a_mtime. Only
                ' the date parts go through TTAR.TR2UK; the times are written as ToShortTimeString
                ' returns them.
                SqlCumle = SqlCumle & " " & Val(KUL.KOD) & " as a_cuser,"
                SqlCumle = SqlCumle & " N'" & TTAR.TR2UK(DateTime.Now.ToShortDateString) & "' as a_cdate,"
                SqlCumle = SqlCumle & " N'" & DateTime.Now.ToShortTimeString & "' as a_ctime,"
                SqlCumle = SqlCumle & " " & Val(KUL.KOD) & " as a_muser,"
                SqlCumle = SqlCumle & " N'" & TTAR.TR2UK(DateTime.Now.ToShortDateString) & "' as a_mdate,"
                SqlCumle = SqlCumle & " N'" & DateTime.Now.ToShortTimeString & "' as a_mtime,"
                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_bloke & " as a_bloke,"
                ' a_kesin is always inserted as 0, whatever value Fatura_Baslik holds for it.
                SqlCumle = SqlCumle & " 0 as a_kesin,"
                SqlCumle = SqlCumle & " N'" & Replace(Fatura_Baslik.a_fcari, "'", "''") & "' as a_fcari,"
                SqlCumle = SqlCumle & " N'" & Replace(Fatura_Baslik.a_fadres1, "'", "''") & "' as a_fadres1,"
                SqlCumle = SqlCumle & " N'" & Replace(Fatura_Baslik.a_fadres2, "'", "''") & "' as a_fadres2,"
                SqlCumle = SqlCumle & " N'" & Replace(Fatura_Baslik.a_fvno, "'", "''") & "' as a_fvno,"
                SqlCumle = SqlCumle & " N'" & Replace(Fatura_Baslik.a_fvda, "'", "''") & "' as a_fvda,"
                SqlCumle = SqlCumle & " N'" & Replace(Fatura_Baslik.a_ka, "'", "''") & "' as a_ka,"
                SqlCumle = SqlCumle & " N'" & Replace(Fatura_Baslik.a_irsaliye, "'", "''") & "' as a_irsaliye,"
                SqlCumle = SqlCumle & " N'" & Replace(TTAR.TR2UK(Fatura_Baslik.a_irsaliyetar), "'", "''") & "' as a_irsaliyetar,"
                SqlCumle = SqlCumle & " N'" & Replace(TTAR.TR2UK(Fatura_Baslik.a_vadetarihi), "'", "''") & "' as a_vadetarihi,"
                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_fattur & " as a_fattur,"
                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_katur & " as a_katur,"
                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_kayer & " as a_kayer,"
                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_taksay & " as a_taksay,"
                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_dkatur & " as a_dkatur,"
                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_dkayer & " as a_dkayer,"
                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_dtaksay & " as a_dtaksay,"
                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_harpuan & " as a_harpuan,"
                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_kdvtevora & " as a_kdvtevora,"
                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_kdvtevtut & " as a_kdvtevtut,"
                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_otvtop & " as a_otvtop,"
                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_kdvyuv & " as a_kdvyuv,"
                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_oivt & " as a_oivt,"
                ' A zero a_sube_id is written as SQL NULL, not 0. The row inserts below apply the
                ' same rule using the header's a_sube_id.
                If Fatura_Baslik.a_sube_id = 0 Then
                    SqlCumle = SqlCumle & "  Null As a_sube_id, "
                Else
                    SqlCumle = SqlCumle & "  " & Fatura_Baslik.a_sube_id & " as a_sube_id, "

                End If
                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_did & " as a_did,"
                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_dkur & " as a_dkur,"
                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_dtut & " as a_dtut,"
                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_efat & " as a_efat,"
                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_yurtdisi & " as a_yurtdisi"

                ' SQL_KOS returns a Boolean that gates the next step. Here it gets only the
                ' statement, while the sipbag and sipdet calls further down also pass False as a
                ' second argument.
                If SQL_KOS(SqlCumle) Then
                    ' With an empty Fatura_Satirlari the bound is -1, so the loop body never runs.
                    ' Only the header is written, and a_id is returned.
                    For k = 0 To Fatura_Satirlari.Count - 1
                        StokBil.BUL(Fatura_Satirlari(k).a_stok_id)

                        ' A row is skipped when the stock lookup gives a zero S00_id or when the
                        ' quantity is zero. The skipped row still uses up its value of k, so
                        ' numbering has gaps. For example, with three rows where the second is
                        ' skipped, the written rows get a_sira 1 and 3.
                        If Val(StokBil.SKART.S00_id) <> 0 And Fatura_Satirlari(k).a_mik <> 0 Then
                            SqlCumle = ""
                            SqlCumle = "INSERT INTO " & KUL.tper & "stkcdet"
                            SqlCumle = SqlCumle & " (a_tur, a_id, a_sira, a_sirano, a_tarih, a_cari_id, a_stok_id, a_ambar_id, a_mik, a_brmfiy, a_kdv, a_kdvtut, a_isk, a_isk1, a_isk2, a_isk3, a_isk4, a_isk5, a_isktut, a_tutar, a_ack, a_otv, a_otvtut, a_perid, a_bloke, a_kesin, a_fattur, a_fatid, a_sbrm, a_sbrmcrp, a_sbrmmik, a_sbrmfiy,  "
                            SqlCumle = SqlCumle & "  a_oivy, a_oivt, a_indirim, a_gsisko, a_gsiskt, a_did, a_dtut, a_dkur, a_fatfiyat, a_sube_id, a_refsira, a_asorti_mik, a_asorti_id, a_barkod)"
                            SqlCumle = SqlCumle & " Select "
                            SqlCumle = SqlCumle & " " & Fatura_Baslik.a_tur & " as a_tur,"
                            SqlCumle = SqlCumle & " " & Fatura_Baslik.a_id & " as a_id,"
                            ' a_sira is the row's position in Fatura_Satirlari plus one. The
                            ' sipbag link below reuses the same k + 1 as a_fissira, which ties the
                            ' link to this row.
                            SqlCumle = SqlCumle & " " & k + 1 & " as a_sira,"

                            ' A caller-supplied a_sirano is kept. A zero a_sirano falls back to
                            ' the same k + 1 as a_sira.
                            If Fatura_Satirlari(k).a_sirano <> 0 Then
                                SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_sirano & " as a_sirano,"
                            Else
                                SqlCumle = SqlCumle & " " & k + 1 & " as a_sirano,"
                            End If

                            ' Every row takes the date and a_cari_id from the header, after the
                            ' defaults above have been applied, rather than from the row itself.
                            SqlCumle = SqlCumle & " N'" & Replace(TTAR.TR2UK(Fatura_Baslik.a_tarih), "'", "''") & "' as a_tarih,"
                            SqlCumle = SqlCumle & " " & Fatura_Baslik.a_cari_id & " as a_cari_id,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_stok_id & " as a_stok_id,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_ambar_id & " as a_ambar_id,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_mik & " as a_mik,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_brmfiy & " as a_brmfiy,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_kdv & " as a_kdv,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_kdvtut & " as a_kdvtut,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_isk & " as a_isk,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_isk1 & " as a_isk1,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_isk2 & " as a_isk2,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_isk3 & " as a_isk3,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_isk4 & " as a_isk4,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_isk5 & " as a_isk5,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_isktut & " as a_isktut,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_tutar & " as a_tutar,"
                            SqlCumle = SqlCumle & " N'" & Replace(Fatura_Satirlari(k).a_ack, "'", "''") & "' as a_ack,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_otv & " as a_otv,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_otvtut & " as a_otvtut,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_perid & " as a_perid,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_bloke & " as a_bloke,"
                            ' a_kesin is always inserted as 0 for each row as well.
                            SqlCumle = SqlCumle & " 0 as a_kesin, "
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_fattur & " as a_fattur,"

                            ' A zero a_fatid falls back to the id just assigned to this header. A
                            ' non-zero value is kept as the caller set it.
                            If Fatura_Satirlari(k).a_fatid <> 0 Then
                                SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_fatid & " as a_fatid,"
                            Else
                                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_id & " as a_fatid,"
                            End If

                            SqlCumle = SqlCumle & " N'" & Replace(Fatura_Satirlari(k).a_sbrm, "'", "''") & "' as a_sbrm,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_sbrmcrp & " as a_sbrmcrp,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_sbrmmik & " as a_sbrmmik,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_sbrmfiy & " as a_sbrmfiy,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_oivy & " as a_oivy,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_oivt & " as a_oivt,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_indirim & " as a_indirim,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_gsisko & " as a_gsisko,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_gsiskt & " as a_gsiskt,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_did & " as a_did,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_dtut & " as a_dtut,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_dkur & " as a_dkur,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_fatfiyat & " As a_fatfiyat, "

                            If Fatura_Baslik.a_sube_id = 0 Then
                                SqlCumle = SqlCumle & "  Null As a_sube_id, "
                            Else
                                SqlCumle = SqlCumle & "  " & Fatura_Baslik.a_sube_id & " as a_sube_id, "
                            End If

                            ' As with a_sube_id, a zero a_refsira becomes SQL NULL.
                            If Fatura_Satirlari(k).a_refsira = 0 Then
                                SqlCumle = SqlCumle & "  Null As a_refsira ,"
                            Else
                                SqlCumle = SqlCumle & "  " & Fatura_Satirlari(k).a_refsira & " as a_refsira ,"
                            End If

                            SqlCumle = SqlCumle & "  " & Fatura_Satirlari(k).a_asorti_mik & " as a_asorti_mik ,"
                            SqlCumle = SqlCumle & "  " & Fatura_Satirlari(k).a_asorti_id & " as a_asorti_id ,"
                            SqlCumle = SqlCumle & "  N'" & Replace(Fatura_Satirlari(k).a_barkod, "'", "''") & "' as a_barkod "

                            ' The order link and the order quantity update run only after the row
                            ' insert succeeds, and only for rows whose Siparis_Turu is non-zero.
                            ' Rows with Siparis_Turu 0 go straight to the next iteration.
                            If SQL_KOS(SqlCumle) Then
                                If Fatura_Satirlari(k).Siparis_Turu <> 0 Then
                                    SqlCumle = ""
                                    ' This statement uses VALUES instead of INSERT ... SELECT. It
                                    ' pairs the order key (Siparis_Turu, Siparis_Id, Siparis_Sira)
                                    ' with this row's key (a_tur, a_id, k + 1).
                                    SqlCumle = "INSERT INTO " & KUL.tper & "sipbag (a_siptur, a_sipid, a_sipsira, a_fistur, a_fisid, a_fissira)"
                                    SqlCumle = SqlCumle & " VALUES "
                                    SqlCumle = SqlCumle & " ( "
                                    SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).Siparis_Turu & ", "
                                    SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).Siparis_Id & ", "
                                    SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).Siparis_Sira & ", "
                                    SqlCumle = SqlCumle & " " & Fatura_Baslik.a_tur & ", "
                                    SqlCumle = SqlCumle & " " & Fatura_Baslik.a_id & ", "
                                    SqlCumle = SqlCumle & " " & k + 1 & " "
                                    SqlCumle = SqlCumle & " ) "
                                    ' Each statement goes through its own SQL_KOS call, and
                                    ' nothing in this method undoes earlier ones. A stop here
                                    ' leaves the header, the earlier rows and this row already
                                    ' written.
                                    If Not SQL_KOS(SqlCumle, False) Then
                                        Hata_text = "INSERT sipbag"
                                        Return 0
                                    End If

                                    SqlCumle = ""
                                    ' The matching order row's a_kapamik is raised by this row's
                                    ' quantity. For example, 4 already recorded plus an a_mik of 6
                                    ' gives 10. The row is matched on a_tur, a_id and a_sira taken
                                    ' from Siparis_Turu, Siparis_Id and Siparis_Sira.
                                    SqlCumle = "Update " & KUL.tper & "sipdet"
                                    SqlCumle = SqlCumle & " SET a_kapamik = a_kapamik + " & Fatura_Satirlari(k).a_mik
                                    SqlCumle = SqlCumle & " WHERE "
                                    SqlCumle = SqlCumle & " (a_tur = " & Fatura_Satirlari(k).Siparis_Turu & ") "
                                    SqlCumle = SqlCumle & " AND (a_id = " & Fatura_Satirlari(k).Siparis_Id & ") "
                                    SqlCumle = SqlCumle & " AND (a_sira = " & Fatura_Satirlari(k).Siparis_Sira & ")"
                                    ' As with the sipbag insert, a stop here happens after the
                                    ' link row was written, and the link is not removed.
                                    If Not SQL_KOS(SqlCumle, False) Then
                                        Hata_text = "UPDATE sipdet"
                                        Return 0
                                    End If
                                End If
                            Else
                                Hata_text = "INSERT stkcdet"
                                Return 0
                            End If

                        End If
                    Next

                    ' Reached only when every non-skipped row, and every order link and update,
                    ' succeeded. The id returned is the one assigned to Fatura_Baslik.a_id above.
                    Return Fatura_Baslik.a_id
                Else
                    ' Reached when the header insert fails. No rows have been attempted at this
                    ' point.
                    Hata_text = "INSERT stkcdet"
                    Return 0
                End If
            ' The second list leads to the stkgmas/stkgdet tables with a_gc "G". It follows the
            ' same sequence as the first branch: number, defaults, checks, header insert, then one
            ' insert per row with optional order linking.
            Case Is = 17, 18, 19, 20, 21, 22, 43, 44, 54, 69, 71, 87, 88
                Fatura_Baslik.a_gc = "G"
                Select Case Fatura_Baslik.a_tur
                    Case Is = 17, 18, 19, 20, 21, 22, 54, 71, 87, 88
                        ' As in the first branch, the inner Select covers every code of this Case.
                        ' Codes 43, 44 and 69 take their number from MAX_FIS_SGIRS, and the rest
                        ' from MAX_FIS_SGFAT.
                        Fatura_Baslik.a_id = TSAY.MAX_FIS_SGFAT(Fatura_Baslik.a_tur, 1)
                    Case Is = 43, 44, 69
                        Fatura_Baslik.a_id = TSAY.MAX_FIS_SGIRS(Fatura_Baslik.a_tur, 1)
                End Select

                ' The same default applies here: numeric KUL.KOD, a dash, then the new id. a_bno
                ' then copies it if empty, so these two steps must stay in this order.
                If Fatura_Baslik.a_kod = "" Then Fatura_Baslik.a_kod = Val(KUL.KOD) & "-" & Fatura_Baslik.a_id

                If Fatura_Baslik.a_bno = "" Then Fatura_Baslik.a_bno = Fatura_Baslik.a_kod
                If Fatura_Baslik.a_tarih = "" Then Fatura_Baslik.a_tarih = TTAR.BUGUN_TR

                ' Both checks run after numbering, so on either early return Fatura_Baslik.a_id
                ' already holds the assigned number.
                If Fatura_Baslik.a_cari_id = 0 Then
                    Hata_text = "Cari Seçilmemiş.  (Fatura_Baslik.a_cari_id = 0)"
                    Return 0
                End If

                If Fatura_Baslik.a_ambar_id = 0 Then
                    If KUL.ID_DEPO <> 0 Then
                        Fatura_Baslik.a_ambar_id = KUL.ID_DEPO
                    Else
                        Hata_text = "Depo Seçilmemiş.  (Fatura_Baslik.a_ambar_id = 0)"
                        Return 0
                    End If
                End If

                SqlCumle = ""
                ' The header goes to stkgmas with the same column list and the same
                ' alias-per-value layout as stkcmas. A column added to one table's insert has to
                ' be added to the other's separately.
                SqlCumle = "INSERT INTO " & KUL.tper & "stkgmas"

                SqlCumle = SqlCumle & " (a_tur, a_id, a_fl_id, a_kod, a_bno, a_ack, a_adresid, a_tarih, a_cari_id, a_ambar_id, a_giskonto, a_isktop, a_kdvtop, a_tuttop, "
                SqlCumle = SqlCumle & " a_cuser, a_cdate, a_ctime, a_muser, a_mdate, a_mtime, a_bloke, a_kesin, a_fcari, a_fadres1, a_fadres2, a_fvno, a_fvda, a_ka, "
                SqlCumle = SqlCumle & " a_irsaliye, a_irsaliyetar, a_vadetarihi, a_fattur, a_katur, a_kayer, a_taksay, a_dkatur, a_dkayer, a_dtaksay, a_harpuan, "
                SqlCumle = SqlCumle & " a_kdvtevora, a_kdvtevtut, a_otvtop, a_kdvyuv, a_oivt, a_sube_id, a_did, a_dkur, a_dtut, a_efat, a_yurtdisi) "
                SqlCumle = SqlCumle & " Select "

                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_tur & " as a_tur,"
                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_id & " as a_id,"
                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_fl_id & " as a_fl_id,"
                SqlCumle = SqlCumle & " N'" & Replace(Fatura_Baslik.a_kod, "'", "''") & "' as a_kod,"
                SqlCumle = SqlCumle & " N'" & Replace(Fatura_Baslik.a_bno, "'", "''") & "' as a_bno,"
                SqlCumle = SqlCumle & " N'" & Replace(Fatura_Baslik.a_ack, "'", "''") & "' as a_ack,"
                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_adresid & " as a_adresid,"
                SqlCumle = SqlCumle & " N'" & Replace(TTAR.TR2UK(Fatura_Baslik.a_tarih), "'", "''") & "' as a_tarih,"
                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_cari_id & " as a_cari_id,"


                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_ambar_id & " as a_ambar_id,"
                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_giskonto & " as a_giskonto,"

                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_isktop & " as a_isktop,"
                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_kdvtop & " as a_kdvtop,"
                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_tuttop & " as a_tuttop,"

                ' Creation and modification stamps are again identical on insert, with only the
                ' dates passed through TTAR.TR2UK.
                SqlCumle = SqlCumle & " " & Val(KUL.KOD) & " as a_cuser,"
                SqlCumle = SqlCumle & " N'" & TTAR.TR2UK(DateTime.Now.ToShortDateString) & "' as a_cdate,"
                SqlCumle = SqlCumle & " N'" & DateTime.Now.ToShortTimeString & "' as a_ctime,"
                SqlCumle = SqlCumle & " " & Val(KUL.KOD) & " as a_muser,"
                SqlCumle = SqlCumle & " N'" & TTAR.TR2UK(DateTime.Now.ToShortDateString) & "' as a_mdate,"
                SqlCumle = SqlCumle & " N'" & DateTime.Now.ToShortTimeString & "' as a_mtime,"


                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_bloke & " as a_bloke,"
                SqlCumle = SqlCumle & " 0 as a_kesin,"
                SqlCumle = SqlCumle & " N'" & Replace(Fatura_Baslik.a_fcari, "'", "''") & "' as a_fcari,"
                SqlCumle = SqlCumle & " N'" & Replace(Fatura_Baslik.a_fadres1, "'", "''") & "' as a_fadres1,"
                SqlCumle = SqlCumle & " N'" & Replace(Fatura_Baslik.a_fadres2, "'", "''") & "' as a_fadres2,"
                SqlCumle = SqlCumle & " N'" & Replace(Fatura_Baslik.a_fvno, "'", "''") & "' as a_fvno,"
                SqlCumle = SqlCumle & " N'" & Replace(Fatura_Baslik.a_fvda, "'", "''") & "' as a_fvda,"
                SqlCumle = SqlCumle & " N'" & Replace(Fatura_Baslik.a_ka, "'", "''") & "' as a_ka,"

                SqlCumle = SqlCumle & " N'" & Replace(Fatura_Baslik.a_irsaliye, "'", "''") & "' as a_irsaliye,"
                SqlCumle = SqlCumle & " N'" & Replace(TTAR.TR2UK(Fatura_Baslik.a_irsaliyetar), "'", "''") & "' as a_irsaliyetar,"
                SqlCumle = SqlCumle & " N'" & Replace(TTAR.TR2UK(Fatura_Baslik.a_vadetarihi), "'", "''") & "' as a_vadetarihi,"

                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_fattur & " as a_fattur,"
                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_katur & " as a_katur,"
                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_kayer & " as a_kayer,"
                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_taksay & " as a_taksay,"
                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_dkatur & " as a_dkatur,"
                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_dkayer & " as a_dkayer,"
                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_dtaksay & " as a_dtaksay,"
                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_harpuan & " as a_harpuan,"
                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_kdvtevora & " as a_kdvtevora,"
                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_kdvtevtut & " as a_kdvtevtut,"

                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_otvtop & " as a_otvtop,"
                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_kdvyuv & " as a_kdvyuv,"
                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_oivt & " as a_oivt,"

                ' A zero branch id is again written as NULL, both here and in every row below.
                If Fatura_Baslik.a_sube_id = 0 Then
                    SqlCumle = SqlCumle & "  Null As a_sube_id, "
                Else
                    SqlCumle = SqlCumle & "  " & Fatura_Baslik.a_sube_id & " as a_sube_id, "
                End If

                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_did & " as a_did,"
                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_dkur & " as a_dkur,"
                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_dtut & " as a_dtut,"

                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_efat & " as a_efat,"
                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_yurtdisi & " as a_yurtdisi"

                ' On success the rows are written to stkgdet. A failed header insert drops to the
                ' Else below, which returns 0 before any row is tried.
                If SQL_KOS(SqlCumle) Then
                    For k = 0 To Fatura_Satirlari.Count - 1
                        StokBil.BUL(Fatura_Satirlari(k).a_stok_id)

                        ' The same skip rule applies: a zero stock id from the lookup, or a zero
                        ' quantity, skips the row without stopping the loop. a_sira still follows
                        ' k, so gaps appear where rows are skipped.
                        If Val(StokBil.SKART.S00_id) <> 0 And Fatura_Satirlari(k).a_mik <> 0 Then
                            SqlCumle = ""
                            SqlCumle = "INSERT INTO " & KUL.tper & "stkgdet"
                            SqlCumle = SqlCumle & " (a_tur, a_id, a_sira, a_sirano, a_tarih, a_cari_id, a_stok_id, a_ambar_id, a_mik, a_brmfiy, a_kdv, a_kdvtut, a_isk, a_isk1, a_isk2, a_isk3, a_isk4, a_isk5, a_isktut, a_tutar, a_ack, a_otv, a_otvtut, a_perid, a_bloke, a_kesin, a_fattur, a_fatid, a_sbrm, a_sbrmcrp, a_sbrmmik, a_sbrmfiy,  "
                            SqlCumle = SqlCumle & "  a_oivy, a_oivt, a_indirim, a_gsisko, a_gsiskt, a_did, a_dtut, a_dkur, a_fatfiyat, a_sube_id, a_refsira, a_asorti_mik, a_asorti_id, a_barkod)"

                            SqlCumle = SqlCumle & " Select "

                            SqlCumle = SqlCumle & " " & Fatura_Baslik.a_tur & " as a_tur,"
                            SqlCumle = SqlCumle & " " & Fatura_Baslik.a_id & " as a_id,"
                            ' a_sira is k + 1, and the sipbag a_fisid/a_fissira pair below is
                            ' built from the same header a_id and k + 1.
                            SqlCumle = SqlCumle & " " & k + 1 & " as a_sira,"

                            If Fatura_Satirlari(k).a_sirano <> 0 Then
                                SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_sirano & " as a_sirano,"
                            Else
                                SqlCumle = SqlCumle & " " & k + 1 & " as a_sirano,"
                            End If

                            SqlCumle = SqlCumle & " N'" & Replace(TTAR.TR2UK(Fatura_Baslik.a_tarih), "'", "''") & "' as a_tarih,"
                            SqlCumle = SqlCumle & " " & Fatura_Baslik.a_cari_id & " as a_cari_id,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_stok_id & " as a_stok_id,"

                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_ambar_id & " as a_ambar_id,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_mik & " as a_mik,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_brmfiy & " as a_brmfiy,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_kdv & " as a_kdv,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_kdvtut & " as a_kdvtut,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_isk & " as a_isk,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_isk1 & " as a_isk1,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_isk2 & " as a_isk2,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_isk3 & " as a_isk3,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_isk4 & " as a_isk4,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_isk5 & " as a_isk5,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_isktut & " as a_isktut,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_tutar & " as a_tutar,"
                            SqlCumle = SqlCumle & " N'" & Replace(Fatura_Satirlari(k).a_ack, "'", "''") & "' as a_ack,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_otv & " as a_otv,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_otvtut & " as a_otvtut,"

                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_perid & " as a_perid,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_bloke & " as a_bloke,"
                            SqlCumle = SqlCumle & " 0 as a_kesin, "
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_fattur & " as a_fattur,"

                            ' A zero a_fatid again falls back to the header's newly assigned a_id.
                            If Fatura_Satirlari(k).a_fatid <> 0 Then
                                SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_fatid & " as a_fatid,"
                            Else
                                SqlCumle = SqlCumle & " " & Fatura_Baslik.a_id & " as a_fatid,"
                            End If

                            SqlCumle = SqlCumle & " N'" & Replace(Fatura_Satirlari(k).a_sbrm, "'", "''") & "' as a_sbrm,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_sbrmcrp & " as a_sbrmcrp,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_sbrmmik & " as a_sbrmmik,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_sbrmfiy & " as a_sbrmfiy,"

                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_oivy & " as a_oivy,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_oivt & " as a_oivt,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_indirim & " as a_indirim,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_gsisko & " as a_gsisko,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_gsiskt & " as a_gsiskt,"

                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_did & " as a_did,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_dtut & " as a_dtut,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_dkur & " as a_dkur,"
                            SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).a_fatfiyat & " As a_fatfiyat, "

                            If Fatura_Baslik.a_sube_id = 0 Then
                                SqlCumle = SqlCumle & "  Null As a_sube_id, "
                            Else
                                SqlCumle = SqlCumle & "  " & Fatura_Baslik.a_sube_id & " as a_sube_id, "
                            End If

                            ' A zero a_refsira is again written as NULL instead of 0.
                            If Fatura_Satirlari(k).a_refsira = 0 Then
                                SqlCumle = SqlCumle & "  Null As a_refsira ,"
                            Else
                                SqlCumle = SqlCumle & "  " & Fatura_Satirlari(k).a_refsira & " as a_refsira ,"
                            End If

                            SqlCumle = SqlCumle & "  " & Fatura_Satirlari(k).a_asorti_mik & " as a_asorti_mik ,"
                            SqlCumle = SqlCumle & "  " & Fatura_Satirlari(k).a_asorti_id & " as a_asorti_id ,"
                            SqlCumle = SqlCumle & "  N'" & Replace(Fatura_Satirlari(k).a_barkod, "'", "''") & "' as a_barkod "


                            ' Order linking runs only after this stkgdet insert succeeds and only
                            ' for rows with a non-zero Siparis_Turu.
                            If SQL_KOS(SqlCumle) Then

                                If Fatura_Satirlari(k).Siparis_Turu <> 0 Then
                                    SqlCumle = ""
                                    ' Same link layout as the first branch: the order type, id and
                                    ' line on one side, this header's type, id and row position on
                                    ' the other.
                                    SqlCumle = "INSERT INTO " & KUL.tper & "sipbag (a_siptur, a_sipid, a_sipsira, a_fistur, a_fisid, a_fissira)"
                                    SqlCumle = SqlCumle & " VALUES "
                                    SqlCumle = SqlCumle & " ( "
                                    SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).Siparis_Turu & ", "
                                    SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).Siparis_Id & ", "
                                    SqlCumle = SqlCumle & " " & Fatura_Satirlari(k).Siparis_Sira & ", "
                                    SqlCumle = SqlCumle & " " & Fatura_Baslik.a_tur & ", "
                                    SqlCumle = SqlCumle & " " & Fatura_Baslik.a_id & ", "
                                    SqlCumle = SqlCumle & " " & k + 1 & " "
                                    SqlCumle = SqlCumle & " ) "
                                    If Not SQL_KOS(SqlCumle, False) Then
                                        Hata_text = "INSERT sipbag"
                                        Return 0
                                    End If

                                    SqlCumle = ""
                                    ' The matching sipdet row's a_kapamik grows by this row's
                                    ' a_mik, just as in the first branch. For example, 2 plus an
                                    ' a_mik of 3 gives 5.
                                    SqlCumle = "Update " & KUL.tper & "sipdet"
                                    SqlCumle = SqlCumle & " SET a_kapamik = a_kapamik + " & Fatura_Satirlari(k).a_mik
                                    SqlCumle = SqlCumle & " WHERE "
                                    SqlCumle = SqlCumle & " (a_tur = " & Fatura_Satirlari(k).Siparis_Turu & ") "
                                    SqlCumle = SqlCumle & " AND (a_id = " & Fatura_Satirlari(k).Siparis_Id & ") "
                                    SqlCumle = SqlCumle & " AND (a_sira = " & Fatura_Satirlari(k).Siparis_Sira & ")"
                                    If Not SQL_KOS(SqlCumle, False) Then
                                        Hata_text = "UPDATE sipdet"
                                        Return 0
                                    End If
                                End If
                            Else
                                ' A failed row insert stops the loop here. Rows already written
                                ' and their order updates stay in place.
                                Hata_text = "INSERT stkgdet"
                                Return 0
                            End If
                        End If
                    Next
                    ' Reached when all rows are processed. The return value is the number assigned
                    ' from MAX_FIS_SGFAT or MAX_FIS_SGIRS.
                    Return Fatura_Baslik.a_id
                Else
                    ' A failed stkgmas insert returns 0 from here, with no rows attempted.
                    Return 0
                End If
        End Select

        ' A type code in neither list skips both branches and returns 0 here. Only the a_yurtdisi
        ' zeroing and the a_efat assignment have been applied to Fatura_Baslik by then.
        Return 0
    End Function

End Class
