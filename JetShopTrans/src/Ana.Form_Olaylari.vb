' Loads two SQL Server connection settings and a sync setting from Kopru.ini, publishes them to
' shared fields of lannolix.eyazdll4 and its KUL class, and shows recent log rows in DGV1.
' Ana_Load sets up the grid columns, then calls Tanim_Oku and starts T1 only when Kopru.ini can be
' read. Kaydet_Click writes the edited settings back, re-reads them through Tanim_Oku and starts
' T1 if it is still unstarted. STATU holds the run state: ServisBD_Click toggles it, and both
' closing paths set it to 2 before calling T1.Abort. Tablo_Olustur_Click and log_list both work on
' the B_SQL connection, so Tanim_Oku must have run before either is used.
Imports System.IO
Imports System.Data.SqlClient
Imports System.IO.File
Imports System.Security.Cryptography
Imports System.Net.Mail
Imports lannolix.eyazdll4.KUL


Partial Public Class Ana
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows the 200 newest log rows in DGV1. The selected column names are the same names that
    ''' Ana_Load passes to Kolon_Ekle for the grid columns.
    ''' </summary>
    Sub log_list()
        Dim dt As DataTable
        Dim scc As String = ""
        dt = New DataTable
        scc = "SELECT TOP (200) a_id, a_tarih, a_not"
        ' The table name comes from the KUL.tfrm prefix set in Tanim_Oku; with ESN "005" this
        ' reads tbl_005_JetTrans_Log.
        scc &= " FROM " & lannolix.eyazdll4.KUL.tfrm & "JetTrans_Log"
        scc &= " ORDER BY a_id DESC"
        ' Queries through B_SQL, which is empty until Tanim_Oku has built it from the second line
        ' of Kopru.ini.
        dt = lannolix.eyazdll4.SQL_TABLO_2005(lannolix.eyazdll4.B_SQL, scc, "T", False, False, False, False)
        DGV1.DataSource = dt
    End Sub
    ''' <summary>
    ''' Reads Kopru.ini, fills the text boxes, and then derives every shared connection string and
    ''' table prefix from those text boxes. It expects at least three lines; the first two need four
    ''' semicolon-separated fields and the third needs three. A shorter file raises
    ''' IndexOutOfRangeException, and nothing in this method catches it.
    ''' </summary>
    Sub Tanim_Oku()
        Dim AT, S As String()
        Dim sz As String = ""
        S = IO.File.ReadAllLines("Kopru.ini")

        'workstation'da bulunan ini'de oku
        AT = S(0).Split(";")
        ' First line: server, database, user and password for the W connection.
        WIP.Text = AT(0) : WDB.Text = AT(1) : WUN.Text = AT(2) : WPW.Text = AT(3)
        'sunucuda bulunan ini'de oku
        AT = S(1).Split(";")
        ' Second line: the same four fields for the E connection.
        EIP.Text = AT(0) : EDB.Text = AT(1) : EUN.Text = AT(2) : EPW.Text = AT(3)
        'Senktron'da bulunan ini'de oku
        AT = S(2).Split(";")
        ' Third line: ESN, which names the tables, SNQ, the sync value, and ESID. Any field after
        ' the third is ignored; Kaydet_Click writes a trailing ";" that produces an empty fourth
        ' field.
        ESN.Text = AT(0) : SNQ.Text = AT(1) : ESID.Text = AT(2)


        ' Both strings use SQL authentication. Each value is inserted exactly as typed, with
        ' nothing escaped.
        WSQL = "Data Source=" & WIP.Text & ";Integrated Security=False;Initial Catalog=" & WDB.Text & ";User ID=" & WUN.Text & ";Password=" & WPW.Text & ""
        ESQL = "Data Source=" & EIP.Text & ";Integrated Security=False;Initial Catalog=" & EDB.Text & ";User ID=" & EUN.Text & ";Password=" & EPW.Text & ""

        lannolix.eyazdll4.L_SQL = WSQL
        ' B_SQL and T_SQL both receive the E connection, and only L_SQL receives the W connection.
        lannolix.eyazdll4.B_SQL = ESQL
        lannolix.eyazdll4.T_SQL = ESQL

        lannolix.eyazdll4.SQL_TUR = "2005"

        lannolix.eyazdll4.B_PRJ = "Jet_Trans"
        lannolix.eyazdll4.KUL.KOD = "1"
        lannolix.eyazdll4.KUL.ADI = "Sistem Yöneticisi"
        ' Every prefix is built from ESN. For example, ESN "005" gives "tbl_005_" as the company
        ' prefix and "tbl_005_01_" as the period prefix.
        lannolix.eyazdll4.KUL.tfrm = "tbl_" & ESN.Text & "_"
        lannolix.eyazdll4.KUL.tper = "tbl_" & ESN.Text & "_01_"

        lannolix.eyazdll4.KUL.tfrm_L = "tbl_" & ESN.Text & "_"
        lannolix.eyazdll4.KUL.tper_L = "tbl_" & ESN.Text & "_01_"

        lannolix.eyazdll4.KUL.tfrm_M = "tbl_" & ESN.Text & "_"
        lannolix.eyazdll4.KUL.tper_M = "tbl_" & ESN.Text & "_01_"

        ' Val reads the leading digits and returns 0 for non-numeric text, so an empty ESID or SNQ
        ' becomes 0 rather than raising an error.
        lannolix.eyazdll4.KUL.ID_SUBE = CLng(Val(ESID.Text))
        SENK = CInt(Val(SNQ.Text))

    End Sub
    ''' <summary>
    ''' Sets STATU to 2 before stopping T1. Any exception from T1.Abort is discarded so that Dispose
    ''' still runs.
    ''' </summary>
    Private Sub Ana_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        STATU = 2
        Try
            T1.Abort()
        Catch ex As Exception
        End Try
        Me.Dispose()
    End Sub
    ''' <summary>
    ''' Column setup runs first, so the grid already has its columns even when the settings file is
    ''' missing.
    ''' </summary>
    Private Sub Ana_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ff As Font
        Dim S As String()
        Dim IZ As New lannolix.eyazdll4.IZGARA2
        ff = New Font("Arial", 10, FontStyle.Bold)

        IZ.Kolon_Ekle(DGV1, "T", 0, "Sıra", "a_id", 60, 50, "", "", 0, True, True, System.Drawing.Color.WhiteSmoke, System.Drawing.Color.Black, DataGridViewColumnSortMode.Automatic, ff)
        IZ.Kolon_Ekle(DGV1, "T", 1, "Zaman", "a_tarih", 150, ayar.Hucre.Sag, "", "dd.MM.yyyy HH:mm:ss", 0, True, True, System.Drawing.Color.WhiteSmoke, System.Drawing.Color.Black, DataGridViewColumnSortMode.Automatic, ff)
        IZ.Kolon_Ekle(DGV1, "T", 2, "Log Bilgisi", "a_not", 480, ayar.Hucre.Sag, "", "", 0, True, True, System.Drawing.Color.WhiteSmoke, System.Drawing.Color.Black, DataGridViewColumnSortMode.Automatic, ff)

        ' This read only tests that Kopru.ini exists and is readable. On failure the method
        ' returns before Tanim_Oku and T1.Start, and Kaydet_Click later starts T1.
        Try
            S = IO.File.ReadAllLines("Kopru.ini")
        Catch ex As Exception
            lannolix.eyazdll4.MKUTU("Tanımlar bulunamadı. Bağlantı Ayarlarını Kontrol Ediniz. ", "T", "Bilgi")
            Exit Sub
        End Try

        Call Tanim_Oku()

        ' Must follow Tanim_Oku, because Tanim_Oku sets tfrm_L from ESN and would otherwise
        ' replace this fixed "tbl_001_" prefix.
        lannolix.eyazdll4.KUL.tfrm_L = "tbl_" & "001" & "_"
        T1.Start()
    End Sub
    ''' <summary>
    ''' Same shutdown sequence as Ana_FormClosing.
    ''' </summary>
    Private Sub Kapat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Kapat.Click
        STATU = 2
        Try
            T1.Abort()
        Catch ex As Exception
        End Try
        Me.Dispose()
    End Sub
    Private Sub Kaydet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Kaydet.Click
        ' Has 11 slots, but only the first three are filled. WriteAllLines writes the unfilled
        ' Nothing entries as empty lines, and Tanim_Oku ignores them.
        Dim B(10) As String

        ' Val returns 0 for empty or non-numeric text, so that input is rejected as well. For
        ' example, "5" is refused and "30" is saved.
        If Val(SNQ.Text) < 10 Then
            lannolix.eyazdll4.MKUTU("Senktron 10 Saniyeden Az olmamalıdır. ", "T", "Bilgi")
            Exit Sub
        End If

        B(0) = WIP.Text & ";" & WDB.Text & ";" & WUN.Text & ";" & WPW.Text
        B(1) = EIP.Text & ";" & EDB.Text & ";" & EUN.Text & ";" & EPW.Text
        B(2) = ESN.Text & ";" & SNQ.Text & ";" & ESID.Text & ";"

        IO.File.WriteAllLines("Kopru.ini", B)

        ' Re-reading the file just written keeps the shared connection strings, prefixes and SENK
        ' in step with what is now on disk.
        Call Tanim_Oku()
        ' Repeats the override from Ana_Load, because Tanim_Oku has just reset tfrm_L from ESN.
        lannolix.eyazdll4.KUL.tfrm_L = "tbl_" & "001" & "_"
        ' Ana_Load leaves the thread unstarted when Kopru.ini was missing.
        If T1.ThreadState = Threading.ThreadState.Unstarted Then T1.Start()

        lannolix.eyazdll4.MKUTU("Tanımlar kaydedildi. ", "T", "Bilgi")

    End Sub

    Private Sub ServisBD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ServisBD.Click
        ' Only 0 becomes 1. Any other value, including 2 or 3, becomes 0.
        If STATU = 0 Then STATU = 1 Else STATU = 0

        Select Case STATU
            Case 0
                Label2.Text = "DURUYOR"
                ServisBD.Text = "Servisi ÇALIŞTIR"
            Case 1
                Label2.Text = "ÇALIŞIYOR"
                ServisBD.Text = "Servisi DURDUR"
            Case 2
                Label2.Text = "KAPANMIŞ"
                ServisBD.Text = "HATA"
            Case 3
                Label2.Text = "ÇALIŞIYOR"
                ServisBD.Text = "Servisi DURDUR"
        End Select

    End Sub

    Private Sub Tablo_Olustur_Click(sender As System.Object, e As System.EventArgs) Handles Tablo_Olustur.Click
        Dim SZ As String = ""

        ' Asks for confirmation with the "HE" style and stops if the answer equals XL_Hayir.
        If lannolix.eyazdll4.MKUTU("Yönetim Tanloları Oluşturulsun mu ?", "HE", "Uyarı") = lannolix.eyazdll4.XL_Hayir Then Exit Sub

        'Tablolar
        SZ = "CREATE TABLE [dbo].[" & lannolix.eyazdll4.KUL.tfrm & "JetTrans_Log]("
        SZ &= " [a_id]      [int] IDENTITY(1,1) NOT NULL,"
        SZ &= " [a_tarih]   [DateTime] NULL,"
        SZ &= " [a_not]     [nvarchar] (512) NULL,"
        SZ &= " CONSTRAINT [PK_" & lannolix.eyazdll4.KUL.tfrm & "JetTrans_Log] PRIMARY KEY CLUSTERED "
        SZ &= " ("
        SZ &= " [a_id] Asc"
        SZ &= " )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]"
        SZ &= " ) ON [PRIMARY]"
        ' The result of SQL_KOS_2005 is not checked, so the remaining statements run whether or
        ' not this one succeeded.
        lannolix.eyazdll4.SQL_KOS_2005(lannolix.eyazdll4.B_SQL, SZ, False)

        ' stok, cari, kasa, banka, depo, personel and sube all share one layout: an identity key,
        ' a_sube_id, a_ref_id and a_tarih.
        SZ = "CREATE TABLE [dbo].[" & lannolix.eyazdll4.KUL.tfrm & "JetTrans_stok]("
        SZ &= " [a_id]      [int] IDENTITY(1,1) NOT NULL,"
        SZ &= " [a_sube_id]  [int] NULL,"
        SZ &= " [a_ref_id]   [int] NULL,"
        SZ &= " [a_tarih]   [DateTime] NULL,"
        SZ &= " CONSTRAINT [PK_" & lannolix.eyazdll4.KUL.tfrm & "JetTrans_stok] PRIMARY KEY CLUSTERED "
        SZ &= " ("
        SZ &= " [a_id] Asc"
        SZ &= " )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]"
        SZ &= " ) ON [PRIMARY]"
        lannolix.eyazdll4.SQL_KOS_2005(lannolix.eyazdll4.B_SQL, SZ, False)

        SZ = "CREATE TABLE [dbo].[" & lannolix.eyazdll4.KUL.tfrm & "JetTrans_cari]("
        SZ &= " [a_id]      [int] IDENTITY(1,1) NOT NULL,"
        SZ &= " [a_sube_id] [int] NULL,"
        SZ &= " [a_ref_id]  [int] NULL,"
        SZ &= " [a_tarih]   [DateTime] NULL,"
        SZ &= " CONSTRAINT [PK_" & lannolix.eyazdll4.KUL.tfrm & "JetTrans_cari] PRIMARY KEY CLUSTERED "
        SZ &= " ("
        SZ &= " [a_id] Asc"
        SZ &= " )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]"
        SZ &= " ) ON [PRIMARY]"
        lannolix.eyazdll4.SQL_KOS_2005(lannolix.eyazdll4.B_SQL, SZ, False)

        SZ = "CREATE TABLE [dbo].[" & lannolix.eyazdll4.KUL.tfrm & "JetTrans_kasa]("
        SZ &= " [a_id]      [int] IDENTITY(1,1) NOT NULL,"
        SZ &= " [a_sube_id] [int] NULL,"
        SZ &= " [a_ref_id]  [int] NULL,"
        SZ &= " [a_tarih]   [DateTime] NULL,"
        SZ &= " CONSTRAINT [PK_" & lannolix.eyazdll4.KUL.tfrm & "JetTrans_kasa] PRIMARY KEY CLUSTERED "
        SZ &= " ("
        SZ &= " [a_id] Asc"
        SZ &= " )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]"
        SZ &= " ) ON [PRIMARY]"
        lannolix.eyazdll4.SQL_KOS_2005(lannolix.eyazdll4.B_SQL, SZ, False)

        SZ = "CREATE TABLE [dbo].[" & lannolix.eyazdll4.KUL.tfrm & "JetTrans_banka]("
        SZ &= " [a_id]      [int] IDENTITY(1,1) NOT NULL,"
        SZ &= " [a_sube_id] [int] NULL,"
        SZ &= " [a_ref_id]  [int] NULL,"
        SZ &= " [a_tarih]   [DateTime] NULL,"
        SZ &= " CONSTRAINT [PK_" & lannolix.eyazdll4.KUL.tfrm & "JetTrans_banka] PRIMARY KEY CLUSTERED "
        SZ &= " ("
        SZ &= " [a_id] Asc"
        SZ &= " )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]"
        SZ &= " ) ON [PRIMARY]"
        lannolix.eyazdll4.SQL_KOS_2005(lannolix.eyazdll4.B_SQL, SZ, False)

        SZ = "CREATE TABLE [dbo].[" & lannolix.eyazdll4.KUL.tfrm & "JetTrans_depo]("
        SZ &= " [a_id]      [int] IDENTITY(1,1) NOT NULL,"
        SZ &= " [a_sube_id] [int] NULL,"
        SZ &= " [a_ref_id]  [int] NULL,"
        SZ &= " [a_tarih]   [DateTime] NULL,"
        SZ &= " CONSTRAINT [PK_" & lannolix.eyazdll4.KUL.tfrm & "JetTrans_depo] PRIMARY KEY CLUSTERED "
        SZ &= " ("
        SZ &= " [a_id] Asc"
        SZ &= " )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]"
        SZ &= " ) ON [PRIMARY]"
        lannolix.eyazdll4.SQL_KOS_2005(lannolix.eyazdll4.B_SQL, SZ, False)

        SZ = "CREATE TABLE [dbo].[" & lannolix.eyazdll4.KUL.tfrm & "JetTrans_personel]("
        SZ &= " [a_id]      [int] IDENTITY(1,1) NOT NULL,"
        SZ &= " [a_sube_id] [int] NULL,"
        SZ &= " [a_ref_id]  [int] NULL,"
        SZ &= " [a_tarih]   [DateTime] NULL,"
        SZ &= " CONSTRAINT [PK_" & lannolix.eyazdll4.KUL.tfrm & "JetTrans_personel] PRIMARY KEY CLUSTERED "
        SZ &= " ("
        SZ &= " [a_id] Asc"
        SZ &= " )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]"
        SZ &= " ) ON [PRIMARY]"
        lannolix.eyazdll4.SQL_KOS_2005(lannolix.eyazdll4.B_SQL, SZ, False)

        SZ = "CREATE TABLE [dbo].[" & lannolix.eyazdll4.KUL.tfrm & "JetTrans_sube]("
        SZ &= " [a_id]      [int] IDENTITY(1,1) NOT NULL,"
        SZ &= " [a_sube_id] [int] NULL,"
        SZ &= " [a_ref_id]  [int] NULL,"
        SZ &= " [a_tarih]   [DateTime] NULL,"
        SZ &= " CONSTRAINT [PK_" & lannolix.eyazdll4.KUL.tfrm & "JetTrans_sube] PRIMARY KEY CLUSTERED "
        SZ &= " ("
        SZ &= " [a_id] Asc"
        SZ &= " )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]"
        SZ &= " ) ON [PRIMARY]"
        lannolix.eyazdll4.SQL_KOS_2005(lannolix.eyazdll4.B_SQL, SZ, False)

        ' This table has a fixed name with no tfrm prefix, so it is the same for every ESN value.
        SZ = "CREATE TABLE [dbo].[tbl_JetTrans_user]("
        SZ &= " [a_id]      [int] IDENTITY(1,1) NOT NULL,"
        SZ &= " [a_sube_id] [int] NULL,"
        SZ &= " [a_ref_id]  [int] NULL,"
        SZ &= " [a_tarih]   [DateTime] NULL,"
        SZ &= " CONSTRAINT [PK_tbl_JetTrans_user] PRIMARY KEY CLUSTERED "
        SZ &= " ("
        SZ &= " [a_id] Asc"
        SZ &= " )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]"
        SZ &= " ) ON [PRIMARY]"
        lannolix.eyazdll4.SQL_KOS_2005(lannolix.eyazdll4.B_SQL, SZ, False)

        ' The sipmas and sipdet tables have fixed names but add an a_ref_tur column. Their
        ' constraint names combine tfrm with an extra "_", for example
        ' PK_tbl_005__JetTrans_sipmas.
        SZ = " CREATE TABLE [dbo].[tbl_JetTrans_sipmas](" & vbNewLine
        SZ &= " [a_id] [INT] IDENTITY(1,1) NOT NULL," & vbNewLine
        SZ &= " [a_sube_id] [INT] NULL," & vbNewLine
        SZ &= " [a_ref_id] [INT] NULL," & vbNewLine
        SZ &= " [a_ref_tur] [INT] NULL," & vbNewLine
        SZ &= " [a_tarih] [DateTime] NULL," & vbNewLine
        SZ &= " CONSTRAINT [PK_" & lannolix.eyazdll4.KUL.tfrm & "_JetTrans_sipmas] PRIMARY KEY CLUSTERED" & vbNewLine
        SZ &= " (" & vbNewLine
        SZ &= " [a_id] Asc" & vbNewLine
        SZ &= " ) WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF , IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON , ALLOW_PAGE_LOCKS =ON)" & vbNewLine
        SZ &= " ON [PRIMARY]" & vbNewLine
        SZ &= " ) ON [PRIMARY]" & vbNewLine
        lannolix.eyazdll4.SQL_KOS_2005(lannolix.eyazdll4.B_SQL, SZ, False)

        SZ = " CREATE TABLE [dbo].[tbl_JetTrans_sipdet](" & vbNewLine
        SZ &= " [a_id] [INT] IDENTITY(1,1) NOT NULL," & vbNewLine
        SZ &= " [a_sube_id] [INT] NULL," & vbNewLine
        SZ &= " [a_ref_id] [INT] NULL," & vbNewLine
        SZ &= " [a_ref_tur] [INT] NULL," & vbNewLine
        SZ &= " [a_tarih] [DateTime] NULL," & vbNewLine
        SZ &= " CONSTRAINT [PK_" & lannolix.eyazdll4.KUL.tfrm & "_JetTrans_sipdet] PRIMARY KEY CLUSTERED" & vbNewLine
        SZ &= " (" & vbNewLine
        SZ &= " [a_id] Asc" & vbNewLine
        SZ &= " ) WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF , IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON , ALLOW_PAGE_LOCKS =ON)" & vbNewLine
        SZ &= " ON [PRIMARY]" & vbNewLine
        SZ &= " ) ON [PRIMARY]" & vbNewLine
        lannolix.eyazdll4.SQL_KOS_2005(lannolix.eyazdll4.B_SQL, SZ, False)

        ' This message is shown after the last statement regardless of whether any CREATE TABLE
        ' succeeded.
        lannolix.eyazdll4.MKUTU("Yönetimsel Tablolar Oluşturuldu. ", "T", "Bilgi")

    End Sub


End Class
