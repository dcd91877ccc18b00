''' <summary>
''' Holds one row of the yazar table (id, code, name) and reads or writes it with concatenated SQL
''' text. The usual path is to fill Yazar_Kodu and Yazar_Adi, then call Kart_Ekle. The other path is
''' to load a row with Kart_Bul_Id, Kart_Bul_Kod or Kart_Bul_Ad, change it, and call Kart_Guncelle.
''' Inside this class, only Kart_Ekle, Kart_Doldur and KART_Temizle write a_id. Insert and update
''' failures leave their reason in Hata_Text rather than raising.
''' </summary>
Public Class X_Yazar

    ''' <summary>
    ''' While this is 0, Kart_Guncelle stops before running any query.
    ''' </summary>
    Friend a_id As Int64 = 0         'ID	NUMERIC(18, 0) 
    Friend a_kod As String = ""         'Kodu	NCHAR(30)	
    Friend a_adi As String = ""         'Adı	NCHAR(100)

    ''' <summary>
    ''' It is assigned only on failure and never reset here.
    ''' </summary>
    Public Hata_Text As String = ""

    ReadOnly Property Yazar_ID() As Int64
        Get
            Return a_id
        End Get
    End Property

    Property Yazar_Kodu() As String
        Get
            Return a_kod
        End Get
        Set(ByVal Value As String)
            ' The value is cut to 30 characters and apostrophes become "´", so "D'Arcy" is stored
            ' as "D´Arcy".
            a_kod = Mid(Value, 1, 30).Replace("'", "´")
        End Set
    End Property

    Property Yazar_Adi() As String
        Get
            Return a_adi
        End Get
        Set(ByVal Value As String)
            ' Same normalisation, with a 100-character limit.
            a_adi = Mid(Value, 1, 100).Replace("'", "´")
        End Set
    End Property

    ''' <summary>
    ''' Success returns the new id; each failure returns 0. Checks run in order: empty code, empty
    ''' name, duplicate code, duplicate name.
    ''' </summary>
    Function Kart_Ekle() As Int32
        Dim TSQL As String
        Dim DT As New DataTable

        If a_kod = "" Then
            Hata_Text = "Kod boş bırakılamaz."
            Return 0
        End If
        If a_adi = "" Then
            Hata_Text = "Ad boş bırakılamaz."
            Return 0
        End If

        TSQL = ""
        TSQL = "SELECT a_id, a_kod, a_adi"
        TSQL = TSQL & " FROM " & KUL.tfrm & "yazar"
        TSQL = TSQL & " WHERE a_kod = N'" & Replace(a_kod, "'", "''") & "'"
        DT = SQL_TABLO(TSQL, "T", False, False, False)
        If DT.Rows.Count <> 0 Then
            Hata_Text = "Kod Tekrarı"
            Return 0
        End If

        TSQL = ""
        TSQL = "SELECT a_id, a_kod, a_adi"
        TSQL = TSQL & " FROM " & KUL.tfrm & "yazar"
        TSQL = TSQL & " WHERE a_adi = N'" & Replace(a_adi, "'", "''") & "'"
        DT = SQL_TABLO(TSQL, "T", False, False, False)
        If DT.Rows.Count <> 0 Then
            Hata_Text = "Ad Tekrarı"
            Return 0
        End If

        ' This is assigned to a_id before the INSERT runs, so a failed insert still leaves it set.
        a_id = TSAY.MAX_YAZAR(1)

        ' For code "-1" the code becomes "YAZ-" plus the id, e.g. "YAZ-7". Uniqueness was checked
        ' for "-1" only.
        If a_kod = "-1" Then
            a_kod = "YAZ-" & a_id
        End If

        TSQL = "INSERT INTO " & KUL.tfrm & "yazar"
        TSQL = TSQL & " (a_id, a_kod, a_adi )"
        TSQL = TSQL & " VALUES ("
        TSQL = TSQL & "   " & a_id & " ,"
        TSQL = TSQL & " N'" & Replace(a_kod, "'", "''") & "' ,"
        TSQL = TSQL & " N'" & Replace(a_adi, "'", "''") & "' "
        TSQL = TSQL & " )"
        If SQL_KOS(TSQL, True) = True Then
            Return a_id
        End If

        Hata_Text = "Kayıt Eklenemedi"
        Return 0

    End Function

    ''' <summary>
    ''' Only the column fields reset; Hata_Text keeps its value.
    ''' </summary>
    Sub KART_Temizle()

        a_id = 0         'ID	NUMERIC(18, 0) 
        a_kod = ""         'Kodu	NCHAR(30)	
        a_adi = ""         'Adı	NCHAR(100)

    End Sub

    ''' <summary>
    ''' The caller learns of a failure only by reading Hata_Text.
    ''' </summary>
    Sub Kart_Guncelle()
        Dim TSQL As String
        Dim DT As New DataTable

        If a_id = 0 Then
            Hata_Text = "Güncellenecek Yazar bulunamadı."
            Exit Sub
        End If

        ' Excluding the current id lets a record keep its own code and name unchanged.
        TSQL = ""
        TSQL = "SELECT a_id, a_kod"
        TSQL = TSQL & " FROM " & KUL.tfrm & "yazar"
        TSQL = TSQL & " WHERE a_id <> " & a_id & " AND a_kod = N'" & Replace(a_kod, "'", "''") & "'"
        DT = SQL_TABLO(TSQL, "T", False, False, False)
        If DT.Rows.Count <> 0 Then
            Hata_Text = "Kod tekrarı "
            Exit Sub
        End If

        TSQL = ""
        TSQL = "SELECT a_id, a_adi"
        TSQL = TSQL & " FROM " & KUL.tfrm & "yazar"
        TSQL = TSQL & " WHERE a_id <> " & a_id & " AND a_adi = N'" & Replace(a_adi, "'", "''") & "'"
        DT = SQL_TABLO(TSQL, "T", False, False, False)
        If DT.Rows.Count <> 0 Then
            Hata_Text = "Ad tekrarı "
            Exit Sub
        End If

        TSQL = ""
        TSQL = "UPDATE " & KUL.tfrm & "yazar"
        TSQL = TSQL & "  SET "
        TSQL = TSQL & " a_kod      = N'" & Replace(a_kod, "'", "''") & "' ,"
        TSQL = TSQL & " a_adi      = N'" & Replace(a_adi, "'", "''") & "' "
        TSQL = TSQL & " WHERE a_id = " & a_id & ""

        If SQL_KOS(TSQL, True) = False Then
            Hata_Text = "Kayıt Güncellenemedi"
        End If

    End Sub

    ''' <summary>
    ''' Only the first row of DT is read, and every caller here checks that DT has rows first.
    ''' </summary>
    Sub Kart_Doldur(ByVal DT As DataTable, ByVal Nerede As String)

        KART_Temizle()

        a_id = NULN(DT, 0, "a_id")        'ID	NUMERIC(18, 0) 
        a_kod = NULA(DT, 0, "a_kod")      'Kodu	NCHAR(30)	
        a_adi = NULA(DT, 0, "a_adi")      'Adı	NCHAR(100)

    End Sub

    ''' <summary>
    ''' When nothing matches, the fields are cleared and False is returned, so no earlier record
    ''' survives.
    ''' </summary>
    Function Kart_Bul_Id(ByRef id As Int64) As Boolean
        Dim DT As New DataTable
        Dim SSQL As String = ""

        SSQL = "SELECT a_id, a_kod, a_adi" & _
            " FROM " & KUL.tfrm & "yazar" & _
            " WHERE a_id = " & id & " "

        DT = SQL_TABLO(B_SQL, SSQL, "VERI", False, False, False)

        If DT.Rows.Count <> 0 Then
            Kart_Doldur(DT, "a_id")
            Return True
        Else
            KART_Temizle()
            Return False
        End If

    End Function

    Function Kart_Bul_Kod(ByRef kod As String) As Boolean
        Dim DT As New DataTable
        Dim SSQL As String = ""

        SSQL = "SELECT a_id, a_kod, a_adi" & _
            " FROM " & KUL.tfrm & "yazar" & _
            " WHERE a_kod = N'" & Replace(kod, "'", "''") & "' "

        DT = SQL_TABLO(B_SQL, SSQL, "VERI", False, False, False)

        If DT.Rows.Count <> 0 Then
            Kart_Doldur(DT, "a_kod")
            Return True
        Else
            KART_Temizle()
            Return False
        End If

    End Function

    ''' <summary>
    ''' adi is compared exactly as passed, with no truncation or apostrophe swap.
    ''' </summary>
    Function Kart_Bul_Ad(ByRef adi As String) As Boolean
        Dim DT As New DataTable
        Dim SSQL As String = ""

        SSQL = "SELECT a_id, a_kod, a_adi" & _
             " FROM " & KUL.tfrm & "yazar" & _
             " WHERE a_adi = N'" & Replace(adi, "'", "''") & "' "

        DT = SQL_TABLO(B_SQL, SSQL, "VERI", False, False, False)

        If DT.Rows.Count <> 0 Then
            Kart_Doldur(DT, "a_adi")
            Return True
        Else
            KART_Temizle()
            Return False
        End If

    End Function

End Class
