Imports system.Data
Imports System.data.Sqlclient
Imports lannolix.eyazdll4
Imports system.Text
Partial Public Class Ana
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies cari rows between the two databases and then removes their queue entries. Tur 0 takes
    ''' only the queued rows, and any other Tur value copies the whole cari table. A row is updated
    ''' when its a_id already exists in the target and inserted otherwise, so running the method
    ''' twice on the same rows leaves the same target data.
    ''' </summary>
    Public Sub Senkron_Cari(ByVal Tur As Integer, Optional ByVal aktarimturu As AktarimTuru = AktarimTuru.MerkezdenSubeye)
        Dim I As Integer, Str_Sorgu As String = "", Rs_KaynakData As DataTable = New DataTable, Rs_HedefData As DataTable = New DataTable
        Dim Bilgi_Deger() As Bilgi_Deger, Toplam_Kayit As Integer = 0, Str_Fields As String = "", Str_Values As String = "", Str_Notlar As String = ""
        Dim Bkyt As Integer = 0, Krotr As Integer = 0, Bs_Comple As Integer = 0, SayacDeger As Integer = 1


        N_Text(Label1, "Cari Kayıtları Aktarılıyor.")
        ' The bar runs from 0 to 110. The row loop moves it at most 100 steps, and the end of the
        ' method sets it to 110.
        N_MinMax(PB1, 0, 110)
        N_Value(PB1, 0)

        Dim Txt_KynKod As String = String.Empty, Txt_HedefKod As String = String.Empty, Txt_HedefSql As String = String.Empty, Txt_KaynakSql As String = String.Empty

        ' MerkezdenSubeye reads prefix tfrm and writes prefix tfrm_L, and the other direction
        ' swaps both the prefixes and the connection strings. After Ana_Load or Kaydet_Click,
        ' tfrm_L is "tbl_001_" whatever ESN holds.
        If aktarimturu = Ana.AktarimTuru.MerkezdenSubeye Then
            Txt_KynKod = KUL.tfrm
            Txt_HedefKod = KUL.tfrm_L
            ' Txt_HedefSql is where the source rows are read and the queue is cleaned, and
            ' Txt_KaynakSql is where the target table is checked and written. Here, rows go from
            ' B_SQL to L_SQL.
            Txt_HedefSql = B_SQL
            Txt_KaynakSql = L_SQL
        Else
            Txt_KynKod = KUL.tfrm_L
            Txt_HedefKod = KUL.tfrm
            Txt_HedefSql = L_SQL
            Txt_KaynakSql = B_SQL
        End If

        ' The column list is fixed, so each listed column must exist in both the source and the
        ' target cari tables. The same names become the INSERT column list and the UPDATE SET
        ' names.
        Str_Sorgu = "SELECT        a_id, a_kod, a_adi, a_aadi, a_ilgili, a_unvan1, a_unvan2, a_fadres1, a_fadres2, a_fadres3, a_ftel, a_ffax, a_fgsm, a_fsehir, a_femail, a_fweb, a_fpkod, a_fulke, "
        Str_Sorgu = Str_Sorgu & " a_sadres1, a_sadres2, a_sadres3, a_stel, a_sfax, a_sgsm, a_ssehir, a_semail, a_sweb, a_spkod, a_sulke, a_vn, a_vd, a_htur, a_hgrp, a_risklim, a_risk, a_iskmeb,"
        Str_Sorgu = Str_Sorgu & " a_iskoran, a_ack, a_barkod, a_cuser, a_cdate, a_ctime, a_muser, a_mdate, a_mtime, a_abakiye, a_bbakiye, a_bakiye, a_bakiyetur, a_bloke, a_ack2, a_grup1,"
        Str_Sorgu = Str_Sorgu & " a_grup2, a_grup3, a_issicno, a_issicaltar, a_hpid, a_hpidsat, a_hpiduv, a_hpidsatuv, a_vguna, a_vguns, a_puan, a_fistel1, a_fistel2, a_fgsm2, a_perid, a_dborc,"
        Str_Sorgu = Str_Sorgu & " a_dalacak, a_seviye, a_sevnot, a_dborcvadetar, a_dalacakvadetar, a_ayvadeor, a_akpas, a_kef1_tck, a_kef1_adi, a_kef1_tlf, a_kef1_gsm, a_kef1_adr1,"
        Str_Sorgu = Str_Sorgu & " a_kef1_adr2, a_kef1_adr3, a_kef1_baba, a_kef1_ana, a_kef1_dyer, a_kef1_dtar, a_kef2_tck, a_kef2_adi, a_kef2_tlf, a_kef2_gsm, a_kef2_adr1, a_kef2_adr2,"
        Str_Sorgu = Str_Sorgu & " a_kef2_adr3, a_kef2_baba, a_kef2_ana, a_kef2_dyer, a_kef2_dtar, a_aonk, a_aon, a_son, a_sonk, a_ogrup1, a_ogrup2, a_ogrup3, a_ogrup4, a_resim, a_mahid,"
        Str_Sorgu = Str_Sorgu & " a_crisklim, a_crisk, a_srisklim, a_srisk, a_subeid, a_csifre, a_toprisklim, a_tckimlik, a_serino, a_baba, a_ana, a_dogyer, a_dogtar, a_kangr, a_dini, a_uyruk, a_ili,"
        Str_Sorgu = Str_Sorgu & " a_ilce, a_mahalle, a_cilt, a_aile, a_kutuk, a_cuzdan, a_veryer, a_versebeb, a_vertar, a_oncekisoy, a_kayitno, a_ref_cari_id, a_puancarp"

        Str_Sorgu = Str_Sorgu & " FROM " & Txt_KynKod & "cari"
        ' Without this filter every cari row is copied, and afterwards only the queue entries
        ' matching the copied ids are deleted.
        If Tur = 0 Then

            If aktarimturu = Ana.AktarimTuru.MerkezdenSubeye Then

                ' Only rows queued in JetTrans_cari for this branch (a_sube_id = ID_SUBE) are
                ' picked. Entries for other branches are neither read nor deleted.
                Str_Sorgu = Str_Sorgu & " WHERE (a_id IN (SELECT a_ref_id FROM  " & Txt_KynKod & "JetTrans_cari WHERE (a_sube_id = " & KUL.ID_SUBE & ")))"

            Else

                ' In this direction the queue is the single JetTrans table, which has a_refid and
                ' a_reftur columns, and only entries with a_reftur = 1 select cari rows.
                Str_Sorgu = Str_Sorgu & " WHERE (a_id IN (SELECT a_refid FROM  " & Txt_KynKod & "JetTrans WHERE (a_reftur   = 1 )))"

            End If
        End If

        ' This read goes through Txt_HedefSql, which is B_SQL for MerkezdenSubeye and L_SQL
        ' otherwise.
        Rs_KaynakData = SQL_TABLO_2005(Txt_HedefSql, Str_Sorgu, "T")

        ' With no rows the status label is cleared and the method leaves before anything is logged
        ' or written.
        If Rs_KaynakData.Rows.Count <> 0 Then
            Log_Yaz(Rs_KaynakData.Rows.Count & " Adet Cari Aktarılacak ")
        Else
            N_Text(Label1, "")
            Exit Sub
        End If
        ' Bs_Comple is the row count divided by 100, rounded up. For 250 rows, 2.5 > 2 gives 3, so
        ' the bar moves on every third row, 83 times. For 100 rows or fewer it is 1, one step per
        ' row, so SayacDeger never passes 100.
        If Rs_KaynakData.Rows.Count / 100 > Rs_KaynakData.Rows.Count \ 100 Then Bs_Comple = (Rs_KaynakData.Rows.Count \ 100) + 1 Else Bs_Comple = Rs_KaynakData.Rows.Count \ 100
        If Bs_Comple < 1 Then Bs_Comple = 1

        ReDim Bilgi_Deger(Rs_KaynakData.Columns.Count - 1)

        Str_Fields = "" : Str_Values = "" : Temizle(Bilgi_Deger)

        ' Str_Fields is built once, in the column order of the result. Each row's values are built
        ' in that same order, so the INSERT columns and values line up.
        For I = 0 To Rs_KaynakData.Columns.Count - 1

            If Str_Fields = "" Then
                Str_Fields = Rs_KaynakData.Columns(I).ColumnName
            Else
                Str_Fields = Str_Fields & ", " & Rs_KaynakData.Columns(I).ColumnName
            End If
        Next
        ' Bkyt counts the rows since the last bar step. The label shows a 1-based position, so the
        ' first row reads "Aktarılan : 1".
        For Toplam_Kayit = 0 To Rs_KaynakData.Rows.Count - 1
            Bkyt = Bkyt + 1
            If Bkyt >= Bs_Comple Then
                Bkyt = 0
                N_Value(PB1, SayacDeger)
                SayacDeger = SayacDeger + 1

            End If

            N_Text(Label1, "Cari Kayıtları Aktarılıyor. Toplam : " & Rs_KaynakData.Rows.Count & "   Aktarılan : " & CStr(Toplam_Kayit + 1))
            Str_Values = ""
            Str_Notlar = ""
            ' Each value goes through NULA and then Tip_Don with the column's DataType.Name. The
            ' same text fills both the VALUES list and the "column = value" list that serves as
            ' the UPDATE SET clause.
            For I = 0 To Rs_KaynakData.Columns.Count - 1

                If Str_Values = "" Then
                    Str_Values = Tip_Don(NULA(Rs_KaynakData, Toplam_Kayit, Rs_KaynakData.Columns.Item(I).ColumnName), Rs_KaynakData.Columns.Item(I).DataType.Name)
                    Str_Notlar = Rs_KaynakData.Columns.Item(I).ColumnName & " = " & Tip_Don(NULA(Rs_KaynakData, Toplam_Kayit, Rs_KaynakData.Columns.Item(I).ColumnName), Rs_KaynakData.Columns.Item(I).DataType.Name)
                Else
                    Str_Values = Str_Values & ", " & Tip_Don(NULA(Rs_KaynakData, Toplam_Kayit, Rs_KaynakData.Columns.Item(I).ColumnName), Rs_KaynakData.Columns.Item(I).DataType.Name)
                    Str_Notlar = Str_Notlar & ", " & Rs_KaynakData.Columns.Item(I).ColumnName & " = " & Tip_Don(NULA(Rs_KaynakData, Toplam_Kayit, Rs_KaynakData.Columns.Item(I).ColumnName), Rs_KaynakData.Columns.Item(I).DataType.Name)
                End If
            Next

            ' The existence check uses the target prefix and connection, keyed on the source row's
            ' a_id.
            Str_Sorgu = "SELECT a_id "
            Str_Sorgu = Str_Sorgu & " FROM " & Txt_HedefKod & "cari"
            Str_Sorgu = Str_Sorgu & " WHERE a_id = " & NULN(Rs_KaynakData, Toplam_Kayit, "a_id") & ""
            Rs_HedefData = SQL_TABLO_2005(Txt_KaynakSql, Str_Sorgu, "T")
            If Rs_HedefData.Rows.Count = 0 Then
                Str_Sorgu = ""
                ' The insert includes a_id, so a new target row keeps the source id that later
                ' existence checks and updates match on.
                Str_Sorgu = "INSERT INTO " & Txt_HedefKod & "cari ( "
                Str_Sorgu = Str_Sorgu & " " & Str_Fields
                Str_Sorgu = Str_Sorgu & " )"
                Str_Sorgu = Str_Sorgu & " Values ( "
                Str_Sorgu = Str_Sorgu & " " & Str_Values
                Str_Sorgu = Str_Sorgu & " )"
                ' A failed write skips the queue delete below. With Tur 0 the row is then selected
                ' again on the next run.
                If Not SQL_KOS(Txt_KaynakSql, Str_Sorgu) Then
                    Continue For
                End If
            Else
                Str_Sorgu = ""
                ' a_id is one of the selected columns, so the SET list also assigns a_id the same
                ' value that the WHERE clause matches.
                Str_Sorgu = "UPDATE " & Txt_HedefKod & "cari SET "
                Str_Sorgu = Str_Sorgu & " " & Str_Notlar
                Str_Sorgu = Str_Sorgu & " WHERE a_id = " & NULN(Rs_KaynakData, Toplam_Kayit, "a_id") & ""

                If Not SQL_KOS(Txt_KaynakSql, Str_Sorgu) Then
                    Continue For
                End If
            End If

            ' The queue entry is removed only after the target write succeeded. If this delete
            ' fails, the row stays queued and is written again on the next run, then as an update.
            If aktarimturu = Ana.AktarimTuru.MerkezdenSubeye Then

                Str_Sorgu = "DELETE "
                Str_Sorgu = Str_Sorgu & " FROM " & Txt_KynKod & "JetTrans_cari"
                ' The a_sube_id condition limits the delete to this branch's entry for the row.
                Str_Sorgu = Str_Sorgu & " WHERE a_ref_id = " & NULN(Rs_KaynakData, Toplam_Kayit, "a_id") & " AND a_sube_id = " & KUL.ID_SUBE & ""
                SQL_KOS(Txt_HedefSql, Str_Sorgu)

            Else

                ' This removes every JetTrans entry that has this a_id and a_reftur = 1.
                Str_Sorgu = "DELETE "
                Str_Sorgu = Str_Sorgu & " FROM " & Txt_KynKod & "JetTrans"
                Str_Sorgu = Str_Sorgu & " WHERE a_refid = " & NULN(Rs_KaynakData, Toplam_Kayit, "a_id") & " AND a_reftur = 1 "
                SQL_KOS(Txt_HedefSql, Str_Sorgu)

            End If


        Next Toplam_Kayit
        N_Value(PB1, 110)
        ' After the loop, Toplam_Kayit equals Rows.Count, for example 250 after 250 rows. The
        ' logged count therefore includes rows whose write failed and was skipped.
        If Not Toplam_Kayit = 0 Then Log_Yaz(Toplam_Kayit & " Adet Cari Aktarıldı. ")

    End Sub
    ''' <summary>
    ''' Performs the same copy as Senkron_Cari, fixed to one direction. It reads kasa rows with
    ''' prefix tfrm on B_SQL, writes them with prefix tfrm_L on L_SQL, and deletes each row's
    ''' JetTrans_kasa entry for ID_SUBE on B_SQL. Tur 0 limits the copy to the queued rows.
    ''' </summary>
    Public Sub Senkron_Kasa(ByVal Tur As Integer)
        Dim I As Integer, Str_Sorgu As String = "", Rs_KaynakData As DataTable = New DataTable, Rs_HedefData As DataTable = New DataTable
        Dim Bilgi_Deger() As Bilgi_Deger, Toplam_Kayit As Integer = 0, Str_Fields As String = "", Str_Values As String = "", Str_Notlar As String = ""
        Dim Bkyt As Integer = 0, Krotr As Integer = 0, Bs_Comple As Integer = 0, SayacDeger As Integer = 1

        N_Text(Label1, "Kasa Kayıtları Aktarılıyor.")
        N_MinMax(PB1, 0, 110)
        N_Value(PB1, 0)

        ' a_sube_id here is a column of the kasa table and is copied like any other field. The
        ' branch filter works only through the queue table.
        Str_Sorgu = "SELECT a_id, a_kod, a_adi, a_cuser, a_cdate, a_ctime, a_muser, a_mdate, a_mtime,  "
        Str_Sorgu = Str_Sorgu & " a_abakiye, a_bbakiye, a_bakiye, a_bakiyetur, a_dborc, a_dalacak, a_bloke, a_hpid, a_isldov, a_sube_id"

        Str_Sorgu = Str_Sorgu & " FROM " & KUL.tfrm & "kasa"
        If Tur = 0 Then
            Str_Sorgu = Str_Sorgu & " WHERE (a_id IN (SELECT a_ref_id FROM  " & KUL.tfrm & "JetTrans_kasa WHERE (a_sube_id = " & KUL.ID_SUBE & ")))"
        End If
        ' Both the source table and the queue are read from B_SQL, and the target check and writes
        ' use L_SQL.
        Rs_KaynakData = SQL_TABLO_2005(B_SQL, Str_Sorgu, "T")

        If Rs_KaynakData.Rows.Count <> 0 Then
            Log_Yaz(Rs_KaynakData.Rows.Count & " Adet Kasa Aktarılacak ")
        Else
            N_Text(Label1, "")
            Exit Sub
        End If
        ' The step size is computed as in Senkron_Cari: 250 rows give 3, and 100 rows or fewer
        ' give 1.
        If Rs_KaynakData.Rows.Count / 100 > Rs_KaynakData.Rows.Count \ 100 Then Bs_Comple = (Rs_KaynakData.Rows.Count \ 100) + 1 Else Bs_Comple = Rs_KaynakData.Rows.Count \ 100
        If Bs_Comple < 1 Then Bs_Comple = 1

        ReDim Bilgi_Deger(Rs_KaynakData.Columns.Count - 1)

        Str_Fields = "" : Str_Values = "" : Temizle(Bilgi_Deger)

        For I = 0 To Rs_KaynakData.Columns.Count - 1

            If Str_Fields = "" Then
                Str_Fields = Rs_KaynakData.Columns(I).ColumnName
            Else
                Str_Fields = Str_Fields & ", " & Rs_KaynakData.Columns(I).ColumnName
            End If
        Next
        ' Each iteration rebuilds the VALUES text and the SET text from one source row.
        For Toplam_Kayit = 0 To Rs_KaynakData.Rows.Count - 1
            Bkyt = Bkyt + 1
            If Bkyt >= Bs_Comple Then
                Bkyt = 0
                N_Value(PB1, SayacDeger)
                SayacDeger = SayacDeger + 1

            End If

            N_Text(Label1, "Kasa Kayıtları Aktarılıyor. Toplam : " & Rs_KaynakData.Rows.Count & "   Aktarılan : " & CStr(Toplam_Kayit + 1))
            Str_Values = ""
            Str_Notlar = ""
            For I = 0 To Rs_KaynakData.Columns.Count - 1

                If Str_Values = "" Then
                    Str_Values = Tip_Don(NULA(Rs_KaynakData, Toplam_Kayit, Rs_KaynakData.Columns.Item(I).ColumnName), Rs_KaynakData.Columns.Item(I).DataType.Name)
                    Str_Notlar = Rs_KaynakData.Columns.Item(I).ColumnName & " = " & Tip_Don(NULA(Rs_KaynakData, Toplam_Kayit, Rs_KaynakData.Columns.Item(I).ColumnName), Rs_KaynakData.Columns.Item(I).DataType.Name)
                Else
                    Str_Values = Str_Values & ", " & Tip_Don(NULA(Rs_KaynakData, Toplam_Kayit, Rs_KaynakData.Columns.Item(I).ColumnName), Rs_KaynakData.Columns.Item(I).DataType.Name)
                    Str_Notlar = Str_Notlar & ", " & Rs_KaynakData.Columns.Item(I).ColumnName & " = " & Tip_Don(NULA(Rs_KaynakData, Toplam_Kayit, Rs_KaynakData.Columns.Item(I).ColumnName), Rs_KaynakData.Columns.Item(I).DataType.Name)
                End If
            Next

            ' The existence check is keyed on the source a_id, which the insert keeps.
            Str_Sorgu = "SELECT a_id "
            Str_Sorgu = Str_Sorgu & " FROM " & KUL.tfrm_L & "kasa"
            Str_Sorgu = Str_Sorgu & " WHERE a_id = " & NULN(Rs_KaynakData, Toplam_Kayit, "a_id") & ""
            Rs_HedefData = SQL_TABLO_2005(L_SQL, Str_Sorgu, "T")
            If Rs_HedefData.Rows.Count = 0 Then
                Str_Sorgu = ""
                Str_Sorgu = "INSERT INTO " & KUL.tfrm_L & "kasa ( "
                Str_Sorgu = Str_Sorgu & " " & Str_Fields
                Str_Sorgu = Str_Sorgu & " )"
                Str_Sorgu = Str_Sorgu & " Values ( "
                Str_Sorgu = Str_Sorgu & " " & Str_Values
                Str_Sorgu = Str_Sorgu & " )"
                ' On failure the JetTrans_kasa entry is kept, so the row is tried again on the
                ' next Tur 0 run.
                If Not SQL_KOS(L_SQL, Str_Sorgu) Then
                    Continue For
                End If
            Else
                Str_Sorgu = ""
                Str_Sorgu = "UPDATE " & KUL.tfrm_L & "kasa SET "
                Str_Sorgu = Str_Sorgu & " " & Str_Notlar
                Str_Sorgu = Str_Sorgu & " WHERE a_id = " & NULN(Rs_KaynakData, Toplam_Kayit, "a_id") & ""

                If Not SQL_KOS(L_SQL, Str_Sorgu) Then
                    Continue For
                End If
            End If

            ' The entry is deleted only for this branch, and only after the insert or update
            ' succeeded.
            Str_Sorgu = "DELETE "
            Str_Sorgu = Str_Sorgu & " FROM " & KUL.tfrm & "JetTrans_kasa"
            Str_Sorgu = Str_Sorgu & " WHERE a_ref_id = " & NULN(Rs_KaynakData, Toplam_Kayit, "a_id") & " AND a_sube_id = " & KUL.ID_SUBE & ""
            SQL_KOS(B_SQL, Str_Sorgu)

        Next Toplam_Kayit
        N_Value(PB1, 110)
        ' Toplam_Kayit equals Rows.Count here, including rows skipped after a failed write.
        If Not Toplam_Kayit = 0 Then Log_Yaz(Toplam_Kayit & " Adet Kasa Aktarıldı. ")
    End Sub
    ''' <summary>
    ''' Copies banka rows with prefix tfrm on B_SQL to prefix tfrm_L on L_SQL, as Senkron_Kasa does.
    ''' For each banka row that was written, it also refreshes the bank's repayment rows and calls
    ''' Senkron_Banka_Taksit_Oranlari_Aktar, then deletes the row's JetTrans_banka entry for
    ''' ID_SUBE.
    ''' </summary>
    Public Sub Senkron_Banka(ByVal Tur As Integer)
        Dim I As Integer, Str_Sorgu As String = "", Rs_KaynakData As DataTable = New DataTable, Rs_HedefData As DataTable = New DataTable
        Dim Bilgi_Deger() As Bilgi_Deger, Toplam_Kayit As Integer = 0, Str_Fields As String = "", Str_Values As String = "", Str_Notlar As String = ""
        Dim Bkyt As Integer = 0, Krotr As Integer = 0, Bs_Comple As Integer = 0, SayacDeger As Integer = 1

        N_Text(Label1, "Banka Kayıtları Aktarılıyor.")
        N_MinMax(PB1, 0, 110)
        N_Value(PB1, 0)

        ' a_id is selected because the existence check, the child transfers and the queue delete
        ' all read it from each row.
        Str_Sorgu = "SELECT  a_id, a_kod, a_adi, a_skod, a_sadi, a_tur, a_cuser, a_cdate, a_ctime, a_muser, a_mdate, a_mtime, a_bbakiye, a_abakiye, a_bakiye, a_bakiyetur, a_bloke, a_hpid, "
        Str_Sorgu = Str_Sorgu & " a_hpidmas, a_hpidhd, a_hpidtahcek, a_hpidtahsen, a_hpidtemcek, a_hpidtemsen, a_hpidverilencek, a_tekor, a_takor, a_serkdv, a_hesgun, a_maxtaksay, a_dborc,"
        Str_Sorgu = Str_Sorgu & " a_dalacak, a_secenek, a_isldov, a_ilgili, a_gsm, a_tel, a_fax, a_adres, a_iban, a_bnkid, a_subid, a_sube_id, a_dbnkkor, a_akpas"
        Str_Sorgu = Str_Sorgu & " FROM " & KUL.tfrm & "banka"
        If Tur = 0 Then
            Str_Sorgu = Str_Sorgu & " WHERE (a_id IN (SELECT a_ref_id FROM  " & KUL.tfrm & "JetTrans_banka WHERE (a_sube_id = " & KUL.ID_SUBE & ")))"
        End If
        Rs_KaynakData = SQL_TABLO_2005(B_SQL, Str_Sorgu, "T")

        If Rs_KaynakData.Rows.Count <> 0 Then
            Log_Yaz(Rs_KaynakData.Rows.Count & " Adet Banka Aktarılacak ")
        Else
            N_Text(Label1, "")
            Exit Sub
        End If
        If Rs_KaynakData.Rows.Count / 100 > Rs_KaynakData.Rows.Count \ 100 Then Bs_Comple = (Rs_KaynakData.Rows.Count \ 100) + 1 Else Bs_Comple = Rs_KaynakData.Rows.Count \ 100
        If Bs_Comple < 1 Then Bs_Comple = 1

        ReDim Bilgi_Deger(Rs_KaynakData.Columns.Count - 1)

        Str_Fields = "" : Str_Values = "" : Temizle(Bilgi_Deger)

        For I = 0 To Rs_KaynakData.Columns.Count - 1

            If Str_Fields = "" Then
                Str_Fields = Rs_KaynakData.Columns(I).ColumnName
            Else
                Str_Fields = Str_Fields & ", " & Rs_KaynakData.Columns(I).ColumnName
            End If
        Next
        For Toplam_Kayit = 0 To Rs_KaynakData.Rows.Count - 1
            Bkyt = Bkyt + 1
            If Bkyt >= Bs_Comple Then
                Bkyt = 0
                N_Value(PB1, SayacDeger)
                SayacDeger = SayacDeger + 1

            End If

            N_Text(Label1, "Banka Kayıtları Aktarılıyor. Toplam : " & Rs_KaynakData.Rows.Count & "   Aktarılan : " & CStr(Toplam_Kayit + 1))
            Str_Values = ""
            Str_Notlar = ""
            For I = 0 To Rs_KaynakData.Columns.Count - 1

                If Str_Values = "" Then
                    Str_Values = Tip_Don(NULA(Rs_KaynakData, Toplam_Kayit, Rs_KaynakData.Columns.Item(I).ColumnName), Rs_KaynakData.Columns.Item(I).DataType.Name)
                    Str_Notlar = Rs_KaynakData.Columns.Item(I).ColumnName & " = " & Tip_Don(NULA(Rs_KaynakData, Toplam_Kayit, Rs_KaynakData.Columns.Item(I).ColumnName), Rs_KaynakData.Columns.Item(I).DataType.Name)
                Else
                    Str_Values = Str_Values & ", " & Tip_Don(NULA(Rs_KaynakData, Toplam_Kayit, Rs_KaynakData.Columns.Item(I).ColumnName), Rs_KaynakData.Columns.Item(I).DataType.Name)
                    Str_Notlar = Str_Notlar & ", " & Rs_KaynakData.Columns.Item(I).ColumnName & " = " & Tip_Don(NULA(Rs_KaynakData, Toplam_Kayit, Rs_KaynakData.Columns.Item(I).ColumnName), Rs_KaynakData.Columns.Item(I).DataType.Name)
                End If
            Next

            Str_Sorgu = "SELECT a_id "
            Str_Sorgu = Str_Sorgu & " FROM " & KUL.tfrm_L & "banka"
            Str_Sorgu = Str_Sorgu & " WHERE a_id = " & NULN(Rs_KaynakData, Toplam_Kayit, "a_id") & ""
            Rs_HedefData = SQL_TABLO_2005(L_SQL, Str_Sorgu, "T")
            If Rs_HedefData.Rows.Count = 0 Then
                Str_Sorgu = ""
                Str_Sorgu = "INSERT INTO " & KUL.tfrm_L & "banka ( "
                Str_Sorgu = Str_Sorgu & " " & Str_Fields
                Str_Sorgu = Str_Sorgu & " )"
                Str_Sorgu = Str_Sorgu & " Values ( "
                Str_Sorgu = Str_Sorgu & " " & Str_Values
                Str_Sorgu = Str_Sorgu & " )"
                ' A failed write skips both child transfers as well as the queue delete.
                If Not SQL_KOS(L_SQL, Str_Sorgu) Then
                    Continue For
                End If
            Else
                Str_Sorgu = ""
                Str_Sorgu = "UPDATE " & KUL.tfrm_L & "banka SET "
                Str_Sorgu = Str_Sorgu & " " & Str_Notlar
                Str_Sorgu = Str_Sorgu & " WHERE a_id = " & NULN(Rs_KaynakData, Toplam_Kayit, "a_id") & ""

                If Not SQL_KOS(L_SQL, Str_Sorgu) Then
                    Continue For
                End If
            End If
            ' The child transfers run only after the parent banka row exists in the target, and
            ' both take the source a_id as the bank id.
            Senkron_Banka_Geri_Odeme_Aktar(NULN(Rs_KaynakData, Toplam_Kayit, "a_id"))
            Senkron_Banka_Taksit_Oranlari_Aktar(NULN(Rs_KaynakData, Toplam_Kayit, "a_id"))
            ' The queue entry is deleted after both child calls have returned.
            Str_Sorgu = "DELETE "
            Str_Sorgu = Str_Sorgu & " FROM " & KUL.tfrm & "JetTrans_banka"
            Str_Sorgu = Str_Sorgu & " WHERE a_ref_id = " & NULN(Rs_KaynakData, Toplam_Kayit, "a_id") & " AND a_sube_id = " & KUL.ID_SUBE & ""
            SQL_KOS(B_SQL, Str_Sorgu)

        Next Toplam_Kayit
        N_Value(PB1, 110)
        If Not Toplam_Kayit = 0 Then Log_Yaz(Toplam_Kayit & " Adet Banka Aktarıldı. ")
    End Sub
    ''' <summary>
    ''' Replaces the local repayment rows of one bank. It first reads the source rows through T_SQL
    ''' with prefix tfrm_M, then deletes the local rows for Ref_Id, and then inserts each source
    ''' row. After Tanim_Oku, T_SQL equals B_SQL and tfrm_M equals tfrm.
    ''' </summary>
    Public Sub Senkron_Banka_Geri_Odeme_Aktar(ByVal Ref_Id As Long)
        Dim Gec_Str As String, Gec_rs As DataTable, Gec_kos As String, Gec_Kx As Integer
        Dim Gec_Def() As Bilgi_Deger = {}, Gec_sayi As Integer = 0
        Dim Str_Fields As String = "", Str_Values As String = "", Str_Notlar As String = ""

        Gec_Str = ""
        Gec_rs = New DataTable
        'Master Verilerin Okunması
        Gec_Str = "SELECT  a_bankaid, a_taksay, a_oran, a_gun, a_cuser, a_cdate, a_ctime, a_muser, a_mdate, a_mtime, a_bloke"
        Gec_Str = Gec_Str & " FROM " & KUL.tfrm_M & "bankageriodeme"
        Gec_Str = Gec_Str & " WHERE  a_bankaid = " & Ref_Id & ""

        ' The source is read before the local delete, so the local rows are replaced from a
        ' snapshot taken before they are removed.
        Gec_rs = SQL_TABLO(T_SQL, Gec_Str, "T")

        'Slave Verilerin Silinmesi
        Gec_Str = "DELETE "
        ' The delete runs even when the source returned no rows. In that case the bank is left
        ' with no local repayment rows.
        Gec_Str = Gec_Str & " FROM " & KUL.tfrm_L & "bankageriodeme"
        Gec_Str = Gec_Str & " WHERE  a_bankaid = " & Ref_Id & ""
        SQL_KOS(L_SQL, Gec_Str)

        ' The field list is built from the returned columns, in the same order used for each row's
        ' values.
        ReDim Gec_Def(Gec_rs.Columns.Count - 1)

        Str_Fields = "" : Str_Values = "" : Temizle(Gec_Def)

        For Gec_Kx = 0 To Gec_rs.Columns.Count - 1

            If Str_Fields = "" Then
                Str_Fields = Gec_rs.Columns(Gec_Kx).ColumnName
            Else
                Str_Fields = Str_Fields & ", " & Gec_rs.Columns(Gec_Kx).ColumnName
            End If
        Next

        ' Each source row becomes one INSERT. The results are not checked, so one failed insert
        ' does not stop the others.
        For Gec_sayi = 0 To Gec_rs.Rows.Count - 1

            Str_Values = ""

            For Gec_Kx = 0 To Gec_rs.Columns.Count - 1

                If Str_Values = "" Then

                    Str_Values = Tip_Don(NULA(Gec_rs, Gec_sayi, Gec_rs.Columns.Item(Gec_Kx).ColumnName), Gec_rs.Columns.Item(Gec_Kx).DataType.Name)

                Else

                    Str_Values = Str_Values & ", " & Tip_Don(NULA(Gec_rs, Gec_sayi, Gec_rs.Columns.Item(Gec_Kx).ColumnName), Gec_rs.Columns.Item(Gec_Kx).DataType.Name)

                End If
            Next

            Gec_Str = ""
            Gec_Str = "INSERT INTO " & KUL.tfrm_L & "bankageriodeme ( "
            Gec_Str = Gec_Str & " " & Str_Fields
            Gec_Str = Gec_Str & " )"
            Gec_Str = Gec_Str & " Values ( "
            Gec_Str = Gec_Str & " " & Str_Values
            Gec_Str = Gec_Str & " )"

            ' This call passes a third argument, True, which the other writes in this file leave
            ' out.
            SQL_KOS(L_SQL, Gec_Str, True)

        Next

    End Sub
    
End Class
