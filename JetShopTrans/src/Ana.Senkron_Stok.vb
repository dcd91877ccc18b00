Imports System.Security.Principal
Imports System.Security.Cryptography
Imports System.Data.OleDb
Imports lannolix.eyazdll4.KUL
Imports lannolix.eyazdll4

Partial Public Class Ana
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies stock records and their dependent rows from one database connection to another.
    ''' Senkron_Stok chooses the source and target pair from the direction: by default it reads from
    ''' B_SQL with the KUL.tfrm table prefix and writes to L_SQL with KUL.tfrm_L, and the reverse
    ''' direction swaps both the connection and the prefix. For each stock row it looks up a_id on
    ''' the target to decide between INSERT and UPDATE. Only in the default direction does it then
    ''' call the three helpers, which rebuild the stoklot, stokdeg and stokparti rows for that stock
    ''' id by deleting and reinserting them. After a successful write it removes the record's
    ''' pending entry from the source queue table. The helpers always read B_SQL/tfrm and write
    ''' L_SQL/tfrm_L, which matches the only direction in which they are called.
    ''' </summary>
    Public Sub Senkron_Stok_Deger(ByVal Ref_Id As Long)

        Dim Kolon_Adlari As String, Kolon_Degerleri As String, Kayit_Degerleri As String
        Dim Sky_Kayit_Sorgu As String = ""
        Dim Dtbl_Kayit_Temp As New DataTable
        Dim Dtbl_Kayit_Sky As New DataTable
        Dim KolonDeger() As Bilgi_Deger
        Dim SKY_Satir As Integer = 0
        Dim i, Kayit_SKY, Kolon_SKY As Integer

        Kolon_Adlari = ""
        Kolon_Degerleri = ""
        Kayit_Degerleri = ""
        Kayit_SKY = 0

        ' The selected columns set both what is read and, through Kolon_Adlari, which columns the
        ' INSERT below writes, so any column added here must also exist in the target stokdeg
        ' table.
        Sky_Kayit_Sorgu = "SELECT " & _
                    " a_ambid, a_id, a_minstok, a_maxstok, a_giren, a_cikan, a_kalan, a_onem, a_cuser, a_cdate, a_ctime, a_muser, a_mdate, a_mtime, a_bloke"
        Sky_Kayit_Sorgu &= " FROM " & KUL.tfrm & "stokdeg"
        Sky_Kayit_Sorgu &= " WHERE (a_id = " & Ref_Id & " )"
        Dtbl_Kayit_Sky = SQL_TABLO_2005(B_SQL, Sky_Kayit_Sorgu, "T")
        ' When the source has no rows for this id, the method returns before the DELETE, so the
        ' target's existing stokdeg rows for the id are left as they are.
        If Dtbl_Kayit_Sky.Rows.Count = 0 Then Exit Sub

        ReDim KolonDeger(Dtbl_Kayit_Sky.Columns.Count - 1)
        Kolon_Adlari = "" : Kayit_Degerleri = ""
        Temizle(KolonDeger)

        ' Joins the result's column names once, in select order, into a list such as "a_ambid,
        ' a_id, a_minstok". Each row's value list is built in the same column order, so names and
        ' values line up position by position in the INSERT.
        For Kayit_SKY = 0 To Dtbl_Kayit_Sky.Columns.Count - 1
            If Kolon_Adlari = "" Then
                Kolon_Adlari = Dtbl_Kayit_Sky.Columns(Kayit_SKY).ColumnName
            Else
                Kolon_Adlari = Kolon_Adlari & ", " & Dtbl_Kayit_Sky.Columns(Kayit_SKY).ColumnName
            End If
        Next

        ' The set for this id is replaced by deleting and then reinserting. As a result, a row
        ' removed at the source also disappears from the target once this runs.
        Sky_Kayit_Sorgu = "DELETE "
        Sky_Kayit_Sorgu &= " FROM " & KUL.tfrm_L & "stokdeg"
        Sky_Kayit_Sorgu &= " WHERE a_id = " & Ref_Id & ""

        ' The result is not examined, so the inserts below run whether or not the delete
        ' succeeded.
        If SQL_KOS(L_SQL, Sky_Kayit_Sorgu) = False Then
        End If

        ' Each source row becomes one INSERT statement. Both strings are reset per row so values
        ' from the previous row do not carry over.
        For SKY_Satir = 0 To Dtbl_Kayit_Sky.Rows.Count - 1
            Kayit_Degerleri = ""
            Kolon_Degerleri = ""
            ' The empty-string test decides whether a comma separator is prepended. For example,
            ' values 3 and 17 for a_ambid and a_id give "3, 17". Tip_Don receives the column's
            ' .NET type name together with the value read through NULA, so it can render each
            ' value according to its type.
            For Kayit_SKY = 0 To Dtbl_Kayit_Sky.Columns.Count - 1
                If Kayit_Degerleri = "" Then
                    Kayit_Degerleri = Tip_Don(NULA(Dtbl_Kayit_Sky, SKY_Satir, Dtbl_Kayit_Sky.Columns(Kayit_SKY).ColumnName), Dtbl_Kayit_Sky.Columns(Kayit_SKY).DataType.Name)
                    Kolon_Degerleri = Dtbl_Kayit_Sky.Columns(Kayit_SKY).ColumnName & " = " & Tip_Don(NULA(Dtbl_Kayit_Sky, SKY_Satir, Dtbl_Kayit_Sky.Columns(Kayit_SKY).ColumnName), Dtbl_Kayit_Sky.Columns(Kayit_SKY).DataType.Name)
                Else
                    Kayit_Degerleri = Kayit_Degerleri & ", " & Tip_Don(NULA(Dtbl_Kayit_Sky, SKY_Satir, Dtbl_Kayit_Sky.Columns(Kayit_SKY).ColumnName), Dtbl_Kayit_Sky.Columns(Kayit_SKY).DataType.Name)
                    Kolon_Degerleri = Kolon_Degerleri & ", " & Dtbl_Kayit_Sky.Columns(Kayit_SKY).ColumnName & " = " & Tip_Don(NULA(Dtbl_Kayit_Sky, SKY_Satir, Dtbl_Kayit_Sky.Columns(Kayit_SKY).ColumnName), Dtbl_Kayit_Sky.Columns(Kayit_SKY).DataType.Name)
                End If
            Next

            Sky_Kayit_Sorgu = ""
                Sky_Kayit_Sorgu = "INSERT INTO " & KUL.tfrm_L & "stokdeg ( "
                Sky_Kayit_Sorgu &= " " & Kolon_Adlari
                Sky_Kayit_Sorgu &= " )"
                Sky_Kayit_Sorgu &= " Values ( "
                Sky_Kayit_Sorgu &= " " & Kayit_Degerleri
                Sky_Kayit_Sorgu &= " )"

            ' A failed insert is neither retried nor logged here, and the loop simply continues
            ' with the next source row.
            If SQL_KOS(L_SQL, Sky_Kayit_Sorgu) = False Then
            End If

        Next
    End Sub

    ''' <summary>
    ''' Follows the same delete-then-insert pattern for stoklot, keyed on a_sid, the stock id passed
    ''' by Senkron_Stok.
    ''' </summary>
    Public Sub Senkron_Stok_Ek_Barkod(ByVal Ref_Id As Long)

        Dim Kolon_Adlari As String, Kolon_Degerleri As String, Kayit_Degerleri As String
        Dim Sky_Kayit_Sorgu As String = ""
        Dim Dtbl_Kayit_Temp As New DataTable
        Dim Dtbl_Kayit_Sky As New DataTable
        Dim KolonDeger() As Bilgi_Deger
        Dim SKY_Satir As Integer = 0
        Dim i, Kayit_SKY, Kolon_SKY As Integer

        Kolon_Adlari = ""
        Kolon_Degerleri = ""
        Kayit_Degerleri = ""
        Kayit_SKY = 0

        Sky_Kayit_Sorgu = "SELECT " & _
                    " a_sid, a_lotadi, a_giren, a_cikan, a_kalan, a_birim, a_bcarp, a_fiyat, a_bartip"
        Sky_Kayit_Sorgu &= " FROM " & KUL.tfrm & "stoklot"
        Sky_Kayit_Sorgu &= " WHERE (a_sid = " & Ref_Id & " )"
        Dtbl_Kayit_Sky = SQL_TABLO_2005(B_SQL, Sky_Kayit_Sorgu, "T")
        ' No source rows means an early exit, which leaves the target's stoklot rows for this
        ' a_sid untouched.
        If Dtbl_Kayit_Sky.Rows.Count = 0 Then Exit Sub

        ReDim KolonDeger(Dtbl_Kayit_Sky.Columns.Count - 1)
        Kolon_Adlari = "" : Kayit_Degerleri = ""
        Temizle(KolonDeger)

        ' Builds the comma-separated column list in select order, matching the order in which each
        ' row's values are appended below.
        For Kayit_SKY = 0 To Dtbl_Kayit_Sky.Columns.Count - 1
            If Kolon_Adlari = "" Then
                Kolon_Adlari = Dtbl_Kayit_Sky.Columns(Kayit_SKY).ColumnName
            Else
                Kolon_Adlari = Kolon_Adlari & ", " & Dtbl_Kayit_Sky.Columns(Kayit_SKY).ColumnName
            End If
        Next

        ' Deletes every target stoklot row for this stock before reinsertion, so the target ends
        ' up holding exactly the source's rows.
        Sky_Kayit_Sorgu = "DELETE "
        Sky_Kayit_Sorgu &= " FROM " & KUL.tfrm_L & "stoklot"
        Sky_Kayit_Sorgu &= " WHERE a_sid = " & Ref_Id & ""

        ' This delete goes through SQL_KOS_2005 rather than SQL_KOS, and its return value is not
        ' used, so the inserts proceed regardless.
        SQL_KOS_2005(L_SQL, Sky_Kayit_Sorgu)

        For SKY_Satir = 0 To Dtbl_Kayit_Sky.Rows.Count - 1
            Kayit_Degerleri = ""
            Kolon_Degerleri = ""
            ' Appends one rendered value per column, adding ", " before every value except the
            ' first.
            For Kayit_SKY = 0 To Dtbl_Kayit_Sky.Columns.Count - 1
                If Kayit_Degerleri = "" Then
                    Kayit_Degerleri = Tip_Don(NULA(Dtbl_Kayit_Sky, SKY_Satir, Dtbl_Kayit_Sky.Columns(Kayit_SKY).ColumnName), Dtbl_Kayit_Sky.Columns(Kayit_SKY).DataType.Name)
                    Kolon_Degerleri = Dtbl_Kayit_Sky.Columns(Kayit_SKY).ColumnName & " = " & Tip_Don(NULA(Dtbl_Kayit_Sky, SKY_Satir, Dtbl_Kayit_Sky.Columns(Kayit_SKY).ColumnName), Dtbl_Kayit_Sky.Columns(Kayit_SKY).DataType.Name)
                Else
                    Kayit_Degerleri = Kayit_Degerleri & ", " & Tip_Don(NULA(Dtbl_Kayit_Sky, SKY_Satir, Dtbl_Kayit_Sky.Columns(Kayit_SKY).ColumnName), Dtbl_Kayit_Sky.Columns(Kayit_SKY).DataType.Name)
                    Kolon_Degerleri = Kolon_Degerleri & ", " & Dtbl_Kayit_Sky.Columns(Kayit_SKY).ColumnName & " = " & Tip_Don(NULA(Dtbl_Kayit_Sky, SKY_Satir, Dtbl_Kayit_Sky.Columns(Kayit_SKY).ColumnName), Dtbl_Kayit_Sky.Columns(Kayit_SKY).DataType.Name)
                End If
            Next

            Sky_Kayit_Sorgu = ""
                Sky_Kayit_Sorgu = "INSERT INTO " & KUL.tfrm_L & "stoklot ( "
                Sky_Kayit_Sorgu &= " " & Kolon_Adlari
                Sky_Kayit_Sorgu &= " )"
                Sky_Kayit_Sorgu &= " Values ( "
                Sky_Kayit_Sorgu &= " " & Kayit_Degerleri
                Sky_Kayit_Sorgu &= " )"

            ' An insert failure has no effect on the loop, and the remaining rows are still
            ' attempted.
            If SQL_KOS(L_SQL, Sky_Kayit_Sorgu) = False Then
            End If

        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the stokparti rows of one stock, repeating the delete-then-insert pattern but
    ''' limited to rows with a_id greater than zero.
    ''' </summary>
    Public Sub Senkron_Stok_SeriLot_Aktar(ByVal Ref_Id As Long)

        Dim Kolon_Adlari As String, Kolon_Degerleri As String, Kayit_Degerleri As String
        Dim Sky_Kayit_Sorgu As String = ""
        Dim Dtbl_Kayit_Temp As New DataTable
        Dim Dtbl_Kayit_Sky As New DataTable
        Dim KolonDeger() As Bilgi_Deger
        Dim SKY_Satir As Integer = 0
        Dim i, Kayit_SKY, Kolon_SKY As Integer

        Kolon_Adlari = ""
        Kolon_Degerleri = ""
        Kayit_Degerleri = ""
        Kayit_SKY = 0

        Sky_Kayit_Sorgu = "SELECT " & _
                    " a_tur, a_id, a_sira, a_stok_id, a_lotno, a_giren, a_cikan, a_cari_id, a_depo_id, a_tarih, a_b1, a_b2, a_b3, a_b4, a_b5, a_partino, a_ack, a_sonkultar"
        Sky_Kayit_Sorgu &= " FROM " & KUL.tfrm & "stokparti"
        ' The a_id > 0 filter also appears in the DELETE below. Target rows with a_id of zero or
        ' less are therefore neither deleted nor replaced, and they survive every sync.
        Sky_Kayit_Sorgu &= " WHERE (a_stok_id = " & Ref_Id & " AND a_id > 0 )"
        Dtbl_Kayit_Sky = SQL_TABLO_2005(B_SQL, Sky_Kayit_Sorgu, "T")
        ' Returning before the DELETE keeps the target's stokparti rows intact when the source has
        ' none for this stock.
        If Dtbl_Kayit_Sky.Rows.Count = 0 Then Exit Sub

        ReDim KolonDeger(Dtbl_Kayit_Sky.Columns.Count - 1)
        Kolon_Adlari = "" : Kayit_Degerleri = ""
        Temizle(KolonDeger)

        For Kayit_SKY = 0 To Dtbl_Kayit_Sky.Columns.Count - 1
            If Kolon_Adlari = "" Then
                Kolon_Adlari = Dtbl_Kayit_Sky.Columns(Kayit_SKY).ColumnName
            Else
                Kolon_Adlari = Kolon_Adlari & ", " & Dtbl_Kayit_Sky.Columns(Kayit_SKY).ColumnName
            End If
        Next

        Sky_Kayit_Sorgu = "DELETE "
        Sky_Kayit_Sorgu &= " FROM " & KUL.tfrm_L & "stokparti"
        ' This filter must stay identical to the SELECT's WHERE clause so that the delete removes
        ' exactly the set being reinserted.
        Sky_Kayit_Sorgu &= " WHERE a_stok_id = " & Ref_Id & " AND a_id > 0 "

        SQL_KOS_2005(L_SQL, Sky_Kayit_Sorgu)

        For SKY_Satir = 0 To Dtbl_Kayit_Sky.Rows.Count - 1
            Kayit_Degerleri = ""
            Kolon_Degerleri = ""
            ' Values are appended in the same column order as Kolon_Adlari, with a comma before
            ' each value after the first.
            For Kayit_SKY = 0 To Dtbl_Kayit_Sky.Columns.Count - 1
                If Kayit_Degerleri = "" Then
                    Kayit_Degerleri = Tip_Don(NULA(Dtbl_Kayit_Sky, SKY_Satir, Dtbl_Kayit_Sky.Columns(Kayit_SKY).ColumnName), Dtbl_Kayit_Sky.Columns(Kayit_SKY).DataType.Name)
                    Kolon_Degerleri = Dtbl_Kayit_Sky.Columns(Kayit_SKY).ColumnName & " = " & Tip_Don(NULA(Dtbl_Kayit_Sky, SKY_Satir, Dtbl_Kayit_Sky.Columns(Kayit_SKY).ColumnName), Dtbl_Kayit_Sky.Columns(Kayit_SKY).DataType.Name)
                Else
                    Kayit_Degerleri = Kayit_Degerleri & ", " & Tip_Don(NULA(Dtbl_Kayit_Sky, SKY_Satir, Dtbl_Kayit_Sky.Columns(Kayit_SKY).ColumnName), Dtbl_Kayit_Sky.Columns(Kayit_SKY).DataType.Name)
                    Kolon_Degerleri = Kolon_Degerleri & ", " & Dtbl_Kayit_Sky.Columns(Kayit_SKY).ColumnName & " = " & Tip_Don(NULA(Dtbl_Kayit_Sky, SKY_Satir, Dtbl_Kayit_Sky.Columns(Kayit_SKY).ColumnName), Dtbl_Kayit_Sky.Columns(Kayit_SKY).DataType.Name)
                End If
            Next

            Sky_Kayit_Sorgu = ""
                Sky_Kayit_Sorgu = "INSERT INTO " & KUL.tfrm_L & "stokparti ( "
                Sky_Kayit_Sorgu &= " " & Kolon_Adlari
                Sky_Kayit_Sorgu &= " )"
                Sky_Kayit_Sorgu &= " Values ( "
                Sky_Kayit_Sorgu &= " " & Kayit_Degerleri
                Sky_Kayit_Sorgu &= " )"

            ' The result of each insert is ignored, and every row is attempted.
            If SQL_KOS(L_SQL, Sky_Kayit_Sorgu) = False Then
            End If

        Next
    End Sub

    ''' <summary>
    ''' Tur = 0 limits the copy to stock ids listed in the direction's queue table. Any other value
    ''' copies every row of the source stok table.
    ''' </summary>
    Public Sub Senkron_Stok(Tur As Integer, Optional Aktarim_Yonu As Ana.AktarimTuru = Ana.AktarimTuru.MerkezdenSubeye)

        Dim Aktarim_Sayisi As Integer, Kolon_Adlari As String, Kolon_Degerleri As String, Kayit_Degerleri As String, B_Toplam_Kayit As Integer
        Dim Sky_Kayit_Sorgu As String = ""
        Dim Dtbl_Kayit_Temp As New DataTable
        Dim Dtbl_Kayit_Sky As New DataTable
        Dim KolonDeger() As Bilgi_Deger
        Dim SKY_Satir As Integer = 0
        Dim i, Kayit_SKY, Kolon_SKY, toplam_Kayit, Sonuc_Kayit As Integer
        Dim Aktarilacak_Kaynak_Tablo_Adi As String = String.Empty
        Dim Aktarilacak_Hedef_Tablo_Adi As String = String.Empty
        Dim Kaynak_Sql_No As String = String.Empty
        Dim Hedef_Sql_No As String = String.Empty

        Kolon_Adlari = ""
        Kolon_Degerleri = ""
        Kayit_Degerleri = ""
        Kayit_SKY = 0
        Aktarim_Sayisi = 0
        B_Toplam_Kayit = 0
        toplam_Kayit = 1

        N_Text(Label1, "Stok Kayıtları Aktarılıyor.")
        ' The bar runs from 0 to 110. The row loop advances it to at most 100, and the final step
        ' after the loop sets it to 110.
        N_MinMax(PB1, 0, 110)
        N_Value(PB1, 0)

        ' The table prefix and the connection are swapped together, so source and target queries
        ' always point at the same database.
        If Aktarim_Yonu = AktarimTuru.MerkezdenSubeye Then
            Aktarilacak_Kaynak_Tablo_Adi = KUL.tfrm
            Aktarilacak_Hedef_Tablo_Adi = KUL.tfrm_L
            Kaynak_Sql_No = B_SQL
            Hedef_Sql_No = L_SQL
        Else
            Aktarilacak_Kaynak_Tablo_Adi = KUL.tfrm_L
            Aktarilacak_Hedef_Tablo_Adi = KUL.tfrm
            Kaynak_Sql_No = L_SQL
            Hedef_Sql_No = B_SQL
        End If

        Sky_Kayit_Sorgu = "SELECT" & _
                    " a_id, a_kod, a_adi, a_aadi, a_birim, a_tur, a_ekod, a_eadi, a_okod, a_barkod, a_1birim, a_1brmcar, a_2birim, a_2brmcar, a_alkdvor, a_sakdvor, a_aisk, a_sisk, " & _
                    " a_acik, a_giren, a_cikan, a_kalan, a_afiyat, a_sfiyat, a_flkul, a_afliste, a_sfliste, a_cuser, a_cdate, a_ctime, a_muser, a_mdate, a_mtime, a_bloke, a_grup1, a_grup2," & _
                    " a_grup3, a_aon, a_son, a_afkurid, a_sfkurid, a_fcarp, a_yazar, a_yayinevi, a_malim, a_muretim_giris, a_malim_iade, a_mdiger_giris, a_malim_indirim, a_msatis," & _
                    " a_msarf, a_mfire, a_msatis_iade, a_msatis_indirim, a_mdiger_cikis, a_mafiyatfarki, a_msfiyatfarki, a_otvid, a_kresim, a_bresim, a_ofiyat1, a_ofiyat2, a_ofiyat3," & _
                    " a_ofiyat4, a_ofiyat5, a_ofiyat6, a_ofkurid1, a_ofkurid2, a_ofkurid3, a_ofkurid4, a_ofkurid5, a_ofkurid6, a_puan, a_tplu, a_ykasa, a_bartip, a_marka, a_model, a_raf," & _
                    " a_grup4, a_grup5, a_grup6, a_grup7, a_intpfiyat, a_intvfiyat, a_akpas, a_pesfkurid, a_vadfkurid, a_mailkgilkc, a_mailkgilkctar, a_masongilkc, a_masongilkctar," & _
                    " a_mayuragort, a_mayuragorttar, a_maagort, a_maagorttar, a_1brmbar, a_1brmfiy, a_1brmkurid, a_2brmbar, a_2brmfiy, a_2brmkurid, a_oivy, a_mauretim," & _
                    " a_mauretimtar, a_xen, a_xboy, a_xyuk, a_xagir, a_xrenk, a_xursur, a_resim, a_selo, a_kdvdh, a_opsgun, a_boyid, a_refstokid, a_reftip, a_kulrenk, a_kulbeden," & _
                    " a_kulkavala, a_renkid, a_renk, a_renkadi, a_bedenid, a_beden, a_kavalaid, a_kavala, a_subeid, a_bilgi1, a_bilgi2, a_bilgi3, a_bilgi4, a_bilgi5, a_bilgi6, a_bilgi7," & _
                    " a_bilgi8, a_bilgi9, a_bilgi10, a_bilgi11, a_bilgi12, a_bilgi13, a_bilgi14, a_bilgi15, a_bilgi16, a_bilgi17, a_bilgi18, a_bilgi19, a_bilgi20, a_ofiyisk1, a_ofiyisk2," & _
                    " a_ofiyisk3, a_ofiyisk4, a_ofiyisk5, a_ofiyisk6, a_1brmbartip, a_2brmbartip, a_intpfisk, a_intvfisk, a_dipfiyat, a_dipdov, a_ykfiydeg, a_uretim"
        Sky_Kayit_Sorgu &= " FROM " & Aktarilacak_Kaynak_Tablo_Adi & "stok"

        ' Each direction reads its own queue. Central-to-branch reads JetTrans_stok entries for
        ' this branch's KUL.ID_SUBE, and the reverse reads JetTrans entries with a_reftur = 2. The
        ' matching DELETE at the end of the loop removes entries from the same queue.
        If Tur = 0 Then
            If Aktarim_Yonu = AktarimTuru.MerkezdenSubeye Then
                Sky_Kayit_Sorgu &= " WHERE (a_id IN (SELECT a_ref_id FROM  " & Aktarilacak_Kaynak_Tablo_Adi & "JetTrans_stok WHERE (a_sube_id = " & KUL.ID_SUBE & ")))"
            Else
                Sky_Kayit_Sorgu &= " WHERE (a_id IN (SELECT a_refid FROM  " & Aktarilacak_Kaynak_Tablo_Adi & "JetTrans WHERE (a_reftur   = 2 )))"
            End If
        End If
        Dtbl_Kayit_Sky = SQL_TABLO_2005(Kaynak_Sql_No, Sky_Kayit_Sorgu, "T")
        ' With no rows, the status label is cleared and the method returns without touching the
        ' bar again.
        If Dtbl_Kayit_Sky.Rows.Count <> 0 Then
            Log_Yaz(Dtbl_Kayit_Sky.Rows.Count & " Adet Stok Aktarılacak ")
        Else
            N_Text(Label1, "")
            Exit Sub
        End If

        ' Computes how many rows make up one progress step, which is the ceiling of rows/100. For
        ' example, 250 rows give 2.5 > 2, so the step is 3. 200 rows give 2.0 = 2, so the step is
        ' 2. 40 rows give 0.4 > 0, so the step is 1.
        If Dtbl_Kayit_Sky.Rows.Count / 100 > Dtbl_Kayit_Sky.Rows.Count \ 100 Then
            B_Toplam_Kayit = (Dtbl_Kayit_Sky.Rows.Count \ 100) + 1
        Else
            B_Toplam_Kayit = Dtbl_Kayit_Sky.Rows.Count \ 100
        End If
        If B_Toplam_Kayit < 1 Then B_Toplam_Kayit = 1

        ReDim KolonDeger(Dtbl_Kayit_Sky.Columns.Count - 1)
        Kolon_Adlari = "" : Kayit_Degerleri = ""
        Temizle(KolonDeger)

        ' Builds the column list once for all rows, in the same order as each row's value list.
        For Kayit_SKY = 0 To Dtbl_Kayit_Sky.Columns.Count - 1
            If Kolon_Adlari = "" Then
                Kolon_Adlari = Dtbl_Kayit_Sky.Columns(Kayit_SKY).ColumnName
            Else
                Kolon_Adlari = Kolon_Adlari & ", " & Dtbl_Kayit_Sky.Columns(Kayit_SKY).ColumnName
            End If
        Next

        For SKY_Satir = 0 To Dtbl_Kayit_Sky.Rows.Count - 1
            Aktarim_Sayisi += 1

            ' Advances the bar by one every B_Toplam_Kayit rows. With 250 rows and a step of 3, it
            ' moves 83 times, so the bar never passes 100 inside the loop.
            If Aktarim_Sayisi >= B_Toplam_Kayit Then
                Aktarim_Sayisi = 0
                N_Value(PB1, toplam_Kayit)
                toplam_Kayit += 1
            End If

            N_Text(Label1, "Stok Kayıtları Aktarılıyor. Toplam : " & Dtbl_Kayit_Sky.Rows.Count & "   Aktarılan : " & (SKY_Satir + 1).ToString)
            Kayit_Degerleri = ""
            Kolon_Degerleri = ""
            ' Builds two strings per row: a plain value list for the INSERT and "column = value"
            ' pairs for the UPDATE's SET clause. Both follow the column order of the SELECT.
            For Kayit_SKY = 0 To Dtbl_Kayit_Sky.Columns.Count - 1
                If Kayit_Degerleri = "" Then
                    Kayit_Degerleri = Tip_Don(NULA(Dtbl_Kayit_Sky, SKY_Satir, Dtbl_Kayit_Sky.Columns(Kayit_SKY).ColumnName), Dtbl_Kayit_Sky.Columns(Kayit_SKY).DataType.Name)
                    Kolon_Degerleri = Dtbl_Kayit_Sky.Columns(Kayit_SKY).ColumnName & " = " & Tip_Don(NULA(Dtbl_Kayit_Sky, SKY_Satir, Dtbl_Kayit_Sky.Columns(Kayit_SKY).ColumnName), Dtbl_Kayit_Sky.Columns(Kayit_SKY).DataType.Name)
                Else
                    Kayit_Degerleri = Kayit_Degerleri & ", " & Tip_Don(NULA(Dtbl_Kayit_Sky, SKY_Satir, Dtbl_Kayit_Sky.Columns(Kayit_SKY).ColumnName), Dtbl_Kayit_Sky.Columns(Kayit_SKY).DataType.Name)
                    Kolon_Degerleri = Kolon_Degerleri & ", " & Dtbl_Kayit_Sky.Columns(Kayit_SKY).ColumnName & " = " & Tip_Don(NULA(Dtbl_Kayit_Sky, SKY_Satir, Dtbl_Kayit_Sky.Columns(Kayit_SKY).ColumnName), Dtbl_Kayit_Sky.Columns(Kayit_SKY).DataType.Name)
                End If
            Next

            ' Looking up the row's a_id on the target is what decides between INSERT and UPDATE,
            ' so a_id is treated as the key that identifies a stock record on both sides.
            Sky_Kayit_Sorgu = "SELECT a_id "
            Sky_Kayit_Sorgu &= " FROM " & Aktarilacak_Hedef_Tablo_Adi & "stok"
            Sky_Kayit_Sorgu &= " WHERE a_id = " & NULN(Dtbl_Kayit_Sky, SKY_Satir, "a_id") & ""

            Dtbl_Kayit_Temp = SQL_TABLO_2005(Hedef_Sql_No, Sky_Kayit_Sorgu, "T")

            If Dtbl_Kayit_Temp.Rows.Count = 0 Then

                Sky_Kayit_Sorgu = ""
                    Sky_Kayit_Sorgu = "INSERT INTO " & Aktarilacak_Hedef_Tablo_Adi & "stok ( "
                    Sky_Kayit_Sorgu &= " " & Kolon_Adlari
                    Sky_Kayit_Sorgu &= " )"
                    Sky_Kayit_Sorgu &= " Values ( "
                    Sky_Kayit_Sorgu &= " " & Kayit_Degerleri
                    Sky_Kayit_Sorgu &= " )"

                ' On failure, Continue For skips the child-table refresh and the queue deletion,
                ' so the entry stays queued for the next run.
                If SQL_KOS(Hedef_Sql_No, Sky_Kayit_Sorgu) = False Then
                    Continue For
                End If
            Else

                Sky_Kayit_Sorgu = ""
                    ' The SET clause includes every selected column, a_id among them, which is
                    ' rewritten with its own value because the WHERE clause matches that same
                    ' a_id.
                    Sky_Kayit_Sorgu = "UPDATE " & Aktarilacak_Hedef_Tablo_Adi & "stok SET "
                    Sky_Kayit_Sorgu &= " " & Kolon_Degerleri
                    Sky_Kayit_Sorgu &= " WHERE a_id = " & NULN(Dtbl_Kayit_Sky, SKY_Satir, "a_id") & ""

                If SQL_KOS(Hedef_Sql_No, Sky_Kayit_Sorgu) = False Then
                    Continue For
                End If
            End If

            ' The helpers are hard-wired to copy from B_SQL/tfrm to L_SQL/tfrm_L, so they are
            ' called only when that matches the chosen direction.
            If Aktarim_Yonu = AktarimTuru.MerkezdenSubeye Then
                Senkron_Stok_Ek_Barkod(NULN(Dtbl_Kayit_Sky, SKY_Satir, "a_id"))
                Senkron_Stok_Deger(NULN(Dtbl_Kayit_Sky, SKY_Satir, "a_id"))
                Senkron_Stok_SeriLot_Aktar(NULN(Dtbl_Kayit_Sky, SKY_Satir, "a_id"))
            End If

            ' The queue entry is removed only after the stok write succeeded, because both failure
            ' paths above skip this step.
            If Aktarim_Yonu = AktarimTuru.MerkezdenSubeye Then
                Sky_Kayit_Sorgu = "DELETE "
                Sky_Kayit_Sorgu &= " FROM " & Aktarilacak_Kaynak_Tablo_Adi & "JetTrans_stok"
                Sky_Kayit_Sorgu &= " WHERE a_ref_id = " & NULN(Dtbl_Kayit_Sky, SKY_Satir, "a_id") & " AND a_sube_id = " & KUL.ID_SUBE & ""

                SQL_KOS(Kaynak_Sql_No, Sky_Kayit_Sorgu)
            Else
                Sky_Kayit_Sorgu = "DELETE "
                Sky_Kayit_Sorgu &= " FROM " & Aktarilacak_Kaynak_Tablo_Adi & "JetTrans"
                Sky_Kayit_Sorgu &= " WHERE a_refid = " & NULN(Dtbl_Kayit_Sky, SKY_Satir, "a_id") & " AND a_reftur = 2 "

                SQL_KOS(Kaynak_Sql_No, Sky_Kayit_Sorgu)
            End If
        Next
        N_Value(PB1, 110)

        ' After the For loop completes, SKY_Satir equals the row count, since the loop variable
        ' ends one past the last index. The logged number therefore counts every row iterated,
        ' including rows skipped by Continue For.
        If SKY_Satir <> 0 Then
            Log_Yaz(SKY_Satir & " Adet Stok Aktarıldı. ")
        End If

    End Sub

End Class
