Imports System.Data.SqlClient
Imports DevExpress.XtraEditors
#Region " OrtakKitap "

Partial Public Class X_Fatura

#Region " Sil_Boyut_Dusur "
    ''' <summary>
    ''' Posts (Onay = 1) or removes (Onay = 0) the stock slips that move quantity between a cut item
    ''' and the base item it references, for invoice FId of type Ftur. Any other Onay value, or a
    ''' type whose maxid row is not "SCFAT", leaves stock untouched.
    ''' </summary>
    Sub Boyut_Yansit(ByVal Onay As Long, ByVal Ftur As Long, ByVal FId As Long)

        ' Yurtici gets parameter "079" through Val and CLng. Val reads only the leading number, so
        ' a value that does not start with digits gives 0. With 0, Case 1 posts nothing.
        Dim Yurtici As Long = 0
        Dim Sql$ = ""
        ' iTbl_Master is reused for three different result sets in turn: the maxid row, then the
        ' slip headers in Case 0, then the invoice lines in Case 1. Each use overwrites the
        ' previous one, so code reading it must sit after the query it expects.
        Dim iTbl_Master As New DataTable
        Dim iTbl_Detail As New DataTable
        ' SF_A_Id is the id of the entry slip (type 51) and SF_I_Id the id of the exit slip (type
        ' 52) for the invoice line being processed. Both are drawn again for every line, so no two
        ' lines share a slip.
        Dim SF_A_Id As Long = 0
        Dim SF_I_Id As Long = 0
        Dim i As Long = 0
        Dim k As Long = 0
        Dim RefTip$
        ' Boy_Top_mik is the quantity written to a slip line and passed to the stock routines.
        ' Depending on the step, it holds either the line's total area or the plain invoice
        ' quantity, so its value must be set right before each detail insert.
        Dim Boy_Top_mik As Double
        ' Mal_Top_mik holds a money value: area per piece × a_mik × ANA_SAFIY. It is written as
        ' a_tutar on the cut-item line and is never passed to the stock quantity routines.
        Dim Mal_Top_mik As Double
        SF_I_Id = 0
        SF_A_Id = 0
        Boy_Top_mik = 0
        Mal_Top_mik = 0
        Sql = ""
        ' Several columns are selected, but only a_tur of the first returned row decides whether
        ' the method does anything.
        Sql = "SELECT a_id, a_tur, a_kod, a_adi, a_gc, a_max, a_sablon, a_deger"
        Sql += " FROM " + KUL.tper + "maxid"
        Sql += " WHERE(a_id = " + CStr(Ftur) + ")"
        iTbl_Master = SQL_TABLO(Sql, "T", False, False, False)
        ' Only invoice types whose maxid row has a_tur "SCFAT" are handled. For any other type
        ' nothing is written or reversed.
        If NULA(iTbl_Master, 0, "a_tur") <> "SCFAT" Then

        Else
            ' This is read once per call, and only Case 1 uses it.
            Yurtici = CLng(Val(Parametre(-1, "079")))

            ' Only Onay values 0 and 1 have a branch. Any other value falls through the Select
            ' with no database or stock change.
            Select Case Onay
                Case 0
                    Sql = ""
                    ' Cancelling works only from the stored slips and never reads the invoice
                    ' lines. It therefore reverses correctly even if those lines were changed or
                    ' deleted after posting.
                    Sql = "SELECT a_gc, a_tur, a_id"
                    Sql += " FROM " + KUL.tper + "stkhmas"
                    ' Slips are found only by a_yer 'BOYUT', a_yertur = Ftur and a_yerid = FId
                    ' with type 51 or 52. The inserts in Case 1 must keep writing exactly these
                    ' values, or cancelling will no longer find and reverse them.
                    Sql += " WHERE (a_yer = N'BOYUT') AND (a_yertur = " + CStr(Ftur) + ") AND (a_yerid = " + CStr(FId) + ") AND (a_tur IN (51, 52))"
                    ' From here, iTbl_Master holds slip headers, one row per slip written for this
                    ' invoice by earlier posts.
                    iTbl_Master = SQL_TABLO(Sql, "T", False, False, False)
                    ' Each header is handled fully before the next: its lines are reversed, then
                    ' its details and the header itself are deleted. With no matching headers the
                    ' loop does nothing.
                    For i = 0 To iTbl_Master.Rows.Count - 1
                        Sql = ""
                        ' The slip's lines are loaded by the header's own a_tur and a_id. Posting
                        ' gives every slip line exactly these values, so this is how header and
                        ' lines are matched.
                        Sql = "SELECT   a_tur, a_id, a_stok_id, a_ambar_id, a_mik"
                        Sql += " FROM " + KUL.tper + "stkhdet"
                        Sql += " WHERE  (a_tur = " + CStr(NULN(iTbl_Master, i, "a_tur")) + ") AND (a_id = " + CStr(NULN(iTbl_Master, i, "a_id")) + ")"
                        iTbl_Detail = SQL_TABLO(Sql, "T", False, False, False)
                        ' Slips written by Case 1 have one line each. The loop still walks every
                        ' stored line, so slips with more lines are reversed in full.
                        For k = 0 To iTbl_Detail.Rows.Count - 1
                            ' The direction comes from the slip header, not the detail row. 'G'
                            ' slips were posted with "G+" and 'C' slips with "C+", so each is
                            ' taken back with the matching minus. A slip with any other a_gc is
                            ' deleted with no quantity change.
                            RefTip = NULA(iTbl_Master, i, "a_gc")
                            If RefTip = "G" Then
                                ' The reversal uses the item, warehouse and quantity stored on the
                                ' slip line. It therefore undoes exactly what posting applied,
                                ' even if the invoice lines were edited since.
                                BG.stok_miktar(NULN(iTbl_Detail, k, "a_stok_id"), NULD(iTbl_Detail, k, "a_mik"), "G-")
                                ' depo_stok_miktar takes the warehouse first, then the item,
                                ' quantity and direction. Updating it together with stok_miktar
                                ' keeps the overall item count and the per-warehouse count in
                                ' step.
                                BG.depo_stok_miktar(NULN(iTbl_Detail, k, "a_ambar_id"), NULN(iTbl_Detail, k, "a_stok_id"), NULD(iTbl_Detail, k, "a_mik"), "G-")
                            ElseIf RefTip = "C" Then
                                ' Mirrors the 'G' case for exit slips. The same stored item,
                                ' warehouse and quantity are passed with "C-".
                                BG.stok_miktar(NULN(iTbl_Detail, k, "a_stok_id"), NULD(iTbl_Detail, k, "a_mik"), "C-")
                                BG.depo_stok_miktar(NULN(iTbl_Detail, k, "a_ambar_id"), NULN(iTbl_Detail, k, "a_stok_id"), NULD(iTbl_Detail, k, "a_mik"), "C-")
                            End If
                        Next k
                        ' Quantities are reversed before the delete because the amounts are read
                        ' from these very rows. Details go before the header of the same slip.
                        Sql = "DELETE "
                        ' Removes every line of this one slip, matched by its type and id.
                        Sql += " FROM " + KUL.tper + "stkhdet"
                        Sql += " WHERE  (a_tur = " + CStr(NULN(iTbl_Master, i, "a_tur")) + ") AND (a_id = " + CStr(NULN(iTbl_Master, i, "a_id")) + ")"
                        SQL_KOS(Sql)
                        ' The header goes last. Once it is deleted, a later cancel no longer finds
                        ' this slip, so the same quantities cannot be reversed twice.
                        Sql = "DELETE "
                        Sql += " FROM " + KUL.tper + "stkhmas"
                        Sql += " WHERE  (a_tur = " + CStr(NULN(iTbl_Master, i, "a_tur")) + ") AND (a_id = " + CStr(NULN(iTbl_Master, i, "a_id")) + ")"
                        SQL_KOS(Sql)
                    Next i
                ' Posting writes a new set of slips each time it runs. An earlier set for the same
                ' invoice is removed only by Case 0.
                Case 1
                    ' Posting stops when parameter "079" is 0. Cancelling (Case 0) does not check
                    ' it, so slips written while it was on are still removed.
                    If Yurtici = 0 Then Return
                    ' For types 12 and 13 the base item (ANA_SID) comes in by area and the cut
                    ' item goes out by count. Every other SCFAT type does the reverse: the cut
                    ' item comes in by count and the base item goes out by area.
                    If Ftur = 12 Or Ftur = 13 Then

                        ' Invoice lines are read from stkcdet and joined twice to the stock table.
                        ' STOK_YAVRU is the item on the line, carrying the dimensions a_xen,
                        ' a_xboy and a_xyuk. STOK_ANA is the item it points to through
                        ' a_refstokid, and it supplies the id, unit and a_afiyat used below.
                        Sql = "SELECT "
                        Sql += " DET.a_stok_id, "
                        Sql += " DET.a_ambar_id, "
                        Sql += " DET.a_mik, "
                        Sql += " DET.a_brmfiy, "
                        Sql += " STOK_YAVRU.a_kod, "
                        Sql += " STOK_YAVRU.a_adi, "
                        Sql += " STOK_YAVRU.a_birim, "
                        Sql += " STOK_YAVRU.a_reftip, "
                        Sql += " STOK_YAVRU.a_refstokid, "
                        Sql += " STOK_YAVRU.a_xen, "
                        Sql += " STOK_YAVRU.a_xboy, "
                        Sql += " STOK_YAVRU.a_xyuk, "
                        Sql += " STOK_ANA.a_id AS ANA_SID, "
                        Sql += " STOK_ANA.a_kod AS ANA_SKOD, "
                        Sql += " STOK_ANA.a_adi AS ANA_SAD, "
                        Sql += " STOK_ANA.a_birim AS ANA_SBRM, "
                        Sql += " STOK_ANA.a_afiyat AS ANA_SAFIY, "
                        Sql += " STOK_ANA.a_sfiyat AS ANA_SSFIY "
                        Sql += " FROM "
                        ' Invoice lines and stock slips use the KUL.tper table prefix, while the
                        ' stock card table uses KUL.tfrm. Changing either prefix changes which
                        ' table the join reads.
                        Sql += " " + KUL.tper + "stkcdet AS DET INNER JOIN"
                        Sql += " " + KUL.tfrm + "stok AS STOK_YAVRU ON DET.a_stok_id = STOK_YAVRU.a_id INNER JOIN"
                        Sql += " " + KUL.tfrm + "stok AS STOK_ANA ON STOK_YAVRU.a_refstokid = STOK_ANA.a_id"
                        ' Only lines whose stock item has a_reftip 'S' and a base item reachable
                        ' through a_refstokid are returned. The inner joins drop any line whose
                        ' base item is missing, and such lines get no slips.
                        Sql += " WHERE  (DET.a_fattur = " + CStr(Ftur) + ") AND (DET.a_fatid = " + CStr(FId) + ") AND (STOK_YAVRU.a_reftip = N'S')"
                        ' From here, iTbl_Master holds the matching invoice lines. An invoice with
                        ' no qualifying lines writes no slips and changes no stock.
                        iTbl_Master = SQL_TABLO(Sql, "T", False, False, False)
                        ' Each invoice line gets its own pair of slips: a type 51 entry ('G') and
                        ' a type 52 exit ('C'). Each slip has a single detail row at a_sira 1.
                        For i = 0 To iTbl_Master.Rows.Count - 1
                            ' A new number is drawn per slip and used as a_id, and with "BOY-" in
                            ' front as a_kod and a_bno. The header and its detail row share it.
                            SF_A_Id = TSAY.MAX_FIS_SC(51, 1)
                            Sql = ""
                            ' The header is inserted with INSERT ... SELECT of constant values, so
                            ' one statement writes one row. a_yer, a_yertur and a_yerid tie the
                            ' slip back to the invoice.
                            Sql = "INSERT INTO " + KUL.tper + "stkhmas"
                            Sql += " (a_yer, a_yertur, a_yerid, a_gc, a_tur, a_id, a_kod, a_bno, a_ack, a_tarih, a_cari_id, a_ambar_id, a_isktop, a_kdvtop, a_tuttop, a_sube_id, a_cuser, a_cdate, a_ctime, a_muser, a_mdate, a_mtime, a_bloke, a_kesin) "
                            Sql += " Select "
                            Sql += " 'BOYUT' as a_yer,"
                            Sql += " " + CStr(Ftur) + " as a_yertur,"
                            Sql += " " + CStr(FId) + " as a_yerid,"
                            Sql += " 'G' as a_gc,"
                            Sql += " 51 as a_tur,"
                            Sql += " " + CStr(SF_A_Id) + " as a_id,"
                            Sql += " N'BOY-" + CStr(SF_A_Id) + "' as a_kod,"
                            Sql += " N'BOY-" + CStr(SF_A_Id) + "' as a_bno,"
                            Sql += " N'Boyutlu Satış Üretimden Giriş' as a_ack,"
                            ' The slip is dated with the invoice header's date. The creation and
                            ' change fields further down use the current date and time instead.
                            Sql += " N'" + TTAR.TR2UK(Fatura_Baslik.a_tarih) + "' as a_tarih,"
                            Sql += " '' as a_cari_id,"
                            ' The slip header takes the warehouse of the invoice line. Its detail
                            ' row uses the same warehouse, so the slip and its stock update always
                            ' name one warehouse.
                            Sql += " " + CStr(NULN(iTbl_Master, i, "a_ambar_id")) + " as a_ambar_id,"
                            ' Discount, tax and total on the header are fixed at 0. The value of
                            ' the movement is stored only on the detail row's a_tutar.
                            Sql += " 0 as a_isktop,"
                            Sql += " 0 as a_kdvtop,"
                            Sql += " 0 as a_tuttop,"
                            ' A branch id of 0 is stored as NULL rather than 0.
                            If Fatura_Baslik.a_sube_id = 0 Then
                                Sql += "  Null As a_sube_id, "
                            Else
                                Sql += "  " + CStr(Fatura_Baslik.a_sube_id) + " as a_sube_id, "
                            End If
                            ' Both creator and last modifier are set to the current user KUL.KOD,
                            ' with the same current date and time, because the row is new.
                            Sql += " " + CStr(KUL.KOD) + " as a_cuser,"
                            Sql += " N'" + TTAR.TR2UK(System.DateTime.Now.ToShortDateString) + "' as a_cdate,"
                            Sql += " N'" + System.DateTime.Now.ToShortTimeString + "' as a_ctime,"
                            Sql += " " + CStr(KUL.KOD) + " as a_muser,"
                            Sql += " N'" + TTAR.TR2UK(System.DateTime.Now.ToShortDateString) + "' as a_mdate,"
                            Sql += " N'" + System.DateTime.Now.ToShortTimeString + "' as a_mtime,"
                            Sql += " 0 as a_bloke,"
                            Sql += " 0 as a_kesin"
                            ' The result of this header insert is not checked. Whether stock
                            ' counts move depends only on the detail insert that follows.
                            SQL_KOS(Sql)

                            ' Total area for the line is a_xen × a_xboy × a_xyuk / 1000000, times
                            ' the invoice quantity. Example: 1000 × 2000 × 1 / 1000000 = 2 per
                            ' piece; with a_mik 3, the base item moves by 6.
                            Boy_Top_mik = NULD(iTbl_Master, i, "a_xen") * NULD(iTbl_Master, i, "a_xboy") * NULD(iTbl_Master, i, "a_xyuk") / 1000000
                            ' Multiplying by the line's a_mik turns the per-piece area into the
                            ' total that is posted, for example 2 × 3 = 6.
                            Boy_Top_mik = Boy_Top_mik * NULD(iTbl_Master, i, "a_mik")
                            'hesaplanan boyutlu toplam miktarı bulundu m2 birimi ile.
                            Sql = ""
                            ' The entry line for the base item, added to the slip just created
                            ' under SF_A_Id.
                            Sql = "INSERT INTO " + KUL.tper + "stkhdet"
                            Sql += " (a_gc, a_tur, a_id, a_fattur, a_fatid, a_sira, a_sbrmmik, a_sbrm, a_sbrmcrp, a_sbrmfiy, a_tarih, a_cari_id, a_stok_id, a_ambar_id, a_mik, a_brmfiy, a_kdv, a_kdvtut, a_isk, a_isktut, a_tutar, a_ack, a_bloke, a_sube_id, a_kesin) "
                            Sql += " Select "
                            Sql += " 'G' as a_gc,"
                            Sql += " " + CStr(51) + " as a_tur,"
                            Sql += " " + CStr(SF_A_Id) + " as a_id,"
                            ' On slip lines, a_fattur and a_fatid point at the slip itself (51 or
                            ' 52 and its own id), not at the invoice. The link back to the invoice
                            ' is kept only on the header.
                            Sql += " " + CStr(51) + " as a_fattur,"
                            Sql += " " + CStr(SF_A_Id) + " as a_fatid,"
                            Sql += " " + CStr(1) + " as a_sira,"
                            ' a_sbrmmik and a_mik both get the area, a_sbrm gets the base item's
                            ' unit, and a_sbrmcrp is 1. The line's unit quantity and its stock
                            ' quantity are therefore the same number.
                            Sql += " " + CStr(Boy_Top_mik) + " as a_sbrmmik, "
                            Sql += " '" + NULA(iTbl_Master, i, "ANA_SBRM") + "' as a_sbrm, "
                            Sql += " " + CStr(1) + " as a_sbrmcrp, "
                            ' In this branch the unit price on both price columns is the base
                            ' item's a_afiyat taken as-is, with no dimension factor.
                            Sql += " " + CStr(NULD(iTbl_Master, i, "ANA_SAFIY")) + " as a_sbrmfiy, "
                            Sql += " N'" + TTAR.TR2UK(Fatura_Baslik.a_tarih) + "' as a_tarih,"
                            Sql += " 0 as a_cari_id,"
                            ' In this branch the entry is booked against the base item (ANA_SID),
                            ' not the item on the invoice line.
                            Sql += " " + CStr(NULN(iTbl_Master, i, "ANA_SID")) + " as a_stok_id,"
                            Sql += " " + CStr(NULN(iTbl_Master, i, "a_ambar_id")) + " as a_ambar_id,"
                            Sql += " " + CStr(Boy_Top_mik) + " as a_mik,"
                            Sql += " " + CStr(NULD(iTbl_Master, i, "ANA_SAFIY")) + " as a_brmfiy,"
                            Sql += " 0 as a_kdv,"
                            Sql += " 0 as a_kdvtut,"
                            Sql += " 0 as a_isk,"
                            Sql += " 0 as a_isktut,"
                            ' a_tutar is the unit price times the area. With ANA_SAFIY 10 and area
                            ' 6, this gives 60, the same total later written on the cut-item line.
                            Sql += " " + CStr((NULD(iTbl_Master, i, "ANA_SAFIY") * Boy_Top_mik)) + "  as a_tutar,"
                            ' Apostrophes in the invoice note are doubled so the text stays inside
                            ' its N'...' literal.
                            Sql += " N'" + Replace(Fatura_Baslik.a_ack, "'", "''") + "' as a_ack,"
                            Sql += " 0 as a_bloke,"
                            If Fatura_Baslik.a_sube_id = 0 Then
                                Sql += "  Null As a_sube_id, "
                            Else
                                Sql += "  " + CStr(Fatura_Baslik.a_sube_id) + " as a_sube_id, "
                            End If
                            Sql += " 0 as a_kesin"
                            ' Stock and warehouse counts change only when the detail insert
                            ' reports success. This keeps them in step with the stored detail rows
                            ' that Case 0 reverses from.
                            If SQL_KOS(Sql) = True Then
                                ' "G+" adds the area to the base item's overall count. The next
                                ' line adds it to the count in the line's warehouse.
                                BG.stok_miktar(NULN(iTbl_Master, i, "ANA_SID"), Boy_Top_mik, "G+")
                                BG.depo_stok_miktar(NULN(iTbl_Master, i, "a_ambar_id"), NULN(iTbl_Master, i, "ANA_SID"), Boy_Top_mik, "G+")
                            End If
                            ' The same area times the base item's ANA_SAFIY is the value carried
                            ' by the cut-item line. With the figures above and ANA_SAFIY 10, 6 ×
                            ' 10 = 60 goes to a_tutar.
                            Mal_Top_mik = NULD(iTbl_Master, i, "a_xen") * NULD(iTbl_Master, i, "a_xboy") * NULD(iTbl_Master, i, "a_xyuk") / 1000000
                            ' Mal_Top_mik is computed from the same columns as Boy_Top_mik above,
                            ' then scaled by ANA_SAFIY. It is computed before Boy_Top_mik is
                            ' overwritten with the plain quantity.
                            Mal_Top_mik = Mal_Top_mik * NULD(iTbl_Master, i, "a_mik")
                            Mal_Top_mik = Mal_Top_mik * NULD(iTbl_Master, i, "ANA_SAFIY")

                            ' The exit slip draws its number from the type 52 series, so its id is
                            ' independent of the type 51 entry slip's id.
                            SF_I_Id = TSAY.MAX_FIS_SC(52, 1)
                            Sql = ""
                            ' The exit header matches the entry header except for a_gc 'C', a_tur
                            ' 52, its own id and its description text. This lets Case 0 find it
                            ' with the same a_yer, a_yertur and a_yerid filter.
                            Sql = "INSERT INTO " + KUL.tper + "stkhmas"
                            Sql += " (a_yer, a_yertur, a_yerid, a_gc, a_tur, a_id, a_kod, a_bno, a_ack, a_tarih, a_cari_id, a_ambar_id, a_isktop, a_kdvtop, a_tuttop, a_sube_id, a_cuser, a_cdate, a_ctime, a_muser, a_mdate, a_mtime, a_bloke, a_kesin) "
                            Sql += " Select "
                            Sql += " 'BOYUT' as a_yer,"
                            Sql += " " + CStr(Ftur) + " as a_yertur,"
                            Sql += " " + CStr(FId) + " as a_yerid,"
                            Sql += " 'C' as a_gc,"
                            Sql += " 52 as a_tur,"
                            Sql += " " + CStr(SF_I_Id) + " as a_id,"
                            Sql += " N'BOY-" + CStr(SF_I_Id) + "' as a_kod,"
                            Sql += " N'BOY-" + CStr(SF_I_Id) + "' as a_bno,"
                            Sql += " N'Boyutlu Satış Üretime Çıkış' as a_ack,"
                            Sql += " N'" + TTAR.TR2UK(Fatura_Baslik.a_tarih) + "' as a_tarih,"
                            Sql += " '' as a_cari_id,"
                            Sql += " " + CStr(NULN(iTbl_Master, i, "a_ambar_id")) + " as a_ambar_id,"
                            Sql += " 0 as a_isktop,"
                            Sql += " 0 as a_kdvtop,"
                            Sql += " 0 as a_tuttop,"
                            If Fatura_Baslik.a_sube_id = 0 Then
                                Sql += "  Null As a_sube_id, "
                            Else
                                Sql += "  " + CStr(Fatura_Baslik.a_sube_id) + " as a_sube_id, "
                            End If
                            Sql += " " + CStr(KUL.KOD) + " as a_cuser,"
                            Sql += " N'" + TTAR.TR2UK(System.DateTime.Now.ToShortDateString) + "' as a_cdate,"
                            Sql += " N'" + System.DateTime.Now.ToShortTimeString + "' as a_ctime,"
                            Sql += " " + CStr(KUL.KOD) + " as a_muser,"
                            Sql += " N'" + TTAR.TR2UK(System.DateTime.Now.ToShortDateString) + "' as a_mdate,"
                            Sql += " N'" + System.DateTime.Now.ToShortTimeString + "' as a_mtime,"
                            Sql += " 0 as a_bloke,"
                            Sql += " 0 as a_kesin;"
                            ' As with the entry header, this insert's result does not gate
                            ' anything.
                            SQL_KOS(Sql)

                            ' Boy_Top_mik now holds the plain invoice quantity of the cut item,
                            ' replacing the area it held for the entry line.
                            Boy_Top_mik = NULD(iTbl_Master, i, "a_mik")
                            ' The exit line for the cut item, added to the slip under SF_I_Id.
                            Sql = ""
                            Sql = "INSERT INTO " + KUL.tper + "stkhdet"
                            Sql += " (a_gc, a_tur, a_id, a_fattur, a_fatid, a_sira, a_sbrmmik, a_sbrm, a_sbrmcrp, a_sbrmfiy, a_tarih, a_cari_id, a_stok_id, a_ambar_id, a_mik, a_brmfiy, a_kdv, a_kdvtut, a_isk, a_isktut, a_tutar, a_ack, a_bloke, a_sube_id, a_kesin) "
                            Sql += " Select "
                            Sql += " 'C' as a_gc,"
                            Sql += " " + CStr(52) + " as a_tur,"
                            Sql += " " + CStr(SF_I_Id) + " as a_id,"
                            Sql += " " + CStr(52) + " as a_fattur,"
                            Sql += " " + CStr(SF_I_Id) + " as a_fatid,"
                            Sql += " " + CStr(1) + " as a_sira,"
                            Sql += " " + CStr(Boy_Top_mik) + " as a_sbrmmik, "
                            ' The unit here is the cut item's own a_birim, since the quantity is a
                            ' count of pieces.
                            Sql += " '" + NULA(iTbl_Master, i, "a_birim") + "' as a_sbrm, "
                            Sql += " " + CStr(1) + " as a_sbrmcrp, "
                            ' ANA_SAFIY of zero writes 0 as the price. Otherwise the price is the
                            ' per-piece value, area × ANA_SAFIY, e.g. 2 × 10 = 20, so that a_mik ×
                            ' price gives a_tutar (3 × 20 = 60).
                            If NULD(iTbl_Master, i, "ANA_SAFIY") = 0 Then
                                Sql += " " + CStr(0) + " as a_sbrmfiy, "
                            Else
                                Sql += " " + CStr(NULD(iTbl_Master, i, "a_xen") * NULD(iTbl_Master, i, "a_xboy") * NULD(iTbl_Master, i, "a_xyuk") / 1000000 * NULD(iTbl_Master, i, "ANA_SAFIY")) + " as a_sbrmfiy, "
                            End If
                            Sql += " N'" + TTAR.TR2UK(Fatura_Baslik.a_tarih) + "' as a_tarih,"
                            Sql += " 0 as a_cari_id,"
                            ' The exit is booked against the item on the invoice line, the one
                            ' that has the dimensions.
                            Sql += " " + CStr(NULN(iTbl_Master, i, "a_stok_id")) + " as a_stok_id,"
                            Sql += " " + CStr(NULN(iTbl_Master, i, "a_ambar_id")) + " as a_ambar_id,"
                            ' a_mik is the invoice quantity, for example 3 pieces. Case 0 later
                            ' reverses exactly this stored amount.
                            Sql += " " + CStr(Boy_Top_mik) + " as a_mik,"
                            If NULD(iTbl_Master, i, "ANA_SAFIY") = 0 Then
                                Sql += " " + CStr(0) + " as a_brmfiy,"
                            Else
                                Sql += " " + CStr(NULD(iTbl_Master, i, "a_xen") * NULD(iTbl_Master, i, "a_xboy") * NULD(iTbl_Master, i, "a_xyuk") / 1000000 * NULD(iTbl_Master, i, "ANA_SAFIY")) + " as a_brmfiy,"
                            End If
                            Sql += " 0 as a_kdv,"
                            Sql += " 0 as a_kdvtut,"
                            Sql += " 0 as a_isk,"
                            Sql += " 0 as a_isktut,"
                            ' a_tutar is Mal_Top_mik, which equals the base-item entry's a_tutar.
                            ' The pair of slips therefore carries the same value on both sides.
                            Sql += " " + CStr((Mal_Top_mik)) + "  as a_tutar,"
                            Sql += " N'" + Replace(Fatura_Baslik.a_ack, "'", "''") + "' as a_ack,"
                            Sql += " 0 as a_bloke,"
                            If Fatura_Baslik.a_sube_id = 0 Then
                                Sql += "  Null As a_sube_id, "
                            Else
                                Sql += "  " + CStr(Fatura_Baslik.a_sube_id) + " as a_sube_id, "
                            End If
                            Sql += " 0 as a_kesin"
                            If SQL_KOS(Sql) = True Then
                                ' "C+" books the pieces as leaving the cut item's overall count
                                ' and warehouse count. Case 0 reverses it with "C-" because the
                                ' slip header has a_gc 'C'.
                                BG.stok_miktar(NULN(iTbl_Master, i, "a_stok_id"), Boy_Top_mik, "C+")
                                BG.depo_stok_miktar(NULN(iTbl_Master, i, "a_ambar_id"), NULN(iTbl_Master, i, "a_stok_id"), Boy_Top_mik, "C+")
                            End If
                        Next i
                    Else
                        ' Same line query as the 12/13 branch. Only the direction of the two slips
                        ' differs below.
                        Sql = "SELECT "
                        Sql += " DET.a_stok_id, "
                        Sql += " DET.a_ambar_id, "
                        Sql += " DET.a_mik, "
                        Sql += " DET.a_brmfiy, "
                        Sql += " STOK_YAVRU.a_kod, "
                        Sql += " STOK_YAVRU.a_adi, "
                        Sql += " STOK_YAVRU.a_birim, "
                        Sql += " STOK_YAVRU.a_reftip, "
                        Sql += " STOK_YAVRU.a_refstokid, "
                        Sql += " STOK_YAVRU.a_xen, "
                        Sql += " STOK_YAVRU.a_xboy, "
                        Sql += " STOK_YAVRU.a_xyuk, "
                        Sql += " STOK_ANA.a_id AS ANA_SID, "
                        Sql += " STOK_ANA.a_kod AS ANA_SKOD, "
                        Sql += " STOK_ANA.a_adi AS ANA_SAD, "
                        Sql += " STOK_ANA.a_birim AS ANA_SBRM, "
                        Sql += " STOK_ANA.a_afiyat AS ANA_SAFIY, "
                        Sql += " STOK_ANA.a_sfiyat AS ANA_SSFIY "
                        Sql += " FROM "
                        Sql += " " + KUL.tper + "stkcdet AS DET INNER JOIN"
                        Sql += " " + KUL.tfrm + "stok AS STOK_YAVRU ON DET.a_stok_id = STOK_YAVRU.a_id INNER JOIN"
                        Sql += " " + KUL.tfrm + "stok AS STOK_ANA ON STOK_YAVRU.a_refstokid = STOK_ANA.a_id"
                        Sql += " WHERE  (DET.a_fattur = " + CStr(Ftur) + ") AND (DET.a_fatid = " + CStr(FId) + ") AND (STOK_YAVRU.a_reftip = N'S')"
                        ' iTbl_Master is replaced by the invoice lines of this branch. Lines
                        ' without an 'S' base link are left out, exactly as above.
                        iTbl_Master = SQL_TABLO(Sql, "T", False, False, False)
                        ' Each line again gets one type 51 and one type 52 slip. Here, though, the
                        ' entry is for the cut item and the exit is for the base item.
                        For i = 0 To iTbl_Master.Rows.Count - 1
                            ' This is the line value, as in the branch above: area × a_mik ×
                            ' ANA_SAFIY. It feeds the cut-item entry's a_tutar.
                            Mal_Top_mik = NULD(iTbl_Master, i, "a_xen") * NULD(iTbl_Master, i, "a_xboy") * NULD(iTbl_Master, i, "a_xyuk") / 1000000
                            Mal_Top_mik = Mal_Top_mik * NULD(iTbl_Master, i, "a_mik")
                            Mal_Top_mik = Mal_Top_mik * NULD(iTbl_Master, i, "ANA_SAFIY")
                            ' The entry slip's number is drawn before its header is written, and
                            ' the same number is reused for the detail row's a_id and a_fatid.
                            SF_A_Id = TSAY.MAX_FIS_SC(51, 1)
                            Sql = ""
                            Sql = "INSERT INTO " + KUL.tper + "stkhmas"
                            Sql += " (a_yer, a_yertur, a_yerid, a_gc, a_tur, a_id, a_kod, a_bno, a_ack, a_tarih, a_cari_id, a_ambar_id, a_isktop, a_kdvtop, a_tuttop, a_sube_id, a_cuser, a_cdate, a_ctime, a_muser, a_mdate, a_mtime, a_bloke, a_kesin) "
                            Sql += " Select "
                            Sql += " 'BOYUT' as a_yer,"
                            Sql += " " + CStr(Ftur) + " as a_yertur,"
                            Sql += " " + CStr(FId) + " as a_yerid,"
                            Sql += " 'G' as a_gc,"
                            Sql += " 51 as a_tur,"
                            Sql += " " + CStr(SF_A_Id) + " as a_id,"
                            Sql += " N'BOY-" + CStr(SF_A_Id) + "' as a_kod,"
                            Sql += " N'BOY-" + CStr(SF_A_Id) + "' as a_bno,"
                            Sql += " N'Boyutlu Satış Üretimden Giriş' as a_ack,"
                            Sql += " N'" + TTAR.TR2UK(Fatura_Baslik.a_tarih) + "' as a_tarih,"
                            Sql += " '' as a_cari_id,"
                            Sql += " " + CStr(NULN(iTbl_Master, i, "a_ambar_id")) + " as a_ambar_id,"
                            Sql += " 0 as a_isktop,"
                            Sql += " 0 as a_kdvtop,"
                            Sql += " 0 as a_tuttop,"
                            If Fatura_Baslik.a_sube_id = 0 Then
                                Sql += "  Null As a_sube_id, "
                            Else
                                Sql += "  " + CStr(Fatura_Baslik.a_sube_id) + " as a_sube_id, "
                            End If
                            Sql += " " + CStr(KUL.KOD) + " as a_cuser,"
                            Sql += " N'" + TTAR.TR2UK(System.DateTime.Now.ToShortDateString) + "' as a_cdate,"
                            Sql += " N'" + System.DateTime.Now.ToShortTimeString + "' as a_ctime,"
                            Sql += " " + CStr(KUL.KOD) + " as a_muser,"
                            Sql += " N'" + TTAR.TR2UK(System.DateTime.Now.ToShortDateString) + "' as a_mdate,"
                            Sql += " N'" + System.DateTime.Now.ToShortTimeString + "' as a_mtime,"
                            Sql += " 0 as a_bloke,"
                            Sql += " 0 as a_kesin;"
                            ' Header written without checking the result. Only the detail insert
                            ' below decides the stock update.
                            SQL_KOS(Sql)

                            ' Here Boy_Top_mik starts as the plain invoice quantity for the
                            ' cut-item entry. It is recomputed as area before the base-item exit
                            ' line.
                            Boy_Top_mik = NULD(iTbl_Master, i, "a_mik")
                            ' The entry line for the cut item, added under SF_A_Id.
                            Sql = ""
                            Sql = "INSERT INTO " + KUL.tper + "stkhdet"
                            Sql += " (a_gc, a_tur, a_id, a_fattur, a_fatid, a_sira, a_sbrmmik, a_sbrm, a_sbrmcrp, a_sbrmfiy, a_tarih, a_cari_id, a_stok_id, a_ambar_id, a_mik, a_brmfiy, a_kdv, a_kdvtut, a_isk, a_isktut, a_tutar, a_ack, a_bloke, a_sube_id, a_kesin) "
                            Sql += " Select "
                            Sql += " 'G' as a_gc,"
                            Sql += " " + CStr(51) + " as a_tur,"
                            Sql += " " + CStr(SF_A_Id) + " as a_id,"
                            Sql += " " + CStr(51) + " as a_fattur,"
                            Sql += " " + CStr(SF_A_Id) + " as a_fatid,"
                            Sql += " " + CStr(1) + " as a_sira,"
                            Sql += " " + CStr(Boy_Top_mik) + " as a_sbrmmik, "
                            ' Quantity is in pieces, so the unit is the cut item's a_birim.
                            Sql += " '" + NULA(iTbl_Master, i, "a_birim") + "' as a_sbrm, "
                            Sql += " " + CStr(1) + " as a_sbrmcrp, "
                            ' Same per-piece price rule as the exit line in the 12/13 branch. With
                            ' the example, 0.2 × 10 = 2, and 5 × 2 = 10 matches a_tutar.
                            If NULD(iTbl_Master, i, "ANA_SAFIY") = 0 Then
                                Sql += " " + CStr(0) + " as a_sbrmfiy, "
                            Else
                                Sql += " " + CStr(NULD(iTbl_Master, i, "a_xen") * NULD(iTbl_Master, i, "a_xboy") * NULD(iTbl_Master, i, "a_xyuk") / 1000000 * NULD(iTbl_Master, i, "ANA_SAFIY")) + " as a_sbrmfiy, "
                            End If
                            Sql += " N'" + TTAR.TR2UK(Fatura_Baslik.a_tarih) + "' as a_tarih,"
                            Sql += " 0 as a_cari_id,"
                            ' In this branch the entry is booked against the invoice line's own
                            ' item.
                            Sql += " " + CStr(NULN(iTbl_Master, i, "a_stok_id")) + " as a_stok_id,"
                            Sql += " " + CStr(NULN(iTbl_Master, i, "a_ambar_id")) + " as a_ambar_id,"
                            Sql += " " + CStr(Boy_Top_mik) + " as a_mik,"
                            If NULD(iTbl_Master, i, "ANA_SAFIY") = 0 Then
                                Sql += " " + CStr(0) + " as a_brmfiy,"
                            Else
                                Sql += " " + CStr(NULD(iTbl_Master, i, "a_xen") * NULD(iTbl_Master, i, "a_xboy") * NULD(iTbl_Master, i, "a_xyuk") / 1000000 * NULD(iTbl_Master, i, "ANA_SAFIY")) + " as a_brmfiy,"
                            End If
                            Sql += " 0 as a_kdv,"
                            Sql += " 0 as a_kdvtut,"
                            Sql += " 0 as a_isk,"
                            Sql += " 0 as a_isktut,"
                            ' a_tutar is Mal_Top_mik. The base-item exit line below gets the same
                            ' total, ANA_SAFIY × area.
                            Sql += " " + CStr((Mal_Top_mik)) + "  as a_tutar,"
                            Sql += " N'" + Replace(Fatura_Baslik.a_ack, "'", "''") + "' as a_ack,"
                            Sql += " 0 as a_bloke,"
                            If Fatura_Baslik.a_sube_id = 0 Then
                                Sql += "  Null As a_sube_id, "
                            Else
                                Sql += "  " + CStr(Fatura_Baslik.a_sube_id) + " as a_sube_id, "
                            End If
                            Sql += " 0 as a_kesin"
                            If SQL_KOS(Sql) = True Then
                                ' "G+" adds the invoice quantity to the cut item's overall count
                                ' and its warehouse count. It runs only if the detail row was
                                ' stored.
                                BG.stok_miktar(NULN(iTbl_Master, i, "a_stok_id"), Boy_Top_mik, "G+")
                                BG.depo_stok_miktar(NULN(iTbl_Master, i, "a_ambar_id"), NULN(iTbl_Master, i, "a_stok_id"), Boy_Top_mik, "G+")
                            End If
                            ' The exit slip for the base item gets its own number from the type 52
                            ' series.
                            SF_I_Id = TSAY.MAX_FIS_SC(52, 1)
                            Sql = ""
                            ' The exit header carries the same invoice link as the entry, so Case
                            ' 0 removes both slips of the pair together.
                            Sql = "INSERT INTO " + KUL.tper + "stkhmas"
                            Sql += " (a_yer, a_yertur, a_yerid, a_gc, a_tur, a_id, a_kod, a_bno, a_ack, a_tarih, a_cari_id, a_ambar_id, a_isktop, a_kdvtop, a_tuttop, a_sube_id, a_cuser, a_cdate, a_ctime, a_muser, a_mdate, a_mtime, a_bloke, a_kesin) "
                            Sql += " Select "
                            Sql += " 'BOYUT' as a_yer,"
                            Sql += " " + CStr(Ftur) + " as a_yertur,"
                            Sql += " " + CStr(FId) + " as a_yerid,"
                            Sql += " 'C' as a_gc,"
                            Sql += " 52 as a_tur,"
                            Sql += " " + CStr(SF_I_Id) + " as a_id,"
                            Sql += " N'BOY-" + CStr(SF_I_Id) + "' as a_kod,"
                            Sql += " N'BOY-" + CStr(SF_I_Id) + "' as a_bno,"
                            Sql += " N'Boyutlu Satış Üretime Çıkışı' as a_ack,"
                            Sql += " N'" + TTAR.TR2UK(Fatura_Baslik.a_tarih) + "' as a_tarih,"
                            Sql += " '' as a_cari_id,"
                            Sql += " " + CStr(NULN(iTbl_Master, i, "a_ambar_id")) + " as a_ambar_id,"
                            Sql += " 0 as a_isktop,"
                            Sql += " 0 as a_kdvtop,"
                            Sql += " 0 as a_tuttop,"
                            If Fatura_Baslik.a_sube_id = 0 Then
                                Sql += "  Null As a_sube_id, "
                            Else
                                Sql += "  " + CStr(Fatura_Baslik.a_sube_id) + " as a_sube_id, "
                            End If
                            Sql += " " + CStr(KUL.KOD) + " as a_cuser,"
                            Sql += " N'" + TTAR.TR2UK(System.DateTime.Now.ToShortDateString) + "' as a_cdate,"
                            Sql += " N'" + System.DateTime.Now.ToShortTimeString + "' as a_ctime,"
                            Sql += " " + CStr(KUL.KOD) + " as a_muser,"
                            Sql += " N'" + TTAR.TR2UK(System.DateTime.Now.ToShortDateString) + "' as a_mdate,"
                            Sql += " N'" + System.DateTime.Now.ToShortTimeString + "' as a_mtime,"
                            Sql += " 0 as a_bloke,"
                            Sql += " 0 as a_kesin;"
                            ' This header insert's result is not used either.
                            SQL_KOS(Sql)

                            ' Boy_Top_mik becomes the area again, so the base item goes out by the
                            ' same amount the 12/13 branch brings it in.
                            Boy_Top_mik = NULD(iTbl_Master, i, "a_xen") * NULD(iTbl_Master, i, "a_xboy") * NULD(iTbl_Master, i, "a_xyuk") / 1000000
                            ' With the example, 0.2 × 5 = 1 unit of the base item leaves stock.
                            Boy_Top_mik = Boy_Top_mik * NULD(iTbl_Master, i, "a_mik")

                            ' The exit line for the base item, added under SF_I_Id.
                            Sql = ""
                            Sql = "INSERT INTO " + KUL.tper + "stkhdet"
                            Sql += " (a_gc, a_tur, a_id, a_fattur, a_fatid, a_sira, a_sbrmmik, a_sbrm, a_sbrmcrp, a_sbrmfiy, a_tarih, a_cari_id, a_stok_id, a_ambar_id, a_mik, a_brmfiy, a_kdv, a_kdvtut, a_isk, a_isktut, a_tutar, a_ack, a_bloke, a_sube_id, a_kesin) "
                            Sql += " Select "
                            Sql += " 'C' as a_gc,"
                            Sql += " " + CStr(52) + " as a_tur,"
                            Sql += " " + CStr(SF_I_Id) + " as a_id,"
                            Sql += " " + CStr(52) + " as a_fattur,"
                            Sql += " " + CStr(SF_I_Id) + " as a_fatid,"
                            Sql += " " + CStr(1) + " as a_sira,"
                            Sql += " " + CStr(Boy_Top_mik) + " as a_sbrmmik, "
                            ' The area is recorded in the base item's unit, with a_sbrmcrp 1, so
                            ' a_sbrmmik equals a_mik.
                            Sql += " '" + NULA(iTbl_Master, i, "ANA_SBRM") + "' as a_sbrm, "
                            Sql += " " + CStr(1) + " as a_sbrmcrp, "
                            Sql += " " + CStr(NULD(iTbl_Master, i, "ANA_SAFIY")) + " as a_sbrmfiy, "
                            Sql += " N'" + TTAR.TR2UK(Fatura_Baslik.a_tarih) + "' as a_tarih,"
                            Sql += " 0 as a_cari_id,"
                            ' The exit is booked against the base item (ANA_SID) found through
                            ' a_refstokid.
                            Sql += " " + CStr(NULN(iTbl_Master, i, "ANA_SID")) + " as a_stok_id,"
                            Sql += " " + CStr(NULN(iTbl_Master, i, "a_ambar_id")) + " as a_ambar_id,"
                            Sql += " " + CStr(Boy_Top_mik) + " as a_mik,"
                            Sql += " " + CStr(NULD(iTbl_Master, i, "ANA_SAFIY")) + " as a_brmfiy,"
                            Sql += " 0 as a_kdv,"
                            Sql += " 0 as a_kdvtut,"
                            Sql += " 0 as a_isk,"
                            Sql += " 0 as a_isktut,"
                            ' a_tutar is ANA_SAFIY × area, for example 10 × 1 = 10. This equals
                            ' the cut-item entry's a_tutar.
                            Sql += " " + CStr((NULD(iTbl_Master, i, "ANA_SAFIY") * Boy_Top_mik)) + "  as a_tutar,"
                            Sql += " N'" + Replace(Fatura_Baslik.a_ack, "'", "''") + "' as a_ack,"
                            Sql += " 0 as a_bloke,"
                            If Fatura_Baslik.a_sube_id = 0 Then
                                Sql += "  Null As a_sube_id, "
                            Else
                                Sql += "  " + CStr(Fatura_Baslik.a_sube_id) + " as a_sube_id, "
                            End If
                            Sql += " 0 as a_kesin"
                            ' "C+" books the base item's area as an exit. It is the counterpart of
                            ' the "G+" on the cut item above, and Case 0 takes it back with "C-".
                            If SQL_KOS(Sql) = True Then
                                BG.stok_miktar(NULN(iTbl_Master, i, "ANA_SID"), Boy_Top_mik, "C+")
                                BG.depo_stok_miktar(NULN(iTbl_Master, i, "a_ambar_id"), NULN(iTbl_Master, i, "ANA_SID"), Boy_Top_mik, "C+")
                            End If
                        Next i

                    End If
            End Select
        End If
    End Sub
#End Region

End Class
#End Region
