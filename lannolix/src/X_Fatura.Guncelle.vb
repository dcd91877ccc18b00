Partial Public Class X_Fatura
    ''' <summary>
    ''' Saves the document held in memory (header Fatura_Baslik, rows Fatura_Satirlari) over its
    ''' stored record. It refuses a document that is unselected or approved, calls Fatura_Hesapla,
    ''' sets a_efat, then picks a table pair by a_tur: stkcmas/stkcdet or stkgmas/stkgdet. The
    ''' header UPDATE runs first, and rows are written only if it succeeds. On the first failing
    ''' statement it sets Hata_text and returns False. Otherwise it returns True, which also
    ''' happens, with nothing written, for an a_tur in neither list.
    ''' </summary>
    Public Function Fatura_Guncelle() As Boolean
        ' Receives the one-row result of the MAX(a_sira) query. It is reused for every row that
        ' needs a new sequence number.
        Dim mTablo As New DataTable
        Dim SQL_ALT As String = ""
        ' Next free a_sira for an inserted row: the stored maximum plus one.
        Dim eb As Long
        '---------------------------------------------------------------
        Dim Satir_Stok As New STOK_BILGI

        ' Loop index into Fatura_Satirlari, from 0 to Count - 1. With no rows the loops do nothing
        ' and only the header is written.
        Dim tur_eb_y As Long = 0
        'kayıt yada güncelle
        '-------------------
        '---------------------------------------------------------------

        eb = 0

        'kontrol
        '-------
        If (Fatura_Baslik.a_tur = 0) Or (Fatura_Baslik.a_id = 0) Then
            ' Every WHERE below matches on the a_tur and a_id pair, so a zero in either means
            ' there is no stored document to target. The method returns before anything is sent to
            ' the database.
            Hata_text = "Güncellenecek Evrak Seçilmemiş."
            Return False
        End If

        ' Any nonzero a_kesin blocks saving. The check runs before Fatura_Hesapla, so an approved
        ' document is neither passed to that call nor rewritten.
        If Fatura_Baslik.a_kesin <> 0 Then
            ' Hata_text carries the reason for the False result back to the caller; each exit path
            ' below sets its own message.
            Hata_text = "Onaylı Evrak Güncellenemez."
            Return False
        End If

        '-------
        'hesap
        '-----
        Fatura_Hesapla()

        'guncelle / başlık
        '-----------------
        Select Case Fatura_Baslik.a_tur
            ' Only types 10, 11 and 13 get a_efat from EFatura_Kontrol, using the document date
            ' and account id. This runs after Fatura_Hesapla and before the header SQL is built,
            ' so the value written at the end of the SET list is the one decided here.
            Case 10, 11, 13
                Fatura_Baslik.a_efat = EFatura_Kontrol(Fatura_Baslik.a_tarih, Fatura_Baslik.a_cari_id)
            Case Else
                ' Every other type, including all of the stkgmas group, is stored with a_efat = 0,
                ' which also clears any value loaded earlier.
                Fatura_Baslik.a_efat = 0
        End Select

        ' The type decides which tables are written, and the two lists share no value. A type in
        ' neither list runs no SQL and still reaches Return True.
        Select Case Fatura_Baslik.a_tur
            ' Types in this list use stkcmas for the header and stkcdet for rows. KUL.tper is
            ' prefixed to each table name, so the same statements target whichever prefixed table
            ' set KUL currently holds.
            Case 10, 11, 12, 13, 14, 16, 40, 41, 42, 70, 75, 96
                '      stkcmas
                '----------
                SQL_ALT = ""
                ' The statement is built by concatenation. Text values go through SQL_Metin inside
                ' N'...' Unicode literals, dates go through TTAR.TR2UK, and numeric fields are
                ' appended as they format to text.
                SQL_ALT = "UPDATE " & KUL.tper & "stkcmas"
                SQL_ALT = SQL_ALT & " SET "
                ' Every text column follows this pattern. A quote in the value is doubled by
                ' SQL_Metin so it cannot end the literal early; for example, it's becomes it''s.
                SQL_ALT = SQL_ALT & " a_kod         = N'" & SQL_Metin(Fatura_Baslik.a_kod) & "', "
                SQL_ALT = SQL_ALT & " a_bno         = N'" & SQL_Metin(Fatura_Baslik.a_bno) & "', "
                SQL_ALT = SQL_ALT & " a_ack         = N'" & SQL_Metin(Fatura_Baslik.a_ack) & "', "
                ' Document, delivery-note and due dates all pass the same TTAR.TR2UK conversion
                ' before being quoted.
                SQL_ALT = SQL_ALT & " a_tarih       = N'" & TTAR.TR2UK(Fatura_Baslik.a_tarih) & "', "
                SQL_ALT = SQL_ALT & " a_irsaliye    = N'" & SQL_Metin(Fatura_Baslik.a_irsaliye) & "', "
                SQL_ALT = SQL_ALT & " a_irsaliyetar = N'" & TTAR.TR2UK(Fatura_Baslik.a_irsaliyetar) & "', "
                SQL_ALT = SQL_ALT & " a_vadetarihi  = N'" & TTAR.TR2UK(Fatura_Baslik.a_vadetarihi) & "', "
                ' Id and amount columns are written unquoted, so each must format as a plain
                ' number.
                SQL_ALT = SQL_ALT & " a_cari_id     = " & Fatura_Baslik.a_cari_id & ", "
                SQL_ALT = SQL_ALT & " a_ambar_id    = " & Fatura_Baslik.a_ambar_id & ", "
                SQL_ALT = SQL_ALT & " a_oplan_id    = " & Fatura_Baslik.a_oplan_id & ", "

                ' The totals written from here on are read after Fatura_Hesapla has run, so they
                ' hold whatever values that call left in Fatura_Baslik.
                SQL_ALT = SQL_ALT & " a_giskonto    = " & Fatura_Baslik.a_giskonto & ", "
                SQL_ALT = SQL_ALT & " a_isktop      = " & Fatura_Baslik.a_isktop & ", "
                SQL_ALT = SQL_ALT & " a_kdvtop      = " & Fatura_Baslik.a_kdvtop & ", "
                SQL_ALT = SQL_ALT & " a_otvtop      = " & Fatura_Baslik.a_otvtop & ", "
                SQL_ALT = SQL_ALT & " a_tuttop      = " & Fatura_Baslik.a_tuttop & ", "

                ' Val keeps only the leading numeric part of KUL.KOD. A user code of "12abc" is
                ' stored as 12, and a code with no leading digits as 0.
                SQL_ALT = SQL_ALT & " a_muser       = " & Val(KUL.KOD) & ", "
                ' The modification date and time come from the client clock at the moment the
                ' statement is built, not from the database server.
                SQL_ALT = SQL_ALT & " a_mdate       = N'" & TTAR.TR2UK(Now.ToShortDateString) & "', "
                ' a_mtime joins the converted date and the short time string with one space
                ' between them.
                SQL_ALT = SQL_ALT & " a_mtime       = N'" & TTAR.TR2UK(Now.ToShortDateString) & " " & Now.ToShortTimeString & "', "
                SQL_ALT = SQL_ALT & " a_bloke       = " & Fatura_Baslik.a_bloke & ", "
                ' a_kesin is written back from Fatura_Baslik; the guard above lets only documents
                ' with a zero value reach this point.
                SQL_ALT = SQL_ALT & " a_kesin       = " & Fatura_Baslik.a_kesin & ", "

                SQL_ALT = SQL_ALT & " a_ciktur      = N'" & SQL_Metin(Fatura_Baslik.a_ciktur) & "', "
                SQL_ALT = SQL_ALT & " a_fcari       = N'" & SQL_Metin(Fatura_Baslik.a_fcari) & "', "
                SQL_ALT = SQL_ALT & " a_fadres1     = N'" & SQL_Metin(Fatura_Baslik.a_fadres1) & "', "
                SQL_ALT = SQL_ALT & " a_fadres2     = N'" & SQL_Metin(Fatura_Baslik.a_fadres2) & "', "
                SQL_ALT = SQL_ALT & " a_fvno        = N'" & SQL_Metin(Fatura_Baslik.a_fvno) & "', "
                SQL_ALT = SQL_ALT & " a_fvda        = N'" & SQL_Metin(Fatura_Baslik.a_fvda) & "', "
                SQL_ALT = SQL_ALT & " a_ka          = N'" & SQL_Metin(Fatura_Baslik.a_ka) & "', "
                SQL_ALT = SQL_ALT & " a_personel    = " & Fatura_Baslik.a_personel & ", "
                SQL_ALT = SQL_ALT & " a_fattur      = " & Fatura_Baslik.a_fattur & ", "
                SQL_ALT = SQL_ALT & " a_katur       = " & Fatura_Baslik.a_katur & ", "
                SQL_ALT = SQL_ALT & " a_kayer       = " & Fatura_Baslik.a_kayer & ", "
                SQL_ALT = SQL_ALT & " a_taksay      = " & Fatura_Baslik.a_taksay & ", "
                SQL_ALT = SQL_ALT & " a_komtut      = " & Fatura_Baslik.a_komtut & ", "

                SQL_ALT = SQL_ALT & " a_dkatur      = " & Fatura_Baslik.a_dkatur & ", "
                SQL_ALT = SQL_ALT & " a_dkayer      = " & Fatura_Baslik.a_dkayer & ", "
                SQL_ALT = SQL_ALT & " a_dtaksay     = " & Fatura_Baslik.a_dtaksay & ", "
                SQL_ALT = SQL_ALT & " a_harpuan     = " & Fatura_Baslik.a_harpuan & ", "
                SQL_ALT = SQL_ALT & " a_kdvtevora   = " & Fatura_Baslik.a_kdvtevora & ", "
                SQL_ALT = SQL_ALT & " a_kdvtevtut   = " & Fatura_Baslik.a_kdvtevtut & ", "
                SQL_ALT = SQL_ALT & " a_indirtop    = " & Fatura_Baslik.a_indirtop & ", "
                SQL_ALT = SQL_ALT & " a_masraftop   = " & Fatura_Baslik.a_masraftop & ", "
                SQL_ALT = SQL_ALT & " a_kdvyuv      = " & Fatura_Baslik.a_kdvyuv & ", "
                SQL_ALT = SQL_ALT & " a_yer         = N'" & SQL_Metin(Fatura_Baslik.a_yer) & "', "
                SQL_ALT = SQL_ALT & " a_yerid       = " & Fatura_Baslik.a_yerid & ", "
                SQL_ALT = SQL_ALT & " a_yertur      = " & Fatura_Baslik.a_yertur & ", "
                SQL_ALT = SQL_ALT & " a_oivt        = " & Fatura_Baslik.a_oivt & ", "
                SQL_ALT = SQL_ALT & " a_adresid     = " & Fatura_Baslik.a_adresid & ", "
                SQL_ALT = SQL_ALT & " a_sipno       = N'" & SQL_Metin(Fatura_Baslik.a_sipno) & "', "
                SQL_ALT = SQL_ALT & " a_did         = " & Fatura_Baslik.a_did & ", "
                SQL_ALT = SQL_ALT & " a_dtut        = " & Fatura_Baslik.a_dtut & ", "
                SQL_ALT = SQL_ALT & " a_dkur        = " & Fatura_Baslik.a_dkur & ", "
                SQL_ALT = SQL_ALT & " a_kalisktop   = " & Fatura_Baslik.a_kalisktop & ", "

                ' Unlike the row columns, the header a_sube_id is written as a plain number, so 0
                ' stays 0 here instead of becoming NULL.
                SQL_ALT = SQL_ALT & " a_sube_id     = " & Fatura_Baslik.a_sube_id & ", "
                SQL_ALT = SQL_ALT & " a_var_id      = " & Fatura_Baslik.a_var_id & ", "
                ' The comma comes before a_efat, the last SET item, which has no trailing comma. A
                ' column added after it needs its own separator.
                SQL_ALT = SQL_ALT & " a_fl_id       = " & Fatura_Baslik.a_fl_id & " ,"
                SQL_ALT = SQL_ALT & " a_efat        = " & Fatura_Baslik.a_efat & ""
                ' The header is matched on the a_tur and a_id pair that the opening check required
                ' to be nonzero. a_tur itself is never changed by this statement.
                SQL_ALT = SQL_ALT & " WHERE (a_tur = " & Fatura_Baslik.a_tur & ") AND (a_id = " & Fatura_Baslik.a_id & ")"

                ' Rows are processed only after the header statement reports success.
                If SQL_KOS(SQL_ALT, False) = True Then

                    '       stkcdet
                    '--------------
                    For tur_eb_y = 0 To Fatura_Satirlari.Count - 1
                        ' BUL reloads Satir_Stok for this row's stock id before the test below
                        ' reads it.
                        Satir_Stok.BUL(Fatura_Satirlari.Item(tur_eb_y).a_stok_id)        'bilgileri al
                        ' A row is written only when its stock id resolved to a card (nonzero
                        ' S00_id) and its quantity is nonzero. Any other row is neither updated
                        ' nor inserted and stays as it is in the database. VB's And evaluates both
                        ' sides.
                        If (Satir_Stok.SKART.S00_id <> 0) And (Fatura_Satirlari(tur_eb_y).a_mik <> 0) Then
                            ' x_statu = 1 marks a row that already exists in stkcdet, which is
                            ' updated in place. Any other value sends the row to the insert
                            ' branch.
                            If Fatura_Satirlari(tur_eb_y).x_statu = 1 Then          'update

                                SQL_ALT = ""
                                ' Rewrites the row's columns. The key columns a_tur, a_id and
                                ' a_sira appear only in the WHERE clause, so a row's position is
                                ' never changed here.
                                SQL_ALT = "UPDATE " & KUL.tper & "stkcdet"
                                SQL_ALT = SQL_ALT & " SET   "
                                ' When a_sirano is 0 the column is left out of SET, so the stored
                                ' a_sirano is kept; a nonzero value overwrites it.
                                If Fatura_Satirlari(tur_eb_y).a_sirano <> 0 Then SQL_ALT = SQL_ALT & " a_sirano =" & Fatura_Satirlari(tur_eb_y).a_sirano & " ,"
                                SQL_ALT = SQL_ALT & " a_tarih     = N'" & TTAR.TR2UK(Fatura_Satirlari(tur_eb_y).a_tarih) & "', "
                                SQL_ALT = SQL_ALT & " a_cari_id   = " & Fatura_Satirlari(tur_eb_y).a_cari_id & ", "
                                SQL_ALT = SQL_ALT & " a_stok_id   = " & Fatura_Satirlari(tur_eb_y).a_stok_id & ", "
                                SQL_ALT = SQL_ALT & " a_ambar_id  = " & Fatura_Satirlari(tur_eb_y).a_ambar_id & ", "
                                ' a_mik is never zero at this point because the skip test above
                                ' filtered such rows out.
                                SQL_ALT = SQL_ALT & " a_mik       = " & Fatura_Satirlari(tur_eb_y).a_mik & ", "
                                SQL_ALT = SQL_ALT & " a_brmfiy    = " & Fatura_Satirlari(tur_eb_y).a_brmfiy & ", "

                                SQL_ALT = SQL_ALT & " a_kdv       = " & Fatura_Satirlari(tur_eb_y).a_kdv & ", "
                                SQL_ALT = SQL_ALT & " a_kdvtut    = " & Fatura_Satirlari(tur_eb_y).a_kdvtut & ", "

                                SQL_ALT = SQL_ALT & " a_isk       = " & Fatura_Satirlari(tur_eb_y).a_isk & ", "
                                SQL_ALT = SQL_ALT & " a_isk1      = " & Fatura_Satirlari(tur_eb_y).a_isk1 & ", "
                                SQL_ALT = SQL_ALT & " a_isk2      = " & Fatura_Satirlari(tur_eb_y).a_isk2 & ", "
                                SQL_ALT = SQL_ALT & " a_isktut    = " & Fatura_Satirlari(tur_eb_y).a_isktut & ", "

                                SQL_ALT = SQL_ALT & " a_otv       = " & Fatura_Satirlari(tur_eb_y).a_otv & ", "
                                SQL_ALT = SQL_ALT & " a_otvtut    = " & Fatura_Satirlari(tur_eb_y).a_otvtut & ", "

                                SQL_ALT = SQL_ALT & " a_tutar     = " & Fatura_Satirlari(tur_eb_y).a_tutar & ", "
                                SQL_ALT = SQL_ALT & " a_ack       = N'" & SQL_Metin(Fatura_Satirlari(tur_eb_y).a_ack) & "', "
                                SQL_ALT = SQL_ALT & " a_durum     = N'" & SQL_Metin(Fatura_Satirlari(tur_eb_y).a_durum) & "', "
                                SQL_ALT = SQL_ALT & " a_perid     = " & Fatura_Satirlari(tur_eb_y).a_perid & ", "
                                SQL_ALT = SQL_ALT & " a_atar      = N'" & TTAR.TR2UK(Fatura_Satirlari(tur_eb_y).a_atar) & "', "
                                SQL_ALT = SQL_ALT & " a_bloke     = " & Fatura_Satirlari(tur_eb_y).a_bloke & ", "
                                ' The update writes the row's own a_kesin, while the insert branch
                                ' always stores 0.
                                SQL_ALT = SQL_ALT & " a_kesin     = " & Fatura_Satirlari(tur_eb_y).a_kesin & ", "

                                SQL_ALT = SQL_ALT & " a_did       = " & Fatura_Satirlari(tur_eb_y).a_did & ", "
                                SQL_ALT = SQL_ALT & " a_dtut      = " & Fatura_Satirlari(tur_eb_y).a_dtut & ", "
                                SQL_ALT = SQL_ALT & " a_dkur      = " & Fatura_Satirlari(tur_eb_y).a_dkur & ", "

                                SQL_ALT = SQL_ALT & " a_indirim   = " & Fatura_Satirlari(tur_eb_y).a_indirim & ", "
                                SQL_ALT = SQL_ALT & " a_masraf    = " & Fatura_Satirlari(tur_eb_y).a_masraf & ", "

                                SQL_ALT = SQL_ALT & " a_isk3      = " & Fatura_Satirlari(tur_eb_y).a_isk3 & ", "
                                SQL_ALT = SQL_ALT & " a_isk4      = " & Fatura_Satirlari(tur_eb_y).a_isk4 & ", "
                                SQL_ALT = SQL_ALT & " a_isk5      = " & Fatura_Satirlari(tur_eb_y).a_isk5 & ", "

                                SQL_ALT = SQL_ALT & " a_masmer    = " & Fatura_Satirlari(tur_eb_y).a_masmer & ", "
                                SQL_ALT = SQL_ALT & " a_masyer    = " & Fatura_Satirlari(tur_eb_y).a_masyer & ", "
                                SQL_ALT = SQL_ALT & " a_fatfiyat  = " & Fatura_Satirlari(tur_eb_y).a_fatfiyat & ", "
                                SQL_ALT = SQL_ALT & " a_fateh     = N'" & SQL_Metin(Fatura_Satirlari(tur_eb_y).a_fateh) & "', "
                                SQL_ALT = SQL_ALT & " a_fattur    = " & Fatura_Satirlari(tur_eb_y).a_fattur & ", "
                                SQL_ALT = SQL_ALT & " a_fatid     = " & Fatura_Satirlari(tur_eb_y).a_fatid & ", "

                                SQL_ALT = SQL_ALT & " a_sbrm      = N'" & SQL_Metin(Fatura_Satirlari(tur_eb_y).a_sbrm) & "', "
                                SQL_ALT = SQL_ALT & " a_sbrmcrp   = " & Fatura_Satirlari(tur_eb_y).a_sbrmcrp & ", "
                                SQL_ALT = SQL_ALT & " a_sbrmmik   = " & Fatura_Satirlari(tur_eb_y).a_sbrmmik & ", "
                                SQL_ALT = SQL_ALT & " a_sbrmfiy   = " & Fatura_Satirlari(tur_eb_y).a_sbrmfiy & ", "

                                SQL_ALT = SQL_ALT & " a_oivy      = " & Fatura_Satirlari(tur_eb_y).a_oivy & ", "
                                SQL_ALT = SQL_ALT & " a_oivt      = " & Fatura_Satirlari(tur_eb_y).a_oivt & ", "
                                SQL_ALT = SQL_ALT & " a_gsisko    = " & Fatura_Satirlari(tur_eb_y).a_gsisko & ", "
                                SQL_ALT = SQL_ALT & " a_gsiskt    = " & Fatura_Satirlari(tur_eb_y).a_gsiskt & ", "

                                ' A zero a_sube_id is stored as SQL NULL rather than 0: 0 gives
                                ' "a_sube_id = Null" and 7 gives "a_sube_id = 7".
                                If Fatura_Satirlari(tur_eb_y).a_sube_id = 0 Then
                                    SQL_ALT = SQL_ALT & " a_sube_id =  Null , "
                                Else
                                    SQL_ALT = SQL_ALT & " a_sube_id =  " & Fatura_Satirlari(tur_eb_y).a_sube_id & " , "
                                End If

                                ' a_refsira follows the same rule: 0 becomes NULL, and any other
                                ' value is written as it is.
                                If Fatura_Satirlari(tur_eb_y).a_refsira = 0 Then
                                    SQL_ALT = SQL_ALT & " a_refsira =  Null , "
                                Else
                                    SQL_ALT = SQL_ALT & " a_refsira =  " & Fatura_Satirlari(tur_eb_y).a_refsira & " , "
                                End If

                                ' For updates, the barcode and assortment columns come from the
                                ' Satir_Barkod_Bilgisi, Satir_Asorti_Miktari and Satir_Asorti_Id
                                ' properties. The insert below reads a_barkod, a_asorti_mik and
                                ' a_asorti_id instead.
                                SQL_ALT = SQL_ALT & " a_barkod      = N'" & SQL_Metin(Fatura_Satirlari(tur_eb_y).Satir_Barkod_Bilgisi) & "', "
                                SQL_ALT = SQL_ALT & " a_asorti_mik  = " & Fatura_Satirlari(tur_eb_y).Satir_Asorti_Miktari & ", "
                                ' a_asorti_id ends the SET list, so it carries no trailing comma
                                ' before WHERE.
                                SQL_ALT = SQL_ALT & " a_asorti_id   = " & Fatura_Satirlari(tur_eb_y).Satir_Asorti_Id & " "

                                ' The row is located by its own a_tur, a_id and a_sira, so a_sira
                                ' must still hold the number assigned when the row was inserted.
                                SQL_ALT = SQL_ALT & " WHERE  "
                                SQL_ALT = SQL_ALT & " (a_tur = " & Fatura_Satirlari(tur_eb_y).a_tur & ") "
                                SQL_ALT = SQL_ALT & " AND (a_id = " & Fatura_Satirlari(tur_eb_y).a_id & ") "
                                SQL_ALT = SQL_ALT & " AND (a_sira = " & Fatura_Satirlari(tur_eb_y).a_sira & ")"

                                ' A failed row statement ends the method at once; rows after it in
                                ' the list are not attempted.
                                If SQL_KOS(SQL_ALT) = True Then
                                Else
                                    ' Separate messages let the caller tell a failed row update
                                    ' from a failed row insert or header update.
                                    Hata_text = "Evrak Satırı Güncellenemedi."
                                    Return False
                                End If
                            Else            'insert

                                SQL_ALT = ""
                                ' Sequence numbers are allocated per document. The query reads the
                                ' highest a_sira stored for this header's a_tur and a_id, and the
                                ' new row takes the next number.
                                SQL_ALT = "SELECT MAX(a_sira) AS EB"
                                SQL_ALT = SQL_ALT & " FROM " & KUL.tper & "stkcdet"
                                SQL_ALT = SQL_ALT & " WHERE (a_tur = " & Fatura_Baslik.a_tur & ") AND (a_id = " & Fatura_Baslik.a_id & ")"
                                mTablo = SQL_TABLO(SQL_ALT, "T", False, False, False)
                                ' Example: stored rows with a_sira 1, 2 and 5 give EB = 5, so eb =
                                ' 6. The query runs again for each inserted row, so two new rows
                                ' in one call get 6 and then 7.
                                eb = NULN(mTablo, 0, "EB") + 1
                                ' The number is written back into the row so the INSERT below, and
                                ' any later update that matches on a_sira, use the same value.
                                Fatura_Satirlari(tur_eb_y).a_sira = eb

                                SQL_ALT = ""
                                ' INSERT ... SELECT with one literal per column. Values are
                                ' matched to the column list by position, so both lists must keep
                                ' the same order and count when a column is added.
                                SQL_ALT = "INSERT INTO " & KUL.tper & "stkcdet"
                                SQL_ALT = SQL_ALT & " (a_tur, a_id, a_sira, a_sirano, a_tarih, a_cari_id, a_stok_id, a_ambar_id, a_mik, a_brmfiy, a_kdv, a_kdvtut, a_isk, a_isk1, a_isk2, a_isk3, a_isk4, a_isk5, a_isktut, a_tutar, a_ack, a_otv, a_otvtut, a_perid, a_bloke, a_kesin, a_fattur, a_fatid, a_sbrm, a_sbrmcrp, a_sbrmmik, a_sbrmfiy,  "
                                SQL_ALT = SQL_ALT & "  a_oivy, a_oivt, a_indirim, a_gsisko, a_gsiskt, a_did, a_dtut, a_dkur, a_fatfiyat, a_sube_id, a_refsira, a_barkod, a_asorti_mik, a_asorti_id )"
                                SQL_ALT = SQL_ALT & " Select "
                                ' a_tur and a_id are taken from the row itself, while the
                                ' numbering query above used the Fatura_Baslik values.
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_tur & " as a_tur,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_id & " as a_id,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_sira & " as a_sira,"
                                ' In T-SQL, "a_sirano = value" in a SELECT list is an alias
                                ' assignment, the same as "value AS a_sirano". When a_sirano is 0,
                                ' the new a_sira is used instead; for example, a_sira 6 gives
                                ' a_sirano 6.
                                If Fatura_Satirlari(tur_eb_y).a_sirano <> 0 Then SQL_ALT = SQL_ALT & " a_sirano =" & Fatura_Satirlari(tur_eb_y).a_sirano & " ," Else SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_sira & " as a_sirano,"
                                SQL_ALT = SQL_ALT & " N'" & TTAR.TR2UK(Fatura_Satirlari(tur_eb_y).a_tarih) & "' as a_tarih,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_cari_id & " as a_cari_id,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_stok_id & " as a_stok_id,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_ambar_id & " as a_ambar_id,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_mik & " as a_mik,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_brmfiy & " as a_brmfiy,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_kdv & " as a_kdv,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_kdvtut & " as a_kdvtut,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_isk & " as a_isk,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_isk1 & " as a_isk1,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_isk2 & " as a_isk2,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_isk3 & " as a_isk3,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_isk4 & " as a_isk4,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_isk5 & " as a_isk5,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_isktut & " as a_isktut,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_tutar & " as a_tutar,"
                                SQL_ALT = SQL_ALT & " N'" & SQL_Metin(Fatura_Satirlari(tur_eb_y).a_ack) & "' as a_ack,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_otv & " as a_otv,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_otvtut & " as a_otvtut,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_perid & " as a_perid,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_bloke & " as a_bloke,"
                                ' New rows are always stored with a_kesin = 0, whatever the
                                ' in-memory row holds.
                                SQL_ALT = SQL_ALT & " 0 as a_kesin, "
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_fattur & " as a_fattur,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_fatid & " as a_fatid,"
                                SQL_ALT = SQL_ALT & " N'" & SQL_Metin(Fatura_Satirlari(tur_eb_y).a_sbrm) & "' as a_sbrm,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_sbrmcrp & " as a_sbrmcrp,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_sbrmmik & " as a_sbrmmik,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_sbrmfiy & " as a_sbrmfiy,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_oivy & " as a_oivy,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_oivt & " as a_oivt,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_indirim & " as a_indirim,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_gsisko & " as a_gsisko,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_gsiskt & " as a_gsiskt,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_did & " as a_did,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_dtut & " as a_dtut,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_dkur & " as a_dkur,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_fatfiyat & " As a_fatfiyat, "
                                ' Same zero-to-NULL rule as the update uses for a_sube_id and
                                ' a_refsira.
                                If Fatura_Satirlari(tur_eb_y).a_sube_id = 0 Then
                                    SQL_ALT = SQL_ALT & "  Null As a_sube_id, "
                                Else
                                    SQL_ALT = SQL_ALT & "  " & Fatura_Satirlari(tur_eb_y).a_sube_id & " as a_sube_id, "
                                End If

                                If Fatura_Satirlari(tur_eb_y).a_refsira = 0 Then
                                    SQL_ALT = SQL_ALT & "  Null As a_refsira , "
                                Else
                                    SQL_ALT = SQL_ALT & "  " & Fatura_Satirlari(tur_eb_y).a_refsira & " as a_refsira , "
                                End If

                                ' The insert takes barcode and assortment values from the a_
                                ' fields, not from the Satir_ properties the update uses.
                                SQL_ALT = SQL_ALT & " N'" & SQL_Metin(Fatura_Satirlari.Item(tur_eb_y).a_barkod) & "' as a_barkod,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari.Item(tur_eb_y).a_asorti_mik & " As a_asorti_mik, "
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari.Item(tur_eb_y).a_asorti_id & " As a_asorti_id "

                                If SQL_KOS(SQL_ALT) = True Then
                                    ' Marking the row as stored makes a later call to
                                    ' Fatura_Guncelle update it by a_sira instead of inserting it
                                    ' again under a new number.
                                    Fatura_Satirlari(tur_eb_y).x_statu = 1
                                Else
                                    ' Rows before this one in the list have already been sent by
                                    ' their own statements when this exit is taken.
                                    Hata_text = "Evrak Satırı Kaydedilemedi."
                                    Return False
                                End If
                            End If
                        End If
                    Next tur_eb_y
                Else
                    ' Reached only when the header UPDATE fails; no row has been looked at yet.
                    Hata_text = "Evrak Güncellenemedi."
                    Return False
                End If

            ' Types in this list follow the same steps on stkgmas and stkgdet. a_efat is always 0
            ' for them because none of these types is in the EFatura_Kontrol list.
            Case 17, 18, 19, 20, 21, 22, 43, 44, 54, 69, 71, 87, 88
                '           stkgmas
                '----------
                SQL_ALT = ""
                ' This SET list matches the stkcmas header statement column for column. A column
                ' added to one branch is not written by the other unless it is added there too.
                SQL_ALT = "UPDATE " & KUL.tper & "stkgmas"
                SQL_ALT = SQL_ALT & " SET   "
                SQL_ALT = SQL_ALT & " a_kod         = N'" & SQL_Metin(Fatura_Baslik.a_kod) & "', "
                SQL_ALT = SQL_ALT & " a_bno         = N'" & SQL_Metin(Fatura_Baslik.a_bno) & "', "
                SQL_ALT = SQL_ALT & " a_ack         = N'" & SQL_Metin(Fatura_Baslik.a_ack) & "', "
                SQL_ALT = SQL_ALT & " a_tarih       = N'" & TTAR.TR2UK(Fatura_Baslik.a_tarih) & "', "
                SQL_ALT = SQL_ALT & " a_irsaliye    = N'" & SQL_Metin(Fatura_Baslik.a_irsaliye) & "', "
                SQL_ALT = SQL_ALT & " a_irsaliyetar = N'" & TTAR.TR2UK(Fatura_Baslik.a_irsaliyetar) & "', "
                SQL_ALT = SQL_ALT & " a_vadetarihi  = N'" & TTAR.TR2UK(Fatura_Baslik.a_vadetarihi) & "', "
                SQL_ALT = SQL_ALT & " a_cari_id     = " & Fatura_Baslik.a_cari_id & ", "
                SQL_ALT = SQL_ALT & " a_ambar_id    = " & Fatura_Baslik.a_ambar_id & ", "
                SQL_ALT = SQL_ALT & " a_oplan_id    = " & Fatura_Baslik.a_oplan_id & ", "

                SQL_ALT = SQL_ALT & " a_giskonto    = " & Fatura_Baslik.a_giskonto & ", "
                SQL_ALT = SQL_ALT & " a_isktop      = " & Fatura_Baslik.a_isktop & ", "
                SQL_ALT = SQL_ALT & " a_kdvtop      = " & Fatura_Baslik.a_kdvtop & ", "
                SQL_ALT = SQL_ALT & " a_otvtop      = " & Fatura_Baslik.a_otvtop & ", "
                SQL_ALT = SQL_ALT & " a_tuttop      = " & Fatura_Baslik.a_tuttop & ", "

                ' Same Val rule for the user code: only its leading numeric part is stored.
                SQL_ALT = SQL_ALT & " a_muser       = " & Val(KUL.KOD) & ", "
                ' Date and time again come from the client clock when the string is built.
                SQL_ALT = SQL_ALT & " a_mdate       = N'" & TTAR.TR2UK(Now.ToShortDateString) & "', "
                SQL_ALT = SQL_ALT & " a_mtime       = N'" & TTAR.TR2UK(Now.ToShortDateString) & " " & Now.ToShortTimeString & "', "
                SQL_ALT = SQL_ALT & " a_bloke       = " & Fatura_Baslik.a_bloke & ", "
                SQL_ALT = SQL_ALT & " a_kesin       = " & Fatura_Baslik.a_kesin & ", "

                SQL_ALT = SQL_ALT & " a_ciktur      = N'" & SQL_Metin(Fatura_Baslik.a_ciktur) & "', "
                SQL_ALT = SQL_ALT & " a_fcari       = N'" & SQL_Metin(Fatura_Baslik.a_fcari) & "', "
                SQL_ALT = SQL_ALT & " a_fadres1     = N'" & SQL_Metin(Fatura_Baslik.a_fadres1) & "', "
                SQL_ALT = SQL_ALT & " a_fadres2     = N'" & SQL_Metin(Fatura_Baslik.a_fadres2) & "', "
                SQL_ALT = SQL_ALT & " a_fvno        = N'" & SQL_Metin(Fatura_Baslik.a_fvno) & "', "
                SQL_ALT = SQL_ALT & " a_fvda        = N'" & SQL_Metin(Fatura_Baslik.a_fvda) & "', "
                SQL_ALT = SQL_ALT & " a_ka          = N'" & SQL_Metin(Fatura_Baslik.a_ka) & "', "
                SQL_ALT = SQL_ALT & " a_personel    = " & Fatura_Baslik.a_personel & ", "
                SQL_ALT = SQL_ALT & " a_fattur      = " & Fatura_Baslik.a_fattur & ", "
                SQL_ALT = SQL_ALT & " a_katur       = " & Fatura_Baslik.a_katur & ", "
                SQL_ALT = SQL_ALT & " a_kayer       = " & Fatura_Baslik.a_kayer & ", "
                SQL_ALT = SQL_ALT & " a_taksay      = " & Fatura_Baslik.a_taksay & ", "
                SQL_ALT = SQL_ALT & " a_komtut      = " & Fatura_Baslik.a_komtut & ", "

                SQL_ALT = SQL_ALT & " a_dkatur      = " & Fatura_Baslik.a_dkatur & ", "
                SQL_ALT = SQL_ALT & " a_dkayer      = " & Fatura_Baslik.a_dkayer & ", "
                SQL_ALT = SQL_ALT & " a_dtaksay     = " & Fatura_Baslik.a_dtaksay & ", "
                SQL_ALT = SQL_ALT & " a_harpuan     = " & Fatura_Baslik.a_harpuan & ", "
                SQL_ALT = SQL_ALT & " a_kdvtevora   = " & Fatura_Baslik.a_kdvtevora & ", "
                SQL_ALT = SQL_ALT & " a_kdvtevtut   = " & Fatura_Baslik.a_kdvtevtut & ", "
                SQL_ALT = SQL_ALT & " a_indirtop    = " & Fatura_Baslik.a_indirtop & ", "
                SQL_ALT = SQL_ALT & " a_masraftop   = " & Fatura_Baslik.a_masraftop & ", "
                SQL_ALT = SQL_ALT & " a_kdvyuv      = " & Fatura_Baslik.a_kdvyuv & ", "
                SQL_ALT = SQL_ALT & " a_yer         = N'" & SQL_Metin(Fatura_Baslik.a_yer) & "', "
                SQL_ALT = SQL_ALT & " a_yerid       = " & Fatura_Baslik.a_yerid & ", "
                SQL_ALT = SQL_ALT & " a_yertur      = " & Fatura_Baslik.a_yertur & ", "
                SQL_ALT = SQL_ALT & " a_oivt        = " & Fatura_Baslik.a_oivt & ", "
                SQL_ALT = SQL_ALT & " a_adresid     = " & Fatura_Baslik.a_adresid & ", "
                SQL_ALT = SQL_ALT & " a_sipno       = N'" & SQL_Metin(Fatura_Baslik.a_sipno) & "', "
                SQL_ALT = SQL_ALT & " a_did         = " & Fatura_Baslik.a_did & ", "
                SQL_ALT = SQL_ALT & " a_dtut        = " & Fatura_Baslik.a_dtut & ", "
                SQL_ALT = SQL_ALT & " a_dkur        = " & Fatura_Baslik.a_dkur & ", "
                SQL_ALT = SQL_ALT & " a_kalisktop   = " & Fatura_Baslik.a_kalisktop & ", "

                ' Header a_sube_id is written unchanged here too, including 0.
                SQL_ALT = SQL_ALT & " a_sube_id     = " & Fatura_Baslik.a_sube_id & ", "
                SQL_ALT = SQL_ALT & " a_var_id      = " & Fatura_Baslik.a_var_id & ", "
                SQL_ALT = SQL_ALT & " a_fl_id       = " & Fatura_Baslik.a_fl_id & " ,"

                ' a_efat closes the SET list and is always 0 in this branch, set before the Select
                ' Case.
                SQL_ALT = SQL_ALT & " a_efat        = " & Fatura_Baslik.a_efat
                ' Header key is the nonzero a_tur and a_id pair checked at the start.
                SQL_ALT = SQL_ALT & " WHERE (a_tur = " & Fatura_Baslik.a_tur & ") AND (a_id = " & Fatura_Baslik.a_id & ")"

                ' stkgdet rows are touched only after the stkgmas header statement succeeds.
                If SQL_KOS(SQL_ALT, False) = True Then

                    '       stkgdet
                    '--------------
                    For tur_eb_y = 0 To Fatura_Satirlari.Count - 1
                        ' Each row reloads Satir_Stok before its card id is tested.
                        Satir_Stok.BUL(Fatura_Satirlari.Item(tur_eb_y).a_stok_id)        'bilgileri al
                        ' Same skip rule as stkcdet: no card or zero quantity means the row is not
                        ' written.
                        If (Satir_Stok.SKART.S00_id <> 0) And (Fatura_Satirlari(tur_eb_y).a_mik <> 0) Then
                            ' x_statu = 1 means the row already exists in stkgdet; any other value
                            ' is inserted.
                            If Fatura_Satirlari(tur_eb_y).x_statu = 1 Then          'update

                                SQL_ALT = ""
                                SQL_ALT = "UPDATE " & KUL.tper & "stkgdet"
                                SQL_ALT = SQL_ALT & " SET   "
                                ' A zero a_sirano leaves the stored value untouched.
                                If Fatura_Satirlari(tur_eb_y).a_sirano <> 0 Then SQL_ALT = SQL_ALT & " a_sirano =" & Fatura_Satirlari(tur_eb_y).a_sirano & " ,"
                                SQL_ALT = SQL_ALT & " a_tarih     = N'" & TTAR.TR2UK(Fatura_Satirlari(tur_eb_y).a_tarih) & "', "
                                SQL_ALT = SQL_ALT & " a_cari_id   = " & Fatura_Satirlari(tur_eb_y).a_cari_id & ", "
                                SQL_ALT = SQL_ALT & " a_stok_id   = " & Fatura_Satirlari(tur_eb_y).a_stok_id & ", "
                                SQL_ALT = SQL_ALT & " a_ambar_id  = " & Fatura_Satirlari(tur_eb_y).a_ambar_id & ", "
                                ' Quantity is known to be nonzero here because of the skip test.
                                SQL_ALT = SQL_ALT & " a_mik       = " & Fatura_Satirlari(tur_eb_y).a_mik & ", "
                                SQL_ALT = SQL_ALT & " a_brmfiy    = " & Fatura_Satirlari(tur_eb_y).a_brmfiy & ", "

                                SQL_ALT = SQL_ALT & " a_kdv       = " & Fatura_Satirlari(tur_eb_y).a_kdv & ", "
                                SQL_ALT = SQL_ALT & " a_kdvtut    = " & Fatura_Satirlari(tur_eb_y).a_kdvtut & ", "

                                SQL_ALT = SQL_ALT & " a_isk       = " & Fatura_Satirlari(tur_eb_y).a_isk & ", "
                                SQL_ALT = SQL_ALT & " a_isk1      = " & Fatura_Satirlari(tur_eb_y).a_isk1 & ", "
                                SQL_ALT = SQL_ALT & " a_isk2      = " & Fatura_Satirlari(tur_eb_y).a_isk2 & ", "
                                SQL_ALT = SQL_ALT & " a_isktut    = " & Fatura_Satirlari(tur_eb_y).a_isktut & ", "

                                SQL_ALT = SQL_ALT & " a_otv       = " & Fatura_Satirlari(tur_eb_y).a_otv & ", "
                                SQL_ALT = SQL_ALT & " a_otvtut    = " & Fatura_Satirlari(tur_eb_y).a_otvtut & ", "

                                SQL_ALT = SQL_ALT & " a_tutar     = " & Fatura_Satirlari(tur_eb_y).a_tutar & ", "
                                SQL_ALT = SQL_ALT & " a_ack       = N'" & SQL_Metin(Fatura_Satirlari(tur_eb_y).a_ack) & "', "
                                SQL_ALT = SQL_ALT & " a_durum     = N'" & SQL_Metin(Fatura_Satirlari(tur_eb_y).a_durum) & "', "
                                SQL_ALT = SQL_ALT & " a_perid     = " & Fatura_Satirlari(tur_eb_y).a_perid & ", "
                                SQL_ALT = SQL_ALT & " a_atar      = N'" & TTAR.TR2UK(Fatura_Satirlari(tur_eb_y).a_atar) & "', "
                                SQL_ALT = SQL_ALT & " a_bloke     = " & Fatura_Satirlari(tur_eb_y).a_bloke & ", "
                                SQL_ALT = SQL_ALT & " a_kesin     = " & Fatura_Satirlari(tur_eb_y).a_kesin & ", "

                                SQL_ALT = SQL_ALT & " a_did       = " & Fatura_Satirlari(tur_eb_y).a_did & ", "
                                SQL_ALT = SQL_ALT & " a_dtut      = " & Fatura_Satirlari(tur_eb_y).a_dtut & ", "
                                SQL_ALT = SQL_ALT & " a_dkur      = " & Fatura_Satirlari(tur_eb_y).a_dkur & ", "

                                SQL_ALT = SQL_ALT & " a_indirim   = " & Fatura_Satirlari(tur_eb_y).a_indirim & ", "
                                SQL_ALT = SQL_ALT & " a_masraf    = " & Fatura_Satirlari(tur_eb_y).a_masraf & ", "

                                SQL_ALT = SQL_ALT & " a_isk3      = " & Fatura_Satirlari(tur_eb_y).a_isk3 & ", "
                                SQL_ALT = SQL_ALT & " a_isk4      = " & Fatura_Satirlari(tur_eb_y).a_isk4 & ", "
                                SQL_ALT = SQL_ALT & " a_isk5      = " & Fatura_Satirlari(tur_eb_y).a_isk5 & ", "

                                SQL_ALT = SQL_ALT & " a_masmer    = " & Fatura_Satirlari(tur_eb_y).a_masmer & ", "
                                SQL_ALT = SQL_ALT & " a_masyer    = " & Fatura_Satirlari(tur_eb_y).a_masyer & ", "
                                SQL_ALT = SQL_ALT & " a_fatfiyat  = " & Fatura_Satirlari(tur_eb_y).a_fatfiyat & ", "
                                SQL_ALT = SQL_ALT & " a_fateh     = N'" & SQL_Metin(Fatura_Satirlari(tur_eb_y).a_fateh) & "', "
                                SQL_ALT = SQL_ALT & " a_fattur    = " & Fatura_Satirlari(tur_eb_y).a_fattur & ", "
                                SQL_ALT = SQL_ALT & " a_fatid     = " & Fatura_Satirlari(tur_eb_y).a_fatid & ", "

                                SQL_ALT = SQL_ALT & " a_sbrm      = N'" & SQL_Metin(Fatura_Satirlari(tur_eb_y).a_sbrm) & "', "
                                SQL_ALT = SQL_ALT & " a_sbrmcrp   = " & Fatura_Satirlari(tur_eb_y).a_sbrmcrp & ", "
                                SQL_ALT = SQL_ALT & " a_sbrmmik   = " & Fatura_Satirlari(tur_eb_y).a_sbrmmik & ", "
                                SQL_ALT = SQL_ALT & " a_sbrmfiy   = " & Fatura_Satirlari(tur_eb_y).a_sbrmfiy & ", "

                                SQL_ALT = SQL_ALT & " a_oivy      = " & Fatura_Satirlari(tur_eb_y).a_oivy & ", "
                                SQL_ALT = SQL_ALT & " a_oivt      = " & Fatura_Satirlari(tur_eb_y).a_oivt & ", "
                                SQL_ALT = SQL_ALT & " a_gsisko    = " & Fatura_Satirlari(tur_eb_y).a_gsisko & ", "
                                SQL_ALT = SQL_ALT & " a_gsiskt    = " & Fatura_Satirlari(tur_eb_y).a_gsiskt & ", "

                                ' Zero branch id becomes NULL, any other value is written as it
                                ' is.
                                If Fatura_Satirlari(tur_eb_y).a_sube_id = 0 Then
                                    SQL_ALT = SQL_ALT & " a_sube_id =  Null , "
                                Else
                                    SQL_ALT = SQL_ALT & " a_sube_id =  " & Fatura_Satirlari(tur_eb_y).a_sube_id & " , "
                                End If

                                ' Zero reference order becomes NULL, matching the stkcdet update.
                                If Fatura_Satirlari(tur_eb_y).a_refsira = 0 Then
                                    SQL_ALT = SQL_ALT & " a_refsira =  Null , "
                                Else
                                    SQL_ALT = SQL_ALT & " a_refsira =  " & Fatura_Satirlari(tur_eb_y).a_refsira & " , "
                                End If

                                ' Barcode and assortment come from the Satir_ properties in this
                                ' update, as in the stkcdet branch.
                                SQL_ALT = SQL_ALT & " a_barkod      = N'" & SQL_Metin(Fatura_Satirlari(tur_eb_y).Satir_Barkod_Bilgisi) & "', "
                                SQL_ALT = SQL_ALT & " a_asorti_mik  = " & Fatura_Satirlari(tur_eb_y).Satir_Asorti_Miktari & ", "
                                SQL_ALT = SQL_ALT & " a_asorti_id   = " & Fatura_Satirlari(tur_eb_y).Satir_Asorti_Id & " "

                                SQL_ALT = SQL_ALT & " WHERE  "
                                SQL_ALT = SQL_ALT & " (a_tur = " & Fatura_Satirlari(tur_eb_y).a_tur & ") "
                                SQL_ALT = SQL_ALT & " AND (a_id = " & Fatura_Satirlari(tur_eb_y).a_id & ") "
                                ' The stored row is found by the row's own a_tur, a_id and a_sira.
                                SQL_ALT = SQL_ALT & " AND (a_sira = " & Fatura_Satirlari(tur_eb_y).a_sira & ")"

                                ' The first failing row update ends the method with False.
                                If SQL_KOS(SQL_ALT) = True Then
                                Else
                                    Hata_text = "Evrak Satırı Güncellenemedi."
                                    Return False
                                End If
                            Else            'insert

                                SQL_ALT = ""
                                ' Highest stored a_sira for this document in stkgdet; the new row
                                ' takes the next number.
                                SQL_ALT = "SELECT MAX(a_sira) AS EB"
                                SQL_ALT = SQL_ALT & " FROM " & KUL.tper & "stkgdet"
                                SQL_ALT = SQL_ALT & " WHERE (a_tur = " & Fatura_Baslik.a_tur & ") AND (a_id = " & Fatura_Baslik.a_id & ")"
                                mTablo = SQL_TABLO(SQL_ALT, "T", False, False, False)
                                ' Example: a document whose only stored row has a_sira 3 gives EB
                                ' = 3, so eb = 4.
                                eb = NULN(mTablo, 0, "EB") + 1
                                ' Stored back so the INSERT and later updates use the same number.
                                Fatura_Satirlari(tur_eb_y).a_sira = eb

                                SQL_ALT = ""
                                ' Column list and SELECT literals pair up by position, as in the
                                ' stkcdet insert.
                                SQL_ALT = "INSERT INTO " & KUL.tper & "stkgdet"
                                SQL_ALT = SQL_ALT & " (a_tur, a_id, a_sira, a_sirano, a_tarih, a_cari_id, a_stok_id, a_ambar_id, a_mik, a_brmfiy, a_kdv, a_kdvtut, a_isk, a_isk1, a_isk2, a_isk3, a_isk4, a_isk5, a_isktut, a_tutar, a_ack, a_otv, a_otvtut, a_perid, a_bloke, a_kesin, a_fattur, a_fatid, a_sbrm, a_sbrmcrp, a_sbrmmik, a_sbrmfiy,  "
                                SQL_ALT = SQL_ALT & "  a_oivy, a_oivt, a_indirim, a_gsisko, a_gsiskt, a_did, a_dtut, a_dkur, a_fatfiyat, a_sube_id, a_refsira, a_barkod, a_asorti_mik, a_asorti_id )"
                                SQL_ALT = SQL_ALT & " Select "
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_tur & " as a_tur,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_id & " as a_id,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_sira & " as a_sira,"
                                ' Alias-assignment form for a nonzero a_sirano; otherwise a_sira
                                ' is copied, e.g. a_sira 4 gives a_sirano 4.
                                If Fatura_Satirlari(tur_eb_y).a_sirano <> 0 Then SQL_ALT = SQL_ALT & " a_sirano =" & Fatura_Satirlari(tur_eb_y).a_sirano & " ," Else SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_sira & " as a_sirano,"
                                SQL_ALT = SQL_ALT & " N'" & TTAR.TR2UK(Fatura_Satirlari(tur_eb_y).a_tarih) & "' as a_tarih,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_cari_id & " as a_cari_id,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_stok_id & " as a_stok_id,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_ambar_id & " as a_ambar_id,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_mik & " as a_mik,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_brmfiy & " as a_brmfiy,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_kdv & " as a_kdv,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_kdvtut & " as a_kdvtut,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_isk & " as a_isk,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_isk1 & " as a_isk1,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_isk2 & " as a_isk2,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_isk3 & " as a_isk3,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_isk4 & " as a_isk4,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_isk5 & " as a_isk5,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_isktut & " as a_isktut,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_tutar & " as a_tutar,"
                                SQL_ALT = SQL_ALT & " N'" & SQL_Metin(Fatura_Satirlari(tur_eb_y).a_ack) & "' as a_ack,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_otv & " as a_otv,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_otvtut & " as a_otvtut,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_perid & " as a_perid,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_bloke & " as a_bloke,"
                                ' New stkgdet rows are also always stored with a_kesin = 0.
                                SQL_ALT = SQL_ALT & " 0 as a_kesin, "
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_fattur & " as a_fattur,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_fatid & " as a_fatid,"
                                SQL_ALT = SQL_ALT & " N'" & SQL_Metin(Fatura_Satirlari(tur_eb_y).a_sbrm) & "' as a_sbrm,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_sbrmcrp & " as a_sbrmcrp,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_sbrmmik & " as a_sbrmmik,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_sbrmfiy & " as a_sbrmfiy,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_oivy & " as a_oivy,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_oivt & " as a_oivt,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_indirim & " as a_indirim,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_gsisko & " as a_gsisko,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_gsiskt & " as a_gsiskt,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_did & " as a_did,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_dtut & " as a_dtut,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_dkur & " as a_dkur,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari(tur_eb_y).a_fatfiyat & " As a_fatfiyat, "
                                ' Zero branch id and zero reference order are inserted as NULL.
                                If Fatura_Satirlari(tur_eb_y).a_sube_id = 0 Then
                                    SQL_ALT = SQL_ALT & "  Null As a_sube_id, "
                                Else
                                    SQL_ALT = SQL_ALT & "  " & Fatura_Satirlari(tur_eb_y).a_sube_id & " as a_sube_id, "
                                End If

                                If Fatura_Satirlari(tur_eb_y).a_refsira = 0 Then
                                    SQL_ALT = SQL_ALT & "  Null As a_refsira , "
                                Else
                                    SQL_ALT = SQL_ALT & "  " & Fatura_Satirlari(tur_eb_y).a_refsira & " as a_refsira , "
                                End If

                                ' The insert reads the a_ barcode and assortment fields.
                                SQL_ALT = SQL_ALT & " N'" & SQL_Metin(Fatura_Satirlari.Item(tur_eb_y).a_barkod) & "' as a_barkod,"
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari.Item(tur_eb_y).a_asorti_mik & " As a_asorti_mik, "
                                SQL_ALT = SQL_ALT & " " & Fatura_Satirlari.Item(tur_eb_y).a_asorti_id & " As a_asorti_id "

                                If SQL_KOS(SQL_ALT) = True Then
                                    ' Stored rows switch to the update path on the next save.
                                    Fatura_Satirlari(tur_eb_y).x_statu = 1
                                Else
                                    ' Rows earlier in the list have already been written by their
                                    ' own statements when this exit is taken.
                                    Hata_text = "Evrak Satırı Kaydedilemedi."
                                    Return False
                                End If
                            End If
                        End If
                    Next tur_eb_y
                Else
                    ' Header failure in this branch returns before any stkgdet row is read.
                    Hata_text = "Evrak Güncellenemedi."
                    Return False
                End If


        End Select


        ' Reached after every row of a listed type is handled, and also for any a_tur outside both
        ' lists, where no statement was run.
        Return True
    End Function

    ''' <summary>
    ''' Turns any value into text with Convert.ToString, which gives an empty string for Nothing,
    ''' and doubles each single quote so the result can sit inside an N'...' literal; for example,
    ''' it's becomes it''s. Being Private Shared, it is available only to X_Fatura's own code and
    ''' needs no instance.
    ''' </summary>
    Private Shared Function SQL_Metin(ByVal deger As Object) As String
        Return Convert.ToString(deger).Replace("'", "''")
    End Function

End Class
