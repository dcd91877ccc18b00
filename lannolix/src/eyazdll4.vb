Imports System.Data.SqlClient
Imports System.Globalization

''' <summary>
''' The library's helper module (called bririrex in 001 through a project alias): connection
''' strings, data access, message boxes, dates, session values and the business helpers.
''' </summary>
Public Module eyazdll4

#Region "Ayarlar"
    ''' <summary>
    ''' Connection string read by every data helper that takes no explicit Baglanti: the
    ''' one-argument SQL_TABLO and SQL_KOS overloads and all P_ helpers, and through them every
    ''' lookup, counter and balance routine below. It has to be set before the first of those calls.
    ''' </summary>
    Public B_SQL As String = ""
    Public L_SQL As String = ""
    Public T_SQL As String = ""
    Public SQL_TUR As String = "2005"
    Public B_PRJ As String = ""
    ''' <summary>
    ''' Column name of tbl_sozluk that Sozlukde_Bul and Lisan_Yukle read translations from; it is
    ''' placed into the SELECT text as written. Empty or a_turkce switches translation off and the
    ''' Turkish text is shown as is.
    ''' </summary>
    Public L_LISAN As String = "a_turkce"
    ''' <summary>
    ''' RSS address for GetHaberListe; left empty, no request is made and the list is Nothing.
    ''' </summary>
    Public HABER_ADRES As String = ""

    ''' <summary>
    ''' The KUL permission defaults copy XL_Evet when KUL's shared fields are first initialised, so
    ''' a later change here does not reach values already copied.
    ''' </summary>
    Public XL_Evet As String = "Evet"
    Public XL_Hayir As String = "Hayır"
    Public XL_Tamam As String = "Tamam"
    Public XL_Aktif As String = "Aktif"
    Public XL_Pasif As String = "Pasif"
    Public XL_ONAYIPTAL As String = "Onay İptal"

    Public TERAZI_25 As String = "", TERAZI_25_GRAD As String = "", TERAZI_25_BBAS, TERAZI_25_BMIK, TERAZI_25_MBAS, TERAZI_25_MMIK As Integer
    Public TERAZI_26 As String = "", TERAZI_26_GRAD As String = "", TERAZI_26_BBAS, TERAZI_26_BMIK, TERAZI_26_MBAS, TERAZI_26_MMIK As Integer
    Public TERAZI_27 As String = "", TERAZI_27_GRAD As String = "", TERAZI_27_BBAS, TERAZI_27_BMIK, TERAZI_27_MBAS, TERAZI_27_MMIK As Integer
    Public TERAZI_28 As String = "", TERAZI_28_GRAD As String = "", TERAZI_28_BBAS, TERAZI_28_BMIK, TERAZI_28_MBAS, TERAZI_28_MMIK As Integer
    Public TERAZI_29 As String = "", TERAZI_29_GRAD As String = "", TERAZI_29_BBAS, TERAZI_29_BMIK, TERAZI_29_MBAS, TERAZI_29_MMIK As Integer

    ''' <summary>
    ''' Module-wide stock card holder; every successful BUL on it replaces its SKART, so all code
    ''' sharing it sees the last card loaded by any caller.
    ''' </summary>
    Public ST_KART As New STOK_BILGI

    Public Structure Bilgi_Deger
        Public S_1Adi As String
        Public S_2Tip As String
        Public S_3Veri As String
    End Structure

    Public Class ayar
        Public Enum Hucre
            Sol = 16
            Orta = 32
            Sag = 64
        End Enum
    End Class

    ''' <summary>
    ''' Session state shared by all helpers. tfrm prefixes the company tables (stok, cari, sayac,
    ''' parametre and so on) and tper the per-period tables (stkhdet, nakitgc and so on). Every
    ''' query below builds its table name from these at call time, so changing them redirects all
    ''' later reads and writes.
    ''' </summary>
    Public Class KUL
        Public Shared tfrm As String = "tbl_001_"
        Public Shared tper As String = "tbl_001_01_"
        Public Shared tfrm_L As String = "tbl_001_"
        Public Shared tper_L As String = "tbl_001_01_"
        Public Shared tfrm_M As String = "tbl_001_"
        Public Shared tper_M As String = "tbl_001_01_"
        ''' <summary>
        ''' User code kept as text; the inserts in this module store CLng(Val(KOD)) in their creator
        ''' columns, so a code that does not start with digits is stored as 0.
        ''' </summary>
        Public Shared KOD As String = "1"
        Public Shared ADI As String = ""
        ''' <summary>
        ''' Written into a_firma of the reminders made by Ajanda_Kayit.
        ''' </summary>
        Public Shared FIRMA As Long = 1
        Public Shared ID_DEPO As Long = 0
        Public Shared ID_KASA As Long = 0
        Public Shared ID_SUBE As Long = 0
        Public Shared PRM_Silme As String = XL_Evet
        Public Shared PRM_BelgeIptal As String = XL_Evet
        Public Shared PRM_BelgeOnay As String = XL_Evet
        Public Shared PRM_SFiyon As Integer = 0
    End Class
#End Region

#Region "Veri Erisimi"
    Public Function SQL_TABLO(ByVal Sql As String, Optional ByVal Ad As String = "T", Optional ByVal Mesaj As Boolean = False, Optional ByVal P2 As Boolean = False, Optional ByVal P3 As Boolean = False) As DataTable
        ' Runs on B_SQL with the given table name; the failure rules are those of the
        ' two-connection overload.
        Return SQL_TABLO(B_SQL, Sql, Ad, Mesaj, P2, P3)
    End Function

    Public Function SQL_TABLO(ByVal Baglanti As String, ByVal Sql As String, ByVal Ad As String, Optional ByVal Mesaj As Boolean = False, Optional ByVal P2 As Boolean = False, Optional ByVal P3 As Boolean = False) As DataTable
        ' The table is created before the query so that a failure still returns a DataTable named
        ' Ad. An empty result therefore means either no rows or an error, and only Mesaj shows
        ' which. Fill opens and closes the connection itself, and the Using block disposes it.
        Dim T As New DataTable(Ad)
        Try
            Using Cn As New SqlConnection(Baglanti)
                Dim A As New SqlDataAdapter(Sql, Cn)
                A.Fill(T)
            End Using
        Catch ex As Exception
            ' With Mesaj the driver message is shown together with the statement text, through
            ' MKUTU as a box with the single Tamam button.
            If Mesaj Then MKUTU(ex.Message & vbNewLine & Sql, "T", "Hata")
        End Try
        Return T
    End Function

    Public Function SQL_TABLO_2005(ByVal Baglanti As String, ByVal Sql As String, Optional ByVal Ad As String = "T", Optional ByVal Mesaj As Boolean = False, Optional ByVal P2 As Boolean = False, Optional ByVal P3 As Boolean = False, Optional ByVal P4 As Boolean = False) As DataTable
        Return SQL_TABLO(Baglanti, Sql, Ad, Mesaj, P2, P3)
    End Function

    Public Function SQL_KOS(ByVal Sql As String, Optional ByVal Mesaj As Boolean = False) As Boolean
        Return SQL_KOS(B_SQL, Sql, Mesaj)
    End Function

    Public Function SQL_KOS(ByVal Baglanti As String, ByVal Sql As String, Optional ByVal Mesaj As Boolean = False) As Boolean
        ' True means only that ExecuteNonQuery did not throw. The row count is discarded, so an
        ' UPDATE that matches no row still returns True; callers that need the count use P_KOS.
        Try
            Using Cn As New SqlConnection(Baglanti)
                Cn.Open()
                Dim K As New SqlCommand(Sql, Cn)
                K.ExecuteNonQuery()
            End Using
            Return True
        Catch ex As Exception
            If Mesaj Then MKUTU(ex.Message & vbNewLine & Sql, "T", "Hata")
            Return False
        End Try
    End Function

    Public Function SQL_KOS_2005(ByVal Baglanti As String, ByVal Sql As String, Optional ByVal Mesaj As Boolean = False) As Boolean
        Return SQL_KOS(Baglanti, Sql, Mesaj)
    End Function

    ''' <summary>The module's own SQL (on B_SQL) takes its values as @p0, @p1... parameters.</summary>
    Private Function P_KOMUT(ByVal Cn As SqlConnection, ByVal Sql As String, ByVal P() As Object) As SqlCommand
        ' Binds the values by position as @p0, @p1 and so on. The SQL must use those names, may
        ' use one several times and may leave later ones unreferenced (FIYAT_BUL and SAYAC pass
        ' values their statement does not use). Nothing becomes DBNull, and AddWithValue takes the
        ' SQL type from each value's runtime type.
        Dim K As New SqlCommand(Sql, Cn)
        For i As Integer = 0 To P.Length - 1
            K.Parameters.AddWithValue("@p" & i, If(P(i), DBNull.Value))
        Next
        Return K
    End Function

    Private Function P_TABLO(ByVal Sql As String, ByVal ParamArray P() As Object) As DataTable
        ' Same failure rule as SQL_TABLO but never shows a message. Any error, including a bad
        ' table or column name in the built SQL, yields an empty table named T, which the NUL
        ' readers turn into 0 or an empty text.
        Dim T As New DataTable("T")
        Try
            Using Cn As New SqlConnection(B_SQL)
                Dim A As New SqlDataAdapter(P_KOMUT(Cn, Sql, P))
                A.Fill(T)
            End Using
        Catch ex As Exception
        End Try
        Return T
    End Function

    ''' <summary>Rows affected, or -1 when the statement fails.</summary>
    Public Function P_KOS(ByVal Sql As String, ByVal ParamArray P() As Object) As Integer
        ' TSAY and YAZ test for exactly 1 and ISLEM_SIL for more than 0, so a failure (-1) counts
        ' as nothing done in each of them. The Return inside Using still disposes the connection.
        Try
            Using Cn As New SqlConnection(B_SQL)
                Cn.Open()
                Return P_KOMUT(Cn, Sql, P).ExecuteNonQuery()
            End Using
        Catch ex As Exception
            Return -1
        End Try
    End Function

    ''' <summary>A TR date text as a datetime parameter value (DBNull when it is no date).</summary>
    Private Function P_TARIH(ByVal T As String) As Object
        ' IsDate and CDate use the current culture, so which texts count as dates depends on the
        ' machine's settings. An empty or unparsable text is stored as NULL, and a comparison with
        ' NULL in the callers' WHERE clauses matches no row.
        If IsDate(T) Then Return CDate(T)
        Return DBNull.Value
    End Function

    Public Function VT_BILGI(ByVal Tablo As String, ByVal AnahtarAlan As String, ByVal DonenAlan As String, ByVal Anahtar As Object) As String
        ' Only the key is a parameter; Tablo, AnahtarAlan and DonenAlan are placed into the SQL
        ' text. DonenAlan is also the column NULA reads from the result, so it has to be a plain
        ' column name: 'x AS y' would give a column y and the result ''. No row, NULL or a failed
        ' query all give ''.
        Return NULA(P_TABLO("SELECT " & DonenAlan & " FROM " & Tablo & " WHERE " & AnahtarAlan & " = @p0", Anahtar), 0, DonenAlan)
    End Function

    Public Function VT_BILGI_D(ByVal Tablo As String, ByVal AnahtarAlan As String, ByVal DonenAlan As String, ByVal Anahtar As Object) As Double
        ' Same lookup as VT_BILGI, read as a number: no row, NULL or a failure give 0, and a text
        ' cell goes through Val.
        Return NULD(P_TABLO("SELECT " & DonenAlan & " FROM " & Tablo & " WHERE " & AnahtarAlan & " = @p0", Anahtar), 0, DonenAlan)
    End Function

    Public Function Parametre(ByVal Sube As Integer, ByVal Kod As String) As String
        ' Rows of the asked branch and global rows (a_sube_id -1) are both read. Descending order
        ' puts the branch row first whenever Sube is 0 or more, so it overrides the global value.
        ' Example: rows (3, 'X') and (-1, 'Y') give 'X' for branch 3 and 'Y' for branch 5.
        Return NULA(P_TABLO("SELECT a_deg, a_sube_id FROM " & KUL.tfrm & "parametre WHERE a_kod = @p0 AND (a_sube_id = @p1 OR a_sube_id = -1) ORDER BY a_sube_id DESC", Kod, Sube), 0, "a_deg")
    End Function
#End Region

#Region "Hucre Okuma"
    Private Function HUCRE(ByVal T As DataTable, ByVal Satir As Integer, ByVal Alan As String) As Object
        ' The name is trimmed first, so ' a_kod ' finds a_kod. A missing table, a row outside the
        ' range or an unknown column all give Nothing, so reading row 0 of an empty result yields
        ' the readers' default instead of an error.
        Alan = Trim(Alan)
        If T Is Nothing OrElse Satir < 0 OrElse Satir >= T.Rows.Count OrElse Not T.Columns.Contains(Alan) Then Return Nothing
        Return T.Rows(Satir)(Alan)
    End Function

    Private Function HUCRE(ByVal G As DataGridView, ByVal Satir As Integer, ByVal Alan As String) As Object
        ' Unlike the table version, the column name is not trimmed and is matched against the
        ' columns' Name, which Kolon_Ekle sets to the bound field. A grid's new-row line, when
        ' shown, is counted in Rows.Count.
        If G Is Nothing OrElse Satir < 0 OrElse Satir >= G.Rows.Count OrElse Not G.Columns.Contains(Alan) Then Return Nothing
        Return G.Rows(Satir).Cells(Alan).Value
    End Function

    Private Function SAYI(ByVal V As Object) As Double
        ' Nothing, DBNull and dates give 0. Text goes through Val, which reads the leading number
        ' with '.' as decimal point and stops at the first other character: '3.75 kg' gives 3.75
        ' and '12,5' gives 12 (V_SIL prepares typed text for this). Other values go through CDbl,
        ' so True gives -1.
        If V Is Nothing OrElse IsDBNull(V) OrElse TypeOf V Is Date Then Return 0
        If TypeOf V Is String Then Return Val(V)
        Return CDbl(V)
    End Function

    Private Function YAZI(ByVal V As Object) As String
        ' Dates get a fixed invariant dd.MM.yyyy HH:mm:ss form whatever the culture. Other values
        ' use CStr, which formats numbers with the current culture's decimal separator.
        If V Is Nothing OrElse IsDBNull(V) Then Return ""
        If TypeOf V Is Date Then Return CDate(V).ToString("dd.MM.yyyy HH:mm:ss", CultureInfo.InvariantCulture)
        Return CStr(V)
    End Function

    Public Function NULN(ByVal T As DataTable, ByVal Satir As Integer, ByVal Alan As String) As Long
        ' CLng rounds halves to even, so 2.5 gives 2 and 3.5 gives 4; fractions are rounded, not
        ' cut off.
        Return CLng(SAYI(HUCRE(T, Satir, Alan)))
    End Function

    Public Function NULN(ByVal G As DataGridView, ByVal Satir As Integer, ByVal Alan As String) As Long
        Return CLng(SAYI(HUCRE(G, Satir, Alan)))
    End Function

    Public Function NULD(ByVal T As DataTable, ByVal Satir As Integer, ByVal Alan As String) As Double
        Return SAYI(HUCRE(T, Satir, Alan))
    End Function

    Public Function NULA(ByVal T As DataTable, ByVal Satir As Integer, ByVal Alan As String) As String
        Return YAZI(HUCRE(T, Satir, Alan))
    End Function

    Public Function NULA(ByVal G As DataGridView, ByVal Satir As Integer, ByVal Alan As String) As String
        Return YAZI(HUCRE(G, Satir, Alan))
    End Function
#End Region

#Region "Mesaj ve Lisan"
    ''' <summary>
    ''' Shows the bilgi dialog: Tip "T" has Tamam only, "HE" / "EH" have Evet and Hayır with
    ''' Hayır / Evet as the default. Returns XL_Evet, XL_Hayir or XL_Tamam.
    ''' </summary>
    Public Function MKUTU(ByVal Mesaj As String, ByVal Tip As String, ByVal Baslik As String) As String
        ' When called from another thread, the call is re-run on the thread of the first open form
        ' through Invoke. That blocks the caller until the box is closed and hands back the same
        ' result. With no open form, the box is shown on the current thread.
        If Application.OpenForms.Count > 0 AndAlso Application.OpenForms(0).InvokeRequired Then
            Return Application.OpenForms(0).Invoke(New Func(Of String, String, String, String)(AddressOf MKUTU), Mesaj, Tip, Baslik)
        End If
        Dim F As New bilgi
        F.BASLIK.Text = Baslik
        F.METIN.Text = Mesaj
        ' Any Tip other than HE or EH, an empty one included, shows only the Tamam button. The
        ' default button also receives the focus, so Enter picks it.
        Dim Soru As Boolean = (Tip = "HE" Or Tip = "EH")
        F.BEVET.Visible = Soru
        F.BHAYIR.Visible = Soru
        F.BTAMAM.Visible = Not Soru
        If Tip = "HE" Then F.AcceptButton = F.BHAYIR : F.ActiveControl = F.BHAYIR
        If Tip = "EH" Then F.AcceptButton = F.BEVET : F.ActiveControl = F.BEVET
        If Not Soru Then F.AcceptButton = F.BTAMAM : F.ActiveControl = F.BTAMAM
        ' bilgi hides itself; ending the dialog with a DialogResult too lets Mono enable the other forms again.
        AddHandler F.VisibleChanged, Sub() If Not F.Visible And F.Modal Then F.DialogResult = DialogResult.OK
        F.ShowDialog()
        ' The answer is read before Dispose, while the form object is still usable.
        MKUTU = F.CIKAN
        F.Dispose()
    End Function

    Public Function SORU(ByVal Baslik As String, ByVal Mesaj As String, ByVal Tip As String) As String
        ' The argument order differs from MKUTU: title first, then text.
        Return MKUTU(Mesaj, Tip, Baslik)
    End Function

    Public Function Sozlukde_Bul(ByVal Metin As String, ByVal Lisan As String) As String
        ' The text is returned unchanged for the Turkish column, an empty language or blank text,
        ' so those cases make no query. Otherwise the Turkish text must match a_turkce exactly. A
        ' missing row, an empty translation or a failed query all fall back to the original text.
        ' tbl_sozluk is not prefixed with KUL.tfrm.
        If Lisan = "" Or Lisan = "a_turkce" Or Trim(Metin) = "" Then Return Metin
        Dim S As String = NULA(P_TABLO("SELECT " & Lisan & " FROM tbl_sozluk WHERE a_turkce = @p0", Metin), 0, Lisan)
        If S = "" Then Return Metin
        Return S
    End Function

    ''' <summary>Translates the form's caption and its controls' texts into L_LISAN.</summary>
    Public Sub Lisan_Yukle(ByVal Kod As String, ByRef Frm As Form)
        ' Each caption and control text costs one Sozlukde_Bul query; with translation switched
        ' off nothing is queried.
        If L_LISAN = "" Or L_LISAN = "a_turkce" Then Exit Sub
        Frm.Text = Sozlukde_Bul(Frm.Text, L_LISAN)
        Lisan_Kontroller(Frm.Controls)
    End Sub

    Private Sub Lisan_Kontroller(ByVal K As Control.ControlCollection)
        ' Walks the control tree recursively. Text boxes keep their text, so entered data is never
        ' replaced, but their children are still visited. Items that are not controls, such as
        ' ToolStrip items, are not in these collections and stay untranslated.
        For Each C As Control In K
            If Not TypeOf C Is TextBoxBase Then C.Text = Sozlukde_Bul(C.Text, L_LISAN)
            Lisan_Kontroller(C.Controls)
        Next
    End Sub
#End Region

#Region "Metin ve Sayi"
    ''' <summary>Replaces ' by ´ (as the text boxes do), so the text is safe in N'...'.</summary>
    Public Function TIRNAK(ByVal S As Object) As String
        ' Goes through YAZI, so Nothing and DBNull give '' and dates their fixed text. Example:
        ' O'Neil becomes O´Neil; the stored text keeps the accent, whereas Tip_Don doubles the
        ' quote instead.
        Return Replace(YAZI(S), "'", "´")
    End Function

    Public Function TIRNAK_TEM(ByVal S As String) As String
        Return TIRNAK(S)
    End Function

    ''' <summary>Typed number text into Val's form: no spaces, "." as decimal point.</summary>
    Public Function V_SIL(ByVal S As Object) As String
        ' Example under a culture with '.' grouping and ',' decimals: '1.234,56' loses its group
        ' marks to become '1234,56' and then '1234.56', which Val reads as 1234.56. Group marks
        ' are removed before the decimal mark is mapped, because the other order would delete the
        ' new '.' in such cultures.
        Dim N As NumberFormatInfo = CultureInfo.CurrentCulture.NumberFormat
        Return Replace(Replace(Replace(YAZI(S), " ", ""), N.NumberGroupSeparator, ""), N.NumberDecimalSeparator, ".")
    End Function

    Public Function kurus(ByVal Deger As Double, ByVal Basamak As Integer) As Double
        ' Rounds halves away from zero rather than to even: kurus(2.5, 0) is 3, kurus(-2.5, 0) is
        ' -3 and kurus(1.125, 2) is 1.13, whereas NULN's CLng gives 2 for 2.5.
        Return Math.Round(Deger, Basamak, MidpointRounding.AwayFromZero)
    End Function

    ''' <summary>A value read with NULA as an SQL literal for a column of the given type.</summary>
    Public Function Tip_Don(ByVal Deger As Object, ByVal TipAdi As String) As String
        ' Texts are quoted as N'...' with their apostrophes doubled, so O'Neil becomes N'O''Neil'
        ' and an empty text gives N'' rather than NULL. For every other listed type, an empty
        ' value (Nothing or DBNull) gives NULL.
        Dim S As String = YAZI(Deger)
        Select Case TipAdi
            Case "String", "Guid", "Char"
                Return "N'" & Replace(S, "'", "''") & "'"
            Case "DateTime"
                If S = "" Then Return "NULL"
                ' Dates become yyyy-MM-dd, with the time when one is given, through TTAR.TR2UK;
                ' text that is not a date goes into the quotes unchanged.
                Return "'" & TTAR.TR2UK(S) & "'"
            Case "Boolean"
                If S = "" Then Return "NULL"
                ' CBool accepts texts such as True or False or a number; the result is written as
                ' 1 or 0.
                Return IIf(CBool(S), "1", "0")
            Case Else
                If S = "" Then Return "NULL"
                ' Numbers and all other types are written as YAZI returns them, without quotes.
                Return S
        End Select
    End Function

    Public Function TR2UK(ByVal T As Object) As String
        ' Module-level shortcut to TTAR.TR2UK.
        Return TTAR.TR2UK(T)
    End Function

    Public Function TCKimlikDogrulama(ByVal TcNo As String) As Boolean
        ' The number needs exactly 11 digits and a non-zero first digit. The last two digits are
        ' then checked against the first nine and the tenth.
        If Len(TcNo) <> 11 OrElse Not TcNo.All(AddressOf Char.IsDigit) OrElse TcNo(0) = "0"c Then Return False
        Dim D(10) As Integer
        For i As Integer = 0 To 10
            ' AscW minus 48 turns a digit character into its value; '7' has code 55 and gives 7.
            D(i) = AscW(TcNo(i)) - 48
        Next
        ' Tek sums the 1st, 3rd, 5th, 7th and 9th digits, and Cift sums the 2nd, 4th, 6th and 8th.
        Dim Tek As Integer = D(0) + D(2) + D(4) + D(6) + D(8)
        Dim Cift As Integer = D(1) + D(3) + D(5) + D(7)
        ' The tenth digit must equal (7×Tek − Cift) mod 10. VB's Mod keeps the sign of a negative
        ' left side, so adding 10 and taking Mod again maps it into 0..9: Tek 1 and Cift 36 give
        ' -29, -29 Mod 10 is -9, and (-9 + 10) Mod 10 is 1. For first nine digits 1 to 9, Tek is
        ' 25 and Cift 20, so the tenth digit must be 5.
        If ((Tek * 7 - Cift) Mod 10 + 10) Mod 10 <> D(9) Then Return False
        ' The eleventh digit must be the last digit of the sum of the first ten: with 25, 20 and 5
        ' that sum is 50, so the digit is 0.
        Return (Tek + Cift + D(9)) Mod 10 = D(10)
    End Function
#End Region

#Region "Tarih"
    ''' <summary>
    ''' Date texts for the rest of the module; the current-date members all come from b and read the
    ''' clock on each call.
    ''' </summary>
    Public Class TTAR
        Public Shared Function b() As String
            ' The invariant culture keeps '.' as separator whatever the machine's date settings;
            ' the time is dropped.
            Return Now.ToString("dd.MM.yyyy", CultureInfo.InvariantCulture)
        End Function

        Public Shared ReadOnly Property TAR() As String
            Get
                Return b()
            End Get
        End Property

        Public Shared ReadOnly Property BUGUN_TR() As String
            Get
                Return b()
            End Get
        End Property

        Public Shared Function TARIH() As String
            Return b()
        End Function

        Public Shared Function SAAT() As String
            ' Hours in 24-hour form and minutes, without seconds.
            Return Now.ToString("HH:mm", CultureInfo.InvariantCulture)
        End Function

        ''' <summary>Date text into the yyyy-MM-dd form of SQL literals, keeping a given time.</summary>
        Public Shared Function TR2UK(ByVal T As Object) As String
            ' Parsing uses the current culture through IsDate and CDate. Text that does not parse,
            ' an empty one included, comes back trimmed but otherwise unchanged.
            Dim S As String = Trim(YAZI(T))
            If Not IsDate(S) Then Return S
            Dim D As Date = CDate(S)
            ' A time-only text such as 14:30 parses onto day one of year one, which counts as no
            ' date, so only the time is returned (14:30:00).
            If D.Date = Date.MinValue.Date Then Return D.ToString("HH:mm:ss", CultureInfo.InvariantCulture)
            ' Whether the time is kept depends on a ':' in the input, not on its value, so an
            ' explicit 00:00 is still written as 00:00:00. Without a ':' only yyyy-MM-dd is
            ' returned.
            If InStr(S, ":") > 0 Then Return D.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
            Return D.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        End Function

        ''' <summary>Date text as dd.MM.yyyy; other text unchanged.</summary>
        Public Shared Function KTAR(ByVal T As Object) As String
            ' Normalises any parsable date text to invariant dd.MM.yyyy, so a date given with a
            ' time loses the time. Non-date text comes back trimmed.
            Dim S As String = Trim(YAZI(T))
            If Not IsDate(S) Then Return S
            Return CDate(S).ToString("dd.MM.yyyy", CultureInfo.InvariantCulture)
        End Function

        Public Shared Function SENE(ByVal T As Object) As Integer
            ' 0 when the value is not a date text; otherwise the text is parsed again to take the
            ' part.
            If Not IsDate(YAZI(T)) Then Return 0
            Return CDate(YAZI(T)).Year
        End Function

        Public Shared Function AY(ByVal T As Object) As Integer
            If Not IsDate(YAZI(T)) Then Return 0
            Return CDate(YAZI(T)).Month
        End Function

        Public Shared Function GUN(ByVal T As Object) As Integer
            If Not IsDate(YAZI(T)) Then Return 0
            Return CDate(YAZI(T)).Day
        End Function

        Public Shared Function S_SENE(ByVal T As Object) As String
            ' Empty text for non-dates; otherwise the part is zero-padded to four digits for the
            ' year and two for month and day, so month 3 becomes 03.
            If Not IsDate(YAZI(T)) Then Return ""
            Return SENE(T).ToString("0000")
        End Function

        Public Shared Function S_AY(ByVal T As Object) As String
            If Not IsDate(YAZI(T)) Then Return ""
            Return AY(T).ToString("00")
        End Function

        Public Shared Function S_GUN(ByVal T As Object) As String
            If Not IsDate(YAZI(T)) Then Return ""
            Return GUN(T).ToString("00")
        End Function
    End Class
#End Region

#Region "Izgara ve Haber"
    Public Class IZGARA2
        ''' <summary>Adds a text column ("T", as TGrid.lannolix_Kolon_Ekle) at position Sira.</summary>
        Public Sub Kolon_Ekle(ByVal DGV As DataGridView, ByVal CT As String, ByVal Sira As Integer, ByVal Baslik As String, ByVal Alan As String, ByVal Genislik As Integer, ByVal MaxTextBoy As Integer, ByVal Bos As String, ByVal _Format As String, ByVal Yon As Integer, ByVal SaltOku As Boolean, ByVal Goster As Boolean, ByVal FR As Color, ByVal YR As Color, ByVal Siralama As DataGridViewColumnSortMode, ByVal Fnt As Font)
            ' Only CT 'T' adds a column; any other value returns without a change. Name and
            ' DataPropertyName both get Alan, so a bound DataTable column of that name fills the
            ' column, and NULA and NULN on the grid find it by that name.
            If CT <> "T" Then Exit Sub
            Dim K As New DataGridViewTextBoxColumn
            K.Name = Alan
            K.DataPropertyName = Alan
            K.HeaderText = Baslik
            K.Width = Genislik
            K.MaxInputLength = MaxTextBoy
            K.ReadOnly = SaltOku
            K.Visible = Goster
            K.SortMode = Siralama
            ' Yon is set as the cell alignment, Bos is shown for null cells and _Format applies to
            ' displayed values; each column gets its own new style object.
            K.DefaultCellStyle = New DataGridViewCellStyle With {.BackColor = FR, .ForeColor = YR, .Alignment = Yon, .Format = _Format, .NullValue = Bos, .Font = Fnt}
            ' Math.Min makes a position past the end append the column. Sira must not be negative,
            ' because Insert rejects a negative index.
            DGV.Columns.Insert(Math.Min(Sira, DGV.Columns.Count), K)
        End Sub
    End Class

    ''' <summary>News items of the RSS feed at HABER_ADRES; Nothing when unset or unreachable.</summary>
    Public Function GetHaberListe() As List(Of SiteHaber)
        ' A load or parse failure, whether network or XML, also gives Nothing, so callers cannot
        ' tell an unreachable feed from an unset address. A feed without item elements gives an
        ' empty list.
        If HABER_ADRES = "" Then Return Nothing
        Try
            Dim X As XDocument = XDocument.Load(HABER_ADRES)
            Dim L As New List(Of SiteHaber)
            For Each E As XElement In X.Descendants("item")
                Dim H As New SiteHaber
                ' CStr of a missing child element gives Nothing.
                H.LinkLabel1.Text = CStr(E.Element("title"))
                H.Link = CStr(E.Element("link"))
                H.Label1.Text = CStr(E.Element("description"))
                ' pubDate is parsed with the invariant culture; when parsing fails, TryParse
                ' leaves YayinTarihi at the default Date value.
                Date.TryParse(CStr(E.Element("pubDate")), CultureInfo.InvariantCulture, DateTimeStyles.None, H.YayinTarihi)
                L.Add(H)
            Next
            Return L
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
#End Region

#Region "Numara (TSAY)"
    ''' <summary>
    ''' Next ids. A counter row per (table, type) in KUL.tfrm &amp; "sayac" is moved on with a
    ''' compare-and-set UPDATE, starting from MAX(a_id) of the table, so no two calls get the
    ''' same id and ids written by other code are skipped.
    ''' </summary>
    Public Class TSAY
        ''' <summary>
        ''' Runs up to 20 rounds of read, compare and set. The first call for a table and type only
        ''' inserts the counter at the table's current maximum and goes round again, so the first id
        ''' is that maximum plus the step. Example: with MAX(a_id) 41 and no counter, round 1
        ''' inserts 41 and round 2 moves 41 to 42 and returns 42. Artis below 1 counts as 1, and
        ''' with Artis 5 the counter moves from 41 to 46 and 46 is returned. After 20 lost or failed
        ''' rounds the result is 0.
        ''' </summary>
        Private Shared Function SAYAC(ByVal Tablo As String, ByVal Tur As Long, ByVal Artis As Long, ByVal TurVar As Boolean) As Long
            Dim S As String = KUL.tfrm & "sayac"
            ' Document tables are read per type through a_tur. With TurVar False the whole table
            ' counts, the counter row uses type 0, and the Tur value bound as @p0 is not
            ' referenced.
            Dim MaxSql As String = "SELECT MAX(a_id) AS m FROM " & Tablo & IIf(TurVar, " WHERE a_tur = @p0", "")
            For Deneme As Integer = 1 To 20
                Dim T As DataTable = P_TABLO("SELECT a_deger FROM " & S & " WHERE a_tablo = @p0 AND a_tur = @p1", Tablo, Tur)
                ' The maximum is read again in each round, so ids inserted by other code since the
                ' counter last moved are stepped over; an empty table gives NULL, which reads as
                ' 0.
                Dim Enbuyuk As Long = NULN(P_TABLO(MaxSql, Tur), 0, "m")
                If T.Rows.Count = 0 Then
                    P_KOS("INSERT INTO " & S & " (a_tablo, a_tur, a_deger) VALUES (@p0, @p1, @p2)", Tablo, Tur, Enbuyuk)
                Else
                    Dim Eski As Long = NULN(T, 0, "a_deger")
                    Dim Yeni As Long = Math.Max(Eski, Enbuyuk) + Math.Max(Artis, 1)
                    ' The UPDATE matches only while a_deger still holds the value read. If another
                    ' caller moved it first, 0 rows are affected and the round repeats with fresh
                    ' values; a failure (-1) also repeats. Only a result of exactly 1 returns the
                    ' id.
                    If P_KOS("UPDATE " & S & " SET a_deger = @p0 WHERE a_tablo = @p1 AND a_tur = @p2 AND a_deger = @p3", Yeni, Tablo, Tur, Eski) = 1 Then Return Yeni
                End If
            Next
            Return 0
        End Function

        Public Shared Function MAX_FIS_SCFAT(ByVal Tur As Long, ByVal Artis As Long) As Long
            ' Several of these methods share one table (stkcmas, stkgmas, stkhmas, nakitgc). The
            ' counter key is the prefixed table name plus Tur, so their ids are kept apart only by
            ' the type passed, and a new KUL.tper gets new counters.
            Return SAYAC(KUL.tper & "stkcmas", Tur, Artis, True)
        End Function
        Public Shared Function MAX_FIS_SCIRS(ByVal Tur As Long, ByVal Artis As Long) As Long
            Return SAYAC(KUL.tper & "stkcmas", Tur, Artis, True)
        End Function
        Public Shared Function MAX_FIS_SGFAT(ByVal Tur As Long, ByVal Artis As Long) As Long
            Return SAYAC(KUL.tper & "stkgmas", Tur, Artis, True)
        End Function
        Public Shared Function MAX_FIS_SGIRS(ByVal Tur As Long, ByVal Artis As Long) As Long
            Return SAYAC(KUL.tper & "stkgmas", Tur, Artis, True)
        End Function
        Public Shared Function MAX_FIS_SC(ByVal Tur As Long, ByVal Artis As Long) As Long
            Return SAYAC(KUL.tper & "stkhmas", Tur, Artis, True)
        End Function
        Public Shared Function MAX_FIS_SG(ByVal Tur As Long, ByVal Artis As Long) As Long
            Return SAYAC(KUL.tper & "stkhmas", Tur, Artis, True)
        End Function
        Public Shared Function MAX_FIS_DEPO(ByVal Tur As Long, ByVal Artis As Long) As Long
            Return SAYAC(KUL.tper & "stkhmas", Tur, Artis, True)
        End Function
        Public Shared Function MAX_FIS_KASA(ByVal Tur As Long, ByVal Artis As Long) As Long
            Return SAYAC(KUL.tper & "nakitgc", Tur, Artis, True)
        End Function
        Public Shared Function MAX_FIS_BANKA(ByVal Tur As Long, ByVal Artis As Long) As Long
            Return SAYAC(KUL.tper & "nakitgc", Tur, Artis, True)
        End Function
        Public Shared Function MAX_FIS_BANKACS(ByVal Tur As Long, ByVal Artis As Long) As Long
            Return SAYAC(KUL.tper & "nakitgc", Tur, Artis, True)
        End Function
        Public Shared Function MAX_FIS_CH(ByVal Tur As Long, ByVal Artis As Long) As Long
            Return SAYAC(KUL.tper & "nakitgc", Tur, Artis, True)
        End Function
        Public Shared Function MAX_FIS_SIP(ByVal Tur As Long, ByVal Artis As Long, ByVal S As String) As Long
            Return SAYAC(KUL.tper & "sipmas", Tur, Artis, True)
        End Function
        Public Shared Function MAX_Cari(ByVal Artis As Long) As Long
            ' Card tables are numbered without a type: one counter per table, with MAX taken over
            ' all its rows.
            Return SAYAC(KUL.tfrm & "cari", 0, Artis, False)
        End Function
        Public Shared Function MAX_Stok(ByVal Artis As Long) As Long
            Return SAYAC(KUL.tfrm & "stok", 0, Artis, False)
        End Function
        Public Shared Function MAX_YAYIN_EVI(ByVal Artis As Long) As Long
            Return SAYAC(KUL.tfrm & "yayinevi", 0, Artis, False)
        End Function
        Public Shared Function MAX_YAZAR(ByVal Artis As Long) As Long
            Return SAYAC(KUL.tfrm & "yazar", 0, Artis, False)
        End Function
    End Class
#End Region

#Region "Bakiye (BG)"
    ''' <summary>
    ''' Balances. "A+"/"A-" move the credit total a_abakiye, "B+"/"B-" the debit total
    ''' a_bbakiye; a_bakiye / a_bakiyetur ("B" or "A") follow. Stock: "G±" a_giren, "C±" a_cikan,
    ''' a_kalan = a_giren - a_cikan.
    ''' </summary>
    Public Class BG
        ''' <summary>
        ''' Builds the two deltas from Yon. Tutar is used as given, so a negative amount moves the
        ''' total the other way. Any other Yon leaves both deltas at 0, and the row is still
        ''' rewritten with NULL totals turned into 0.
        ''' </summary>
        Private Shared Sub BAKIYE(ByVal Tablo As String, ByVal Id As Long, ByVal Tutar As Double, ByVal Yon As String)
            Dim A As Double = 0, B As Double = 0
            If Yon = "A+" Then A = Tutar
            If Yon = "A-" Then A = -Tutar
            If Yon = "B+" Then B = Tutar
            If Yon = "B-" Then B = -Tutar
            ' SQL Server evaluates every SET expression on the row's values from before the
            ' update, which is why the deltas are added again in a_bakiye and a_bakiyetur.
            ' Example: debit 100, credit 30 and 'A+' 50 give credit 80, a_bakiye 20 and type B;
            ' another 'A+' 50 gives credit 130, a_bakiye 30 and type A. Equal totals give B.
            P_KOS("UPDATE " & Tablo & " SET a_abakiye = COALESCE(a_abakiye, 0) + @p0, a_bbakiye = COALESCE(a_bbakiye, 0) + @p1," &
                  " a_bakiye = ABS(COALESCE(a_bbakiye, 0) + @p1 - COALESCE(a_abakiye, 0) - @p0)," &
                  " a_bakiyetur = CASE WHEN COALESCE(a_bbakiye, 0) + @p1 >= COALESCE(a_abakiye, 0) + @p0 THEN N'B' ELSE N'A' END" &
                  " WHERE a_id = @p2", A, B, Id)
        End Sub

        Private Shared Sub MIKTAR_YAZ(ByVal Tablo As String, ByVal Kosul As String, ByVal Miktar As Double, ByVal Yon As String, ByVal K1 As Long, ByVal K2 As Long)
            ' Kosul is appended to the WHERE clause and may use @p3, which holds K2; with an empty
            ' Kosul, K2 is bound but not referenced.
            Dim G As Double = 0, C As Double = 0
            If Yon = "G+" Then G = Miktar
            If Yon = "G-" Then G = -Miktar
            If Yon = "C+" Then C = Miktar
            If Yon = "C-" Then C = -Miktar
            ' a_kalan is computed from the old values plus both deltas, as in BAKIYE. Example: in
            ' 10, out 4 and 'C+' 3 give out 7 and a_kalan 3.
            P_KOS("UPDATE " & Tablo & " SET a_giren = COALESCE(a_giren, 0) + @p0, a_cikan = COALESCE(a_cikan, 0) + @p1," &
                  " a_kalan = COALESCE(a_giren, 0) + @p0 - COALESCE(a_cikan, 0) - @p1 WHERE a_id = @p2" & Kosul, G, C, K1, K2)
        End Sub

        Public Shared Sub cari_guncelle(ByVal Id As Long, ByVal Tutar As Double, ByVal Yon As String)
            ' Customer, cash and bank accounts share BAKIYE and differ only in the table.
            BAKIYE(KUL.tfrm & "cari", Id, Tutar, Yon)
        End Sub

        Public Shared Sub kasa_guncelle(ByVal Id As Long, ByVal Tutar As Double, ByVal Yon As String)
            BAKIYE(KUL.tfrm & "kasa", Id, Tutar, Yon)
        End Sub

        Public Shared Sub banka_guncelle(ByVal Id As Long, ByVal Tutar As Double, ByVal Yon As String)
            BAKIYE(KUL.tfrm & "banka", Id, Tutar, Yon)
        End Sub

        Public Shared Sub stok_miktar(ByVal StokId As Long, ByVal Miktar As Double, ByVal Yon As String)
            ' Moves only the card's own totals; the per-warehouse row is moved by
            ' depo_stok_miktar.
            MIKTAR_YAZ(KUL.tfrm & "stok", "", Miktar, Yon, StokId, 0)
        End Sub

        ''' <summary>Per-warehouse quantities in stokdeg; a missing row is added first.</summary>
        Public Shared Sub depo_stok_miktar(ByVal DepoId As Long, ByVal StokId As Long, ByVal Miktar As Double, ByVal Yon As String)
            ' Counts first and inserts a zero row for a new stock and warehouse pair, so the first
            ' movement has a row to update; otherwise MIKTAR_YAZ would match no row. In stokdeg,
            ' a_id holds the stock id.
            If NULN(P_TABLO("SELECT COUNT(*) AS s FROM " & KUL.tfrm & "stokdeg WHERE a_id = @p0 AND a_ambid = @p1", StokId, DepoId), 0, "s") = 0 Then
                P_KOS("INSERT INTO " & KUL.tfrm & "stokdeg (a_ambid, a_id, a_minstok, a_maxstok, a_giren, a_cikan, a_kalan, a_onem, a_cuser, a_cdate, a_bloke) VALUES (@p0, @p1, 0, 0, 0, 0, 0, N'A', @p2, @p3, 0)", DepoId, StokId, Val(KUL.KOD), Now.Date)
            End If
            ' The extra condition narrows the update to the warehouse, which is bound as @p3.
            MIKTAR_YAZ(KUL.tfrm & "stokdeg", " AND a_ambid = @p3", Miktar, Yon, StokId, DepoId)
        End Sub
    End Class
#End Region

#Region "Kartlar"
    ''' <summary>
    ''' Holds one stock card in SKART. A lookup that finds nothing returns False and leaves the
    ''' earlier card in place, because DOLDUR assigns SKART only after a row was found; BOSALT
    ''' clears it.
    ''' </summary>
    Public Class STOK_BILGI
        Public Class STOK_KARTI
            Public S00_id As Long
            Public S01_kod As String = "", S02_adi As String = "", S03_birim As String = ""
            Public S05_01_afdovid, S06_01_sfdovid As Integer
            Public S07_alkdvor, S08_sakdvor, S09_aisk, S10_sisk As Double
            Public S12_son, S13_aon As Long
            Public S16_fliste As String = "", S17_afliste As String = "", S18_sfliste As String = "", S23_kdvdh As String = ""
            Public S27_a_1brmfiy As Double, S28_a_1brmkurid As Integer, S32_a_2brmfiy As Double, S33_a_2brmkurid As Integer
            Public S43_a_reftip As String = "", S47_a_EK_brmfiy As Double
            Public S49_a_grup1 As String = "", S50_a_grup2 As String = "", S51_a_grup3 As String = ""
            Public S52_a_grup4 As String = "", S53_a_grup5 As String = "", S54_a_grup6 As String = ""
            Public S98_Carpan As Double = 1, S99_Nerede_Buldun As String = ""
            Public F30_ofiyisk1, F30_ofiyisk2, F30_ofiyisk3, F30_ofiyisk4, F30_ofiyisk5, F30_ofiyisk6 As Double
            Public F31_ofkurid1, F31_ofkurid2, F31_ofkurid3, F31_ofkurid4, F31_ofkurid5, F31_ofkurid6 As Integer
        End Class

        Public SKART As New STOK_KARTI

        Public Sub BOSALT()
            SKART = New STOK_KARTI
        End Sub

        ''' <summary>Loads the card with this id.</summary>
        Public Function BUL(ByVal StokId As Long) As Boolean
            ' A card found by id keeps multiplier 1, no extra price and an empty
            ' S99_Nerede_Buldun.
            Return DOLDUR(P_TABLO("SELECT * FROM " & KUL.tfrm & "stok WHERE a_id = @p0", StokId), "", 1, 0)
        End Function

        ''' <summary>
        ''' Loads the card by code or barcode, then by unit barcode (S98_Carpan = that unit's
        ''' multiplier) or lot name (S47_a_EK_brmfiy = the lot's price); S99_Nerede_Buldun says
        ''' which column matched.
        ''' </summary>
        Public Function BUL(ByVal Kod As String) As Boolean
            ' The first match in this order wins: code or barcode, first-unit barcode, second-unit
            ' barcode, lot name. When several rows match, the first row the server returns is
            ' used. Example: a code found as a_2brmbar with a_2brmcar 12 gives S98_Carpan 12 and
            ' S99_Nerede_Buldun a_2brmbar.
            Dim S As String = "SELECT * FROM " & KUL.tfrm & "stok WHERE "
            If DOLDUR(P_TABLO(S & "a_kod = @p0 OR a_barkod = @p0", Kod), "", 1, 0) Then Return True
            Dim T As DataTable = P_TABLO(S & "a_1brmbar = @p0", Kod)
            ' NULD reads row 0 before DOLDUR checks the row count; on an empty table it gives 0,
            ' and DOLDUR then returns False.
            If DOLDUR(T, "a_1brmbar", NULD(T, 0, "a_1brmcar"), 0) Then Return True
            T = P_TABLO(S & "a_2brmbar = @p0", Kod)
            If DOLDUR(T, "a_2brmbar", NULD(T, 0, "a_2brmcar"), 0) Then Return True
            Dim L As DataTable = P_TABLO("SELECT a_sid, a_bcarp, a_fiyat FROM " & KUL.tfrm & "stoklot WHERE a_lotadi = @p0", Kod)
            If L.Rows.Count = 0 Then Return False
            ' The lot row gives the stock id, multiplier and price; if that stock row does not
            ' exist the result is False.
            Return DOLDUR(P_TABLO(S & "a_id = @p0", NULN(L, 0, "a_sid")), "a_lotadi", NULD(L, 0, "a_bcarp"), NULD(L, 0, "a_fiyat"))
        End Function

        Private Function DOLDUR(ByVal T As DataTable, ByVal Nerede As String, ByVal Carpan As Double, ByVal EkFiyat As Double) As Boolean
            ' The card is built in a new object and assigned at the end, so a half-filled card
            ' never appears in SKART. Columns missing from the result read as 0 or ''.
            If T.Rows.Count = 0 Then Return False
            Dim K As New STOK_KARTI
            K.S00_id = NULN(T, 0, "a_id") : K.S01_kod = NULA(T, 0, "a_kod") : K.S02_adi = NULA(T, 0, "a_adi") : K.S03_birim = NULA(T, 0, "a_birim")
            K.S05_01_afdovid = NULN(T, 0, "a_afkurid") : K.S06_01_sfdovid = NULN(T, 0, "a_sfkurid")
            K.S07_alkdvor = NULD(T, 0, "a_alkdvor") : K.S08_sakdvor = NULD(T, 0, "a_sakdvor")
            K.S09_aisk = NULD(T, 0, "a_aisk") : K.S10_sisk = NULD(T, 0, "a_sisk")
            K.S12_son = NULN(T, 0, "a_son") : K.S13_aon = NULN(T, 0, "a_aon")
            K.S16_fliste = NULA(T, 0, "a_flkul") : K.S17_afliste = NULA(T, 0, "a_afliste") : K.S18_sfliste = NULA(T, 0, "a_sfliste")
            K.S23_kdvdh = NULA(T, 0, "a_kdvdh")
            K.S27_a_1brmfiy = NULD(T, 0, "a_1brmfiy") : K.S28_a_1brmkurid = NULN(T, 0, "a_1brmkurid")
            K.S32_a_2brmfiy = NULD(T, 0, "a_2brmfiy") : K.S33_a_2brmkurid = NULN(T, 0, "a_2brmkurid")
            K.S43_a_reftip = NULA(T, 0, "a_reftip") : K.S47_a_EK_brmfiy = EkFiyat
            K.S49_a_grup1 = NULA(T, 0, "a_grup1") : K.S50_a_grup2 = NULA(T, 0, "a_grup2") : K.S51_a_grup3 = NULA(T, 0, "a_grup3")
            K.S52_a_grup4 = NULA(T, 0, "a_grup4") : K.S53_a_grup5 = NULA(T, 0, "a_grup5") : K.S54_a_grup6 = NULA(T, 0, "a_grup6")
            ' A multiplier of 0 is stored as 1.
            K.S98_Carpan = IIf(Carpan = 0, 1, Carpan) : K.S99_Nerede_Buldun = Nerede
            K.F30_ofiyisk1 = NULD(T, 0, "a_ofiyisk1") : K.F30_ofiyisk2 = NULD(T, 0, "a_ofiyisk2") : K.F30_ofiyisk3 = NULD(T, 0, "a_ofiyisk3")
            K.F30_ofiyisk4 = NULD(T, 0, "a_ofiyisk4") : K.F30_ofiyisk5 = NULD(T, 0, "a_ofiyisk5") : K.F30_ofiyisk6 = NULD(T, 0, "a_ofiyisk6")
            K.F31_ofkurid1 = NULN(T, 0, "a_ofkurid1") : K.F31_ofkurid2 = NULN(T, 0, "a_ofkurid2") : K.F31_ofkurid3 = NULN(T, 0, "a_ofkurid3")
            K.F31_ofkurid4 = NULN(T, 0, "a_ofkurid4") : K.F31_ofkurid5 = NULN(T, 0, "a_ofkurid5") : K.F31_ofkurid6 = NULN(T, 0, "a_ofkurid6")
            SKART = K
            Return True
        End Function
    End Class

    Public Class CCARD
        Public Class CARI_KARTI
            Public C00_id As Long
            Public C01_kod As String = ""
            Public C02_adi As String = ""
        End Class

        Public CARI As New CARI_KARTI

        Public Function BUL_ID(ByVal CariId As Long) As Boolean
            ' Unlike STOK_BILGI.BUL, CARI is reset before the row check, so a failed lookup leaves
            ' an empty card with id 0.
            Dim T As DataTable = P_TABLO("SELECT a_id, a_kod, a_adi FROM " & KUL.tfrm & "cari WHERE a_id = @p0", CariId)
            CARI = New CARI_KARTI
            If T.Rows.Count = 0 Then Return False
            CARI.C00_id = NULN(T, 0, "a_id") : CARI.C01_kod = NULA(T, 0, "a_kod") : CARI.C02_adi = NULA(T, 0, "a_adi")
            Return True
        End Function
    End Class
#End Region

#Region "Ters Islem"
    ''' <summary>
    ''' The ledger row that mirrors a voucher or invoice in KUL.tper &amp; "nakitgc": type Tur, its
    ''' own id, a_yertur / a_yerid pointing back at the source (T12 / T11).
    ''' </summary>
    Public Class TERS_ISLEM
        ''' <summary>
        ''' T03_T_ID goes into the column chosen by the add method (a_cari_id or a_kasa_id); the
        ''' other fields map in order onto the INSERT columns in YAZ.
        ''' </summary>
        Public T03_T_ID As Long
        Public T04_ISLEM_NO As String = ""
        Public T05_BELGE_NO As String = ""
        Public T06_REF_ID As Long
        Public T07_TARIH As String = ""
        Public T08_ACK As String = ""
        Public T09_MEBLA As Double
        Public T10_YER As String = ""
        Public T11_YER_ID As Long
        Public T12_YER_TUR As Long
        Public T13_TIP As String = ""
        Public T14_VTARIH As String = ""
        Public T15_D_ID As Long
        Public T16_D_TUT As Double
        Public T17_D_KUR As Double
        Public T18_SUBE_ID As Long

        Public Function EKLE(ByVal Tur As Long) As Boolean
            ' Uses the same column as CARI_EKLE but writes an empty a_gc.
            Return YAZ(Tur, "a_cari_id", "")
        End Function

        Public Function CARI_EKLE(ByVal Tur As Integer) As Boolean
            Return YAZ(Tur, "a_cari_id", IIf(Tur = 23, "C", "G"))
        End Function

        Public Function KASA_EKLE(ByVal Tur As Integer) As Boolean
            Return YAZ(Tur, "a_kasa_id", IIf(Tur = 30, "C", "G"))
        End Function

        Private Function YAZ(ByVal Tur As Long, ByVal Alan As String, ByVal Gc As String) As Boolean
            ' The id comes from the nakitgc counter of this type; 0 means the counter could not be
            ' moved, and nothing is written. An id taken for an insert that then fails is not
            ' handed out again.
            Dim Id As Long = TSAY.MAX_FIS_CH(Tur, 1)
            If Id = 0 Then Return False
            ' The value date falls back to the document date when T14_VTARIH is not a date text;
            ' both go through P_TARIH, so a non-date becomes NULL.
            Dim VTarih As String = IIf(IsDate(T14_VTARIH), T14_VTARIH, T07_TARIH)
            ' @p19 to @p21 fill both the creator and the modifier columns, so a new row shows the
            ' same user, date and time in each. The result is True only when exactly one row was
            ' inserted.
            Return P_KOS("INSERT INTO " & KUL.tper & "nakitgc (a_tur, a_id, a_gc, " & Alan & ", a_islemno, a_belgeno, a_ref_id, a_tarih, a_ack, a_mebla," &
                         " a_yer, a_yerid, a_yertur, a_tip, a_vtarih, a_did, a_dtut, a_dkur, a_sube_id, a_bloke, a_cuser, a_cdate, a_ctime, a_muser, a_mdate, a_mtime)" &
                         " VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12, @p13, @p14, @p15, @p16, @p17, @p18, 0, @p19, @p20, @p21, @p19, @p20, @p21)",
                         Tur, Id, Gc, T03_T_ID, T04_ISLEM_NO, T05_BELGE_NO, T06_REF_ID, P_TARIH(T07_TARIH), T08_ACK, T09_MEBLA,
                         T10_YER, T11_YER_ID, T12_YER_TUR, T13_TIP, P_TARIH(VTarih), T15_D_ID, T16_D_TUT, T17_D_KUR, T18_SUBE_ID,
                         CLng(Val(KUL.KOD)), Now.Date, Now) = 1
        End Function

        ''' <summary>Deletes the mirror rows of document (Tur, Id), not a cash or bank voucher that points at itself; True when some were deleted.</summary>
        Public Function ISLEM_SIL(ByVal Tur As Long, ByVal Id As Long) As Boolean
            ' A failed statement (-1) also gives False.
            Return P_KOS("DELETE FROM " & KUL.tper & "nakitgc WHERE a_tur = @p0 AND a_yertur = @p0 AND a_yerid = @p1 AND a_kasa_id IS NULL AND a_banka_id IS NULL", Tur, Id) > 0
        End Function
    End Class
#End Region

#Region "Belge Yardimcilari"
    Public Sub Sil_Log(ByVal Modul As String, ByVal Islem As String, ByVal Tur As Long, ByVal Id As Long, ByVal Kod As String, ByVal BelgeNo As String, ByVal TurAdi As String, ByVal Aciklama As String)
        ' Each call adds one row with the user's numeric code and the current date and time.
        P_KOS("INSERT INTO " & KUL.tfrm & "sillog (a_modul, a_islem, a_tur, a_evid, a_kod, a_bno, a_turadi, a_ack, a_cuser, a_tarih) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9)",
              Modul, Islem, Tur, Id, Kod, BelgeNo, TurAdi, Aciklama, CLng(Val(KUL.KOD)), Now)
    End Sub

    ''' <summary>A reminder of document (Tur, Id) among the user's notes of takvim, on its date.</summary>
    Public Sub Ajanda_Kayit(ByVal Tarih As String, ByVal Tip As Integer, ByVal Metin As String, ByVal Tur As Long, ByVal Id As Long)
        ' The new id is MAX(a_id) + 1, taken inside the same INSERT ... SELECT, or 1 on an empty
        ' table. The time is 0, and a date text that does not parse is stored as NULL.
        ' tbl_user_not is not prefixed, so the firm is recorded in a_firma.
        P_KOS("INSERT INTO tbl_user_not (a_id, a_userid, a_tarih, a_saat, a_not, a_firma, a_tip, a_evtur, a_evid)" &
              " SELECT COALESCE(MAX(a_id), 0) + 1, @p0, @p1, 0, @p2, @p3, @p4, @p5, @p6 FROM tbl_user_not",
              CLng(Val(KUL.KOD)), P_TARIH(Tarih), Metin, KUL.FIRMA, Tip, Tur, Id)
    End Sub

    Public Sub Ajanda_Kayit_Sil(ByVal Tur As Long, ByVal Id As Long)
        ' Removes the document's reminders for every user, not only the current one.
        P_KOS("DELETE FROM tbl_user_not WHERE a_evtur = @p0 AND a_evid = @p1", Tur, Id)
    End Sub

    ''' <summary>Frees the waybill lines that were billed by invoice (Tur, Id).</summary>
    Public Sub irsaliye_coz(ByVal Tur As Long, ByVal Id As Long)
        ' VB's And binds tighter than Or, so the range 17 to 22 and the four single types pick the
        ' stkgdet lines; every other type picks stkcdet.
        Dim Tablo As String = IIf(Tur >= 17 And Tur <= 22 Or Tur = 54 Or Tur = 71 Or Tur = 87 Or Tur = 88, "stkgdet", "stkcdet")
        ' Only lines of another type are freed (a_tur <> Tur); lines whose own type equals the
        ' invoice type keep their link.
        P_KOS("UPDATE " & KUL.tper & Tablo & " SET a_fattur = 0, a_fatid = 0, a_fateh = N'H' WHERE a_fattur = @p0 AND a_fatid = @p1 AND a_tur <> @p0", Tur, Id)
    End Sub

    ''' <summary>1 when the customer's tax / ID number is on the e-invoice list on that date.</summary>
    Public Function EFatura_Kontrol(ByVal Tarih As String, ByVal CariId As Long) As Integer
        ' No customer row gives 0.
        Dim C As DataTable = P_TABLO("SELECT a_vn, a_tckimlik FROM " & KUL.tfrm & "cari WHERE a_id = @p0", CariId)
        If C.Rows.Count = 0 Then Return 0
        ' Both the tax number and the ID number are tried. Empty list entries are excluded, so a
        ' customer with both numbers blank finds none. A date that does not parse becomes NULL;
        ' a_tarih <= NULL holds for no row, and the result is 0.
        Dim T As DataTable = P_TABLO("SELECT COUNT(*) AS s FROM tbl_efatura WHERE (a_vkn = @p0 OR a_vkn = @p1) AND a_vkn <> N'' AND a_tarih <= @p2",
                                     Trim(NULA(C, 0, "a_vn")), Trim(NULA(C, 0, "a_tckimlik")), P_TARIH(Tarih))
        Return IIf(NULN(T, 0, "s") > 0, 1, 0)
    End Function

    Public Function ETICARET_UYE_KONTROL(ByVal CariId As Long, ByVal Tip As Integer) As Boolean
        ' True when at least one membership row of this type refers to the customer; a failed
        ' query counts as none.
        Return NULN(P_TABLO("SELECT COUNT(*) AS s FROM " & KUL.tfrm & "eticaretuye WHERE a_tip = @p0 AND a_ref_id = @p1", Tip, CariId), 0, "s") > 0
    End Function
#End Region

#Region "Stok, Maliyet, Fiyat"
    ''' <summary>
    ''' Unit cost of the stock at the date from KUL.tper &amp; "stkhdet": 1 FIFO and 2 LIFO value
    ''' the quantity still in stock at its entry prices, 3 is the moving average. Without stock
    ''' left, the last entry price.
    ''' </summary>
    Public Function maliyet(ByVal StokId As Long, ByVal Yontem As Integer, ByVal Tarih As String, ByVal Etiket1 As String, ByVal Etiket2 As String) As Double
        ' Reads movements up to the date, except types 49 and 50, in date, id and line order.
        ' Every row whose a_gc is not G counts as an exit. Any Yontem other than 2 or 3 takes the
        ' FIFO path.
        Dim T As DataTable = P_TABLO("SELECT a_gc, a_mik, a_tutar, a_kdvtut, a_brmfiy FROM " & KUL.tper & "stkhdet WHERE a_stok_id = @p0 AND a_tarih <= @p1 AND a_tur NOT IN (49, 50) ORDER BY a_tarih, a_id, a_sira", StokId, P_TARIH(Tarih))
        Dim Girisler As New List(Of Double())
        Dim Cikan, Kalan, Ort, Son As Double
        For i As Integer = 0 To T.Rows.Count - 1
            Dim Mik As Double = NULD(T, i, "a_mik")
            If NULA(T, i, "a_gc") = "G" Then
                ' The net entry price is the amount minus VAT over the quantity, or a_brmfiy for a
                ' zero quantity. IIf evaluates both branches, so the divisor is replaced by 1 when
                ' Mik is 0 to keep the unused branch from dividing by zero.
                Son = IIf(Mik <> 0, (NULD(T, i, "a_tutar") - NULD(T, i, "a_kdvtut")) / IIf(Mik = 0, 1, Mik), NULD(T, i, "a_brmfiy"))
                Girisler.Add({Mik, Son})
                ' The average weights the new price by the stock on hand, counted as 0 when it is
                ' negative, so an overdrawn stock does not pull the average. Example: 10 at 5
                ' gives 5; another 10 at 7 gives (10×5 + 10×7) / 20 = 6.
                If Math.Max(Kalan, 0) + Mik > 0 Then Ort = (Math.Max(Kalan, 0) * Ort + Mik * Son) / (Math.Max(Kalan, 0) + Mik)
                Kalan += Mik
            Else
                Cikan += Mik
                Kalan -= Mik
            End If
        Next
        ' Average method: an exit of 12 after those entries leaves 8 on hand and returns 6. With
        ' nothing on hand, the last entry price is returned.
        If Yontem = 3 Then Return IIf(Kalan > 0, Ort, Son)
        ' Reversing the entry list makes the exits use up the newest entries first.
        If Yontem = 2 Then Girisler.Reverse()
        Dim Deger, Miktar As Double
        ' Exits use up entries in list order, and what is left of each entry is valued at its own
        ' price. With 10 at 5, 10 at 7 and 12 out, FIFO leaves 8 at 7 and returns 7; LIFO leaves 8
        ' at 5 and returns 5.
        For Each G As Double() In Girisler
            Dim Kullan As Double = Math.Min(G(0), Cikan)
            Cikan -= Kullan
            Deger += (G(0) - Kullan) * G(1)
            Miktar += G(0) - Kullan
        Next
        If Miktar > 0 Then Return Deger / Miktar
        ' With no quantity left, or no entries, the last entry price is returned; with no rows at
        ' all that price is 0.
        Return Son
    End Function

    ''' <summary>True when the quantity takes the warehouse stock below its minimum ("Min") or above its maximum ("Max"); a limit of 0 is unset.</summary>
    Public Function Stok_Min_Max(ByVal AmbarId As Long, ByVal StokId As Long, ByVal Miktar As Double, ByVal MinMax As String) As Boolean
        ' A missing warehouse row is never out of range. Example: with 10 on hand and minimum 5,
        ' taking out 6 leaves 4 and gives True for Min. Any MinMax other than Min runs the maximum
        ' check.
        Dim T As DataTable = P_TABLO("SELECT a_kalan, a_minstok, a_maxstok FROM " & KUL.tfrm & "stokdeg WHERE a_id = @p0 AND a_ambid = @p1", StokId, AmbarId)
        If T.Rows.Count = 0 Then Return False
        If MinMax = "Min" Then Return NULD(T, 0, "a_minstok") > 0 And NULD(T, 0, "a_kalan") - Miktar < NULD(T, 0, "a_minstok")
        Return NULD(T, 0, "a_maxstok") > 0 And NULD(T, 0, "a_kalan") + Miktar > NULD(T, 0, "a_maxstok")
    End Function

    ''' <summary>Rate of the currency on the date (last one up to it); 1 for local money (id 0), 0 when unknown.</summary>
    Public Function doviz_kuru(ByVal DovizId As Long, ByVal Tarih As String) As Double
        ' The latest a_spalis on or before the date is used. No rate yet, or a date that does not
        ' parse (NULL), gives 0, which makes any price multiplied by it 0.
        If DovizId = 0 Then Return 1
        Return NULD(P_TABLO("SELECT TOP 1 a_spalis FROM tbl_dovkur WHERE a_did = @p0 AND a_tarih <= @p1 ORDER BY a_tarih DESC", DovizId, P_TARIH(Tarih)), 0, "a_spalis")
    End Function

    ''' <summary>
    ''' Card price into the document's VAT form: VAT-inclusive documents (10, 12, 40, 54) add
    ''' VAT to a VAT-exclusive card price ("H"), the others take it out of an inclusive one ("D").
    ''' </summary>
    Public Function Fiyat_Vergi(ByVal Tur As Long, ByVal Fiyat As Double, ByVal Stk As STOK_BILGI) As Double
        ' The sales rate S08_sakdvor is used for the listed types and the purchase rate
        ' S07_alkdvor for all others. Example with rate 20: price 100 on type 10 with an exclusive
        ' card price (H) gives 120. On a type outside the inclusive list, an inclusive card price
        ' (D) gives 100 / 1.2, about 83.33. Any other S23_kdvdh returns the price unchanged.
        Dim Kdv As Double = Stk.SKART.S07_alkdvor
        Select Case Tur
            Case 10 To 16, 40 To 42, 70, 75, 94, 95, 96
                Kdv = Stk.SKART.S08_sakdvor
        End Select
        Select Case Tur
            Case 10, 12, 40, 54
                If Stk.SKART.S23_kdvdh = "H" Then Return Fiyat * (1 + Kdv / 100)
            Case Else
                If Stk.SKART.S23_kdvdh = "D" Then Return Fiyat / (1 + Kdv / 100)
        End Select
        Return Fiyat
    End Function

    ''' <summary>
    ''' Price in local money by policy code: 0/8 sales price, 1/9 purchase price, 16-21 other
    ''' prices 1-6 of the card (each at its currency's rate on the date); 12 / 13 the last net
    ''' sales / purchase price (to this customer when one is given). Other codes give 0.
    ''' </summary>
    Public Function FIYAT_BUL(ByVal Politika As String, ByVal StokKod As String, ByVal CariKod As String, ByVal Tarih As String, ByVal P5 As Boolean, ByVal P6 As Integer, ByVal Doviz As String, ByVal P8 As Integer) As Double
        ' Politika goes through Val, so text that does not start with a number counts as 0 and
        ' gives the sales price. The stock is found by code only, using the first row if several
        ' match.
        Dim Pol As Integer = CInt(Val(Politika))
        Dim S As DataTable = P_TABLO("SELECT * FROM " & KUL.tfrm & "stok WHERE a_kod = @p0", StokKod)
        If S.Rows.Count = 0 Then Return 0
        Select Case Pol
            Case 0, 8
                Return NULD(S, 0, "a_sfiyat") * doviz_kuru(NULN(S, 0, "a_sfkurid"), Tarih)
            Case 1, 9
                Return NULD(S, 0, "a_afiyat") * doviz_kuru(NULN(S, 0, "a_afkurid"), Tarih)
            Case 16 To 21
                ' Pol − 15 picks the column pair: code 18 reads a_ofiyat3 at the rate of
                ' a_ofkurid3.
                Return NULD(S, 0, "a_ofiyat" & (Pol - 15)) * doviz_kuru(NULN(S, 0, "a_ofkurid" & (Pol - 15)), Tarih)
            Case 12, 13
                Dim Sql As String = "SELECT TOP 1 a_tutar, a_mik FROM " & KUL.tper & "stkhdet WHERE a_stok_id = @p0 AND a_gc = @p1 AND a_tarih <= @p2"
                Dim CariId As Long = 0
                ' With a customer code, the customer's id is added as a filter; an unknown code
                ' gives id 0 and so matches only movements with a_cari_id 0. Without a code,
                ' CariId is still bound as @p3 but not referenced.
                If CariKod <> "" Then
                    CariId = NULN(P_TABLO("SELECT a_id FROM " & KUL.tfrm & "cari WHERE a_kod = @p0", CariKod), 0, "a_id")
                    Sql &= " AND a_cari_id = @p3"
                End If
                Dim T As DataTable = P_TABLO(Sql & " ORDER BY a_tarih DESC, a_id DESC", NULN(S, 0, "a_id"), IIf(Pol = 12, "C", "G"), P_TARIH(Tarih), CariId)
                ' The price is the latest movement's a_tutar over its quantity; no movement or a
                ' zero quantity gives 0.
                If NULD(T, 0, "a_mik") = 0 Then Return 0
                Return NULD(T, 0, "a_tutar") / NULD(T, 0, "a_mik")
        End Select
        Return 0
    End Function

    ''' <summary>Price of the stock on a price list ("S" sales, "A" purchase), in local money.</summary>
    Public Function FIYAT_BUL_Liste(ByVal ListeId As Long, ByVal StokId As Long, ByVal AlisSatis As String) As Double
        ' Any AlisSatis other than A reads the sales columns. The rate is today's (TTAR.b), not a
        ' document date. No list row gives 0, because a missing currency reads as id 0 with rate
        ' 1.
        Dim Y As String = IIf(AlisSatis = "A", "a", "s")
        Dim T As DataTable = P_TABLO("SELECT a_" & Y & "fiyat AS f, a_" & Y & "doviz AS d FROM " & KUL.tfrm & "flisted WHERE a_fid = @p0 AND a_sid = @p1", ListeId, StokId)
        Return NULD(T, 0, "f") * doviz_kuru(NULN(T, 0, "d"), TTAR.b)
    End Function
#End Region

End Module
