' Loads one invoice, identified by a type code and an id, from the database into the class's
' shared state. Header fields go into Fatura_Baslik, and each line item becomes a Veri_Detay in
' Fatura_Satirlari. Fatura_Bul picks a header table and a line table by the type code and reads
' the header first. Only when the header exists does it replace the line list with the rows whose
' a_fattur and a_fatid equal that type and id. Two type groups are handled: one reads stkcmas and
' stkcdet, the other reads stkgmas and stkgdet, and types 22 and 88 also pull extra header amounts
' from the mustahsil and gidermakbuz tables. Callers read the loaded data from Fatura_Baslik and
' Fatura_Satirlari, and the Boolean only reports whether a header row was found for a handled
' type.
Partial Public Class X_Fatura
    ''' <summary>
    ''' Returns True once the header and its lines are loaded, and False when no header row matches.
    ''' A Tur outside both Case lists matches no branch, so no query runs, the shared header and
    ''' line list are left as they were, and the function's implicit return value stays at its
    ''' default of False.
    ''' </summary>
    Public Function Fatura_Bul(Tur As Int64, Id As Int64) As Boolean
        Dim Sql_Text As String = ""
        Dim R As Int64 = 0
        ' TB holds the header query result and TB2 the line query result. Sat is assigned a fresh
        ' Veri_Detay on every loop pass, so each list entry is a separate object rather than one
        ' instance overwritten repeatedly.
        Dim TB As New DataTable, TB2 As New DataTable, Sat As Veri_Detay

        ' Tur chooses the table pair and is also written into the WHERE clause as the a_tur value.
        ' For example, Tur = 10 and Id = 5 read stkcmas with "a_tur = 10 AND a_id = 5", while Tur
        ' = 17 reads stkgmas with the same filter shape.
        Select Case Tur 'Fatura Tipleri
            Case 10, 11, 12, 13, 14, 16, 40, 41, 42, 70, 75, 96 'Stok İşlem Faturaları
                ' The header column list is built up in pieces. Each column named here is read
                ' below by the same name, and the list is identical to the one in the second type
                ' group, so the two must be changed together.
                Sql_Text = "SELECT   a_tur, a_id, a_kod, a_bno, a_ack, a_tarih, a_irsaliye, a_irsaliyetar, a_vadetarihi, "
                Sql_Text = Sql_Text & " a_cari_id, a_ambar_id, a_oplan_id, a_giskonto, a_isktop, a_kdvtop, a_otvtop, "
                Sql_Text = Sql_Text & " a_tuttop, a_cuser, a_cdate, a_ctime, a_muser, a_mdate, a_mtime, a_bloke, a_kesin, "
                Sql_Text = Sql_Text & " a_ciktur, a_fcari, a_fadres1, a_fadres2, a_fvno, a_fvda, a_ka, a_personel, "
                Sql_Text = Sql_Text & " a_fattur, a_katur, a_kayer, a_taksay, a_komtut, a_dkatur, a_dkayer, a_dtaksay, a_harpuan, "
                Sql_Text = Sql_Text & " a_kdvtevora, a_kdvtevtut, a_indirtop, a_masraftop, a_kdvyuv, a_yer, "
                Sql_Text = Sql_Text & " a_yerid, a_yertur, a_oivt, a_adresid, a_sipno, a_did, a_dtut, a_dkur, a_kalisktop, a_sube_id, a_var_id, a_fl_id, a_efat, a_yurtdisi"
                ' KUL.tper is placed directly in front of the table name, so the header is read
                ' from stkcmas under whatever prefix that value holds; every other query in this
                ' function uses the same prefix.
                Sql_Text = Sql_Text & " FROM " & KUL.tper & "stkcmas"
                Sql_Text = Sql_Text & " WHERE "
                ' Tur and Id are Int64 values concatenated into the SQL text as plain numbers. Tur
                ' = 12 and Id = 340 give " a_tur = 12 AND a_id = 340", so the pair must identify a
                ' single header row.
                Sql_Text = Sql_Text & " a_tur = " & Tur & "  "
                Sql_Text = Sql_Text & " AND a_id  = " & Id & "  "

                ' The header must be read before anything else, because its existence decides
                ' whether the line list is touched at all.
                TB = SQL_TABLO(Sql_Text, "T", False, False, False)
                ' When no header row matches, Fatura_Baslik_Temizle resets the header and the
                ' function returns False before the line query runs.
                If TB.Rows.Count = 0 Then
                    Fatura_Baslik_Temizle()
                    Return False
                End If

                ' Only row 0 is read, so if several rows share the same type and id, the first one
                ' returned is used. Identifier and flag columns go through NULN, text and date
                ' columns through NULA, and amounts and rates through NULD.
                Fatura_Baslik.a_tur = NULN(TB, 0, "a_tur")
                Fatura_Baslik.a_id = NULN(TB, 0, "a_id")
                Fatura_Baslik.a_kod = NULA(TB, 0, "a_kod")
                Fatura_Baslik.a_bno = NULA(TB, 0, "a_bno")
                Fatura_Baslik.a_ack = NULA(TB, 0, "a_ack")
                Fatura_Baslik.a_tarih = NULA(TB, 0, "a_tarih")
                Fatura_Baslik.a_irsaliye = NULA(TB, 0, "a_irsaliye")
                Fatura_Baslik.a_irsaliyetar = NULA(TB, 0, "a_irsaliyetar")
                Fatura_Baslik.a_vadetarihi = NULA(TB, 0, "a_vadetarihi")
                Fatura_Baslik.a_cari_id = NULN(TB, 0, "a_cari_id")
                Fatura_Baslik.a_ambar_id = NULN(TB, 0, "a_ambar_id")
                Fatura_Baslik.a_oplan_id = NULN(TB, 0, "a_oplan_id")
                Fatura_Baslik.a_giskonto = NULD(TB, 0, "a_giskonto")
                Fatura_Baslik.a_isktop = NULD(TB, 0, "a_isktop")
                Fatura_Baslik.a_kdvtop = NULD(TB, 0, "a_kdvtop")
                Fatura_Baslik.a_otvtop = NULD(TB, 0, "a_otvtop")
                Fatura_Baslik.a_tuttop = NULD(TB, 0, "a_tuttop")
                Fatura_Baslik.a_cuser = NULN(TB, 0, "a_cuser")
                Fatura_Baslik.a_cdate = NULA(TB, 0, "a_cdate")
                Fatura_Baslik.a_ctime = NULA(TB, 0, "a_ctime")
                Fatura_Baslik.a_muser = NULN(TB, 0, "a_muser")
                Fatura_Baslik.a_mdate = NULA(TB, 0, "a_mdate")
                Fatura_Baslik.a_mtime = NULA(TB, 0, "a_mtime")
                Fatura_Baslik.a_bloke = NULN(TB, 0, "a_bloke")
                Fatura_Baslik.a_kesin = NULN(TB, 0, "a_kesin")
                Fatura_Baslik.a_ciktur = NULA(TB, 0, "a_ciktur")
                Fatura_Baslik.a_fcari = NULA(TB, 0, "a_fcari")
                Fatura_Baslik.a_fadres1 = NULA(TB, 0, "a_fadres1")
                Fatura_Baslik.a_fadres2 = NULA(TB, 0, "a_fadres2")
                Fatura_Baslik.a_fvno = NULA(TB, 0, "a_fvno")
                Fatura_Baslik.a_fvda = NULA(TB, 0, "a_fvda")
                Fatura_Baslik.a_ka = NULA(TB, 0, "a_ka")
                Fatura_Baslik.a_personel = NULN(TB, 0, "a_personel")
                Fatura_Baslik.a_fattur = NULN(TB, 0, "a_fattur")
                Fatura_Baslik.a_katur = NULN(TB, 0, "a_katur")
                Fatura_Baslik.a_kayer = NULN(TB, 0, "a_kayer")
                Fatura_Baslik.a_taksay = NULN(TB, 0, "a_taksay")
                Fatura_Baslik.a_komtut = NULD(TB, 0, "a_komtut")
                Fatura_Baslik.a_dkatur = NULN(TB, 0, "a_dkatur")
                Fatura_Baslik.a_dkayer = NULN(TB, 0, "a_dkayer")
                Fatura_Baslik.a_dtaksay = NULN(TB, 0, "a_dtaksay")
                Fatura_Baslik.a_harpuan = NULD(TB, 0, "a_harpuan")
                Fatura_Baslik.a_kdvtevora = NULD(TB, 0, "a_kdvtevora")
                Fatura_Baslik.a_kdvtevtut = NULD(TB, 0, "a_kdvtevtut")
                Fatura_Baslik.a_indirtop = NULD(TB, 0, "a_indirtop")
                Fatura_Baslik.a_masraftop = NULD(TB, 0, "a_masraftop")
                Fatura_Baslik.a_kdvyuv = NULD(TB, 0, "a_kdvyuv")
                Fatura_Baslik.a_yer = NULA(TB, 0, "a_yer")
                Fatura_Baslik.a_yerid = NULN(TB, 0, "a_yerid")
                Fatura_Baslik.a_yertur = NULN(TB, 0, "a_yertur")
                Fatura_Baslik.a_oivt = NULD(TB, 0, "a_oivt")
                Fatura_Baslik.a_adresid = NULN(TB, 0, "a_adresid")
                Fatura_Baslik.a_sipno = NULA(TB, 0, "a_sipno")
                Fatura_Baslik.a_did = NULN(TB, 0, "a_did")
                Fatura_Baslik.a_dtut = NULD(TB, 0, "a_dtut")
                Fatura_Baslik.a_dkur = NULD(TB, 0, "a_dkur")
                Fatura_Baslik.a_kalisktop = NULD(TB, 0, "a_kalisktop")
                Fatura_Baslik.a_sube_id = NULN(TB, 0, "a_sube_id")
                Fatura_Baslik.a_var_id = NULN(TB, 0, "a_var_id")
                Fatura_Baslik.a_fl_id = NULN(TB, 0, "a_fl_id")
                Fatura_Baslik.a_efat = NULN(TB, 0, "a_efat")
                Fatura_Baslik.a_yurtdisi = NULN(TB, 0, "a_yurtdisi")
                Sql_Text = ""
                ' Line items are selected by the link columns a_fattur and a_fatid, not by their
                ' own a_tur and a_id. Each line row is therefore found through the invoice it
                ' belongs to, and its own a_tur and a_id are copied into the entry unchanged.
                Sql_Text = "SELECT  a_tur, a_id, a_sira, a_sirano, a_tarih, a_cari_id, a_stok_id, a_ambar_id, a_mik, a_brmfiy, a_kdv, a_kdvtut, a_isk, a_isk1, a_isk2, a_isktut, a_otv, a_otvtut, a_tutar, a_ack, "
                Sql_Text = Sql_Text & " a_durum, a_perid, a_atar, a_bloke, a_kesin, a_did, a_dtut, a_dkur, a_indirim, a_masraf, a_isk3, a_isk4, a_isk5, a_masmer, a_masyer, a_fatfiyat, a_fateh, a_fattur,"
                Sql_Text = Sql_Text & " a_fatid, a_sbrm, a_sbrmcrp, a_sbrmmik, a_sbrmfiy, a_oivy, a_oivt, a_gsisko, a_gsiskt, a_refsira, a_sube_id, a_asorti_id, a_asorti_mik, a_barkod"
                Sql_Text = Sql_Text & " FROM " & KUL.tper & "stkcdet"
                Sql_Text = Sql_Text & " WHERE "
                ' For Tur = 12 and Id = 340 this becomes "a_fattur = 12 AND a_fatid = 340", the
                ' same pair the header was found by, which ties the loaded lines to the loaded
                ' header.
                Sql_Text = Sql_Text & " a_fattur = " & Tur & "  "
                Sql_Text = Sql_Text & " AND a_fatid  = " & Id & "  "
                TB2 = SQL_TABLO(Sql_Text, "T", False, False, False)
                ' Clearing happens here, after the header is confirmed, so lines from a previously
                ' loaded invoice never remain beside the new ones. The list is rebuilt in whatever
                ' order the query returns the rows, because no ORDER BY is given.
                Fatura_Satirlari.Clear()
                ' With zero matching line rows the loop runs from 0 to -1 and does nothing. The
                ' list stays empty, but the function still returns True because the header was
                ' found.
                For R = 0 To TB2.Rows.Count - 1
                    Sat = New Veri_Detay
                    ' Every entry built from a database row gets x_statu = 1 before its columns
                    ' are filled, so all loaded lines carry the same status value.
                    Sat.x_statu = 1
                    Sat.a_tur = NULN(TB2, R, "a_tur")
                    Sat.a_id = NULN(TB2, R, "a_id")
                    Sat.a_sira = NULN(TB2, R, "a_sira")
                    Sat.a_sirano = NULN(TB2, R, "a_sirano")
                    Sat.a_tarih = NULA(TB2, R, "a_tarih")
                    Sat.a_cari_id = NULN(TB2, R, "a_cari_id")
                    Sat.a_stok_id = NULN(TB2, R, "a_stok_id")
                    Sat.a_ambar_id = NULN(TB2, R, "a_ambar_id")
                    Sat.a_mik = NULD(TB2, R, "a_mik")
                    Sat.a_brmfiy = NULD(TB2, R, "a_brmfiy")
                    Sat.a_kdv = NULD(TB2, R, "a_kdv")
                    Sat.a_kdvtut = NULD(TB2, R, "a_kdvtut")
                    Sat.a_isk = NULD(TB2, R, "a_isk")
                    Sat.a_isk1 = NULD(TB2, R, "a_isk1")
                    Sat.a_isk2 = NULD(TB2, R, "a_isk2")
                    Sat.a_isktut = NULD(TB2, R, "a_isktut")
                    Sat.a_otv = NULD(TB2, R, "a_otv")
                    Sat.a_otvtut = NULD(TB2, R, "a_otvtut")
                    Sat.a_tutar = NULD(TB2, R, "a_tutar")
                    Sat.a_ack = NULA(TB2, R, "a_ack")
                    Sat.a_durum = NULA(TB2, R, "a_durum")
                    Sat.a_perid = NULN(TB2, R, "a_perid")
                    Sat.a_atar = NULA(TB2, R, "a_atar")
                    Sat.a_bloke = NULN(TB2, R, "a_bloke")
                    Sat.a_kesin = NULN(TB2, R, "a_kesin")
                    Sat.a_did = NULN(TB2, R, "a_did")
                    Sat.a_dtut = NULD(TB2, R, "a_dtut")
                    Sat.a_dkur = NULD(TB2, R, "a_dkur")
                    Sat.a_indirim = NULD(TB2, R, "a_indirim")
                    Sat.a_masraf = NULD(TB2, R, "a_masraf")
                    Sat.a_isk3 = NULD(TB2, R, "a_isk3")
                    Sat.a_isk4 = NULD(TB2, R, "a_isk4")
                    Sat.a_isk5 = NULD(TB2, R, "a_isk5")
                    Sat.a_masmer = NULN(TB2, R, "a_masmer")
                    Sat.a_masyer = NULN(TB2, R, "a_masyer")
                    Sat.a_fatfiyat = NULD(TB2, R, "a_fatfiyat")
                    Sat.a_fateh = NULA(TB2, R, "a_fateh")
                    Sat.a_fattur = NULN(TB2, R, "a_fattur")
                    Sat.a_fatid = NULN(TB2, R, "a_fatid")
                    Sat.a_sbrm = NULA(TB2, R, "a_sbrm")
                    Sat.a_sbrmcrp = NULD(TB2, R, "a_sbrmcrp")
                    Sat.a_sbrmmik = NULD(TB2, R, "a_sbrmmik")
                    Sat.a_sbrmfiy = NULD(TB2, R, "a_sbrmfiy")
                    Sat.a_oivy = NULD(TB2, R, "a_oivy")
                    Sat.a_oivt = NULD(TB2, R, "a_oivt")
                    Sat.a_gsisko = NULD(TB2, R, "a_gsisko")
                    Sat.a_gsiskt = NULD(TB2, R, "a_gsiskt")
                    Sat.a_refsira = NULD(TB2, R, "a_refsira")
                    Sat.a_sube_id = NULD(TB2, R, "a_sube_id")
                    Sat.a_asorti_id = NULN(TB2, R, "a_asorti_id")
                    Sat.a_asorti_mik = NULN(TB2, R, "a_asorti_mik")
                    Sat.a_barkod = NULA(TB2, R, "a_barkod")
                    ' Entries are appended one per result row, so the list count equals
                    ' TB2.Rows.Count when the loop ends.
                    Fatura_Satirlari.Add(Sat)
                Next
                ' Assigning the function name sets the return value without leaving. Execution
                ' falls through to End Select and the function ends returning True.
                Fatura_Bul = True

            ' This group mirrors the first column for column but reads stkgmas and stkgdet.
            ' Between the header and the lines it adds extra reads for types 22 and 88.
            Case 17, 18, 19, 20, 21, 22, 43, 44, 54, 69, 71, 87, 88 'Stok Giriş Faturaları
                Sql_Text = "SELECT   a_tur, a_id, a_kod, a_bno, a_ack, a_tarih, a_irsaliye, a_irsaliyetar, a_vadetarihi, "
                Sql_Text = Sql_Text & " a_cari_id, a_ambar_id, a_oplan_id, a_giskonto, a_isktop, a_kdvtop, a_otvtop, "
                Sql_Text = Sql_Text & " a_tuttop, a_cuser, a_cdate, a_ctime, a_muser, a_mdate, a_mtime, a_bloke, a_kesin, "
                Sql_Text = Sql_Text & " a_ciktur, a_fcari, a_fadres1, a_fadres2, a_fvno, a_fvda, a_ka, a_personel, "
                Sql_Text = Sql_Text & " a_fattur, a_katur, a_kayer, a_taksay, a_komtut, a_dkatur, a_dkayer, a_dtaksay, a_harpuan, "
                Sql_Text = Sql_Text & " a_kdvtevora, a_kdvtevtut, a_indirtop, a_masraftop, a_kdvyuv, a_yer, "
                Sql_Text = Sql_Text & " a_yerid, a_yertur, a_oivt, a_adresid, a_sipno, a_did, a_dtut, a_dkur, a_kalisktop, a_sube_id, a_var_id, a_fl_id, a_efat, a_yurtdisi"
                ' The header for this group comes from stkgmas, under the same KUL.tper prefix and
                ' the same a_tur and a_id filter as the first group.
                Sql_Text = Sql_Text & " FROM " & KUL.tper & "stkgmas"
                Sql_Text = Sql_Text & " WHERE "
                Sql_Text = Sql_Text & " a_tur = " & Tur & "  "
                Sql_Text = Sql_Text & " AND a_id  = " & Id & "  "

                ' The header read uses the same SQL_TABLO arguments as the first group; an empty
                ' result leads to the same reset-and-return-False path below.
                TB = SQL_TABLO(Sql_Text, "T", False, False, False)
                ' A missing header stops here, before the type 22 or 88 extras and before the line
                ' list is cleared.
                If TB.Rows.Count = 0 Then
                    Fatura_Baslik_Temizle()
                    Return False
                End If

                ' These assignments fill the same Fatura_Baslik fields as the first group, each
                ' read from row 0 of TB.
                Fatura_Baslik.a_tur = NULN(TB, 0, "a_tur")
                Fatura_Baslik.a_id = NULN(TB, 0, "a_id")
                Fatura_Baslik.a_kod = NULA(TB, 0, "a_kod")
                Fatura_Baslik.a_bno = NULA(TB, 0, "a_bno")
                Fatura_Baslik.a_ack = NULA(TB, 0, "a_ack")
                Fatura_Baslik.a_tarih = NULA(TB, 0, "a_tarih")
                Fatura_Baslik.a_irsaliye = NULA(TB, 0, "a_irsaliye")
                Fatura_Baslik.a_irsaliyetar = NULA(TB, 0, "a_irsaliyetar")
                Fatura_Baslik.a_vadetarihi = NULA(TB, 0, "a_vadetarihi")
                Fatura_Baslik.a_cari_id = NULN(TB, 0, "a_cari_id")
                Fatura_Baslik.a_ambar_id = NULN(TB, 0, "a_ambar_id")
                Fatura_Baslik.a_oplan_id = NULN(TB, 0, "a_oplan_id")
                Fatura_Baslik.a_giskonto = NULD(TB, 0, "a_giskonto")
                Fatura_Baslik.a_isktop = NULD(TB, 0, "a_isktop")
                Fatura_Baslik.a_kdvtop = NULD(TB, 0, "a_kdvtop")
                Fatura_Baslik.a_otvtop = NULD(TB, 0, "a_otvtop")
                Fatura_Baslik.a_tuttop = NULD(TB, 0, "a_tuttop")
                Fatura_Baslik.a_cuser = NULN(TB, 0, "a_cuser")
                Fatura_Baslik.a_cdate = NULA(TB, 0, "a_cdate")
                Fatura_Baslik.a_ctime = NULA(TB, 0, "a_ctime")
                Fatura_Baslik.a_muser = NULN(TB, 0, "a_muser")
                Fatura_Baslik.a_mdate = NULA(TB, 0, "a_mdate")
                Fatura_Baslik.a_mtime = NULA(TB, 0, "a_mtime")
                Fatura_Baslik.a_bloke = NULN(TB, 0, "a_bloke")
                Fatura_Baslik.a_kesin = NULN(TB, 0, "a_kesin")
                Fatura_Baslik.a_ciktur = NULA(TB, 0, "a_ciktur")
                Fatura_Baslik.a_fcari = NULA(TB, 0, "a_fcari")
                Fatura_Baslik.a_fadres1 = NULA(TB, 0, "a_fadres1")
                Fatura_Baslik.a_fadres2 = NULA(TB, 0, "a_fadres2")
                Fatura_Baslik.a_fvno = NULA(TB, 0, "a_fvno")
                Fatura_Baslik.a_fvda = NULA(TB, 0, "a_fvda")
                Fatura_Baslik.a_ka = NULA(TB, 0, "a_ka")
                Fatura_Baslik.a_personel = NULN(TB, 0, "a_personel")
                Fatura_Baslik.a_fattur = NULN(TB, 0, "a_fattur")
                Fatura_Baslik.a_katur = NULN(TB, 0, "a_katur")
                Fatura_Baslik.a_kayer = NULN(TB, 0, "a_kayer")
                Fatura_Baslik.a_taksay = NULN(TB, 0, "a_taksay")
                Fatura_Baslik.a_komtut = NULD(TB, 0, "a_komtut")
                Fatura_Baslik.a_dkatur = NULN(TB, 0, "a_dkatur")
                Fatura_Baslik.a_dkayer = NULN(TB, 0, "a_dkayer")
                Fatura_Baslik.a_dtaksay = NULN(TB, 0, "a_dtaksay")
                Fatura_Baslik.a_harpuan = NULD(TB, 0, "a_harpuan")
                Fatura_Baslik.a_kdvtevora = NULD(TB, 0, "a_kdvtevora")
                Fatura_Baslik.a_kdvtevtut = NULD(TB, 0, "a_kdvtevtut")
                Fatura_Baslik.a_indirtop = NULD(TB, 0, "a_indirtop")
                Fatura_Baslik.a_masraftop = NULD(TB, 0, "a_masraftop")
                Fatura_Baslik.a_kdvyuv = NULD(TB, 0, "a_kdvyuv")
                Fatura_Baslik.a_yer = NULA(TB, 0, "a_yer")
                Fatura_Baslik.a_yerid = NULN(TB, 0, "a_yerid")
                Fatura_Baslik.a_yertur = NULN(TB, 0, "a_yertur")
                Fatura_Baslik.a_oivt = NULD(TB, 0, "a_oivt")
                Fatura_Baslik.a_adresid = NULN(TB, 0, "a_adresid")
                Fatura_Baslik.a_sipno = NULA(TB, 0, "a_sipno")
                Fatura_Baslik.a_did = NULN(TB, 0, "a_did")
                Fatura_Baslik.a_dtut = NULD(TB, 0, "a_dtut")
                Fatura_Baslik.a_dkur = NULD(TB, 0, "a_dkur")
                Fatura_Baslik.a_kalisktop = NULD(TB, 0, "a_kalisktop")
                Fatura_Baslik.a_sube_id = NULN(TB, 0, "a_sube_id")
                Fatura_Baslik.a_var_id = NULN(TB, 0, "a_var_id")
                Fatura_Baslik.a_fl_id = NULN(TB, 0, "a_fl_id")
                Fatura_Baslik.a_efat = NULN(TB, 0, "a_efat")
                Fatura_Baslik.a_yurtdisi = NULN(TB, 0, "a_yurtdisi")
                ' For Tur = 22 the header is extended with rate and amount pairs from the
                ' mustahsil table, matched on the same a_tur and a_id as the header. This runs
                ' after the main header fields are set, so they are not overwritten.
                If Tur = 22 Then
                    Dim TBM As New DataTable
                    Sql_Text = ""
                    Sql_Text = "SELECT a_tur, a_id, a_stopajoran, a_stopajtutar, a_meraoran, a_meratutar, a_bagkuroran, a_bagkurtutar, a_toplam"
                    Sql_Text = Sql_Text & " FROM " & KUL.tper & "mustahsil"
                    Sql_Text = Sql_Text & " WHERE (a_tur = " & Tur & ") AND (a_id = " & Id & ")"
                    ' This SQL_TABLO call passes only the query text, unlike the header and line
                    ' reads, which pass four further arguments.
                    TBM = SQL_TABLO(Sql_Text)
                    ' Each extra value comes from row 0 of TBM. Note that the query's a_toplam
                    ' column is stored in Fatura_Baslik.a_topkes, which has a different name.
                    Fatura_Baslik.a_stopajoran = NULD(TBM, 0, "a_stopajoran")
                    Fatura_Baslik.a_stopajtutar = NULD(TBM, 0, "a_stopajtutar")
                    Fatura_Baslik.a_meraoran = NULD(TBM, 0, "a_meraoran")
                    Fatura_Baslik.a_meratutar = NULD(TBM, 0, "a_meratutar")
                    Fatura_Baslik.a_bagkuroran = NULD(TBM, 0, "a_bagkuroran")
                    Fatura_Baslik.a_bagkurtutar = NULD(TBM, 0, "a_bagkurtutar")
                    Fatura_Baslik.a_topkes = NULD(TBM, 0, "a_toplam")

                End If
                ' For Tur = 88, rates and amounts come from the gidermakbuz table under the same
                ' type and id. Tur cannot be both 22 and 88, so at most one extra table is read
                ' per call.
                If Tur = 88 Then
                    Dim TBGM As New DataTable
                    Sql_Text = "SELECT a_tur, a_id, a_oran1, a_tutar1, a_oran2, a_tutar2, a_toplam"
                    Sql_Text = Sql_Text & " FROM " & KUL.tper & "gidermakbuz"
                    Sql_Text = Sql_Text & " WHERE (a_tur = " & Tur & ") AND (a_id = " & Id & ")"
                    ' As with the mustahsil read, only the query text is passed to SQL_TABLO here.
                    TBGM = SQL_TABLO(Sql_Text)
                    ' Rates and amounts are read from row 0 of TBGM into the header as two pairs,
                    ' a_oran1 with a_tutar1 and a_oran2 with a_tutar2.
                    Fatura_Baslik.a_oran1 = NULD(TBGM, 0, "a_oran1")
                    Fatura_Baslik.a_oran2 = NULD(TBGM, 0, "a_oran2")
                    Fatura_Baslik.a_tutar1 = NULD(TBGM, 0, "a_tutar1")
                    Fatura_Baslik.a_tutar2 = NULD(TBGM, 0, "a_tutar2")
                End If

                Sql_Text = ""
                ' The line query matches the first group's except for the table. A column added to
                ' one query must be added to both queries and both loops to keep the groups in
                ' step.
                Sql_Text = "SELECT  a_tur, a_id, a_sira, a_sirano, a_tarih, a_cari_id, a_stok_id, a_ambar_id, a_mik, a_brmfiy, a_kdv, a_kdvtut, a_isk, a_isk1, a_isk2, a_isktut, a_otv, a_otvtut, a_tutar, a_ack, "
                Sql_Text = Sql_Text & " a_durum, a_perid, a_atar, a_bloke, a_kesin, a_did, a_dtut, a_dkur, a_indirim, a_masraf, a_isk3, a_isk4, a_isk5, a_masmer, a_masyer, a_fatfiyat, a_fateh, a_fattur,"
                Sql_Text = Sql_Text & " a_fatid, a_sbrm, a_sbrmcrp, a_sbrmmik, a_sbrmfiy, a_oivy, a_oivt, a_gsisko, a_gsiskt, a_refsira, a_sube_id, a_asorti_id, a_asorti_mik, a_barkod"
                ' Lines for this group come from stkgdet, the detail table paired with stkgmas.
                Sql_Text = Sql_Text & " FROM " & KUL.tper & "stkgdet"
                Sql_Text = Sql_Text & " WHERE "
                Sql_Text = Sql_Text & " a_fattur = " & Tur & "  "
                Sql_Text = Sql_Text & " AND a_fatid  = " & Id & "  "
                ' The line read uses the same SQL_TABLO arguments as the header read.
                TB2 = SQL_TABLO(Sql_Text, "T", False, False, False)
                ' The list is cleared only after the header and any type-specific extras are
                ' loaded, so a failed header lookup never reaches this point.
                Fatura_Satirlari.Clear()
                ' Each result row becomes one Veri_Detay, filled field by field with the same
                ' reader choices as the first group's loop.
                For R = 0 To TB2.Rows.Count - 1
                    Sat = New Veri_Detay
                    ' Every loaded line gets x_statu = 1, the same as in the first group, so
                    ' callers cannot tell the two groups apart by this value.
                    Sat.x_statu = 1
                    Sat.a_tur = NULN(TB2, R, "a_tur")
                    Sat.a_id = NULN(TB2, R, "a_id")
                    Sat.a_sira = NULN(TB2, R, "a_sira")
                    Sat.a_sirano = NULN(TB2, R, "a_sirano")
                    Sat.a_tarih = NULA(TB2, R, "a_tarih")
                    Sat.a_cari_id = NULN(TB2, R, "a_cari_id")
                    Sat.a_stok_id = NULN(TB2, R, "a_stok_id")
                    Sat.a_ambar_id = NULN(TB2, R, "a_ambar_id")
                    Sat.a_mik = NULD(TB2, R, "a_mik")
                    Sat.a_brmfiy = NULD(TB2, R, "a_brmfiy")
                    Sat.a_kdv = NULD(TB2, R, "a_kdv")
                    Sat.a_kdvtut = NULD(TB2, R, "a_kdvtut")
                    Sat.a_isk = NULD(TB2, R, "a_isk")
                    Sat.a_isk1 = NULD(TB2, R, "a_isk1")
                    Sat.a_isk2 = NULD(TB2, R, "a_isk2")
                    Sat.a_isktut = NULD(TB2, R, "a_isktut")
                    Sat.a_otv = NULD(TB2, R, "a_otv")
                    Sat.a_otvtut = NULD(TB2, R, "a_otvtut")
                    Sat.a_tutar = NULD(TB2, R, "a_tutar")
                    Sat.a_ack = NULA(TB2, R, "a_ack")
                    Sat.a_durum = NULA(TB2, R, "a_durum")
                    Sat.a_perid = NULN(TB2, R, "a_perid")
                    Sat.a_atar = NULA(TB2, R, "a_atar")
                    Sat.a_bloke = NULN(TB2, R, "a_bloke")
                    Sat.a_kesin = NULN(TB2, R, "a_kesin")
                    Sat.a_did = NULN(TB2, R, "a_did")
                    Sat.a_dtut = NULD(TB2, R, "a_dtut")
                    Sat.a_dkur = NULD(TB2, R, "a_dkur")
                    Sat.a_indirim = NULD(TB2, R, "a_indirim")
                    Sat.a_masraf = NULD(TB2, R, "a_masraf")
                    Sat.a_isk3 = NULD(TB2, R, "a_isk3")
                    Sat.a_isk4 = NULD(TB2, R, "a_isk4")
                    Sat.a_isk5 = NULD(TB2, R, "a_isk5")
                    Sat.a_masmer = NULN(TB2, R, "a_masmer")
                    Sat.a_masyer = NULN(TB2, R, "a_masyer")
                    Sat.a_fatfiyat = NULD(TB2, R, "a_fatfiyat")
                    Sat.a_fateh = NULA(TB2, R, "a_fateh")
                    Sat.a_fattur = NULN(TB2, R, "a_fattur")
                    Sat.a_fatid = NULN(TB2, R, "a_fatid")
                    Sat.a_sbrm = NULA(TB2, R, "a_sbrm")
                    Sat.a_sbrmcrp = NULD(TB2, R, "a_sbrmcrp")
                    Sat.a_sbrmmik = NULD(TB2, R, "a_sbrmmik")
                    Sat.a_sbrmfiy = NULD(TB2, R, "a_sbrmfiy")
                    Sat.a_oivy = NULD(TB2, R, "a_oivy")
                    Sat.a_oivt = NULD(TB2, R, "a_oivt")
                    Sat.a_gsisko = NULD(TB2, R, "a_gsisko")
                    Sat.a_gsiskt = NULD(TB2, R, "a_gsiskt")
                    Sat.a_refsira = NULD(TB2, R, "a_refsira")
                    Sat.a_sube_id = NULD(TB2, R, "a_sube_id")
                    Sat.a_asorti_id = NULN(TB2, R, "a_asorti_id")
                    Sat.a_asorti_mik = NULN(TB2, R, "a_asorti_mik")
                    Sat.a_barkod = NULA(TB2, R, "a_barkod")
                    ' Entries are added in query order, one per row of TB2.
                    Fatura_Satirlari.Add(Sat)
                Next
                ' This is reached only after a header was found, so True here means a stkgmas
                ' header exists, whatever the number of lines loaded.
                Fatura_Bul = True
        End Select
    End Function

End Class
