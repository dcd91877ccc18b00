Imports lannolix.eyazdll4

Partial Public Class Ana
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Replaces one branch's bank links: it reads them from the KUL.tfrm_M sube_banka table on
    ''' T_SQL, deletes the branch's rows in the KUL.tfrm_L table on L_SQL and inserts each source
    ''' row again. Senkron_Sube calls it once per branch it writes.
    ''' </summary>
    Sub Senkron_Sube_Banka(ByVal Ref_Id As Long)
        Dim Str As String = ""
        Dim Dt As New DataTable
        Dim Bilgiler() As Bilgi_Deger
        Dim Alanlar As String
        Dim Degerler As String
        Dim j As Integer
        Dim i As Integer = 0
        Alanlar = ""
        Degerler = ""
        j = 0
        Str = "SELECT  a_subeid, a_bankaid"
        Str = Str + " FROM " & KUL.tfrm_M & "sube_banka"
        Str = Str & " WHERE a_subeid = " & Ref_Id & ""
        Dt = SQL_TABLO(T_SQL, Str, "T", False, False, False)

        ' The delete comes before the insert loop and does not depend on the read, so an empty
        ' source result clears the branch's links.
        Str = "DELETE "
        Str = Str + " FROM " & KUL.tfrm_L & "sube_banka"
        Str = Str & " WHERE a_subeid = " & Ref_Id & ""
        SQL_KOS(L_SQL, Str, False)
        ReDim Bilgiler(Dt.Columns.Count - 1)
        Alanlar = ""
        Degerler = ""
        Temizle(Bilgiler)
        ' Alanlar is the column list, taken from Dt in column order; Degerler below must follow
        ' the same order.
        For j = 0 To Dt.Columns.Count - 1
            If Alanlar = "" Then
                Alanlar = Dt.Columns(j).ColumnName
            Else
                Alanlar = Alanlar & ", " & Dt.Columns(j).ColumnName
            End If
        Next
        ' Each row produces one INSERT whose result is not checked, so a failing row does not stop
        ' the others.
        For i = 0 To Dt.Rows.Count - 1
            Degerler = ""
            For j = 0 To Dt.Columns.Count - 1
                If Degerler = "" Then
                    Degerler = Tip_Don(NULA(Dt, i, Dt.Columns(j).ColumnName), Dt.Columns(j).DataType.Name)
                Else
                    Degerler = Degerler & ", " & Tip_Don(NULA(Dt, i, Dt.Columns(j).ColumnName), Dt.Columns(j).DataType.Name)
                End If
            Next
            Str = ""
            Str = "INSERT INTO " & KUL.tfrm_L & "sube_banka ( "
            Str = Str & " " & Alanlar
            Str = Str & " )"
            Str = Str & " Values ( "
            Str = Str & " " & Degerler
            Str = Str & " )"
            SQL_KOS(L_SQL, Str, True)
        Next
    End Sub

    ''' <summary>
    ''' Does the same delete-and-reinsert copy as Senkron_Sube_Banka for the branch's user links in
    ''' sube_kul.
    ''' </summary>
    Sub Senkron_Sube_Kul(ByVal Ref_Id As Long)
        Dim Str As String = ""
        Dim Dt As New DataTable
        Dim Bilgiler() As Bilgi_Deger
        Dim Alanlar As String
        Dim Degerler As String
        Dim j As Integer
        Dim i As Integer = 0
        Alanlar = ""
        Degerler = ""
        j = 0
        Str = "SELECT  a_subeid, a_userid"
        Str = Str + " FROM " & KUL.tfrm_M & "sube_kul"
        Str = Str & " WHERE a_subeid = " & Ref_Id & ""
        Dt = SQL_TABLO(T_SQL, Str, "T", False, False, False)

        ' Clearing first keeps repeated runs from piling up rows: the target ends with the
        ' source's link rows for this branch, not an accumulation.
        Str = "DELETE "
        Str = Str + " FROM " & KUL.tfrm_L & "sube_kul"
        Str = Str & " WHERE a_subeid = " & Ref_Id & ""
        SQL_KOS(L_SQL, Str, False)
        ReDim Bilgiler(Dt.Columns.Count - 1)
        Alanlar = ""
        Degerler = ""
        Temizle(Bilgiler)
        For j = 0 To Dt.Columns.Count - 1
            If Alanlar = "" Then
                Alanlar = Dt.Columns(j).ColumnName
            Else
                Alanlar = Alanlar & ", " & Dt.Columns(j).ColumnName
            End If
        Next
        ' Values are rendered per cell by Tip_Don from the column's type name, in the order of
        ' Alanlar.
        For i = 0 To Dt.Rows.Count - 1
            Degerler = ""
            For j = 0 To Dt.Columns.Count - 1
                If Degerler = "" Then
                    Degerler = Tip_Don(NULA(Dt, i, Dt.Columns(j).ColumnName), Dt.Columns(j).DataType.Name)
                Else
                    Degerler = Degerler & ", " & Tip_Don(NULA(Dt, i, Dt.Columns(j).ColumnName), Dt.Columns(j).DataType.Name)
                End If
            Next
            Str = ""
            Str = "INSERT INTO " & KUL.tfrm_L & "sube_kul ( "
            Str = Str & " " & Alanlar
            Str = Str & " )"
            Str = Str & " Values ( "
            Str = Str & " " & Degerler
            Str = Str & " )"
            SQL_KOS(L_SQL, Str, True)
        Next
    End Sub

    ''' <summary>
    ''' Copies user records from tbl_user on B_SQL into tbl_user on L_SQL with the same
    ''' insert-or-update flow as the other Senkron methods. It then copies each written user's
    ''' per-company rows through Senkron_User_Firma. The table names here are used without any KUL
    ''' prefix.
    ''' </summary>
    Sub Senkron_User(ByVal Tur As Integer)

        Dim Str As String = ""
        Dim Dt As New DataTable
        Dim Dt_Select As New DataTable
        Dim Bilgiler() As Bilgi_Deger
        Dim Alanlar As String
        Dim Degerler As String
        Dim Alanlar2 As String
        Dim j As Integer
        Dim i As Integer = 0
        Alanlar = ""
        Degerler = ""
        Alanlar2 = ""
        j = 0
        Dim Limit As Integer
        Dim Sayac As Integer
        Dim Yuzde As Integer = 1
        N_Text(Label1, "Kullanıcı Kayıtları Aktarılıyor.")
        N_MinMax(PB1, 0, 110)
        N_Value(PB1, 0)

        Str = "SELECT a_id, a_kod, a_adi, a_sifre, a_grpid, a_cuser, a_cdate, a_ctime, a_muser, a_mdate, a_mtime, a_bloke, a_depoid, a_kasaid, a_bankaid, a_sube_id, a_firma_id, "
        Str += " a_perid, a_tipi, a_rip, a_onay, a_silme, a_uyar, a_sfiyon, a_sfbseri, a_sfbno, a_tebseri, a_tebno, a_sibseri, a_sibno, a_prnbas, a_prnson, a_iisk, a_ikdv, a_ifiyat,"
        Str += " a_fisk, a_fkdv, a_ffiyat, a_bbkod, a_sekler, a_sduzelt, a_ssiler, a_cekler, a_cduzelt, a_csiler, a_frmdiz, a_afbseri, a_afbno, a_otoyedek, a_yedekfiyat, a_sipseri, a_sipbno"
        Str += " FROM tbl_user"
        ' Tur = 0 limits the read to user ids queued in tbl_JetTrans_user for KUL.ID_SUBE.
        If Tur = 0 Then
            Str = Str & " WHERE (a_id IN (SELECT a_ref_id FROM  tbl_JetTrans_user WHERE (a_sube_id = " & KUL.ID_SUBE & ")))"
        End If
        Dt = SQL_TABLO_2005(B_SQL, Str, "T", False, False, False, False)

        If Dt.Rows.Count = 0 Then
            N_Text(Label1, "")
            Exit Sub
        Else

            Log_Yaz(Dt.Rows.Count & " Adet Kullanıcı Aktarılacak ")
        End If
        ' Limit is rows per bar step, rounded up: 350 rows gives 3.5 > 3, so Limit = 4 and about
        ' 87 steps. Sayac starts at the Integer default of 0.
        If Dt.Rows.Count / 100 > Dt.Rows.Count \ 100 Then
            Limit = Dt.Rows.Count \ 100 + 1
        Else
            Limit = Dt.Rows.Count \ 100
        End If
        If Limit < 1 Then
            Limit = 1
        End If

        ReDim Bilgiler(Dt.Columns.Count - 1)
        Alanlar = ""
        Degerler = ""
        Temizle(Bilgiler)
        For j = 0 To Dt.Columns.Count - 1
            If Alanlar = "" Then
                Alanlar = Dt.Columns(j).ColumnName
            Else
                Alanlar = Alanlar & ", " & Dt.Columns(j).ColumnName
            End If
        Next
        For i = 0 To Dt.Rows.Count - 1
            Sayac += 1
            If Sayac >= Limit Then
                Sayac = 0
                N_Value(PB1, Yuzde)
                Yuzde += 1
            End If
            N_Text(Label1, "Kullanıcı Kayıtları Aktarılıyor. Toplam : " & Dt.Rows.Count & "   " & "Aktarılan : " & i + 1)
            Degerler = ""
            Alanlar2 = ""
            ' Degerler (insert values) and Alanlar2 (update assignments) are filled from the same
            ' rendered cells.
            For j = 0 To Dt.Columns.Count - 1
                If Degerler = "" Then
                    Degerler = Tip_Don(NULA(Dt, i, Dt.Columns(j).ColumnName), Dt.Columns(j).DataType.Name)
                    Alanlar2 = Dt.Columns(j).ColumnName & " = " & Tip_Don(NULA(Dt, i, Dt.Columns(j).ColumnName), Dt.Columns(j).DataType.Name)
                Else
                    Degerler = Degerler & ", " & Tip_Don(NULA(Dt, i, Dt.Columns(j).ColumnName), Dt.Columns(j).DataType.Name)
                    Alanlar2 = Alanlar2 & ", " & Dt.Columns(j).ColumnName & " = " & Tip_Don(NULA(Dt, i, Dt.Columns(j).ColumnName), Dt.Columns(j).DataType.Name)
                End If
            Next
            ' Whether a_id exists on the target decides between insert and update.
            Str = "SELECT a_id "
            Str += " FROM tbl_user"
            Str = Str & " WHERE a_id = " & NULN(Dt, i, "a_id") & ""
            Dt_Select = SQL_TABLO_2005(L_SQL, Str, "T", False, False, False, False)
            If Dt_Select.Rows.Count = 0 Then
                Str = ""
                Str = "INSERT INTO tbl_user ( "
                Str = Str & " " & Alanlar
                Str = Str & " )"
                Str = Str & " Values ( "
                Str = Str & " " & Degerler
                Str = Str & " )"
                ' A failed write skips both the company copy and the queue delete, so the user
                ' stays queued for the next Tur = 0 run.
                If SQL_KOS(L_SQL, Str, False) = False Then
                    Continue For
                End If
            Else
                Str = ""
                Str = "UPDATE tbl_user SET "
                Str = Str & " " & Alanlar2
                Str = Str & " WHERE a_id = " & NULN(Dt, i, "a_id") & ""
                If SQL_KOS(L_SQL, Str, False) = False Then
                    Continue For
                End If
            End If
            ' CInt converts the id for Senkron_User_Firma; an id outside the Integer range raises
            ' an overflow exception here.
            Senkron_User_Firma(CInt(NULN(Dt, i, "a_id")))
            ' The queue entry is removed only after the user and its company rows were handled.
            Str = "DELETE "
            Str += " FROM tbl_JetTrans_user"
            Str += " WHERE a_ref_id = " & NULN(Dt, i, "a_id") & " AND a_sube_id = " & KUL.ID_SUBE & ""
            SQL_KOS(B_SQL, Str, False)

        Next

        N_Value(PB1, 110)
        ' After the loop, i equals Dt.Rows.Count, and Dt is never empty at this point. The Else
        ' branch therefore always logs, counting every row read.
        If i = 0 Then

        Else

            Log_Yaz(i & " Adet Kullanıcı Aktarıldı. ")
        End If


    End Sub

    ''' <summary>
    ''' Replaces one user's per-company rows in tbl_userfrm on L_SQL with the rows read from B_SQL.
    ''' Unlike the branch link copies, it returns before deleting when the source has no rows, so
    ''' the existing target rows are then kept.
    ''' </summary>
    Sub Senkron_User_Firma(ByVal Ref_Id As Integer)
        Dim Str As String = ""
        Dim Dt As New DataTable
        Dim Dt_Select As New DataTable
        Dim Bilgiler() As Bilgi_Deger
        Dim Alanlar As String
        Dim Degerler As String
        Dim Alanlar2 As String
        Dim j As Integer
        Dim i As Integer = 0
        Alanlar = ""
        Degerler = ""
        Alanlar2 = ""
        j = 0
        Str = "SELECT a_userid, a_firma, a_depoid, a_kasaid, a_bankaid, a_perid, a_sube_id, a_onay, a_onaylar, a_silme, a_uyar, a_sfiyon, a_sfbseri, a_tebseri, a_tebno, a_sfbno, "
        Str += " a_sibseri, a_sibno, a_prnbas, a_prnson, a_iisk, a_ikdv, a_ifiyat, a_fisk, a_fkdv, a_ffiyat, a_bbkod, a_sekler, a_sduzelt, a_ssiler, a_cekler, a_cduzelt, a_csiler,"
        Str += " a_frmdiz, a_afbseri, a_afbno, a_otoyedek, a_yedekfiyat, a_degdepo, a_degkasa, a_degbank, a_degsube, a_degtari, a_sfisbno, a_sfisseri, a_degdevir, a_sipseri, a_sipbno"
        Str += " FROM tbl_userfrm"
        Str = Str & " WHERE (a_userid = " & Ref_Id & " )"
        Dt = SQL_TABLO_2005(B_SQL, Str, "T", False, False, False, False)
        ' This early exit is what keeps the target rows when the source is empty.
        If Dt.Rows.Count = 0 Then
            Exit Sub
        End If
        ReDim Bilgiler(Dt.Columns.Count - 1)
        Alanlar = ""
        Degerler = ""
        Temizle(Bilgiler)
        For j = 0 To Dt.Columns.Count - 1
            If Alanlar = "" Then
                Alanlar = Dt.Columns(j).ColumnName
            Else
                Alanlar = Alanlar & ", " & Dt.Columns(j).ColumnName
            End If
        Next
        ' The delete goes through SQL_KOS_2005, while the inserts below use SQL_KOS; all target
        ' rows for the user are cleared before any are inserted.
        Str = "DELETE "
        Str += " FROM tbl_userfrm"
        Str = Str & " WHERE (a_userid = " & Ref_Id & " )"
        SQL_KOS_2005(L_SQL, Str, False)
        For i = 0 To Dt.Rows.Count - 1
            Degerler = ""
            Alanlar2 = ""
            For j = 0 To Dt.Columns.Count - 1
                If Degerler = "" Then
                    Degerler = Tip_Don(NULA(Dt, i, Dt.Columns(j).ColumnName), Dt.Columns(j).DataType.Name)
                    Alanlar2 = Dt.Columns(j).ColumnName & " = " & Tip_Don(NULA(Dt, i, Dt.Columns(j).ColumnName), Dt.Columns(j).DataType.Name)
                Else
                    Degerler = Degerler & ", " & Tip_Don(NULA(Dt, i, Dt.Columns(j).ColumnName), Dt.Columns(j).DataType.Name)
                    Alanlar2 = Alanlar2 & ", " & Dt.Columns(j).ColumnName & " = " & Tip_Don(NULA(Dt, i, Dt.Columns(j).ColumnName), Dt.Columns(j).DataType.Name)
                End If
            Next
            Str = ""
            Str = "INSERT INTO tbl_userfrm ( "
            Str = Str & " " & Alanlar
            Str = Str & " )"
            Str = Str & " Values ( "
            Str = Str & " " & Degerler
            Str = Str & " )"
            ' Nothing is done with the insert result, so a failing row is neither retried nor
            ' logged here.
            If SQL_KOS(L_SQL, Str, False) = False Then
            End If

        Next

    End Sub

    ''' <summary>
    ''' Sends order headers in the opposite direction, from the KUL.tfrm_L 01_sipmas table on L_SQL
    ''' to the KUL.tfrm 01_sipmas table on B_SQL. Each unsent header gets a new id, its details go
    ''' through Senkron_sipdet, and the header is inserted or updated. A newly inserted header also
    ''' gets a row in 01_nakitgc, and the local header is then flagged as sent.
    ''' </summary>
    Sub Senkron_Sipmas(ByVal Tur As Integer)


        Dim Str As String = ""
        Dim Dt As New DataTable
        Dim Dt_Select As New DataTable
        Dim Bilgiler() As Bilgi_Deger
        Dim Alanlar As String = String.Empty
        Dim Degerler As String = String.Empty
        Dim alanlar2 As String = String.Empty
        Dim j As Integer
        Dim i As Integer = 0
        Dim OldID As Integer = 0
        Dim NewID As Integer = 0

        Dim Limit As Integer
        Dim Sayac As Integer
        Dim Yuzde As Integer = 1

        N_Text(Label1, "Sipariş Başlıkları Aktarılıyor.")
        N_MinMax(PB1, 0, 110)
        N_Value(PB1, 0)

        Str = "SELECT "
        Str += " a_tur,a_id,a_kod,a_bno,a_ack,a_tarih,a_teslim,a_vadetarihi,a_cari_id,a_ambar_id,a_cambar_id,a_giskonto,a_isktop,a_kdvtop,a_tuttop,a_cuser,a_cdate,a_ctime,a_muser, " & vbNewLine
        Str += " a_mdate,a_mtime,a_bloke,a_kesin,a_cyansit,a_is_odesek,a_is_sevsek,a_is_ambsek,a_is_naksek,a_syansit,a_yer,a_yerid,a_yertur,a_sipaltur,a_did,a_dtut,a_dkur,a_kalisktop, " & vbNewLine
        Str += " a_sube_id,a_fl_id,a_webonay,a_kdvtevora,a_kdvtevtut,a_gelsip,a_fcari,a_fadres1,a_fadres2,a_fvno,a_fvda,a_kapat,a_scari,a_sadres1,a_sadres2,a_svno,a_svda,a_websipid, " & vbNewLine
        Str += " a_tah_tur,a_tah_bnk,a_tah_tak,a_tah_tut,a_tah_kup,a_kur_guncelle " & vbNewLine
        Str = Str & " FROM " & KUL.tfrm_L & "01_sipmas"
        ' a_sip_aktarim = 0 selects headers not yet sent. The flag becomes 1 at the end of each
        ' handled row, so a header is read again on a later run only if its write failed.
        Str += " WHERE a_sip_aktarim = 0"
        Dt = SQL_TABLO_2005(L_SQL, Str, "T", False, False, False, False)
        If Dt.Rows.Count = 0 Then
            N_Text(Label1, "")
            Exit Sub
        Else

            Log_Yaz(Dt.Rows.Count.ToString & " Adet Sipariş başlığı aktarılacak")

        End If
        ' Limit is rows per bar step, rounded up: 120 headers gives 1.2 > 1, so Limit = 2.
        If Dt.Rows.Count / 100 > Dt.Rows.Count \ 100 Then
            Limit = Dt.Rows.Count \ 100 + 1
        Else
            Limit = Dt.Rows.Count \ 100
        End If
        If Limit < 1 Then
            Limit = 1
        End If



        ReDim Bilgiler(Dt.Columns.Count - 1)
        Alanlar = ""
        Degerler = ""
        Temizle(Bilgiler)
        For j = 0 To Dt.Columns.Count - 1
            If Alanlar = "" Then
                Alanlar = Dt.Columns(j).ColumnName

            Else
                Alanlar = Alanlar & ", " & Dt.Columns(j).ColumnName
            End If
        Next
        For i = 0 To Dt.Rows.Count - 1
            Sayac += 1
            If Sayac >= Limit Then
                Sayac = 0
                N_Value(PB1, Yuzde)
                Yuzde += 1
            End If
            ' OldID keeps the local id, which is needed later to flag the local header and to
            ' reset its details. NewID comes from TSAY.MAX_FIS_SIP and becomes the header's id on
            ' the target side.
            OldID = CInt(Dt.Rows(i).Item("a_id"))
            NewID = CInt(TSAY.MAX_FIS_SIP(33, 1, ""))
            Log_Yaz("tsaymax: " & NewID.ToString)
            ' Writing NewID back into the DataTable row makes the value lists built below, and
            ' every later read of a_id for this row, carry NewID instead of OldID.
            Dt.Rows(i).Item("a_id") = NewID
            ' Details are sent before the header, passing both the old and the new id; the
            ' insert-failure path below removes what was sent under NewID.
            Senkron_sipdet(Tur, OldID, NewID)
            ' The label is updated after the details were sent, so it lags one step behind the
            ' detail work for each header.
            N_Text(Label1, "Sipariş başlıkları aktarılıyor. Toplam :" & Dt.Rows.Count.ToString & "Aktarılan : " & (i + 1).ToString)
            Degerler = ""
            alanlar2 = ""
            For j = 0 To Dt.Columns.Count - 1
                If Degerler = "" Then
                    Degerler = Tip_Don(NULA(Dt, i, Dt.Columns(j).ColumnName), Dt.Columns(j).DataType.Name)
                    alanlar2 = Dt.Columns(j).ColumnName & " = " & Tip_Don(NULA(Dt, i, Dt.Columns(j).ColumnName), Dt.Columns(j).DataType.Name)
                Else
                    Degerler = Degerler & ", " & Tip_Don(NULA(Dt, i, Dt.Columns(j).ColumnName), Dt.Columns(j).DataType.Name)
                    alanlar2 = alanlar2 & ", " & Dt.Columns(j).ColumnName & " = " & Tip_Don(NULA(Dt, i, Dt.Columns(j).ColumnName), Dt.Columns(j).DataType.Name)
                End If
            Next

            ' Existence is checked on the target by NewID and a_tur. The update branch is
            ' therefore taken only when a header with the fresh id and the same type already
            ' exists there.
            Str = " SELECT a_id "
            Str &= " FROM " & KUL.tfrm & "01_sipmas "
            Str &= " WHERE a_id = " & NULN(Dt, i, "a_id").ToString & " AND a_tur = " & NULA(Dt, i, "a_tur").ToString
            Dt_Select = SQL_TABLO_2005(B_SQL, Str, "T", False, False, False, False)
            If Dt_Select.Rows.Count = 0 Then
                'eklenck
                Str = String.Empty
                Str &= " INSERT INTO " & KUL.tfrm & "01_sipmas ( "
                Str &= " " & Alanlar
                Str &= ") Values ( "
                Str &= " " & Degerler
                Str &= " ) "
                ' If the header insert fails, the detail rows just written under NewID are deleted
                ' on the target, and the local detail rows under OldID get a_sip_aktarim = 0
                ' again. The local header keeps its 0 flag because the final update is skipped, so
                ' the whole order comes up again on the next run.
                If SQL_KOS(B_SQL, Str, False) = False Then
                    SQL_KOS(B_SQL, "DELETE FROM " & KUL.tfrm & "01_sipdet WHERE a_id = " & NewID.ToString & " AND a_tur = " & NULA(Dt, i, "a_tur").ToString, False)
                    SQL_KOS(L_SQL, "UPDATE " & KUL.tfrm_L & "01_sipdet SET a_sip_aktarim = 0 WHERE a_id = " & OldID.ToString & " AND a_tur = " & NULA(Dt, i, "a_tur").ToString, False)
                    Continue For
                End If

                Str = String.Empty
                ' One batch: a row with a_tur 24 is inserted into ZMX_001_P_24, SCOPE_IDENTITY
                ' gives its identity into @ID, and @ID becomes both a_id and the base of a_islemno
                ' in the new 01_nakitgc row.
                Str &= " DECLARE @ID INT "
                Str &= " INSERT INTO ZMX_001_P_24 (a_tur) VALUES (24) SET @ID = SCOPE_IDENTITY()   "

                Str &= " INSERT INTO " & KUL.tfrm & "01_nakitgc ( "
                Str &= " a_tur, a_id, a_gc, a_cari_id, a_islemno, a_belgeno, a_ref_id, a_tarih, a_vtarih, a_ack, a_mebla,"
                Str &= "a_yer, a_yerid, a_yertur, a_did, a_dtut, a_dkur, a_tip, a_sube_id, a_cuser, a_cdate, a_ctime, a_muser, a_mdate, a_mtime )"
                ' a_islemno is "@" followed by @ID left-padded with zeros to 9 digits: @ID = 57
                ' gives REPLICATE('0', 7) and "@000000057". Single quotes in a_bno are doubled
                ' before embedding, and date and time fields pass through TR2UK. a_mebla takes the
                ' header's a_tuttop, while a_ref_id and a_yerid take its new id.
                Str &= " SELECT 24 as a_tur,@ID AS a_id, N'G' AS a_gc , " & NULA(Dt, i, "a_cari_id") & " AS a_cari_id ,'@'+CONVERT(NVARCHAR,REPLICATE('0', 9 - LEN(@ID))) + CONVERT(NVARCHAR,@ID) AS a_islemno,'" & Replace(NULA(Dt, i, "a_bno"), "'", "''") & "' AS a_belgeno," & NULA(Dt, i, "a_id") & " AS a_ref_id, N'" & TR2UK(NULA(Dt, i, "a_tarih")) & "' AS a_tarih,'" & TR2UK(NULA(Dt, i, "a_tarih")) & "' AS a_vtarih,' " & Replace(NULA(Dt, i, "a_bno"), "'", "''") & "belge nolu alınan sipariş ' AS a_ack," & NULA(Dt, i, "a_tuttop") & " AS a_mebla,N'SIPARIS' AS a_yer , " & NULA(Dt, i, "a_id") & " AS a_yerid, 33 AS a_yertur," & NULA(Dt, i, "a_did") & " AS a_did," & NULA(Dt, i, "a_dtut") & " AS a_dtut, " & NULA(Dt, i, "a_dkur") & " AS a_dkur,N'SIPARIS' AS a_tip, " & NULA(Dt, i, "a_sube_id") & " AS a_sube_id, " & NULA(Dt, i, "a_cuser") & " AS a_cuser, '" & TR2UK(NULA(Dt, i, "a_cdate")) & "' AS a_cdate , '" & TR2UK(NULA(Dt, i, "a_ctime")) & "' AS a_ctime, " & NULA(Dt, i, "a_cuser") & " AS a_muser, '" & TR2UK(NULA(Dt, i, "a_cdate")) & "' AS a_mdate, '" & TR2UK(NULA(Dt, i, "a_ctime")) & "' AS a_mtime;"
                ' The batch result is not acted on, so the header is still flagged as sent even if
                ' no 01_nakitgc row was written.
                If SQL_KOS(B_SQL, Str, False) = False Then
                End If
            Else
                ' Existing headers are overwritten column by column and get no new 01_nakitgc row.
                Str = String.Empty
                Str &= " UPDATE " & KUL.tfrm & "01_sipmas SET "
                Str &= " " & alanlar2.ToString
                Str &= " WHERE a_id = " & NULN(Dt, i, "a_id").ToString & " AND a_tur = " & NULA(Dt, i, "a_tur").ToString
                If SQL_KOS(B_SQL, Str, False) = False Then
                    Continue For
                End If
            End If

            ' The local header is flagged by OldID because the local row still has its old id.
            ' This is reached only when the header write succeeded.
            Str = String.Empty
            Str &= " UPDATE " & KUL.tfrm_L.ToString & "01_sipmas" & vbNewLine
            Str &= " SET a_sip_aktarim = 1 " & vbNewLine
            Str &= " WHERE a_id = " & OldID.ToString & " AND a_tur = " & NULA(Dt, i, "a_tur").ToString
            SQL_KOS(L_SQL, Str, True)
        Next

        N_Value(PB1, 110)
        ' i equals the number of headers read, including any skipped after a failed write.
        If i = 0 Then


        Else

            Log_Yaz(i.ToString & " Adet sipariş başlığı aktarıldı.")
        End If


    End Sub

End Class
