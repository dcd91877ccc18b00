Imports lannolix.eyazdll4

Partial Public Class Ana
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies the installment-rate rows of one bank from the KUL.tfrm_M bankatakor table read
    ''' through T_SQL into the KUL.tfrm_L bankatakor table on L_SQL. It deletes every target row for
    ''' that bank and then reinserts the source rows, so the target ends up holding the source set
    ''' instead of a merge of the two.
    ''' </summary>
    Public Sub Senkron_Banka_Taksit_Oranlari_Aktar(Ref_Id As Long)
        Dim SQL_S As String
        Dim Tablo As New DataTable

        SQL_S = ""
        SQL_S = "SELECT  a_bankaid, a_taksay, a_oran, a_cuser, a_cdate, a_ctime, a_muser, a_mdate, a_mtime, a_bloke"
        SQL_S = SQL_S & " FROM " & KUL.tfrm_M & "bankatakor"
        SQL_S = SQL_S & " WHERE  a_bankaid = " & Ref_Id & ""
        ' The column order of this SELECT fixes the column order of the INSERT below, because both
        ' the column list and each value list are built by walking Tablo.Columns in index order.
        Tablo = SQL_TABLO(T_SQL, SQL_S, "T", False, False, False)

        ' The delete runs whatever the read returned, so a bank with no source rows ends with no
        ' target rows. Repeated runs do not pile up duplicates, because the old set is removed
        ' before any insert.
        SQL_S = "DELETE "
        SQL_S = SQL_S & " FROM " & KUL.tfrm_L & "bankatakor"
        SQL_S = SQL_S & " WHERE  a_bankaid = " & Ref_Id & ""
        SQL_KOS(L_SQL, SQL_S, False)

        Dim B() As Bilgi_Deger
        Dim r As Integer
        Dim Sa1 As Integer
        ReDim B(Tablo.Columns.Count - 1)
        Dim SQL_B1 As String
        Dim SQL_B2 As String

        SQL_B1 = ""
        SQL_B2 = ""
        Temizle(B)

        ' Builds the comma-separated column list once, e.g. "a_bankaid, a_taksay, a_oran, ...".
        ' The empty-string test only decides whether a separator is needed.
        For Sa1 = 0 To Tablo.Columns.Count - 1
            If SQL_B1 = "" Then
                SQL_B1 = Tablo.Columns(Sa1).ColumnName
            Else
                SQL_B1 = SQL_B1 & ", " & Tablo.Columns(Sa1).ColumnName
            End If
        Next

        ' For each source row, each cell is fetched by column name with NULA and rendered by
        ' Tip_Don from the column's .NET type name. This gives a value list that lines up
        ' one-to-one with SQL_B1.
        For r = 0 To Tablo.Rows.Count - 1
            SQL_B2 = ""
            For Sa1 = 0 To Tablo.Columns.Count - 1
                If SQL_B2 = "" Then
                    SQL_B2 = Tip_Don(NULA(Tablo, r, Tablo.Columns(Sa1).ColumnName), Tablo.Columns(Sa1).DataType.Name)
                Else
                    SQL_B2 = SQL_B2 & ", " & Tip_Don(NULA(Tablo, r, Tablo.Columns(Sa1).ColumnName), Tablo.Columns(Sa1).DataType.Name)
                End If
            Next
            SQL_S = ""
            SQL_S = "INSERT INTO " & KUL.tfrm_L & "bankatakor ( "
            SQL_S = SQL_S & " " & SQL_B1
            SQL_S = SQL_S & " )"
            SQL_S = SQL_S & " Values ( "
            SQL_S = SQL_S & " " & SQL_B2
            SQL_S = SQL_S & " )"
            ' Each row gets its own INSERT, and the result is not checked here, so one failing row
            ' does not stop the rest.
            SQL_KOS(L_SQL, SQL_S, True)
        Next
    End Sub

    ''' <summary>
    ''' Copies warehouse records from the KUL.tfrm ambar table on B_SQL into the KUL.tfrm_L ambar
    ''' table on L_SQL. Ids missing on the target are inserted and ids already there are updated,
    ''' while Label1 and the PB1 bar show progress.
    ''' </summary>
    Public Sub Senkron_Depo(Tur As Integer)
        Dim SQL_S As String = ""
        Dim Tablo As New DataTable
        Dim Temiz() As Bilgi_Deger
        Dim SQL_Tablo_L As New DataTable

        Dim s1 As Integer = 0
        Dim SqlT As String = ""
        Dim SqlB1 As String = ""
        Dim SqlB2 As String = ""
        Dim kont As Integer = 0
        Dim a As Integer = 0
        Dim mx As Integer = 0
        Dim sayac As Integer = 1

        N_Text(Label1, "Depo Kayıtları Aktarılıyor.")
        ' The bar range is 0 to 110 while the loop takes at most 100 steps; the bar is set to 110
        ' after the loop.
        N_MinMax(PB1, 0, 110)
        N_Value(PB1, 0)

        SQL_S = "SELECT  a_id, a_kod, a_adi, a_cuser, a_cdate, a_ctime, a_muser, a_mdate, a_mtime, a_bloke, a_tip, a_subeid, a_cari_id, a_adres1, a_adres2, a_adres3, a_telefon, a_vno, a_vda"
        SQL_S = SQL_S & " FROM " & KUL.tfrm & "ambar"

        ' Tur = 0 limits the read to ids queued in JetTrans_depo for the current branch
        ' KUL.ID_SUBE. Any other value reads the whole ambar table.
        If Tur = 0 Then
            SQL_S = SQL_S & " WHERE (a_id IN (SELECT a_ref_id FROM  " & KUL.tfrm & "JetTrans_depo WHERE (a_sube_id = " & KUL.ID_SUBE & ")))"
        End If
        Tablo = SQL_TABLO_2005(B_SQL, SQL_S, "T", False, False, False, False)

        ' With no rows, the label is cleared and neither side is touched.
        If Tablo.Rows.Count <> 0 Then
            Log_Yaz(Tablo.Rows.Count & " Adet Depo Aktarılacak ")
        Else
            N_Text(Label1, "")
            Exit Sub
        End If

        ' mx is the number of rows per bar step: rows divided by 100, rounded up. 250 rows gives
        ' 2.5 > 2, so mx = 3 and about 83 steps. 100 rows gives 1.0, not above 1, so mx = 1 and
        ' 100 steps. 40 rows gives mx = 1.
        If Tablo.Rows.Count / 100 > Tablo.Rows.Count \ 100 Then
            mx = (Tablo.Rows.Count \ 100) + 1
        Else
            mx = Tablo.Rows.Count \ 100
        End If
        ' Keeps mx at least 1 so the kont >= mx test can fire.
        If mx < 1 Then mx = 1

        ReDim Temiz(Tablo.Columns.Count - 1)

        SqlB1 = ""
        SqlB2 = ""
        Temizle(Temiz)

        ' The column list for the INSERT is built once, in the read's column order.
        For s1 = 0 To Tablo.Columns.Count - 1

            If SqlB1 = "" Then
                SqlB1 = Tablo.Columns(s1).ColumnName
            Else
                SqlB1 = SqlB1 & ", " & Tablo.Columns(s1).ColumnName
            End If
        Next

        For a = 0 To Tablo.Rows.Count - 1

            ' kont counts rows since the last bar step, and sayac is the next bar value, starting
            ' at 1.
            kont += 1
            If kont >= mx Then
                kont = 0
                N_Value(PB1, sayac)
                sayac += 1
            End If
            ' a is zero-based, so a + 1 is the number of the row now being handled.
            N_Text(Label1, "Depo Kayıtları Aktarılıyor. Toplam : " & Tablo.Rows.Count & "   Aktarılan : " & a + 1)
            SqlB2 = ""
            SqlT = ""

            ' Two strings are built per row from the same rendered cells. SqlB2 is the VALUES list
            ' for an insert; SqlT is "col = value, ..." for an update and also sets a_id to its
            ' own value.
            For s1 = 0 To Tablo.Columns.Count - 1
                If SqlB2 = "" Then
                    SqlB2 = Tip_Don(NULA(Tablo, a, Tablo.Columns(s1).ColumnName), Tablo.Columns(s1).DataType.Name)
                    SqlT = Tablo.Columns(s1).ColumnName & " = " & Tip_Don(NULA(Tablo, a, Tablo.Columns(s1).ColumnName), Tablo.Columns(s1).DataType.Name)
                Else
                    SqlB2 = SqlB2 & ", " & Tip_Don(NULA(Tablo, a, Tablo.Columns(s1).ColumnName), Tablo.Columns(s1).DataType.Name)
                    SqlT = SqlT & ", " & Tablo.Columns(s1).ColumnName & " = " & Tip_Don(NULA(Tablo, a, Tablo.Columns(s1).ColumnName), Tablo.Columns(s1).DataType.Name)
                End If
            Next

            ' Looks up the id on the target side to choose between insert and update.
            SQL_S = "SELECT a_id "
            SQL_S = SQL_S & " FROM " & KUL.tfrm_L & "ambar"
            SQL_S = SQL_S & " WHERE a_id = " & NULN(Tablo, a, "a_id") & ""
            SQL_Tablo_L = SQL_TABLO_2005(L_SQL, SQL_S, "T", False, False, False, False)

            If SQL_Tablo_L.Rows.Count = 0 Then
                SQL_S = ""
                SQL_S = "INSERT INTO " & KUL.tfrm_L & "ambar ( "
                SQL_S = SQL_S & " " & SqlB1
                SQL_S = SQL_S & " )"
                SQL_S = SQL_S & " Values ( "
                SQL_S = SQL_S & " " & SqlB2
                SQL_S = SQL_S & " )"
                ' A failed write jumps past the queue delete below, so with Tur = 0 the record
                ' stays queued for the next run.
                If SQL_KOS(L_SQL, SQL_S, False) = False Then
                    Continue For
                End If
            Else
                SQL_S = ""
                SQL_S = "UPDATE " & KUL.tfrm_L & "ambar SET "
                SQL_S = SQL_S & " " & SqlT
                SQL_S = SQL_S & " WHERE a_id = " & NULN(Tablo, a, "a_id") & ""
                If SQL_KOS(L_SQL, SQL_S, False) = False Then
                    Continue For
                End If
            End If

            ' The queue entry for this id and branch is removed only after a successful write, so
            ' each queued id is used up once. When Tur is not 0 this delete still runs for every
            ' row and matches only ids that happen to be queued.
            SQL_S = "DELETE "
            SQL_S = SQL_S & " FROM " & KUL.tfrm & "JetTrans_depo"
            SQL_S = SQL_S & " WHERE a_ref_id = " & NULN(Tablo, a, "a_id") & " AND a_sube_id = " & KUL.ID_SUBE & ""
            SQL_KOS(B_SQL, SQL_S, False)

        Next

        N_Value(PB1, 110)
        ' After a completed For loop, a equals Tablo.Rows.Count. The logged count is therefore the
        ' number of rows read, including any skipped by Continue For.
        If a <> 0 Then Log_Yaz(a & " Adet Depo Aktarıldı. ")
    End Sub

    ''' <summary>
    ''' Runs the same insert-or-update flow as Senkron_Depo, applied to the personnel table and its
    ''' JetTrans_personel queue.
    ''' </summary>
    Public Sub Senkron_Personel(Tur As Integer)
        Dim SQL_S As String = ""
        Dim Tablo As New DataTable
        Dim Temiz() As Bilgi_Deger
        Dim SQL_Tablo_L As New DataTable

        Dim s1 As Integer = 0
        Dim SqlT As String = ""
        Dim SqlB1 As String = ""
        Dim SqlB2 As String = ""
        Dim kont As Integer = 0
        Dim a As Integer = 0
        Dim mx As Integer = 0
        Dim sayac As Integer = 1

        N_Text(Label1, "Personel Kayıtları Aktarılıyor.")
        N_MinMax(PB1, 0, 110)
        N_Value(PB1, 0)

        SQL_S = "SELECT a_id, a_kod, a_adi, a_meslekid, a_bolumid, a_gorevid, a_cinsiyet, a_mdnhal, a_tahsil, a_maas, a_adres1, a_adres2, a_adres3, a_tel, a_fax, a_gsm, a_cuser, "
        SQL_S = SQL_S & " a_cdate, a_ctime, a_muser, a_mdate, a_mtime, a_bloke, a_puantaj, a_igtar, a_ictar, a_verno, a_signo, a_statu, a_muhid, a_pdks, a_sirano, a_sube_id, a_grup,"
        SQL_S = SQL_S & " a_tckimlik, a_serino, a_baba, a_ana, a_dogyer, a_dogtar, a_kangr, a_dini, a_uyruk, a_ili, a_ilce, a_mahalle, a_cilt, a_aile, a_kutuk, a_cuzdan, a_veryer, a_versebeb,"
        SQL_S = SQL_S & " a_vertar, a_oncekisoy, a_kayitno"
        SQL_S = SQL_S & " FROM " & KUL.tfrm & "personel"

        ' Tur = 0 restricts the read to personnel ids queued for KUL.ID_SUBE.
        If Tur = 0 Then
            SQL_S = SQL_S & " WHERE (a_id IN (SELECT a_ref_id FROM  " & KUL.tfrm & "JetTrans_personel WHERE (a_sube_id = " & KUL.ID_SUBE & ")))"
        End If
        Tablo = SQL_TABLO_2005(B_SQL, SQL_S, "T", False, False, False, False)

        If Tablo.Rows.Count <> 0 Then
            Log_Yaz(Tablo.Rows.Count & " Adet Personel Aktarılacak ")
        Else
            N_Text(Label1, "")
            Exit Sub
        End If

        ' Rows per bar step, rounded up: 1,234 rows gives 12.34 > 12, so mx = 13 and the bar moves
        ' on every 13th row, about 94 steps.
        If Tablo.Rows.Count / 100 > Tablo.Rows.Count \ 100 Then
            mx = (Tablo.Rows.Count \ 100) + 1
        Else
            mx = Tablo.Rows.Count \ 100
        End If
        If mx < 1 Then mx = 1

        ReDim Temiz(Tablo.Columns.Count - 1)

        SqlB1 = ""
        SqlB2 = ""
        Temizle(Temiz)

        For s1 = 0 To Tablo.Columns.Count - 1

            If SqlB1 = "" Then
                SqlB1 = Tablo.Columns(s1).ColumnName
            Else
                SqlB1 = SqlB1 & ", " & Tablo.Columns(s1).ColumnName
            End If
        Next

        For a = 0 To Tablo.Rows.Count - 1

            kont += 1
            If kont >= mx Then
                kont = 0
                N_Value(PB1, sayac)
                sayac += 1
            End If
            N_Text(Label1, "Personel Kayıtları Aktarılıyor. Toplam : " & Tablo.Rows.Count & "   Aktarılan : " & a + 1)
            SqlB2 = ""
            SqlT = ""

            ' Insert values and update assignments come from the same cells, so both statements
            ' carry the same data.
            For s1 = 0 To Tablo.Columns.Count - 1
                If SqlB2 = "" Then
                    SqlB2 = Tip_Don(NULA(Tablo, a, Tablo.Columns(s1).ColumnName), Tablo.Columns(s1).DataType.Name)
                    SqlT = Tablo.Columns(s1).ColumnName & " = " & Tip_Don(NULA(Tablo, a, Tablo.Columns(s1).ColumnName), Tablo.Columns(s1).DataType.Name)
                Else
                    SqlB2 = SqlB2 & ", " & Tip_Don(NULA(Tablo, a, Tablo.Columns(s1).ColumnName), Tablo.Columns(s1).DataType.Name)
                    SqlT = SqlT & ", " & Tablo.Columns(s1).ColumnName & " = " & Tip_Don(NULA(Tablo, a, Tablo.Columns(s1).ColumnName), Tablo.Columns(s1).DataType.Name)
                End If
            Next

            SQL_S = "SELECT a_id "
            SQL_S = SQL_S & " FROM " & KUL.tfrm_L & "personel"
            SQL_S = SQL_S & " WHERE a_id = " & NULN(Tablo, a, "a_id") & ""
            SQL_Tablo_L = SQL_TABLO_2005(L_SQL, SQL_S, "T", False, False, False, False)

            ' With no matching a_id on the target the row is inserted; otherwise every selected
            ' column is overwritten.
            If SQL_Tablo_L.Rows.Count = 0 Then
                SQL_S = ""
                SQL_S = "INSERT INTO " & KUL.tfrm_L & "personel ( "
                SQL_S = SQL_S & " " & SqlB1
                SQL_S = SQL_S & " )"
                SQL_S = SQL_S & " Values ( "
                SQL_S = SQL_S & " " & SqlB2
                SQL_S = SQL_S & " )"
                If SQL_KOS(L_SQL, SQL_S, False) = False Then
                    Continue For
                End If
            Else
                SQL_S = ""
                SQL_S = "UPDATE " & KUL.tfrm_L & "personel SET "
                SQL_S = SQL_S & " " & SqlT
                SQL_S = SQL_S & " WHERE a_id = " & NULN(Tablo, a, "a_id") & ""
                If SQL_KOS(L_SQL, SQL_S, False) = False Then
                    Continue For
                End If
            End If

            ' The queue row is deleted only after a successful write, so rows that failed stay
            ' queued.
            SQL_S = "DELETE "
            SQL_S = SQL_S & " FROM " & KUL.tfrm & "JetTrans_personel"
            SQL_S = SQL_S & " WHERE a_ref_id = " & NULN(Tablo, a, "a_id") & " AND a_sube_id = " & KUL.ID_SUBE & ""
            SQL_KOS(B_SQL, SQL_S, False)

        Next

        N_Value(PB1, 110)
        ' a holds the row count here, so skipped rows are counted too.
        If a <> 0 Then Log_Yaz(a & " Adet Personel Aktarıldı. ")
    End Sub

    ''' <summary>
    ''' Runs the same insert-or-update flow for branches, plus one extra step. Each branch that is
    ''' written also has its bank, cash-box and user link tables replaced on the target before its
    ''' queue entry is cleared.
    ''' </summary>
    Public Sub Senkron_Sube(Tur As Integer)
        Dim SQL_S As String = ""
        Dim Tablo As New DataTable
        Dim Temiz() As Bilgi_Deger
        Dim SQL_Tablo_L As New DataTable

        Dim s1 As Integer = 0
        Dim SqlT As String = ""
        Dim SqlB1 As String = ""
        Dim SqlB2 As String = ""
        Dim kont As Integer = 0
        Dim a As Integer = 0
        Dim mx As Integer = 0
        Dim sayac As Integer = 1

        N_Text(Label1, "Şube Kayıtları Aktarılıyor.")
        N_MinMax(PB1, 0, 110)
        N_Value(PB1, 0)

        SQL_S = "SELECT a_id, a_kod, a_adi, a_adres1, a_adres2, a_adres3, a_telefon, a_vno, a_vda, a_cari_id, a_yazyol, a_sfbseri, a_sfbno, a_sibseri, a_sibno, a_sfisbno, a_sfisseri, "
        SQL_S = SQL_S & " a_afbseri, a_afbno, a_tebseri, a_tebno, a_sipseri, a_sipbno, a_cari_kod"
        SQL_S = SQL_S & " FROM " & KUL.tfrm & "sube"

        If Tur = 0 Then
            ' Tur = 0 restricts the read to branch ids queued in JetTrans_sube for KUL.ID_SUBE.
            SQL_S = SQL_S & " WHERE (a_id IN (SELECT a_ref_id FROM  " & KUL.tfrm & "JetTrans_sube WHERE (a_sube_id = " & KUL.ID_SUBE & ")))"
        End If
        Tablo = SQL_TABLO_2005(B_SQL, SQL_S, "T", False, False, False, False)

        If Tablo.Rows.Count <> 0 Then
            Log_Yaz(Tablo.Rows.Count & " Adet Şube Aktarılacak ")
        Else
            N_Text(Label1, "")
            Exit Sub
        End If

        ' Example: 7 rows gives 0.07 > 0, so mx = 1 and each row moves the bar one step.
        If Tablo.Rows.Count / 100 > Tablo.Rows.Count \ 100 Then
            mx = (Tablo.Rows.Count \ 100) + 1
        Else
            mx = Tablo.Rows.Count \ 100
        End If
        If mx < 1 Then mx = 1

        ReDim Temiz(Tablo.Columns.Count - 1)

        SqlB1 = ""
        SqlB2 = ""
        Temizle(Temiz)

        For s1 = 0 To Tablo.Columns.Count - 1

            If SqlB1 = "" Then
                SqlB1 = Tablo.Columns(s1).ColumnName
            Else
                SqlB1 = SqlB1 & ", " & Tablo.Columns(s1).ColumnName
            End If
        Next

        For a = 0 To Tablo.Rows.Count - 1

            kont += 1
            If kont >= mx Then
                kont = 0
                N_Value(PB1, sayac)
                sayac += 1
            End If
            N_Text(Label1, "Şube Kayıtları Aktarılıyor. Toplam : " & Tablo.Rows.Count & "   Aktarılan : " & a + 1)
            SqlB2 = ""
            SqlT = ""

            ' SqlB2 and SqlT are rebuilt from empty for every row, so values never carry over
            ' between branches.
            For s1 = 0 To Tablo.Columns.Count - 1
                If SqlB2 = "" Then
                    SqlB2 = Tip_Don(NULA(Tablo, a, Tablo.Columns(s1).ColumnName), Tablo.Columns(s1).DataType.Name)
                    SqlT = Tablo.Columns(s1).ColumnName & " = " & Tip_Don(NULA(Tablo, a, Tablo.Columns(s1).ColumnName), Tablo.Columns(s1).DataType.Name)
                Else
                    SqlB2 = SqlB2 & ", " & Tip_Don(NULA(Tablo, a, Tablo.Columns(s1).ColumnName), Tablo.Columns(s1).DataType.Name)
                    SqlT = SqlT & ", " & Tablo.Columns(s1).ColumnName & " = " & Tip_Don(NULA(Tablo, a, Tablo.Columns(s1).ColumnName), Tablo.Columns(s1).DataType.Name)
                End If
            Next

            SQL_S = "SELECT a_id "
            SQL_S = SQL_S & " FROM " & KUL.tfrm_L & "sube"
            SQL_S = SQL_S & " WHERE a_id = " & NULN(Tablo, a, "a_id") & ""
            SQL_Tablo_L = SQL_TABLO_2005(L_SQL, SQL_S, "T", False, False, False, False)

            If SQL_Tablo_L.Rows.Count = 0 Then
                SQL_S = ""
                SQL_S = "INSERT INTO " & KUL.tfrm_L & "sube ( "
                SQL_S = SQL_S & " " & SqlB1
                SQL_S = SQL_S & " )"
                SQL_S = SQL_S & " Values ( "
                SQL_S = SQL_S & " " & SqlB2
                SQL_S = SQL_S & " )"
                If SQL_KOS(L_SQL, SQL_S, False) = False Then
                    Continue For
                End If
            Else
                SQL_S = ""
                SQL_S = "UPDATE " & KUL.tfrm_L & "sube SET "
                SQL_S = SQL_S & " " & SqlT
                SQL_S = SQL_S & " WHERE a_id = " & NULN(Tablo, a, "a_id") & ""
                If SQL_KOS(L_SQL, SQL_S, False) = False Then
                    Continue For
                End If
            End If

            ' These three child copies run only after the branch row itself was written. They read
            ' from the KUL.tfrm_M tables through T_SQL rather than from B_SQL, and each one
            ' deletes and reinserts the links for this branch id.
            Senkron_Sube_Banka(NULN(Tablo, a, "a_id"))
            Senkron_Sube_Kasa(NULN(Tablo, a, "a_id"))
            Senkron_Sube_Kul(NULN(Tablo, a, "a_id"))

            ' Clearing the queue entry last means a branch is dequeued only once its row and its
            ' links have been handled.
            SQL_S = "DELETE "
            SQL_S = SQL_S & " FROM " & KUL.tfrm & "JetTrans_sube"
            SQL_S = SQL_S & " WHERE a_ref_id = " & NULN(Tablo, a, "a_id") & " AND a_sube_id = " & KUL.ID_SUBE & ""
            SQL_KOS(B_SQL, SQL_S, False)
        Next

        N_Value(PB1, 110)
        If a <> 0 Then Log_Yaz(a & " Adet Şube Aktarıldı. ")
    End Sub

    ''' <summary>
    ''' Replaces one branch's cash-box links on the target with the rows read from the source. It
    ''' uses the same delete-then-insert pattern as the bank installment copy.
    ''' </summary>
    Public Sub Senkron_Sube_Kasa(Ref_Id As Long)
        Dim SQL_S As String
        Dim Tablo As New DataTable

        SQL_S = ""
        SQL_S = "SELECT  a_subeid, a_kasaid"
        SQL_S = SQL_S & " FROM " & KUL.tfrm_M & "sube_kasa"
        SQL_S = SQL_S & " WHERE a_subeid = " & Ref_Id & ""
        Tablo = SQL_TABLO(T_SQL, SQL_S, "T", False, False, False)

        ' The delete runs even when the source has no links, which leaves the branch with none on
        ' the target.
        SQL_S = "DELETE "
        SQL_S = SQL_S & " FROM " & KUL.tfrm_L & "sube_kasa"
        SQL_S = SQL_S & " WHERE a_subeid = " & Ref_Id & ""
        SQL_KOS(L_SQL, SQL_S, False)

        Dim B() As Bilgi_Deger
        Dim r As Integer
        Dim Sa1 As Integer
        ReDim B(Tablo.Columns.Count - 1)
        Dim SQL_B1 As String
        Dim SQL_B2 As String

        SQL_B1 = ""
        SQL_B2 = ""
        Temizle(B)

        For Sa1 = 0 To Tablo.Columns.Count - 1
            If SQL_B1 = "" Then
                SQL_B1 = Tablo.Columns(Sa1).ColumnName
            Else
                SQL_B1 = SQL_B1 & ", " & Tablo.Columns(Sa1).ColumnName
            End If
        Next

        ' One INSERT per link row, with values in the column order of SQL_B1; results are not
        ' checked.
        For r = 0 To Tablo.Rows.Count - 1
            SQL_B2 = ""
            For Sa1 = 0 To Tablo.Columns.Count - 1
                If SQL_B2 = "" Then
                    SQL_B2 = Tip_Don(NULA(Tablo, r, Tablo.Columns(Sa1).ColumnName), Tablo.Columns(Sa1).DataType.Name)
                Else
                    SQL_B2 = SQL_B2 & ", " & Tip_Don(NULA(Tablo, r, Tablo.Columns(Sa1).ColumnName), Tablo.Columns(Sa1).DataType.Name)
                End If
            Next
            SQL_S = ""
            SQL_S = "INSERT INTO " & KUL.tfrm_L & "sube_kasa ( "
            SQL_S = SQL_S & " " & SQL_B1
            SQL_S = SQL_S & " )"
            SQL_S = SQL_S & " Values ( "
            SQL_S = SQL_S & " " & SQL_B2
            SQL_S = SQL_S & " )"
            SQL_KOS(L_SQL, SQL_S, True)
        Next
    End Sub

End Class
