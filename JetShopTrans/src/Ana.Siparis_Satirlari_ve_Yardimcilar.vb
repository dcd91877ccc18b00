' Copies order detail lines from the local database to the central one, and holds the form's sync
' controls and small shared helpers. Senkron_sipdet reads one order's lines and inserts or updates
' each centrally by a_id, a_tur and a_sira. It marks a local line sent only after the central
' write succeeds. The shared STATU field links the handlers: the full-sync button runs only when
' it is 0 and holds it at 3 while running, and Timer1 reads it to show the service state. Other
' members rebuild the log table, make URL slugs and title case, and compute a bank collection
' date.
Imports System.Globalization
Imports System.IO.Ports
Imports System.Math, System.Data.SqlClient
Imports lannolix.eyazdll4

Partial Public Class Ana
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Direction of a transfer, stored as the fixed numbers 0 and 1.
    ''' </summary>
    Public Enum AktarimTuru
        SubedenMerkeze = 0
        MerkezdenSubeye = 1
    End Enum

    ''' <summary>
    ''' Each delegate takes the target control as Object plus the value to apply to it, which
    ''' matches how the N_Text, N_MinMax and N_Value calls below pass a control and a value.
    ''' </summary>
    Public Delegate Sub N_ChackedCall(ByVal Ne As Object, ByVal Deger As Boolean)
    Public Delegate Sub N_EnabledCall(ByVal Ne As Object, ByVal Deger As Boolean)
    Public Delegate Sub N_MinMaxCallback(ByVal Ne As Object, ByVal Dmin As Integer, ByVal Dmax As Integer)
    Public Delegate Sub N_TextCallback(ByVal Ne As Object, ByVal Deger As String)
    Public Delegate Sub N_TextEkleCallback(ByVal Ne As Object, ByVal Deger As String)
    Public Delegate Sub N_ValueCallback(ByVal Ne As Object, ByVal Deger As Integer)
    Public Delegate Sub N_ValueEkleCallback(ByVal Ne As Object, ByVal Deger As Integer)
    Public Delegate Sub N_VisibleCall(ByVal Ne As Object, ByVal Deger As Boolean)

    ''' <summary>
    ''' Copies order detail lines from the local database (L_SQL) to the central one (B_SQL), then
    ''' flags each local line as sent. When Tur is 0, only unsent lines of order eskiID are read;
    ''' any other Tur reads every line of it. Every copied line is stored centrally under id.
    ''' </summary>
    Public Sub Senkron_sipdet(ByVal Tur As Integer, ByVal eskiID As Integer, ByVal id As Integer)
        Dim SQL_String As String = ""
        Dim DT_Sube As New DataTable, DT2 As New DataTable
        Dim Bilgi() As Bilgi_Deger, Sayamk As Integer = 0
        Dim Alan1 As String = String.Empty, Alan2 As String = String.Empty, alan As String = String.Empty
        Dim Sutun As Integer = 0, Bsayac As Integer = 0, Satirs As Integer = 0, PB As Integer = 1

        N_Text(Label1, "Sipariş Kayıtları Aktarılıyor.")
        ' The bar runs from 0 to 110, but the loop adds only one step per batch of Satirs rows (at
        ' most about 100 steps), so the final jump to 110 is what fills it.
        N_MinMax(PB1, 0, 110)
        N_Value(PB1, 0)

        SQL_String = "SELECT "
        SQL_String += " a_tur,a_id,a_sira,a_sirano,a_tarih,a_teslim,a_cari_id,a_stok_id,a_ambar_id, a_mik,a_brmfiy,a_kdv,a_kdvtut,a_isk,a_isk1,a_isk2,a_isk3,a_isk4,a_isk5, " + vbCrLf
        SQL_String += " a_isktut,a_tutar,a_ack,a_bloke,a_kesin,a_did,a_dtut,a_dkur,a_kapamik,a_renk,a_kagit,a_ebat,a_selefon,a_keski,a_yapistirma,a_mucellit,a_diger,a_tel, " + vbCrLf
        SQL_String += " a_durum,a_atar,a_akcari_id,a_recete_id,a_sbrm,a_sbrmcrp,a_sbrmmik,a_sbrmfiy,a_gsisko,a_gsiskt,a_indirim,a_refsira, a_sube_id,a_perid,a_asorti_id,a_asorti_mik,a_barkod,a_reftur " + vbCrLf
        SQL_String += " FROM " & KUL.tfrm_L & "01_sipdet"

        SQL_String += " WHERE a_id = " & eskiID.ToString
        If Tur = 0 Then
            SQL_String += " AND a_sip_aktarim = 0"
        End If
        ' An empty result clears the label and leaves the progress bar at 0. No central query is
        ' made.
        DT_Sube = SQL_TABLO_2005(L_SQL, SQL_String, "T", False, False, False, False)

        If DT_Sube.Rows.Count <> 0 Then
            Log_Yaz(DT_Sube.Rows.Count.ToString + " Adet Sipariş aktarılacak")
        Else
            N_Text(Label1, "")
            Exit Sub
        End If


        ' Takes the ceiling of rows/100 so the bar moves about 100 times at most. For 250 rows,
        ' 2.5 > 2 gives Satirs = 3. For 200 rows, 2 = 2 gives 2.
        If DT_Sube.Rows.Count / 100 > DT_Sube.Rows.Count \ 100 Then
            Satirs = DT_Sube.Rows.Count \ 100 + 1

        Else
            Satirs = DT_Sube.Rows.Count \ 100

        End If

        If Satirs < 1 Then
            Satirs = 1

        End If

        ReDim Bilgi(DT_Sube.Columns.Count - 1)

        Alan1 = "" : Alan2 = ""

        Temizle(Bilgi)

        ' The column list is built once, in the DataTable's column order. Each row's value list in
        ' Alan2 is built in that same order, so the INSERT columns and values line up.
        For Sutun = 0 To DT_Sube.Columns.Count - 1
            If Alan1 = "" Then
                Alan1 = DT_Sube.Columns(Sutun).ColumnName
            Else
                Alan1 += ", " + DT_Sube.Columns(Sutun).ColumnName

            End If
        Next

        For Sayamk = 0 To DT_Sube.Rows.Count - 1


            Bsayac += 1
            ' With 250 rows and Satirs = 3, the bar moves on rows 3, 6, 9 and so on, about 83
            ' steps in all.
            If Bsayac >= Satirs Then
                Bsayac = 0
                N_Value(PB1, PB)
                PB += 1
            End If
            ' The row's a_id is overwritten with the central id before the value lists and the
            ' lookup are built. For that reason the local "sent" update below must use eskiID and
            ' not the row's a_id.
            DT_Sube.Rows(Sayamk)("a_id") = id
            DT_Sube.Rows(Sayamk)("a_refsira") = DBNull.Value

            N_Text(Label1, "Sipariş kayıtları aktarılıyor. Toplam :" + DT_Sube.Rows.Count.ToString + "Aktarılan : " + (Sayamk + 1).ToString)

            Alan2 = ""
            alan = ""

            ' One pass builds both the VALUES list (Alan2) and the SET list (alan). Both force
            ' a_refsira and a_reftur to NULL. Tip_Don gets each value together with its column's
            ' .NET type name.
            For Sutun = 0 To DT_Sube.Columns.Count - 1

                If Alan2 = "" Then

                    If DT_Sube.Columns(Sutun).ColumnName = "a_refsira" Or DT_Sube.Columns(Sutun).ColumnName = "a_reftur" Then
                        Alan2 = "NULL"
                        alan = DT_Sube.Columns(Sutun).ColumnName + " = NULL"
                    Else
                        Alan2 = Tip_Don(NULA(DT_Sube, Sayamk, DT_Sube.Columns(Sutun).ColumnName), DT_Sube.Columns(Sutun).DataType.Name)
                        alan = DT_Sube.Columns(Sutun).ColumnName + " = " + Tip_Don(NULA(DT_Sube, Sayamk, DT_Sube.Columns(Sutun).ColumnName), DT_Sube.Columns(Sutun).DataType.Name)


                    End If

                Else
                    If DT_Sube.Columns(Sutun).ColumnName = "a_refsira" Or DT_Sube.Columns(Sutun).ColumnName = "a_reftur" Then

                        Alan2 += ",NULL"
                        alan += ", " + DT_Sube.Columns(Sutun).ColumnName + " = NULL"

                    Else
                        Alan2 += ", " + Tip_Don(NULA(DT_Sube, Sayamk, DT_Sube.Columns(Sutun).ColumnName), DT_Sube.Columns(Sutun).DataType.Name)
                        alan += ", " + DT_Sube.Columns(Sutun).ColumnName + " = " + Tip_Don(NULA(DT_Sube, Sayamk, DT_Sube.Columns(Sutun).ColumnName), DT_Sube.Columns(Sutun).DataType.Name)

                    End If


                End If
            Next

            ' The row's a_id, a_tur and a_sira are checked on the central side. If there is no
            ' match the line is inserted, otherwise it is updated.
            SQL_String = " SELECT a_id "
            SQL_String += " FROM " + KUL.tfrm + "01_sipdet "
            SQL_String += " WHERE a_id = " + NULN(DT_Sube, Sayamk, "a_id").ToString + " AND a_tur = " + NULN(DT_Sube, Sayamk, "a_tur").ToString + " AND a_sira = " + NULN(DT_Sube, Sayamk, "a_sira").ToString

            DT2 = SQL_TABLO_2005(B_SQL, SQL_String, "T", False, False, False, False)

            If DT2.Rows.Count = 0 Then

                SQL_String = String.Empty
                SQL_String += " INSERT INTO " + KUL.tfrm + "01_sipdet ( "
                SQL_String += " " + Alan1
                SQL_String += ") Values ( "
                SQL_String += " " + Alan2
                SQL_String += " ) "

                If SQL_KOS(B_SQL, SQL_String, False) = False Then
                    ' A failed central write skips the local flag, so the line keeps a_sip_aktarim
                    ' = 0 and a Tur = 0 run will pick it up again.
                    Continue For
                End If
            Else
                SQL_String = String.Empty

                SQL_String += " UPDATE " + KUL.tfrm + "01_sipdet SET "
                SQL_String += " " + alan
                SQL_String += " WHERE a_id = " + NULN(DT_Sube, Sayamk, "a_id").ToString + " AND a_tur = " + NULN(DT_Sube, Sayamk, "a_tur").ToString + " AND a_sira = " + NULN(DT_Sube, Sayamk, "a_sira").ToString

                If SQL_KOS(B_SQL, SQL_String, False) = False Then
                    Continue For
                End If

            End If

            SQL_String = String.Empty

            SQL_String += " UPDATE " + KUL.tfrm_L + "01_sipdet"
            SQL_String += " SET a_sip_aktarim = 1 "
            ' eskiID is used here because the row's a_id now holds the central id.
            SQL_String += " WHERE a_id = " & eskiID.ToString & " AND a_tur = " & NULA(DT_Sube, Sayamk, "a_tur").ToString + " AND a_sira = " + NULN(DT_Sube, Sayamk, "a_sira").ToString
            SQL_KOS(L_SQL, SQL_String, False)

        Next
        N_Value(PB1, 110)
        ' After the For loop, Sayamk equals the row count (5 rows leave it at 5), so the logged
        ' figure also includes lines whose central write failed.
        If Sayamk <> 0 Then
            Log_Yaz(Sayamk.ToString + " Adet sipariş aktarıldı.")
        End If

    End Sub

    ''' <summary>
    ''' Starts a full sync only when STATU is 0, meaning idle, and only after the user confirms.
    ''' STATU is held at 3 while Senkron_Full(1) runs, so Timer1 shows it as running. It is set back
    ''' to 0 afterwards.
    ''' </summary>
    Private Sub Senkron_Test_Click(sender As Object, e As EventArgs) Handles Senkron_Full_Aktar.Click


        Dim YOUT As String = ""
        Dim DT_T As DataTable, Say%
        DT_T = New DataTable

        Say = 0

        If STATU = 0 Then

            If MKUTU("Tüm Bilgiler Merkezden Aktarılsın mı ?", "HE", "Uyarı") = XL_Hayir Then
                Exit Sub
            End If
        Else
            MKUTU("Servis zaten çalışıyor. Manuel Tekrar çalıştırılamaz. Önce çalışan Servisi Durdurunuz.", "T", "Bilgi")
            Exit Sub
        End If


        STATU = 3

        Senkron_Full(1)
        STATU = 0

        MKUTU("Aktarıldı.", "T", "Bilgi")

    End Sub

    ''' <summary>
    ''' Clears the log by dropping and recreating the central log table, which also restarts the
    ''' a_id identity at 1.
    ''' </summary>
    Private Sub Log_Sil_Click(sender As Object, e As EventArgs) Handles Log_Sil.Click

        Dim sql = ""

        If MKUTU("Log Kayıtları Silinsin mi ?", "HE", "Uyarı") = XL_Hayir Then
            Exit Sub
        End If

        sql = "DROP TABLE [dbo].[" + KUL.tfrm + "JetTrans_Log]"
        SQL_KOS_2005(B_SQL, sql, False)

        sql = "CREATE TABLE [dbo].[" & KUL.tfrm & "JetTrans_Log]("
        sql += " [a_id]      [int] IDENTITY(1,1) NOT NULL,"
        sql += " [a_tarih]   [DateTime] NULL,"
        sql += " [a_not]     [nvarchar] (512) NULL,"
        sql += " CONSTRAINT [PK_" + KUL.tfrm + "JetTrans_Log] PRIMARY KEY CLUSTERED "
        sql += " ("
        sql += " [a_id] Asc"
        sql += " )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]"
        sql += " ) ON [PRIMARY]"


        SQL_KOS_2005(B_SQL, sql, False)
        MKUTU("Log Tabloları Temizlendi. ", "T", "Bilgi")

    End Sub

    Private Sub Log_Bul_Click(sender As Object, e As EventArgs) Handles Log_Bul.Click
        log_list()

    End Sub

    ''' <summary>
    ''' Each tick shows the label pair for the current STATU. The manual sync state (3) looks the
    ''' same as the running service (1). Any other value leaves the labels unchanged. The log list
    ''' is refreshed on every tick.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick

        Select Case STATU
            Case 0 ' durdur
                Label2.Text = "DURUYOR"
                ServisBD.Text = "Servisi ÇALIŞTIR"
            Case 1 ' calis
                Label2.Text = "ÇALIŞIYOR"
                ServisBD.Text = "Servisi DURDUR"
            Case 3 ' mansenkron
                Label2.Text = "ÇALIŞIYOR"
                ServisBD.Text = "Servisi DURDUR"
            Case 2 ' kapat
                Label2.Text = "KAPANMIŞ"
                ServisBD.Text = "HATA"
        End Select
        log_list()
    End Sub

    ''' <summary>
    ''' Makes a URL slug. The text is lowercased, Turkish letters are turned into ASCII, spaces
    ''' become hyphens, and the listed punctuation and control characters are removed. Digits,
    ''' hyphens and characters not listed pass through. For example, "Çay Bardağı (6'lı)" becomes
    ''' "cay-bardagi-6li".
    ''' </summary>
    Public Function URL_Olustur(ByVal G As String) As String

        Dim TMP As String = ""
        TMP = G

        TMP = LCase(TMP)
        TMP = TMP.Replace("Ğ", "G")
        TMP = TMP.Replace("ğ", "g")
        TMP = TMP.Replace("Ü", "U")
        TMP = TMP.Replace("ü", "u")
        TMP = TMP.Replace("Ş", "S")
        TMP = TMP.Replace("ş", "s")
        TMP = TMP.Replace("İ", "i")
        TMP = TMP.Replace("ı", "i")
        TMP = TMP.Replace("Ö", "O")
        TMP = TMP.Replace("ö", "o")
        TMP = TMP.Replace("Ç", "C")
        TMP = TMP.Replace("ç", "c")

        ' Spaces become hyphens before the control characters are removed, so two spaces give "--"
        ' while tabs and line breaks disappear without a hyphen.
        TMP = TMP.Replace(" ", "-")
        TMP = TMP.Replace("""", "")
        ' Removes line feed, carriage return, tab, form feed and vertical tab.
        TMP = TMP.Replace(ChrW(&HA), "")
        TMP = TMP.Replace(ChrW(&HD), "")
        TMP = TMP.Replace(ChrW(&H9), "")
        TMP = TMP.Replace(ChrW(&HC), "")
        TMP = TMP.Replace(ChrW(&HB), "")
        TMP = TMP.Replace(">", "")
        TMP = TMP.Replace("<", "")
        TMP = TMP.Replace("|", "")
        TMP = TMP.Replace("{", "")
        TMP = TMP.Replace("}", "")
        TMP = TMP.Replace("(", "")
        TMP = TMP.Replace(")", "")
        TMP = TMP.Replace("[", "")
        TMP = TMP.Replace("]", "")
        TMP = TMP.Replace("=", "")
        TMP = TMP.Replace("*", "")
        TMP = TMP.Replace("!", "")
        TMP = TMP.Replace("+", "")
        TMP = TMP.Replace("^", "")
        TMP = TMP.Replace("%", "")
        TMP = TMP.Replace("#", "")
        TMP = TMP.Replace("@", "")
        TMP = TMP.Replace("'", "")
        TMP = TMP.Replace("&", "")
        TMP = TMP.Replace("/", "")
        TMP = TMP.Replace("\", "")
        TMP = TMP.Replace("?", "")
        TMP = TMP.Replace(";", "")
        TMP = TMP.Replace(":", "")
        TMP = TMP.Replace(".", "")
        TMP = TMP.Replace(",", "")
        TMP = TMP.Replace("~", "")

        Return TMP

    End Function

    ''' <summary>
    ''' The text is lowercased first because TextInfo.ToTitleCase leaves all-uppercase words as they
    ''' are. Lowercasing first turns "ANKARA MERKEZ" into "Ankara Merkez". The casing rules of the
    ''' current thread's culture apply.
    ''' </summary>
    Public Function Text_Baslik(ByVal metin As String) As String

        Dim myCI = Threading.Thread.CurrentThread.CurrentCulture
        Dim myTI = myCI.TextInfo
        Return myTI.ToTitleCase(LCase(metin))

    End Function

    ''' <summary>
    ''' Blanks the three string fields of every element from 0 to UBound. An empty array has UBound
    ''' -1, so the loop does nothing.
    ''' </summary>
    Public Sub Temizle(ByRef Saha() As lannolix.eyazdll4.Bilgi_Deger)
        Dim Boyut As Long = 0, K1 As Long = 0
        Boyut = UBound(Saha)

        For K1 = 0 To Boyut
            Saha(K1).S_1Adi = "" : Saha(K1).S_2Tip = "" : Saha(K1).S_3Veri = ""
        Next K1
    End Sub

    ''' <summary>
    ''' Splits four pipe-separated fields of each detail row and handles them in parallel, position
    ''' by position, driven by the lot list. A missing position falls back to "" for party and note,
    ''' and to 1 for quantity. For a_serilot "L1|L2|" with a_serilotmik "3", L1 gets 3, L2 gets 1,
    ''' and the trailing empty lot is skipped.
    ''' </summary>
    Private Sub Seri_Lot_Cikis_Ekle(ByVal DETAY As DataTable, ByVal Tur As Integer, ByVal IDD As Long)
        Dim DT_Alt As New DataTable

        Dim A() As String
        Dim encode() As String
        Dim enc() As String
        Dim DET() As String

        Dim v1 As String
        Dim v2 As String
        Dim v3 As String
        Dim v4 As String
        Dim V_Alan As String

        Dim Satir As Integer = 0
        Dim SAYi2 As Integer = 0

        v1 = ""
        v2 = ""
        v3 = ""
        v4 = ""

        For Satir = 0 To DETAY.Rows.Count - 1
            DET = NULA(DETAY, Satir, "a_seriparti").Split("|"c)
            enc = NULA(DETAY, Satir, "a_serilot").Split("|"c)
            encode = NULA(DETAY, Satir, "a_serilotmik").Split("|"c)
            A = NULA(DETAY, Satir, "a_seriack").Split("|"c)

            For SAYi2 = 0 To enc.Length - 1
                Try
                    v2 = Trim(enc(SAYi2))
                Catch ex As Exception
                    v2 = ""
                End Try

                Try
                    v1 = Trim(DET(SAYi2))
                Catch ex As Exception
                    v1 = ""
                End Try


                Try
                    v3 = Trim(encode(SAYi2))
                    ' Val returns 0 for empty or non-numeric text, so any such quantity is
                    ' recorded as 1.
                    If Val(v3) = 0 Then
                        v3 = "1"
                    End If
                Catch ex As Exception
                    v3 = "1"
                End Try

                Try
                    v4 = A(SAYi2)
                Catch ex As Exception
                    v4 = ""

                End Try


                If v2 <> "" Then

                    V_Alan = ""
                    ' Each lot is written as an outgoing movement (a_giren 0, a_cikan = quantity).
                    ' a_sira is the detail row index plus 1, so all lots of one line share a sira.
                    ' Single quotes in text values are doubled.
                    V_Alan = "INSERT INTO " + KUL.tfrm + "stokparti"
                    V_Alan += " (a_tur, a_id, a_sira, a_stok_id, a_depo_id, a_lotno, a_partino, a_giren, a_cikan, a_ack)"
                    V_Alan += " VALUES  ("
                    V_Alan += " " & Tur & ", "
                    V_Alan += " " & IDD & ", "
                    V_Alan += " " & (Satir + 1) & ", "
                    V_Alan += " " & NULN(DETAY, Satir, "a_stok_id") & ", "
                    V_Alan += " " & NULN(DETAY, Satir, "a_ambar_id") & ", "
                    V_Alan += " N'" & v2.Replace("'", "''") & "', "
                    V_Alan += " N'" & v1.Replace("'", "''") & "', "
                    V_Alan += " 0 ,"
                    V_Alan += " " & Val(v3) & " ,"
                    V_Alan += " N'" & v4.Replace("'", "''") & "' "


                    V_Alan += " )"
                    SQL_KOS(V_Alan, False)


                End If
            Next
        Next

        V_Alan = ""
        V_Alan = "DELETE "
        V_Alan += " FROM  " + KUL.tfrm_L + "stokparti"
        ' Deletes the local stock-lot rows of type 10 whose a_id is the negated a_masid of the
        ' first detail row only. For example, a_masid 57 targets a_id -57.
        V_Alan += " WHERE a_tur = 10 AND a_id = " & (NULN(DETAY, 0, "a_masid") * -1) & ""
        SQL_KOS_2005(L_SQL, V_Alan, False)

    End Sub
    ''' <summary>
    ''' The bank's a_hesgun day count is found by a_id. Val turns a missing or non-numeric value
    ''' into 0. ISLTar is converted to a date using the current culture, and Today is used if the
    ''' conversion fails.
    ''' </summary>
    Public Function Vade_Tahsil_TarihiBul(ByVal Bnk As Long, ByVal ISLTar As String) As String
        Dim X As Long = 0, BNKA As Date = Nothing

        X = Val(VT_BILGI(KUL.tfrm + "banka", "a_id", "a_hesgun", Bnk))

        Try
            BNKA = ISLTar
        Catch ex As Exception
            BNKA = Today
        End Try

        BNKA = DateAdd(DateInterval.Day, X, BNKA)

        ' A due date that falls on a weekend moves to the following Monday. For example, a
        ' Thursday date plus 2 days lands on Saturday and moves 2 more days to Monday. The result
        ' uses the culture's short date format.
        Select Case BNKA.DayOfWeek
            Case DayOfWeek.Saturday
                BNKA = DateAdd(DateInterval.Day, 2, BNKA)
            Case DayOfWeek.Sunday
                BNKA = DateAdd(DateInterval.Day, 1, BNKA)
            Case Else
                BNKA = BNKA
        End Select


        Return BNKA.ToShortDateString


    End Function

End Class
