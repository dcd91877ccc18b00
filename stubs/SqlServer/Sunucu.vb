' Stands in for Microsoft SQL Server; not part of the product.
' A TDS listener on loopback that keeps one SQLite database per Initial Catalog in a data folder.
' Procedural T-SQL is not rebuilt: triggers and procedures are recorded, not run; a stored procedure whose body is
' one SELECT runs that SELECT when called, any other answers 2812.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports System.Threading
Imports Mono.Data.Sqlite

Public Class Sunucu
    Dim Dinleyici As TcpListener
    Dim Klasor As String
    Dim Betikler As New Dictionary(Of String, List(Of String))(StringComparer.OrdinalIgnoreCase)
    Dim _Port As Integer

    Public Sub New(ByVal Port As Integer, ByVal VeriKlasoru As String)
        Klasor = VeriKlasoru
        If Port = 0 Then
            Dim L As New TcpListener(IPAddress.Loopback, 0)
            L.Start() : Port = CType(L.LocalEndpoint, IPEndPoint).Port : L.Stop()
        End If
        _Port = Port
        Islev_Kaydet()
    End Sub

    Public ReadOnly Property Port As Integer
        Get
            Return _Port
        End Get
    End Property

    Public Function Baglanti(ByVal Veritabani As String) As String
        Return "Data Source=127.0.0.1," & _Port & ";Integrated Security=False;Initial Catalog=" & Veritabani & ";User ID=sa;Password=x"
    End Function

    Public Sub Betik_Ekle(ByVal Veritabani As String, ByVal Dosya As String)
        If Not Betikler.ContainsKey(Veritabani) Then Betikler(Veritabani) = New List(Of String)
        Betikler(Veritabani).Add(Path.GetFullPath(Dosya))
    End Sub

    Public Sub Baslat()
        Directory.CreateDirectory(Klasor)
        Dinleyici = New TcpListener(IPAddress.Loopback, _Port)
        Dinleyici.Start()
        Dim T As New Thread(Sub()
                                Try
                                    Do
                                        Dim S = Dinleyici.AcceptTcpClient()
                                        S.NoDelay = True
                                        Dim O As New Oturum(Me)
                                        Dim OT As New Thread(Sub() O.Calis(S))
                                        OT.IsBackground = True : OT.Start()
                                    Loop
                                Catch ex As SocketException
                                Catch ex As ObjectDisposedException
                                End Try
                            End Sub)
        T.IsBackground = True : T.Start()
    End Sub

    ''' Opens a database; a new one is created and gets its scripts first.
    Friend Function Veritabani_Ac(ByVal Ad As String) As SqliteConnection
        SyncLock Betikler
            Dim Yol = Path.Combine(Klasor, Ad & ".db"), Yeni = Not File.Exists(Yol) OrElse New FileInfo(Yol).Length = 0
            Dim B As New SqliteConnection("Data Source=" & Yol & ";Journal Mode=WAL")
            B.Open()
            If Yeni Then
                Using K = B.CreateCommand()
                    K.CommandText = "CREATE TABLE __nesne (ad TEXT PRIMARY KEY COLLATE NOCASE, tur TEXT, metin TEXT)"
                    K.ExecuteNonQuery()
                End Using
                If Betikler.ContainsKey(Ad) Then
                    Dim O As New Oturum(Me) With {.Vt = B}
                    For Each Dosya In Betikler(Ad)
                        For Each Parti In Regex.Split(File.ReadAllText(Dosya), "^\s*GO\s*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
                            Dim Y As New TdsYazici
                            If Not O.Toplu(Parcala(Parti), Y, Nothing, False) Then Console.Error.WriteLine(Dosya & ": " & O.Son_Hata)
                        Next
                    Next
                End If
            End If
            Return B
        End SyncLock
    End Function
End Class

Friend Class Oturum
    Public Vt As SqliteConnection
    Public Son_Hata As String
    Dim Sunucu As Sunucu

    Public Sub New(ByVal Sunucu As Sunucu)
        Me.Sunucu = Sunucu
    End Sub

    Public Sub Calis(ByVal S As TcpClient)
        Try
            Dim Ak = S.GetStream(), Tip As Integer
            Do
                Dim V = Paket_Oku(Ak, Tip)
                If V Is Nothing Then Exit Do
                Dim Y As New TdsYazici
                Select Case Tip
                    Case &H12
                        Paket_Yaz(Ak, On_Giris) : Continue Do
                    Case &H10
                        ' Only the database name is read from the login packet, so any user name
                        ' and password are accepted here; SQL Server checks the credentials and
                        ' refuses a bad login with error 18456.
                        Dim O As New TdsOkuyucu(V, 68), i = O.Kisa(), n = O.Kisa()
                        O.i = i
                        Dim Ad = If(n = 0, "master", O.Metin(n))
                        ' An Initial Catalog that has no file yet is created on the spot (and gets
                        ' its scripts), where SQL Server refuses a login to a database that does
                        ' not exist.
                        Vt = Sunucu.Veritabani_Ac(Ad)
                        Y.Giris_Onayi(Ad)
                    Case 1
                        Dim i = BitConverter.ToInt32(V, 0)
                        Toplu(Parcala(Text.Encoding.Unicode.GetString(V, i, V.Length - i)), Y, Nothing, False)
                    Case 3
                        Rpc(V, Y)
                        Paket_Yaz(Ak, Y.B.ToArray) : Continue Do
                    Case 6
                        Y.Bitti(&HFD, &H20, 0, 0)
                End Select
                Paket_Yaz(Ak, Y.Son)
            Loop
        Catch ex As IOException
        Catch ex As ObjectDisposedException
        Catch ex As Exception
            Console.Error.WriteLine(ex.ToString)
        Finally
            S.Close()
            If Vt IsNot Nothing Then Vt.Dispose()
        End Try
    End Sub

    ''' An RPC request: sp_executesql or a stored procedure.
    Sub Rpc(ByVal V() As Byte, ByVal Y As TdsYazici)
        Dim O As New TdsOkuyucu(V, BitConverter.ToInt32(V, 0)), n = O.Kisa(), Ad As String
        Ad = If(n = &HFFFF, If(O.Kisa() = 10, "sp_executesql", "?"), O.Metin(n))
        O.Kisa()
        Dim Dg As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase), Sira As New List(Of Object)
        Try
            Do While O.i < V.Length AndAlso V(O.i) <> &H80 AndAlso V(O.i) <> &HFF
                Dim P = O.Metin(O.Bayt())
                O.Bayt()
                Dim D = Hazirla(O.Deger())
                Sira.Add(D)
                If P <> "" Then Dg(P) = D
            Loop
            If Ad.ToLowerInvariant = "sp_executesql" Then
                If Not Toplu(Parcala(CStr(Sira(0))), Y, Dg, True) Then Throw New TsqlHata(0, "", -1)
            Else
                Yordam(Ad, Dg, Y)
            End If
        Catch E As Exception
            Dim H = If(TryCast(E, TsqlHata), New TsqlHata(50000, E.Message))
            If H.Sinif >= 0 Then Y.Hata(H.No, H.Sinif, H.Message)
            Y.Bitti(&HFE, 2, 0, 0)
            Exit Sub
        End Try
        ' The return status is always 0 and the parameter status byte is never used, so no output
        ' parameter comes back; SQL Server sends the value set by RETURN and a value token for
        ' each output parameter.
        Y.Bayt(&H79) : Y.Tam(0)
        Y.Bitti(&HFE, 0, 0, 0)
    End Sub

    ''' A stored procedure whose body is one SELECT runs it with the parameters sent, declared defaults for the rest.
    Sub Yordam(ByVal Ad As String, ByVal Gelen As Dictionary(Of String, Object), ByVal Y As TdsYazici)
        Dim Metin As Object
        Using K = Vt.CreateCommand()
            K.CommandText = "SELECT metin FROM __nesne WHERE ad = @ad AND tur = 'PROCEDURE'"
            K.Parameters.AddWithValue("@ad", Ad)
            Metin = K.ExecuteScalar()
        End Using
        Dim T = Parcala(If(TryCast(Metin, String), "")), a = T.FindIndex(Function(P) P.Ad = "AS")
        Dim Govde = If(a < 0, New List(Of Parca), T.GetRange(a + 1, T.Count - a - 1))
        If Govde.Count = 0 OrElse Govde(0).Ad <> "SELECT" OrElse Bol(Govde).Count <> 1 Then Throw New TsqlHata(2812, "Could not find stored procedure '" & Ad & "'.")
        Dim Dg As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase), Bildirim As New List(Of List(Of Parca))
        For j = 2 To a - 1
            If T(j).Metin.StartsWith("@") Then Bildirim.Add(New List(Of Parca))
            If Bildirim.Count > 0 AndAlso T(j).Metin <> "," Then Bildirim.Last.Add(T(j))
        Next
        For Each B In Bildirim
            Dim P = B(0).Metin, e = B.FindIndex(Function(X) X.Metin = "=")
            If Gelen.ContainsKey(P) Then
                Dg(P) = Gelen(P)
            ElseIf e > 0 Then
                Dg(P) = Deger("SELECT " & Cevir(B.GetRange(e + 1, B.Count - e - 1)), Dg)
            Else
                Throw New TsqlHata(201, "Procedure or function '" & Ad & "' expects parameter '" & P & "', which was not supplied.")
            End If
        Next
        For Each P In Gelen.Keys
            If Not Dg.ContainsKey(P) Then Throw New TsqlHata(8145, P & " is not a parameter for procedure " & Ad & ".")
        Next
        If Not Toplu(Govde, Y, Dg, True) Then Throw New TsqlHata(0, "", -1)
    End Sub

    Function Hazirla(ByVal D As Object) As Object
        If TypeOf D Is DateTime Then Return Tarih_Yaz(CDate(D))
        Return D
    End Function

    ''' Runs a batch; writes its results and, on the first error, the error. Ic: inside an RPC.
    Public Function Toplu(ByVal T As List(Of Parca), ByVal Y As TdsYazici, ByVal Dg As Dictionary(Of String, Object), ByVal Ic As Boolean) As Boolean
        If Dg Is Nothing Then Dg = New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Dim Bitis = If(Ic, &HFF, &HFD)
        Try
            ' The batch stops at the first error of any kind, while SQL Server, with XACT_ABORT
            ' off, goes on after statement-level errors such as a duplicate key.
            For Each K In Bol(T)
                Komut(K, Y, Dg, Bitis)
            Next
            Return True
        Catch E As Exception
            Dim H = If(TryCast(E, TsqlHata), New TsqlHata(50000, E.Message))
            Son_Hata = H.Message
            If H.Sinif < 0 Then Return False
            Y.Hata(H.No, H.Sinif, H.Message)
            Y.Bitti(Bitis, 2, 0, 0)
            Return False
        End Try
    End Function

    Sub Komut(ByVal T As List(Of Parca), ByVal Y As TdsYazici, ByVal Dg As Dictionary(Of String, Object), ByVal Bitis As Integer)
        Dim A0 = T(0).Ad, A1 = If(T.Count > 1, T(1).Ad, "")
        Select Case A0
            Case "DECLARE"
                Dim i = 1
                Do While i < T.Count
                    Dim Ad = T(i).Metin, j = i + 1, D = 0
                    If T(j).Ad = "TABLE" Then Throw New TsqlHata(50000, "Table variables are not run by the stand-in.")
                    Do While j < T.Count AndAlso Not (D = 0 AndAlso (T(j).Metin = "," OrElse T(j).Metin = "="))
                        D += If(T(j).Metin = "(", 1, If(T(j).Metin = ")", -1, 0)) : j += 1
                    Loop
                    Dg(Ad) = Nothing
                    If j < T.Count AndAlso T(j).Metin = "=" Then
                        Dim k = j + 1
                        Do While k < T.Count AndAlso Not (D = 0 AndAlso T(k).Metin = ",")
                            D += If(T(k).Metin = "(", 1, If(T(k).Metin = ")", -1, 0)) : k += 1
                        Loop
                        Dg(Ad) = Deger("SELECT " & Cevir(T.GetRange(j + 1, k - j - 1)), Dg)
                        j = k
                    End If
                    i = j + 1
                Loop
            Case "SET"
                ' Only assignment to a variable is handled, so a SET option such as NOCOUNT ON
                ' changes nothing and row counts are still sent; SQL Server stops sending them
                ' after NOCOUNT ON.
                If A1.StartsWith("@") AndAlso T.Count > 3 AndAlso T(2).Metin = "=" Then
                    If Not Dg.ContainsKey(A1) Then Throw New TsqlHata(137, "Must declare the scalar variable """ & T(1).Metin & """.", 15)
                    Dg(A1) = Deger("SELECT " & Cevir(T.GetRange(3, T.Count - 3)), Dg)
                End If
            ' These statements are accepted and do nothing: USE keeps the current database, BEGIN,
            ' COMMIT and ROLLBACK neither open nor end a transaction, and PRINT sends no message,
            ' unlike SQL Server.
            Case "USE", "BEGIN", "COMMIT", "ROLLBACK", "PRINT"
            Case Else
                ' A user-defined function is only recorded too, so a query that calls it reaches
                ' SQLite, which does not know it, and fails with error 195; SQL Server runs the
                ' function.
                If (A0 = "CREATE" OrElse A0 = "DROP") AndAlso {"TRIGGER", "PROCEDURE", "PROC", "FUNCTION"}.Contains(A1) Then
                    Nesne(T, A0 = "CREATE")
                    Y.Bitti(Bitis, 0, 0, 0)
                    Exit Sub
                End If
                Using K = Sql_Komut(Cevir(T), Dg, T)
                    Try
                        Using R = K.ExecuteReader()
                            If R.FieldCount = 0 Then
                                Dim Sayili = {"INSERT", "UPDATE", "DELETE"}.Contains(A0)
                                Y.Bitti(Bitis, If(Sayili, &H10, 0), 0, If(Sayili, R.RecordsAffected, 0))
                            Else
                                Sonuc_Yaz(R, Y, Bitis)
                            End If
                        End Using
                    Catch E As SqliteException
                        Throw Hata_Cevir(E.Message.Split(ControlChars.Lf).Last.Trim, A0 = "DROP" AndAlso A1 = "TABLE")
                    End Try
                End Using
        End Select
    End Sub

    ''' CREATE/DROP of a trigger or procedure: recorded, not run.
    Sub Nesne(ByVal T As List(Of Parca), ByVal Yarat As Boolean)
        Dim i = 2
        If Not Yarat AndAlso T(i).Ad = "IF" Then i += 2
        If i + 2 < T.Count AndAlso T(i + 1).Metin = "." Then i += 2
        Dim Ad = T(i).Metin.Trim("["c, "]"c), Tur = If(T(1).Ad = "PROC", "PROCEDURE", T(1).Ad)
        Using K = Vt.CreateCommand()
            K.Parameters.AddWithValue("@ad", Ad)
            K.Parameters.AddWithValue("@tur", Tur)
            K.Parameters.AddWithValue("@metin", Birlestir(T))
            K.CommandText = If(Yarat, "INSERT OR IGNORE INTO __nesne (ad, tur, metin) VALUES (@ad, @tur, @metin)", "DELETE FROM __nesne WHERE ad = @ad AND tur = @tur")
            If K.ExecuteNonQuery() = 0 Then
                If Yarat Then Throw New TsqlHata(2714, "There is already an object named '" & Ad & "' in the database.")
                If T(2).Ad <> "IF" Then Throw New TsqlHata(3701, "Cannot drop the " & Tur.ToLowerInvariant & " '" & Birlestir(T.GetRange(2, i - 1)).Replace(" ", "").Replace("[", "").Replace("]", "") & "', because it does not exist or you do not have permission.", 11)
            End If
        End Using
    End Sub

    Function Sql_Komut(ByVal Sql As String, ByVal Dg As Dictionary(Of String, Object), ByVal T As List(Of Parca)) As SqliteCommand
        Dim K = Vt.CreateCommand()
        K.CommandText = Sql
        For Each P In T
            If P.Metin.StartsWith("@") AndAlso Not P.Metin.StartsWith("@@") AndAlso Not K.Parameters.Contains(P.Metin) Then
                If Dg Is Nothing OrElse Not Dg.ContainsKey(P.Metin) Then Throw New TsqlHata(137, "Must declare the scalar variable """ & P.Metin & """.", 15)
                K.Parameters.AddWithValue(P.Metin, Dg(P.Metin))
            End If
        Next
        Return K
    End Function

    Function Deger(ByVal Sql As String, ByVal Dg As Dictionary(Of String, Object)) As Object
        Using K = Sql_Komut(Sql, Dg, Parcala(Sql))
            Try
                Dim V = K.ExecuteScalar()
                Return If(IsDBNull(V), Nothing, V)
            Catch E As SqliteException
                Throw Hata_Cevir(E.Message.Split(ControlChars.Lf).Last.Trim, False)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Any SQLite UNIQUE failure, including one on a unique index, becomes 2627 with a PRIMARY KEY
    ''' text and no constraint name; SQL Server names the constraint, gives a UNIQUE KEY text for
    ''' unique constraints and uses 2601 for unique indexes.
    ''' </summary>
    Shared ReadOnly Hatalar(,) As String = {
        {"^no such table: (.*)$", "208", "Invalid object name '$1'."},
        {"^(?:no such column: |table \S+ has no column named )(.*)$", "207", "Invalid column name '$1'."},
        {"^ambiguous column name: (.*)$", "209", "Ambiguous column name '$1'."},
        {"^near ""(.*)"": syntax error$", "102", "Incorrect syntax near '$1'."},
        {"^table (.*) already exists$", "2714", "There is already an object named '$1' in the database."},
        {"^UNIQUE constraint failed: (\w*)\..*$", "2627", "Violation of PRIMARY KEY constraint. Cannot insert duplicate key in object 'dbo.$1'."},
        {"^Conversion failed .*$", "241", "$0"},
        {"^no such function: (.*)$", "195", "'$1' is not a recognized built-in function name."},
        {"^.* values for .* columns$|^table .* has .* columns but .* values were supplied$", "213", "Column name or number of supplied values does not match table definition."}}

    Function Hata_Cevir(ByVal Mesaj As String, ByVal Tablo_Dusur As Boolean) As TsqlHata
        If Tablo_Dusur AndAlso Mesaj.StartsWith("no such table: ") Then Return New TsqlHata(3701, "Cannot drop the table '" & Mesaj.Substring(15) & "', because it does not exist or you do not have permission.", 11)
        For k = 0 To Hatalar.GetLength(0) - 1
            If Regex.IsMatch(Mesaj, Hatalar(k, 0)) Then Return New TsqlHata(CInt(Hatalar(k, 1)), Regex.Replace(Mesaj, Hatalar(k, 0), Hatalar(k, 2)), If(Hatalar(k, 1) = "102", 15, 16))
        Next
        Return New TsqlHata(50000, Mesaj)
    End Function

    ''' A result set: the column's declared type decides its TDS type, or else the values do.
    Sub Sonuc_Yaz(ByVal R As SqliteDataReader, ByVal Y As TdsYazici, ByVal Bitis As Integer)
        Dim n = R.FieldCount, Adlar As New List(Of String), Tipler(n - 1) As Char, Satirlar As New List(Of Object())
        For k = 0 To n - 1
            Dim Ad = R.GetName(k), Tip = R.GetDataTypeName(k).ToUpperInvariant
            Adlar.Add(If(Regex.IsMatch(Ad, "[()'+\-*/,.]"), "", Ad))
            Tipler(k) = If(Tip = "", "?"c, If(Tip.StartsWith("T_BIGINT"), "l"c, If(Tip.Contains("INT"), "i"c, If(Tip.StartsWith("T_FLOAT"), "f"c, If(Tip.StartsWith("T_DATETIME"), "t"c, "s"c)))))
        Next
        Do While R.Read()
            Dim S(n - 1) As Object
            For k = 0 To n - 1
                S(k) = If(R.IsDBNull(k), Nothing, R.GetValue(k))
            Next
            Satirlar.Add(S)
        Loop
        For k = 0 To n - 1
            Dim c = k, Deg = Satirlar.Select(Function(S) S(c)).Where(Function(V) V IsNot Nothing).ToList
            If Tipler(k) = "?"c Then
                Tipler(k) = If(Deg.Exists(Function(V) TypeOf V Is String OrElse TypeOf V Is Byte()), "s"c, If(Deg.Exists(Function(V) TypeOf V Is Double OrElse TypeOf V Is Decimal), "f"c, "i"c))
                If Deg.Count > 0 AndAlso Deg.TrueForAll(Function(V) Regex.IsMatch(Metne(V), "^\d{4}-\d\d-\d\d \d\d:\d\d:\d\d\.\d{3}$")) Then Tipler(k) = "t"c
            End If
            If Tipler(k) = "i"c AndAlso Deg.Exists(Function(V) Math.Abs(Sayi(V)) > Integer.MaxValue) Then Tipler(k) = "l"c
            For Each S In Satirlar
                If S(k) Is Nothing Then Continue For
                Dim D As DateTime
                Select Case Tipler(k)
                    Case "i"c, "l"c : If Not TypeOf S(k) Is Long Then S(k) = CLng(Fix(Sayi(S(k))))
                    Case "f"c : S(k) = Sayi(S(k))
                    Case "t"c : S(k) = If(Tarih_Coz(Metne(S(k)), D), CObj(D), Nothing)
                    Case Else : S(k) = Metne(S(k))
                End Select
            Next
        Next
        Y.Tablo(Adlar, Tipler, Satirlar)
        Y.Bitti(Bitis, &H10, &HC1, Satirlar.Count)
    End Sub
End Class
