' Deletes the document loaded in Fatura_Baslik, together with its dependent rows, after checking
' that a record is selected, that it is not approved and that the user may delete. Fatura_Sil
' reads the type code a_tur and the id a_id from Fatura_Baslik, loads the account card for
' a_cari_id and a type name, then picks one of four inner branches by a_tur. The first two
' branches work on stkcdet/stkcmas and the last two on stkgdet/stkgmas. Each branch writes a text
' through Sil_Log, takes linked quantities back out of sipdet a_kapamik and removes the sipbag
' links, then deletes detail, header, nots and stokparti rows keyed by the same a_tur and a_id.
' Callers must fill Fatura_Baslik before the call and read Hata_text when False comes back.
Partial Public Class X_Fatura

    ''' <summary>
    ''' Returns False with Hata_text set when a check fails, and True once the branch for a_tur has
    ''' run. No result of SQL_KOS, SQL_TABLO or Sil_Log is read, so True means the checks passed,
    ''' not that each statement changed rows. A type code outside every Case list passes the checks,
    ''' deletes nothing and still returns True.
    ''' </summary>
    Public Function Fatura_Sil() As Boolean

        ' LTablo_Det holds the document's detail lines (a_sira, a_mik) and LTablo_Det_Sip holds
        ' the sipbag links of one such line; each SQL_TABLO call replaces the table rather than
        ' adding to it.
        Dim LTablo_Det As New DataTable
        Dim LTablo_Det_Sip As New DataTable
        ' L_STR is reused for every SQL statement, LBilgi collects the multi-line text passed to
        ' Sil_Log, and Ltur_Adi holds the type name read through VT_BILGI.
        Dim L_STR, LBilgi, Ltur_Adi As String
        Dim LSiptur As Int64
        L_STR = ""
        LSiptur = 0
        Dim BILGI As New lannolix.STOK_BILGI
        Dim i As Int64 = 0

        ' LCari is filled once from a_cari_id; only its Cari_Hesap_Kodu and Cari_Hesap_Adi are
        ' read, and only for the log text.
        Dim LCari As New XCari.Cari_Kartlar
        Ltur_Adi = ""
        LBilgi = ""

        ' A zero in either the type code or the id means no document is loaded, so the method
        ' stops before any lookup, read or write. Example: a_tur = 10 with a_id = 0 returns False
        ' with the not-selected message.
        If Fatura_Baslik.a_tur = 0 Or Fatura_Baslik.a_id = 0 Then
            Hata_text = "Silinecek Evrak Seçilmemiş."
            Return False
        End If

        ' Any nonzero a_kesin blocks deletion whatever Her_Turlu_Sil holds, so the approval has to
        ' be removed first, as the message says.
        If Fatura_Baslik.a_kesin <> 0 Then
            Hata_text = "Onaylı Evrak Silinemez. Önce Onayını Kaldırınız."
            Return False
        End If

        ' When Her_Turlu_Sil is 0 the user's PRM_Silme right is enforced; any nonzero value skips
        ' that check entirely. Example: Her_Turlu_Sil = 1 with PRM_Silme not equal to XL_Evet
        ' still goes on to the deletes.
        If Fatura_Baslik.Her_Turlu_Sil = 0 Then
            If KUL.PRM_Silme <> XL_Evet Then
                Hata_text = "Kayıt silme hakkınız yok."
                Return False
            End If
        End If


        ' Loaded before the branches so the account code and name are ready for every log text;
        ' the call's result is not checked before use.
        LCari.Kayit_Bul_ID(Fatura_Baslik.a_cari_id)


        ' VT_BILGI is called with the maxid table, the a_id and a_adi column names and the type
        ' code. Its result goes into every LBilgi text and is passed to Sil_Log as the name in the
        ' first and third branches only.
        Ltur_Adi = VT_BILGI(KUL.tper & "maxid", "a_id", "a_adi", Fatura_Baslik.a_tur)

        ' The outer Select sets a_gc by group, C for the first list and G for the second, before
        ' the inner Select picks the tables. A code in neither list skips everything down to the
        ' Return.
        Select Case Fatura_Baslik.a_tur

            ' Codes here share the stkcdet/stkcmas tables. The inner Select splits them into those
            ' that also go through irsaliye_coz and the takdet delete (10 to 14, 16, 70, 75) and
            ' those that do not (40, 41, 42, 96).
            Case 10, 11, 12, 13, 14, 16, 40, 41, 42, 70, 75, 96
                '***************************************************************
                ' Stok Çıkışlı
                '***************************************************************
                Fatura_Baslik.a_gc = "C"

                ' Every code in the outer list is covered by exactly one inner Case, so each of
                ' them reaches a delete branch.
                Select Case Fatura_Baslik.a_tur
                    Case 10, 11, 12, 13, 14, 16, 70, 75
                        ' Called with the type and id before anything is logged or deleted, while
                        ' the detail and header rows still exist.
                        irsaliye_coz(Fatura_Baslik.a_tur, Fatura_Baslik.a_id)
                        '#############################################################################################
                        '#############################################################################################
                        LBilgi = ""
                        ' Each log line is a fixed-width label, a header value and a newline. The
                        ' same block is built in every branch, so the Sil_Log text has one layout
                        ' for all types.
                        LBilgi = LBilgi & "Tür Id        : " & Fatura_Baslik.a_tur & ControlChars.NewLine
                        LBilgi = LBilgi & "Tür Adı       : " & Ltur_Adi & ControlChars.NewLine
                        LBilgi = LBilgi & "Kayıt Id      : " & Fatura_Baslik.a_id & ControlChars.NewLine
                        LBilgi = LBilgi & "İşlem No      : " & Fatura_Baslik.a_kod & ControlChars.NewLine
                        LBilgi = LBilgi & "Belge Nosu    : " & Fatura_Baslik.a_bno & ControlChars.NewLine
                        LBilgi = LBilgi & "İşlem Tarihi  : " & Fatura_Baslik.a_tarih & ControlChars.NewLine

                        LBilgi = LBilgi & "Cari Id       : " & Fatura_Baslik.a_cari_id & ControlChars.NewLine
                        LBilgi = LBilgi & "Cari Kodu     : " & LCari.Cari_Hesap_Kodu & ControlChars.NewLine
                        LBilgi = LBilgi & "Cari Adı      : " & LCari.Cari_Hesap_Adi & ControlChars.NewLine
                        LBilgi = LBilgi & " * Kdv Toplam : " & Fatura_Baslik.a_kdvtop & ControlChars.NewLine
                        LBilgi = LBilgi & " * Gen Toplam : " & Fatura_Baslik.a_tuttop & ControlChars.NewLine

                        ' Logged before the deletes from the in-memory header values, under the
                        ' category Satış Faturası and with the VT_BILGI type name as the seventh
                        ' argument.
                        Call Sil_Log("Satış Faturası", "Silindi", Fatura_Baslik.a_tur, Fatura_Baslik.a_id, Fatura_Baslik.a_kod, Fatura_Baslik.a_bno, Ltur_Adi, LBilgi)
                        '#############################################################################################
                        '#############################################################################################

                        '-----------------------------------------------
                        'SIPARIS BAGLARINI GUNCELLE
                        '-----------------------------------------------
                        L_STR = ""
                        ' The detail lines must be read before stkcdet is deleted below, because
                        ' the loop needs each line's a_sira to find its links and its a_mik to
                        ' take the order quantity back.
                        L_STR = "SELECT a_tur, a_id, a_sira, a_mik "
                        L_STR = L_STR & " FROM " & KUL.tper & "stkcdet"
                        L_STR = L_STR & " WHERE a_tur = " & Fatura_Baslik.a_tur & " AND a_id = " & Fatura_Baslik.a_id & ""

                        ' The result is a detached copy held in memory, so the loop can keep
                        ' indexing it by i while rows are updated and deleted in the database.
                        LTablo_Det = SQL_TABLO(L_STR, "T", False)


                        ' With no detail rows, Count - 1 is -1, so the loop body does not run and
                        ' no sipdet line is touched.
                        For i = 0 To LTablo_Det.Rows.Count - 1

                            L_STR = ""
                            L_STR = "SELECT a_siptur, a_sipid, a_sipsira, a_fistur, a_fisid, a_fissira "
                            L_STR = L_STR & " FROM " & KUL.tper & "sipbag"
                            L_STR = L_STR & " WHERE "
                            L_STR = L_STR & " a_fistur  = " & Fatura_Baslik.a_tur & " and "
                            L_STR = L_STR & " a_fisid   = " & Fatura_Baslik.a_id & " and "
                            ' Links are matched by document type, id and this detail line's
                            ' a_sira, so each detail line looks up only its own order link.
                            L_STR = L_STR & " a_fissira = " & NULN(LTablo_Det, i, "a_sira") & " "

                            LTablo_Det_Sip = SQL_TABLO(L_STR, "T", False)

                            ' Lines with no sipbag row were not tied to an order and are skipped
                            ' without any update.
                            If LTablo_Det_Sip.Rows.Count <> 0 Then

                                L_STR = ""
                                L_STR = "Update " & KUL.tper & "sipdet"
                                ' Takes back the quantity this line had added to the order line's
                                ' a_kapamik. Example: an order line with a_kapamik 10, linked to a
                                ' detail line with a_mik 4, ends at 6; with a_mik 10 it ends at 0.
                                L_STR = L_STR & " SET a_kapamik = a_kapamik - " & NULD(LTablo_Det, i, "a_mik")
                                ' Only row 0 of the link result is used to find the order line by
                                ' a_siptur, a_sipid and a_sipsira.
                                L_STR = L_STR & " WHERE (a_tur = " & NULN(LTablo_Det_Sip, 0, "a_siptur") & ") AND (a_id = " & NULN(LTablo_Det_Sip, 0, "a_sipid") & ") AND (a_sira = " & NULN(LTablo_Det_Sip, 0, "a_sipsira") & ")"
                                SQL_KOS(L_STR, False)


                                ' Removes every sipbag row for this detail line after its quantity
                                ' has been taken back, so no link is left pointing at a detail
                                ' line that is deleted below.
                                L_STR = "DELETE "
                                L_STR = L_STR & " FROM " & KUL.tper & "sipbag"
                                L_STR = L_STR & " WHERE "
                                L_STR = L_STR & " a_fistur  = " & Fatura_Baslik.a_tur & " and "
                                L_STR = L_STR & " a_fisid   = " & Fatura_Baslik.a_id & " and "
                                L_STR = L_STR & " a_fissira = " & NULN(LTablo_Det, i, "a_sira") & " "
                                SQL_KOS(L_STR, False)

                            End If
                        Next
                        L_STR = ""
                        ' takdet rows for the document are removed only in this branch; the other
                        ' three branches leave takdet unchanged.
                        L_STR = "DELETE FROM " & KUL.tper & "takdet"
                        L_STR = L_STR & " WHERE (a_tur = " & Fatura_Baslik.a_tur & ") AND (a_id = " & Fatura_Baslik.a_id & ")"
                        SQL_KOS(L_STR, False)

                        '-----------------------------------------------
                        'SATIŞ DETAYINI SIL
                        '-----------------------------------------------
                        L_STR = "DELETE FROM " & KUL.tper & "stkcdet"
                        ' Detail lines are deleted only now, after the loop above has finished
                        ' reading their a_sira and a_mik.
                        L_STR = L_STR & " WHERE a_tur = " & Fatura_Baslik.a_tur & " AND a_id = " & Fatura_Baslik.a_id & ""
                        SQL_KOS(L_STR, False)

                        '-----------------------------------------------
                        'SATIŞ ANASINI SIL
                        '-----------------------------------------------
                        L_STR = "DELETE FROM " & KUL.tper & "stkcmas"
                        ' The header row is removed after its detail lines, with the same type and
                        ' id key.
                        L_STR = L_STR & " WHERE a_tur = " & Fatura_Baslik.a_tur & " AND a_id = " & Fatura_Baslik.a_id & ""
                        SQL_KOS(L_STR, False)

                        '-----------------------------------------------
                        ' NOTLARI SIL 
                        '-----------------------------------------------
                        L_STR = "DELETE FROM " & KUL.tper & "nots"
                        ' Notes are keyed by type and id as well, so the WHERE clause limits the
                        ' delete to this document's notes.
                        L_STR = L_STR & " WHERE a_tur = " & Fatura_Baslik.a_tur & " AND a_id = " & Fatura_Baslik.a_id & ""
                        SQL_KOS(L_STR, False)


                        '-----------------------------------------------
                        'Stok Parti sil
                        '-----------------------------------------------

                        L_STR = ""
                        ' stokparti takes its prefix from lannolix.KUL.tfrm rather than KUL.tper
                        ' like the other tables, and is matched on the same type and id.
                        L_STR = "DELETE FROM " & lannolix.KUL.tfrm & "stokparti"
                        L_STR = L_STR & " WHERE "
                        L_STR = L_STR & " (a_tur = " & Fatura_Baslik.a_tur & ") AND "
                        L_STR = L_STR & " (a_id = " & Fatura_Baslik.a_id & ")"

                        SQL_KOS(L_STR, False)

                    ' These codes use the same stkcdet/stkcmas tables but do not call irsaliye_coz
                    ' or delete takdet rows.
                    Case 40, 41, 42, 96
                        '#############################################################################################
                        '#############################################################################################
                        LBilgi = ""
                        LBilgi = LBilgi & "Tür Id        : " & Fatura_Baslik.a_tur & ControlChars.NewLine
                        LBilgi = LBilgi & "Tür Adı       : " & Ltur_Adi & ControlChars.NewLine
                        LBilgi = LBilgi & "Kayıt Id      : " & Fatura_Baslik.a_id & ControlChars.NewLine
                        LBilgi = LBilgi & "İşlem No      : " & Fatura_Baslik.a_kod & ControlChars.NewLine
                        LBilgi = LBilgi & "Belge Nosu    : " & Fatura_Baslik.a_bno & ControlChars.NewLine
                        LBilgi = LBilgi & "İşlem Tarihi  : " & Fatura_Baslik.a_tarih & ControlChars.NewLine

                        LBilgi = LBilgi & "Cari Id       : " & Fatura_Baslik.a_cari_id & ControlChars.NewLine
                        LBilgi = LBilgi & "Cari Kodu     : " & LCari.Cari_Hesap_Kodu & ControlChars.NewLine
                        LBilgi = LBilgi & "Cari Adı      : " & LCari.Cari_Hesap_Adi & ControlChars.NewLine
                        LBilgi = LBilgi & " * Kdv Toplam : " & Fatura_Baslik.a_kdvtop & ControlChars.NewLine
                        LBilgi = LBilgi & " * Gen Toplam : " & Fatura_Baslik.a_tuttop & ControlChars.NewLine

                        ' Unlike the first branch, both the category and the name passed to
                        ' Sil_Log are the fixed text Satış İrsaliyesi; the VT_BILGI name appears
                        ' only inside LBilgi.
                        Call Sil_Log("Satış İrsaliyesi", "Silindi", Fatura_Baslik.a_tur, Fatura_Baslik.a_id, Fatura_Baslik.a_kod, Fatura_Baslik.a_bno, "Satış İrsaliyesi", LBilgi)
                        '#############################################################################################
                        '#############################################################################################

                        '-----------------------------------------------
                        'SIPARIS BAGLARINI GUNCELLE
                        '-----------------------------------------------
                        L_STR = ""
                        L_STR = "SELECT a_tur, a_id, a_sira, a_mik "
                        L_STR = L_STR & " FROM " & KUL.tper & "stkcdet"
                        L_STR = L_STR & " WHERE a_tur = " & Fatura_Baslik.a_tur & " AND a_id = " & Fatura_Baslik.a_id & ""

                        ' As in the first branch, the detail lines are read before stkcdet is
                        ' deleted, so their a_sira and a_mik are still available to the link loop.
                        LTablo_Det = SQL_TABLO(L_STR, "T", False)


                        For i = 0 To LTablo_Det.Rows.Count - 1

                            L_STR = ""
                            L_STR = "SELECT a_siptur, a_sipid, a_sipsira, a_fistur, a_fisid, a_fissira "
                            L_STR = L_STR & " FROM " & KUL.tper & "sipbag"
                            L_STR = L_STR & " WHERE "
                            L_STR = L_STR & " a_fistur  = " & Fatura_Baslik.a_tur & " and "
                            L_STR = L_STR & " a_fisid   = " & Fatura_Baslik.a_id & " and "
                            L_STR = L_STR & " a_fissira = " & NULN(LTablo_Det, i, "a_sira") & " "

                            ' Each detail line gets its own sipbag query, so a document with n
                            ' lines runs n link lookups.
                            LTablo_Det_Sip = SQL_TABLO(L_STR, "T", False)

                            If LTablo_Det_Sip.Rows.Count <> 0 Then

                                L_STR = ""
                                L_STR = "Update " & KUL.tper & "sipdet"
                                ' Same reversal as above: the linked order line's a_kapamik drops
                                ' by this detail line's a_mik.
                                L_STR = L_STR & " SET a_kapamik = a_kapamik - " & NULD(LTablo_Det, i, "a_mik")
                                L_STR = L_STR & " WHERE (a_tur = " & NULN(LTablo_Det_Sip, 0, "a_siptur") & ") AND (a_id = " & NULN(LTablo_Det_Sip, 0, "a_sipid") & ") AND (a_sira = " & NULN(LTablo_Det_Sip, 0, "a_sipsira") & ")"
                                SQL_KOS(L_STR, False)


                                L_STR = "DELETE "
                                L_STR = L_STR & " FROM " & KUL.tper & "sipbag"
                                L_STR = L_STR & " WHERE "
                                L_STR = L_STR & " a_fistur  = " & Fatura_Baslik.a_tur & " and "
                                L_STR = L_STR & " a_fisid   = " & Fatura_Baslik.a_id & " and "
                                L_STR = L_STR & " a_fissira = " & NULN(LTablo_Det, i, "a_sira") & " "
                                SQL_KOS(L_STR, False)

                            End If
                        Next
                        '-----------------------------------------------
                        'SATIŞ DETAYINI SIL
                        '-----------------------------------------------
                        L_STR = "DELETE FROM " & KUL.tper & "stkcdet"
                        L_STR = L_STR & " WHERE a_tur = " & Fatura_Baslik.a_tur & " AND a_id = " & Fatura_Baslik.a_id & ""
                        ' stkcdet is cleared before stkcmas, as in the first branch, and only
                        ' after the link loop has finished.
                        SQL_KOS(L_STR)

                        '-----------------------------------------------
                        'SATIŞ ANASINI SIL
                        '-----------------------------------------------
                        L_STR = "DELETE FROM " & KUL.tper & "stkcmas"
                        L_STR = L_STR & " WHERE a_tur = " & Fatura_Baslik.a_tur & " AND a_id = " & Fatura_Baslik.a_id & ""
                        SQL_KOS(L_STR)

                        '-----------------------------------------------
                        ' NOTLARI SIL 
                        '-----------------------------------------------
                        L_STR = "DELETE FROM " & KUL.tper & "nots"
                        L_STR = L_STR & " WHERE a_tur = " & Fatura_Baslik.a_tur & " AND a_id = " & Fatura_Baslik.a_id & ""
                        ' Notes for this type and id are removed, as in every branch.
                        SQL_KOS(L_STR)


                        '-----------------------------------------------
                        'Stok Parti sil
                        '-----------------------------------------------

                        L_STR = ""
                        ' stokparti is cleared last, under the tfrm prefix.
                        L_STR = "DELETE FROM " & lannolix.KUL.tfrm & "stokparti"
                        L_STR = L_STR & " WHERE "
                        L_STR = L_STR & " (a_tur = " & Fatura_Baslik.a_tur & ") AND "
                        L_STR = L_STR & " (a_id = " & Fatura_Baslik.a_id & ")"

                        SQL_KOS(L_STR, False)

                End Select

            ' Codes here use the stkgdet/stkgmas tables. 43, 44 and 69 are split off below; they
            ' skip irsaliye_coz and the mustahsil and gidermakbuz deletes.
            Case 17, 18, 19, 20, 21, 22, 43, 44, 54, 69, 71, 87, 88

                ' a_gc on the shared header is set to G for this group, where the first group sets
                ' C, and it keeps that value after the method returns.
                Fatura_Baslik.a_gc = "G"

                Select Case Fatura_Baslik.a_tur
                    Case 17, 18, 19, 20, 21, 22, 54, 71, 87, 88
                        ' As in the first branch, irsaliye_coz runs before logging and before any
                        ' row of the document is removed.
                        irsaliye_coz(Fatura_Baslik.a_tur, Fatura_Baslik.a_id)
                        '#############################################################################################
                        '#############################################################################################
                        LBilgi = ""
                        LBilgi = LBilgi & "Tür Id        : " & Fatura_Baslik.a_tur & ControlChars.NewLine
                        LBilgi = LBilgi & "Tür Adı       : " & Ltur_Adi & ControlChars.NewLine
                        LBilgi = LBilgi & "Kayıt Id      : " & Fatura_Baslik.a_id & ControlChars.NewLine
                        LBilgi = LBilgi & "İşlem No      : " & Fatura_Baslik.a_kod & ControlChars.NewLine
                        LBilgi = LBilgi & "Belge Nosu    : " & Fatura_Baslik.a_bno & ControlChars.NewLine
                        LBilgi = LBilgi & "İşlem Tarihi  : " & Fatura_Baslik.a_tarih & ControlChars.NewLine

                        LBilgi = LBilgi & "Cari Id       : " & Fatura_Baslik.a_cari_id & ControlChars.NewLine
                        LBilgi = LBilgi & "Cari Kodu     : " & LCari.Cari_Hesap_Kodu & ControlChars.NewLine
                        LBilgi = LBilgi & "Cari Adı      : " & LCari.Cari_Hesap_Adi & ControlChars.NewLine
                        LBilgi = LBilgi & " * Kdv Toplam : " & Fatura_Baslik.a_kdvtop & ControlChars.NewLine
                        LBilgi = LBilgi & " * Gen Toplam : " & Fatura_Baslik.a_tuttop & ControlChars.NewLine

                        ' Logged under Alış Faturası with the VT_BILGI type name as the seventh
                        ' argument.
                        Call Sil_Log("Alış Faturası", "Silindi", Fatura_Baslik.a_tur, Fatura_Baslik.a_id, Fatura_Baslik.a_kod, Fatura_Baslik.a_bno, Ltur_Adi, LBilgi)
                        '#############################################################################################
                        '#############################################################################################

                        '-----------------------------------------------
                        'SIPARIS BAGLARINI GUNCELLE
                        '-----------------------------------------------
                        L_STR = ""
                        L_STR = "SELECT a_tur, a_id, a_sira, a_mik "
                        ' Detail lines come from stkgdet here, so the link reversal reads
                        ' quantities from this group's own line table.
                        L_STR = L_STR & " FROM " & KUL.tper & "stkgdet"
                        L_STR = L_STR & " WHERE a_tur = " & Fatura_Baslik.a_tur & " AND a_id = " & Fatura_Baslik.a_id & ""

                        LTablo_Det = SQL_TABLO(L_STR, "T", False)


                        ' No detail rows means the loop does not run and sipdet is left unchanged.
                        For i = 0 To LTablo_Det.Rows.Count - 1

                            L_STR = ""
                            L_STR = "SELECT a_siptur, a_sipid, a_sipsira, a_fistur, a_fisid, a_fissira "
                            L_STR = L_STR & " FROM " & KUL.tper & "sipbag"
                            L_STR = L_STR & " WHERE "
                            L_STR = L_STR & " a_fistur  = " & Fatura_Baslik.a_tur & " and "
                            L_STR = L_STR & " a_fisid   = " & Fatura_Baslik.a_id & " and "
                            L_STR = L_STR & " a_fissira = " & NULN(LTablo_Det, i, "a_sira") & " "

                            LTablo_Det_Sip = SQL_TABLO(L_STR, "T", False)

                            If LTablo_Det_Sip.Rows.Count <> 0 Then

                                L_STR = ""
                                L_STR = "Update " & KUL.tper & "sipdet"
                                ' The linked order line's a_kapamik drops by the detail line's
                                ' a_mik, read before stkgdet is deleted.
                                L_STR = L_STR & " SET a_kapamik = a_kapamik - " & NULD(LTablo_Det, i, "a_mik")
                                L_STR = L_STR & " WHERE (a_tur = " & NULN(LTablo_Det_Sip, 0, "a_siptur") & ") AND (a_id = " & NULN(LTablo_Det_Sip, 0, "a_sipid") & ") AND (a_sira = " & NULN(LTablo_Det_Sip, 0, "a_sipsira") & ")"
                                SQL_KOS(L_STR, False)


                                L_STR = "DELETE "
                                L_STR = L_STR & " FROM " & KUL.tper & "sipbag"
                                L_STR = L_STR & " WHERE "
                                L_STR = L_STR & " a_fistur  = " & Fatura_Baslik.a_tur & " and "
                                L_STR = L_STR & " a_fisid   = " & Fatura_Baslik.a_id & " and "
                                L_STR = L_STR & " a_fissira = " & NULN(LTablo_Det, i, "a_sira") & " "
                                SQL_KOS(L_STR, False)

                            End If
                        Next
                        '-----------------------------------------------
                        'ALIŞ DETAYINI SIL
                        '-----------------------------------------------
                        L_STR = "DELETE FROM " & KUL.tper & "stkgdet"
                        ' stkgdet is deleted before stkgmas, after the link loop has read every
                        ' line.
                        L_STR = L_STR & " WHERE a_tur = " & Fatura_Baslik.a_tur & " AND a_id = " & Fatura_Baslik.a_id & ""
                        SQL_KOS(L_STR)

                        '-----------------------------------------------
                        'ALIŞ ANASINI SIL
                        '-----------------------------------------------
                        L_STR = "DELETE FROM " & KUL.tper & "stkgmas"
                        L_STR = L_STR & " WHERE a_tur = " & Fatura_Baslik.a_tur & " AND a_id = " & Fatura_Baslik.a_id & ""
                        SQL_KOS(L_STR)

                        '-----------------------------------------------
                        ' NOTLARI SIL 
                        '-----------------------------------------------
                        L_STR = "DELETE FROM " & KUL.tper & "nots"
                        L_STR = L_STR & " WHERE a_tur = " & Fatura_Baslik.a_tur & " AND a_id = " & Fatura_Baslik.a_id & ""
                        SQL_KOS(L_STR)

                        ' Only type 22 also has mustahsil rows removed, keyed by the same type and
                        ' id.
                        If Fatura_Baslik.a_tur = 22 Then

                            L_STR = ""
                            L_STR = "DELETE FROM " & KUL.tper & "mustahsil"
                            L_STR = L_STR & " WHERE (a_tur = " & Fatura_Baslik.a_tur & ") AND (a_id = " & Fatura_Baslik.a_id & ")"
                            SQL_KOS(L_STR, False)
                        End If

                        ' Only type 88 also has gidermakbuz rows removed; every other code in this
                        ' list skips both extra deletes.
                        If Fatura_Baslik.a_tur = 88 Then

                            L_STR = ""
                            L_STR = "DELETE FROM " & KUL.tper & "gidermakbuz"
                            L_STR = L_STR & " WHERE (a_tur = " & Fatura_Baslik.a_tur & ") AND (a_id = " & Fatura_Baslik.a_id & ")"
                            SQL_KOS(L_STR, False)
                        End If


                        '-----------------------------------------------
                        'Stok Parti sil
                        '-----------------------------------------------

                        L_STR = ""
                        ' stokparti uses the tfrm prefix here too, with the same type and id key.
                        L_STR = "DELETE FROM " & lannolix.KUL.tfrm & "stokparti"
                        L_STR = L_STR & " WHERE "
                        L_STR = L_STR & " (a_tur = " & Fatura_Baslik.a_tur & ") AND "
                        L_STR = L_STR & " (a_id = " & Fatura_Baslik.a_id & ")"

                        SQL_KOS(L_STR, False)

                    ' These codes use stkgdet/stkgmas without irsaliye_coz, mustahsil or
                    ' gidermakbuz steps.
                    Case 43, 44, 69
                        '#############################################################################################
                        '#############################################################################################
                        LBilgi = LBilgi & "Tür Id        : " & Fatura_Baslik.a_tur & ControlChars.NewLine
                        ' LBilgi is not cleared in this branch, but it is still empty because it
                        ' was set to an empty string at the start and only one branch runs per
                        ' call.
                        LBilgi = LBilgi & "Tür Adı       : " & Ltur_Adi & ControlChars.NewLine
                        LBilgi = LBilgi & "Kayıt Id      : " & Fatura_Baslik.a_id & ControlChars.NewLine
                        LBilgi = LBilgi & "İşlem No      : " & Fatura_Baslik.a_kod & ControlChars.NewLine
                        LBilgi = LBilgi & "Belge Nosu    : " & Fatura_Baslik.a_bno & ControlChars.NewLine
                        LBilgi = LBilgi & "İşlem Tarihi  : " & Fatura_Baslik.a_tarih & ControlChars.NewLine

                        LBilgi = LBilgi & "Cari Id       : " & Fatura_Baslik.a_cari_id & ControlChars.NewLine
                        LBilgi = LBilgi & "Cari Kodu     : " & LCari.Cari_Hesap_Kodu & ControlChars.NewLine
                        LBilgi = LBilgi & "Cari Adı      : " & LCari.Cari_Hesap_Adi & ControlChars.NewLine
                        LBilgi = LBilgi & " * Kdv Toplam : " & Fatura_Baslik.a_kdvtop & ControlChars.NewLine
                        LBilgi = LBilgi & " * Gen Toplam : " & Fatura_Baslik.a_tuttop & ControlChars.NewLine

                        ' Logged under Alış İrsaliyesi with the fixed name Mal Alım İrsaliyesi;
                        ' Ltur_Adi still appears inside the text.
                        Call Sil_Log("Alış İrsaliyesi", "Silindi", Fatura_Baslik.a_tur, Fatura_Baslik.a_id, Fatura_Baslik.a_kod, Fatura_Baslik.a_bno, "Mal Alım İrsaliyesi", LBilgi)
                        '#############################################################################################
                        '#############################################################################################

                        '-----------------------------------------------
                        'SIPARIS BAGLARINI GUNCELLE
                        '-----------------------------------------------
                        L_STR = ""
                        L_STR = "SELECT a_tur, a_id, a_sira, a_mik "
                        ' Detail lines are read from stkgdet before that table is cleared, so each
                        ' line's a_sira and a_mik reach the link loop.
                        L_STR = L_STR & " FROM " & KUL.tper & "stkgdet"
                        L_STR = L_STR & " WHERE a_tur = " & Fatura_Baslik.a_tur & " AND a_id = " & Fatura_Baslik.a_id & ""

                        LTablo_Det = SQL_TABLO(L_STR, "T", False)


                        For i = 0 To LTablo_Det.Rows.Count - 1

                            L_STR = ""
                            L_STR = "SELECT a_siptur, a_sipid, a_sipsira, a_fistur, a_fisid, a_fissira "
                            L_STR = L_STR & " FROM " & KUL.tper & "sipbag"
                            L_STR = L_STR & " WHERE "
                            L_STR = L_STR & " a_fistur  = " & Fatura_Baslik.a_tur & " and "
                            L_STR = L_STR & " a_fisid   = " & Fatura_Baslik.a_id & " and "
                            L_STR = L_STR & " a_fissira = " & NULN(LTablo_Det, i, "a_sira") & " "

                            ' One sipbag lookup per detail line, matched on this document and the
                            ' line's a_sira.
                            LTablo_Det_Sip = SQL_TABLO(L_STR, "T", False)

                            If LTablo_Det_Sip.Rows.Count <> 0 Then

                                L_STR = ""
                                L_STR = "Update " & KUL.tper & "sipdet"
                                ' Example: an order line with a_kapamik 8 linked to a detail line
                                ' with a_mik 3 ends at 5.
                                L_STR = L_STR & " SET a_kapamik = a_kapamik - " & NULD(LTablo_Det, i, "a_mik")
                                L_STR = L_STR & " WHERE (a_tur = " & NULN(LTablo_Det_Sip, 0, "a_siptur") & ") AND (a_id = " & NULN(LTablo_Det_Sip, 0, "a_sipid") & ") AND (a_sira = " & NULN(LTablo_Det_Sip, 0, "a_sipsira") & ")"
                                SQL_KOS(L_STR, False)


                                L_STR = "DELETE "
                                L_STR = L_STR & " FROM " & KUL.tper & "sipbag"
                                L_STR = L_STR & " WHERE "
                                L_STR = L_STR & " a_fistur  = " & Fatura_Baslik.a_tur & " and "
                                L_STR = L_STR & " a_fisid   = " & Fatura_Baslik.a_id & " and "
                                L_STR = L_STR & " a_fissira = " & NULN(LTablo_Det, i, "a_sira") & " "
                                SQL_KOS(L_STR, False)

                            End If
                        Next
                        '-----------------------------------------------
                        'ALIŞ DETAYINI SIL
                        '-----------------------------------------------
                        L_STR = "DELETE FROM " & KUL.tper & "stkgdet"
                        ' stkgdet is deleted before stkgmas, as in the branch above.
                        L_STR = L_STR & " WHERE a_tur = " & Fatura_Baslik.a_tur & " AND a_id = " & Fatura_Baslik.a_id & ""
                        SQL_KOS(L_STR)

                        '-----------------------------------------------
                        'ALIŞ ANASINI SIL
                        '-----------------------------------------------
                        L_STR = "DELETE FROM " & KUL.tper & "stkgmas"
                        L_STR = L_STR & " WHERE a_tur = " & Fatura_Baslik.a_tur & " AND a_id = " & Fatura_Baslik.a_id & ""
                        SQL_KOS(L_STR)

                        '-----------------------------------------------
                        ' NOTLARI SIL 
                        '-----------------------------------------------
                        L_STR = "DELETE FROM " & KUL.tper & "nots"
                        L_STR = L_STR & " WHERE a_tur = " & Fatura_Baslik.a_tur & " AND a_id = " & Fatura_Baslik.a_id & ""
                        ' Notes for this type and id are removed before the stokparti rows.
                        SQL_KOS(L_STR)

                        '-----------------------------------------------
                        'Stok Parti sil
                        '-----------------------------------------------

                        L_STR = ""
                        ' stokparti is cleared last in this branch, under the tfrm prefix.
                        L_STR = "DELETE FROM " & lannolix.KUL.tfrm & "stokparti"
                        L_STR = L_STR & " WHERE "
                        L_STR = L_STR & " (a_tur = " & Fatura_Baslik.a_tur & ") AND "
                        L_STR = L_STR & " (a_id = " & Fatura_Baslik.a_id & ")"

                        SQL_KOS(L_STR, False)

                End Select

        End Select

        ' Reached for every code that passes the checks, including codes that matched no Case and
        ' deleted nothing.
        Return True

    End Function


End Class
