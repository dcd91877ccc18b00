' Fills eight display controls with the code and name of the user who created a record and of the
' user who last changed it, plus a date and time for each, for whatever table name the caller
' passes. Each of the five public routines blanks the controls, builds a SELECT on that table
' joined twice to tbl_user (once on a_cuser, once on a_muser), runs it through SQL_TABLO and
' copies the first row's values in. The routines differ in join type, in whether a_tur is also
' matched, and in whether the time text comes from separate time columns or is cut from the date
' columns. No routine depends on another.
Imports System.Windows.Forms
Imports System.Data
Imports lannolix.bririrex
Imports DevExpress.XtraEditors

Public Class A_INFO
    ''' <summary>
    ''' xtbl must name a table with a_id, a_cuser, a_cdate, a_ctime, a_muser, a_mdate and a_mtime
    ''' columns, because the name is concatenated into the select list, FROM and WHERE clauses; id
    ''' is appended as a number.
    ''' </summary>
    Sub Kart_Bilgi(ByVal xtbl As String, ByVal id As Long)
        Dim SQL As String = ""
        Dim dtx As New DataTable
        ' Blanking all eight controls first means that when the query returns no row, the form
        ' shows empty fields rather than values left over from an earlier call.
        CKOD.Text = "" : CAD.Text = "" : CTAR.Text = "" : CSAAT.Text = ""
        MKOD.Text = "" : MAD.Text = "" : MTAR.Text = "" : MSAAT.Text = ""
        SQL = "SELECT  " & xtbl & ".a_id, " & xtbl & ".a_cuser, "
        SQL += xtbl & ".a_cdate, " & xtbl & ".a_ctime, "
        SQL += xtbl & ".a_muser, " & xtbl & ".a_mdate, "
        SQL += " " & xtbl & ".a_mtime, tbl_user.a_kod AS ca_kod, tbl_user.a_adi AS ca_ad, "
        SQL += "tbl_user_1.a_kod AS ma_kod, tbl_user_1.a_adi AS ma_ad"
        ' Both joins are INNER, so a record whose a_cuser or a_muser has no matching tbl_user.a_id
        ' returns no row and the fields stay blank. tbl_user is joined a second time as
        ' tbl_user_1, so creator and modifier columns come out separately under the ca_ and ma_
        ' aliases.
        SQL += " FROM  " & xtbl & " INNER JOIN"
        SQL += " tbl_user ON " & xtbl & ".a_cuser = tbl_user.a_id INNER JOIN"
        SQL += " tbl_user tbl_user_1 ON " & xtbl & ".a_muser = tbl_user_1.a_id"
        SQL += " WHERE(" & xtbl & ".a_id = " & id & ")"
        dtx = SQL_TABLO(SQL, "T", False, False, False)
        If dtx.Rows.Count = 0 Then Exit Sub
        ' Only row 0 is read; any further rows returned for the id are ignored.
        CKOD.Text = Trim(NULA(dtx, 0, "ca_kod"))
        CAD.Text = Trim(NULA(dtx, 0, "ca_ad"))
        CTAR.Text = TTAR.KTAR(Trim(NULA(dtx, 0, "a_cdate")))
        ' Mid keeps up to 10 characters starting at the 11th (1-based), so a 19-character value
        ' yields its characters 11 to 19, and a value shorter than 11 characters yields an empty
        ' string.
        CSAAT.Text = Mid(NULA(dtx, 0, "a_ctime"), 11, 10)
        MKOD.Text = Trim(NULA(dtx, 0, "ma_kod"))
        MAD.Text = Trim(NULA(dtx, 0, "ma_ad"))
        MTAR.Text = TTAR.KTAR(Trim(NULA(dtx, 0, "a_mdate")))
        MSAAT.Text = Mid(Trim(NULA(dtx, 0, "a_mtime")), 11, 10)
    End Sub
    ''' <summary>
    ''' The match needs both a_tur = tur and a_id = id. The LEFT OUTER joins still return the record
    ''' when either user id has no tbl_user row, and that user's code and name columns are then null
    ''' in the result.
    ''' </summary>
    Sub Hareket_Bilgi(ByVal xtbl As String, ByVal tur As Long, ByVal id As Long)
        Dim SQL As String = ""
        Dim dtx As New DataTable
        CKOD.Text = "" : CAD.Text = "" : CTAR.Text = "" : CSAAT.Text = ""
        MKOD.Text = "" : MAD.Text = "" : MTAR.Text = "" : MSAAT.Text = ""
        SQL = "SELECT  " & xtbl & ".a_tur, " & xtbl & ".a_id, " & xtbl & ".a_cuser, "
        SQL += xtbl & ".a_cdate, " & xtbl & ".a_ctime, " & xtbl & ".a_muser, " & xtbl & ".a_mdate, "
        SQL += " " & xtbl & ".a_mtime, tbl_user.a_kod AS ca_kod, tbl_user.a_adi AS ca_ad, tbl_user_1.a_kod AS ma_kod, tbl_user_1.a_adi AS ma_ad"
        SQL += " FROM  " & xtbl & " "
        SQL += " LEFT OUTER JOIN tbl_user ON " & xtbl & ".a_cuser = tbl_user.a_id "
        SQL += " LEFT OUTER JOIN tbl_user tbl_user_1 ON " & xtbl & ".a_muser = tbl_user_1.a_id"
        SQL += " WHERE (" & xtbl & ".a_tur = " & tur & ") And (" & xtbl & ".a_id = " & id & ")"

        dtx = SQL_TABLO(SQL, "T", False, False, False)
        If dtx.Rows.Count = 0 Then Exit Sub
        CKOD.Text = NULA(dtx, 0, "ca_kod")
        CAD.Text = NULA(dtx, 0, "ca_ad")
        CTAR.Text = TTAR.KTAR(NULA(dtx, 0, "a_cdate"))
        ' Values here are used without Trim, so any padding stored in the text reaches the
        ' controls.
        CSAAT.Text = Mid(NULA(dtx, 0, "a_ctime").ToString, 11, 10)
        MKOD.Text = NULA(dtx, 0, "ma_kod")
        MAD.Text = NULA(dtx, 0, "ma_ad")
        MTAR.Text = TTAR.KTAR(NULA(dtx, 0, "a_mdate"))
        MSAAT.Text = Mid(NULA(dtx, 0, "a_mtime"), 11, 10)

    End Sub
    ''' <summary>
    ''' Builds the same outer-joined query as Hareket_Bilgi, but the WHERE clause tests only a_id.
    ''' </summary>
    Sub Hareket_Bilgi2(ByVal xtbl As String, ByVal tur As Long, ByVal id As Long)
        Dim SQL As String = ""
        Dim dtx As New DataTable
        CKOD.Text = "" : CAD.Text = "" : CTAR.Text = "" : CSAAT.Text = ""
        MKOD.Text = "" : MAD.Text = "" : MTAR.Text = "" : MSAAT.Text = ""
        SQL = "SELECT  " & xtbl & ".a_id, " & xtbl & ".a_cuser, "
        SQL += xtbl & ".a_cdate, " & xtbl & ".a_ctime, " & xtbl & ".a_muser, " & xtbl & ".a_mdate, "
        SQL += " " & xtbl & ".a_mtime, tbl_user.a_kod AS ca_kod, tbl_user.a_adi AS ca_ad, tbl_user_1.a_kod AS ma_kod, tbl_user_1.a_adi AS ma_ad"
        SQL += " FROM  " & xtbl & " "
        SQL += " LEFT OUTER JOIN tbl_user ON " & xtbl & ".a_cuser = tbl_user.a_id "
        SQL += " LEFT OUTER JOIN tbl_user tbl_user_1 ON " & xtbl & ".a_muser = tbl_user_1.a_id"
        SQL += " WHERE  (" & xtbl & ".a_id = " & id & ")"
        dtx = SQL_TABLO(SQL, "T", False, False, False)
        If dtx.Rows.Count = 0 Then Exit Sub
        CKOD.Text = NULA(dtx, 0, "ca_kod")
        CAD.Text = NULA(dtx, 0, "ca_ad")
        CTAR.Text = TTAR.KTAR(NULA(dtx, 0, "a_cdate"))
        CSAAT.Text = Mid(NULA(dtx, 0, "a_ctime").ToString, 11, 10)
        MKOD.Text = NULA(dtx, 0, "ma_kod")
        MAD.Text = NULA(dtx, 0, "ma_ad")
        MTAR.Text = TTAR.KTAR(NULA(dtx, 0, "a_mdate"))
        MSAAT.Text = Mid(NULA(dtx, 0, "a_mtime"), 11, 10)

    End Sub
    ''' <summary>
    ''' Does the same inner-joined lookup as Kart_Bilgi for tables that have no separate time
    ''' columns; only a_cdate and a_mdate are selected.
    ''' </summary>
    Sub Kart_Bilgi2(ByVal xtbl As String, ByVal id As Long)
        Dim SQL As String = ""
        Dim dtx As New DataTable
        CKOD.Text = "" : CAD.Text = "" : CTAR.Text = "" : CSAAT.Text = ""
        MKOD.Text = "" : MAD.Text = "" : MTAR.Text = "" : MSAAT.Text = ""
        SQL = "SELECT  " & xtbl & ".a_id, " & xtbl & ".a_cuser, "
        SQL += xtbl & ".a_cdate, "
        SQL += xtbl & ".a_muser, " & xtbl & ".a_mdate, "
        SQL += " tbl_user.a_kod AS ca_kod, tbl_user.a_adi AS ca_ad, "
        SQL += "tbl_user_1.a_kod AS ma_kod, tbl_user_1.a_adi AS ma_ad"
        SQL += " FROM  " & xtbl & " INNER JOIN"
        SQL += " tbl_user ON " & xtbl & ".a_cuser = tbl_user.a_id INNER JOIN"
        SQL += " tbl_user tbl_user_1 ON " & xtbl & ".a_muser = tbl_user_1.a_id"
        SQL += " WHERE(" & xtbl & ".a_id = " & id & ")"
        dtx = SQL_TABLO(SQL, "T", False, False, False)
        If dtx.Rows.Count = 0 Then Exit Sub
        CKOD.Text = Trim(NULA(dtx, 0, "ca_kod"))
        CAD.Text = Trim(NULA(dtx, 0, "ca_ad"))
        CTAR.Text = TTAR.KTAR(Trim(NULA(dtx, 0, "a_cdate")))
        ' The time text is cut from the date column itself (characters 11 to 20), so it shows
        ' something only when that column's text is longer than 10 characters.
        CSAAT.Text = Mid(NULA(dtx, 0, "a_cdate"), 11, 10)
        MKOD.Text = Trim(NULA(dtx, 0, "ma_kod"))
        MAD.Text = Trim(NULA(dtx, 0, "ma_ad"))
        MTAR.Text = TTAR.KTAR(Trim(NULA(dtx, 0, "a_mdate")))
        MSAAT.Text = Mid(Trim(NULA(dtx, 0, "a_mdate")), 11, 10)
    End Sub
    ''' <summary>
    ''' Outer-joined like Hareket_Bilgi but matched on a_id alone, with times taken from the date
    ''' columns as in Kart_Bilgi2. a_tur is selected but not filtered on.
    ''' </summary>
    Sub Hareket_Bilgi3(ByVal xtbl As String, ByVal id As Long)
        Dim SQL As String = ""
        Dim dtx As New DataTable
        CKOD.Text = "" : CAD.Text = "" : CTAR.Text = "" : CSAAT.Text = ""
        MKOD.Text = "" : MAD.Text = "" : MTAR.Text = "" : MSAAT.Text = ""
        SQL = "SELECT  " & xtbl & ".a_tur, " & xtbl & ".a_id, " & xtbl & ".a_cuser, "
        SQL += xtbl & ".a_cdate, " & xtbl & ".a_muser, " & xtbl & ".a_mdate, "
        SQL += "  tbl_user.a_kod AS ca_kod, tbl_user.a_adi AS ca_ad, tbl_user_1.a_kod AS ma_kod, tbl_user_1.a_adi AS ma_ad"
        SQL += " FROM  " & xtbl & " "
        SQL += " LEFT OUTER JOIN tbl_user ON " & xtbl & ".a_cuser = tbl_user.a_id "
        SQL += " LEFT OUTER JOIN tbl_user tbl_user_1 ON " & xtbl & ".a_muser = tbl_user_1.a_id"
        SQL += " WHERE(" & xtbl & ".a_id = " & id & ")"

        dtx = SQL_TABLO(SQL, "T", False, False, False)
        If dtx.Rows.Count = 0 Then Exit Sub
        CKOD.Text = NULA(dtx, 0, "ca_kod")
        CAD.Text = NULA(dtx, 0, "ca_ad")
        CTAR.Text = TTAR.KTAR(NULA(dtx, 0, "a_cdate"))
        CSAAT.Text = Mid(NULA(dtx, 0, "a_cdate").ToString, 11, 10)
        MKOD.Text = NULA(dtx, 0, "ma_kod")
        MAD.Text = NULA(dtx, 0, "ma_ad")
        MTAR.Text = TTAR.KTAR(NULA(dtx, 0, "a_mdate"))
        MSAAT.Text = Mid(NULA(dtx, 0, "a_mdate"), 11, 10)

    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Disposing closes the form and releases its controls, so this instance cannot be shown
        ' again afterwards.
        Me.Dispose()
    End Sub

    Private Sub A_INFO_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Lisan_Yukle("T-SET", Me)
    End Sub
End Class
