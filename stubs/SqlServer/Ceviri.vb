' Stands in for Microsoft SQL Server; not part of the product.
' The light T-SQL rewrite that lets SQLite run the statements the product sends, and the T-SQL
' functions and collations that SQLite lacks.
Imports System.Globalization
Imports Mono.Data.Sqlite

Friend Class Parca
    Public Tur As Char      ' A ad, M metin, S sayi, I isaret
    Public Metin As String
    Public Sub New(ByVal Tur As Char, ByVal Metin As String)
        Me.Tur = Tur : Me.Metin = Metin
    End Sub
    Public ReadOnly Property Ad As String
        Get
            If Tur <> "A"c Then Return Metin
            If Metin.StartsWith("[") OrElse Metin.StartsWith("""") Then Return Metin.Substring(1, Metin.Length - 2).ToUpperInvariant
            Return Metin.ToUpperInvariant
        End Get
    End Property
End Class

Friend Class TsqlHata
    Inherits Exception
    Public No As Integer, Sinif As Integer
    Public Sub New(ByVal No As Integer, ByVal Mesaj As String, Optional ByVal Sinif As Integer = 16)
        MyBase.New(Mesaj)
        Me.No = No : Me.Sinif = Sinif
    End Sub
End Class

Friend Module Ceviri
    ReadOnly Metin_Islev() As String = {"CONVERT", "CAST", "REPLICATE", "LTRIM", "RTRIM", "UPPER", "LOWER", "SUBSTRING", "REPLACE"}

#Region "Parcalama"
    Public Function Parcala(ByVal Sql As String) As List(Of Parca)
        Dim L As New List(Of Parca), i = 0, n = Sql.Length
        Do While i < n
            Dim c = Sql(i), j = i + 1, Tur = "I"c
            If Char.IsWhiteSpace(c) Then
                i = j : Continue Do
            ElseIf c = "-"c AndAlso j < n AndAlso Sql(j) = "-"c Then
                j = Sql.IndexOf(vbLf, i) : i = If(j < 0, n, j) : Continue Do
            ElseIf c = "/"c AndAlso j < n AndAlso Sql(j) = "*"c Then
                j = Sql.IndexOf("*/", i + 2) : i = If(j < 0, n, j + 2) : Continue Do
            ElseIf c = "'"c OrElse ((c = "N"c OrElse c = "n"c) AndAlso j < n AndAlso Sql(j) = "'"c) Then
                If c <> "'"c Then i = j : j += 1
                Do While j < n
                    If Sql(j) = "'"c AndAlso (j + 1 >= n OrElse Sql(j + 1) <> "'"c) Then Exit Do
                    j += If(Sql(j) = "'"c, 2, 1)
                Loop
                j = Math.Min(j + 1, n) : Tur = "M"c
            ElseIf c = "["c OrElse c = """"c Then
                j = Sql.IndexOf(If(c = "["c, "]"c, """"c), j) + 1 : If j = 0 Then j = n
                Tur = "A"c
            ElseIf Char.IsLetter(c) OrElse c = "_"c OrElse c = "@"c OrElse c = "#"c Then
                Do While j < n AndAlso (Char.IsLetterOrDigit(Sql(j)) OrElse "_@#$".IndexOf(Sql(j)) >= 0) : j += 1 : Loop
                Tur = "A"c
            ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso j < n AndAlso Char.IsDigit(Sql(j))) Then
                Do While j < n AndAlso (Char.IsDigit(Sql(j)) OrElse Sql(j) = "."c) : j += 1 : Loop
                Tur = "S"c
            ElseIf j < n AndAlso "<>!|".IndexOf(c) >= 0 AndAlso "<>=|".IndexOf(Sql(j)) >= 0 Then
                j += 1
            End If
            L.Add(New Parca(Tur, Sql.Substring(i, j - i)))
            i = j
        Loop
        Return L
    End Function

    Public Function Birlestir(ByVal T As IEnumerable(Of Parca)) As String
        Return String.Join(" ", T.Select(Function(P) P.Metin))
    End Function

    Public Function Kapanis(ByVal T As List(Of Parca), ByVal i As Integer) As Integer
        Dim D = 0
        For j = i To T.Count - 1
            If T(j).Metin = "(" Then D += 1
            If T(j).Metin = ")" Then D -= 1 : If D = 0 Then Return j
        Next
        Return T.Count - 1
    End Function

    ''' Splits a batch into statements: on ';' and where a new statement keyword starts.
    Public Function Bol(ByVal T As List(Of Parca)) As List(Of List(Of Parca))
        Dim L As New List(Of List(Of Parca)), K As List(Of Parca) = Nothing, D = 0
        If T.Count > 1 AndAlso T(0).Ad = "CREATE" AndAlso {"TRIGGER", "PROCEDURE", "PROC", "FUNCTION", "VIEW"}.Contains(T(1).Ad) Then L.Add(T) : Return L
        For Each P In T
            If D = 0 AndAlso P.Metin = ";" Then K = Nothing : Continue For
            If D = 0 AndAlso K IsNot Nothing AndAlso P.Tur = "A"c Then
                Dim Ilk = K(0).Ad, Onceki = K(K.Count - 1).Ad
                Select Case P.Ad
                    Case "DECLARE", "INSERT", "UPDATE", "DELETE", "CREATE", "DROP", "ALTER", "TRUNCATE", "USE", "EXEC", "EXECUTE", "IF", "WHILE", "PRINT"
                        K = Nothing
                    Case "SET"
                        If Ilk <> "UPDATE" OrElse K.Exists(Function(X) X.Ad = "SET") Then K = Nothing
                    Case "SELECT"
                        If Not {"UNION", "ALL", "EXCEPT", "INTERSECT"}.Contains(Onceki) AndAlso (Ilk <> "INSERT" OrElse K.Exists(Function(X) X.Ad = "VALUES")) Then K = Nothing
                End Select
            End If
            If P.Metin = "(" Then D += 1
            If P.Metin = ")" Then D -= 1
            If K Is Nothing Then K = New List(Of Parca) : L.Add(K)
            K.Add(P)
        Next
        Return L
    End Function
#End Region

#Region "Ceviri"
    ''' Rewrites one T-SQL statement for SQLite.
    Public Function Cevir(ByVal T As List(Of Parca)) As String
        T = New List(Of Parca)(T)
        For i = T.Count - 1 To 0 Step -1
            Select Case T(i).Ad
                Case "DBO"
                    If i + 1 < T.Count AndAlso T(i + 1).Metin = "." Then T.RemoveRange(i, 2)
                Case "SCOPE_IDENTITY"
                    T(i) = New Parca("A"c, "last_insert_rowid")
                Case "CONVERT"
                    If i + 2 < T.Count AndAlso T(i + 1).Metin = "(" Then
                        Dim j = i + 2
                        Do While j < T.Count AndAlso T(j).Metin <> "," : j = If(T(j).Metin = "(", Kapanis(T, j), j) + 1 : Loop
                        Dim Tip = T(i + 2).Ad
                        ' The type, with any length, becomes just its name, so
                        ' CONVERT(nvarchar(5), 'abcdefg') keeps all seven characters here, where
                        ' SQL Server cuts it to five.
                        T.RemoveRange(i + 2, j - i - 2) : T.Insert(i + 2, New Parca("M"c, "'" & Tip & "'"))
                    End If
                Case "TOP"
                    If i > 0 AndAlso (T(i - 1).Ad = "SELECT" OrElse T(i - 1).Ad = "DISTINCT") Then
                        Dim Sayi = If(T(i + 1).Metin = "(", T(i + 2).Metin, T(i + 1).Metin)
                        T.RemoveRange(i, If(T(i + 1).Metin = "(", 4, 2))
                        Dim j = i, D = 0
                        Do While j < T.Count AndAlso T(j).Metin <> ";"
                            If T(j).Metin = "(" Then D += 1
                            If T(j).Metin = ")" Then D -= 1 : If D < 0 Then Exit Do
                            j += 1
                        Loop
                        T.InsertRange(j, {New Parca("A"c, "LIMIT"), New Parca("S"c, Sayi)})
                    End If
            End Select
        Next
        For i = T.Count - 1 To 0 Step -1
            If T(i).Ad = "SELECT" Then Secim_Cevir(T, i)
        Next
        Dim Dizi = False
        For i = 1 To T.Count - 2
            Select Case T(i).Metin.ToUpperInvariant
                Case "+"
                    Dim Sol = T(i - 1), Ac = If(Sol.Metin = ")", Acilis(T, i - 1), -1)
                    ' Only a text literal, a text function or a chain already turned to || makes +
                    ' a concatenation; two text columns joined by + stay an addition, which SQLite
                    ' does on their numeric values, while SQL Server joins the texts.
                    If Dizi OrElse Sol.Tur = "M"c OrElse T(i + 1).Tur = "M"c OrElse Metin_Islev.Contains(T(i + 1).Ad) OrElse (Ac > 0 AndAlso Metin_Islev.Contains(T(Ac - 1).Ad)) Then
                        T(i) = New Parca("I"c, "||") : Dizi = True
                    End If
                Case ",", "AS", "FROM", "WHERE", "AND", "OR", "=", "SELECT", "SET", "VALUES"
                    Dizi = False
            End Select
        Next
        If T.Count > 2 AndAlso T(0).Ad = "CREATE" Then
            If T(1).Ad = "TABLE" Then Return Tablo_Cevir(T)
            Temizle(T)
        End If
        Return Birlestir(T)
    End Function

    Function Acilis(ByVal T As List(Of Parca), ByVal i As Integer) As Integer
        Dim D = 0
        For j = i To 0 Step -1
            If T(j).Metin = ")" Then D += 1
            If T(j).Metin = "(" Then D -= 1 : If D = 0 Then Return j
        Next
        Return 0
    End Function

    ''' In one SELECT: "alias = expr" items become "expr AS alias", and an ORDER BY name binds to a
    ''' qualified select item of that name, as SQL Server binds it.
    Sub Secim_Cevir(ByVal T As List(Of Parca), ByVal s As Integer)
        Dim Ogeler As New List(Of Integer), j = s + 1, D = 0
        If j < T.Count AndAlso (T(j).Ad = "DISTINCT" OrElse T(j).Ad = "ALL") Then j += 1
        Ogeler.Add(j)
        Do While j < T.Count
            Dim A = T(j).Ad
            If T(j).Metin = "(" Then D += 1
            If T(j).Metin = ")" Then D -= 1
            If D < 0 OrElse (D = 0 AndAlso (A = "FROM" OrElse A = "WHERE" OrElse A = "GROUP" OrElse A = "ORDER" OrElse A = "UNION" OrElse A = "LIMIT" OrElse A = ";")) Then Exit Do
            If D = 0 AndAlso T(j).Metin = "," Then Ogeler.Add(j + 1)
            j += 1
        Loop
        Dim Liste_Sonu = j
        Ogeler.Add(j + 1)
        Dim Nitelikli As New Dictionary(Of String, Integer)
        For k = Ogeler.Count - 2 To 0 Step -1
            Dim a = Ogeler(k), b = Ogeler(k + 1) - 1
            If b - a >= 3 AndAlso T(a).Tur = "A"c AndAlso Not T(a).Metin.StartsWith("@") AndAlso T(a + 1).Metin = "=" Then
                Dim Ad = T(a)
                T.RemoveRange(a, 2) : T.InsertRange(b - 2, {New Parca("A"c, "AS"), Ad})
            ElseIf b - a = 3 AndAlso T(a + 1).Metin = "." AndAlso T(a + 2).Tur = "A"c Then
                Nitelikli(T(a + 2).Ad) = a
            End If
        Next
        ' ORDER BY of this query
        j = Liste_Sonu : D = 0
        Do While j < T.Count - 1
            If T(j).Metin = "(" Then D += 1
            If T(j).Metin = ")" Then D -= 1 : If D < 0 Then Exit Do
            If D = 0 AndAlso T(j).Ad = "ORDER" AndAlso T(j + 1).Ad = "BY" Then Exit Do
            j += 1
        Loop
        If j >= T.Count - 1 OrElse D < 0 Then Exit Sub
        j += 2
        Do While j < T.Count AndAlso T(j).Metin <> ")" AndAlso T(j).Ad <> "LIMIT"
            Dim Tek = (j = T.Count - 1 OrElse {",", ")", "ASC", "DESC", "LIMIT"}.Contains(T(j + 1).Ad)) AndAlso (T(j - 1).Metin = "," OrElse T(j - 1).Ad = "BY")
            If Tek AndAlso T(j).Tur = "A"c AndAlso Nitelikli.ContainsKey(T(j).Ad) Then
                Dim a = Nitelikli(T(j).Ad)
                T.InsertRange(j, {T(a), T(a + 1)}) : j += 2
            End If
            j += 1
        Loop
    End Sub

    ''' Drops what SQLite does not know from CREATE statements: CLUSTERED, WITH (...), ON [PRIMARY].
    Sub Temizle(ByVal T As List(Of Parca))
        For i = T.Count - 1 To 0 Step -1
            Dim A = T(i).Ad
            If A = "CLUSTERED" OrElse A = "NONCLUSTERED" Then
                T.RemoveAt(i)
            ElseIf A = "WITH" AndAlso i + 1 < T.Count AndAlso T(i + 1).Metin = "(" Then
                T.RemoveRange(i, Kapanis(T, i + 1) - i + 1)
            ElseIf (A = "ON" OrElse A = "TEXTIMAGE_ON") AndAlso i + 1 < T.Count AndAlso T(i + 1).Ad = "PRIMARY" AndAlso (i + 2 >= T.Count OrElse T(i + 2).Ad <> "KEY") Then
                T.RemoveRange(i, 2)
            End If
        Next
    End Sub

    Public Function Tip_Esle(ByVal Tip As String) As String
        Select Case Tip.ToLowerInvariant
            Case "int", "smallint", "tinyint", "bit" : Return "T_int"
            Case "bigint" : Return "T_bigint"
            ' decimal, numeric and money become binary floating point here, so sums can show
            ' rounding that SQL Server's exact decimal types do not.
            Case "float", "real", "decimal", "numeric", "money", "smallmoney" : Return "T_float"
            Case "datetime", "smalldatetime", "date", "datetime2" : Return "T_datetime COLLATE TSTARIH"
        End Select
        Return "T_nvarchar COLLATE TSMETIN"
    End Function

    ''' CREATE TABLE with T-SQL types. Generic triggers turn text written into numeric columns ('' or
    ''' N'1') into numbers, as SQL Server converts it, and keep datetime columns as yyyy-MM-dd HH:mm:ss.fff.
    Function Tablo_Cevir(ByVal T As List(Of Parca)) As String
        Dim p = T.FindIndex(Function(X) X.Metin = "("), q = Kapanis(T, p), Tablo = T(p - 1).Metin
        Dim Ogeler As New List(Of List(Of Parca)), Oge As New List(Of Parca), Duzelt As New List(Of String()), Tarihler As New List(Of String)
        For i = p + 1 To q - 1
            If T(i).Metin = "," AndAlso Oge.Count > 0 AndAlso Oge.Sum(Function(X) If(X.Metin = "(", 1, If(X.Metin = ")", -1, 0))) = 0 Then
                Ogeler.Add(Oge) : Oge = New List(Of Parca)
            Else
                Oge.Add(T(i))
            End If
        Next
        Ogeler.Add(Oge)
        Dim Kimlik = Ogeler.Exists(Function(O) O.Exists(Function(X) X.Ad = "IDENTITY"))
        Dim Cikti As New List(Of String)
        For Each O In Ogeler
            If O.Count = 0 Then Continue For
            If {"CONSTRAINT", "PRIMARY", "UNIQUE", "CHECK", "FOREIGN", "INDEX"}.Contains(O(0).Ad) Then
                If Kimlik AndAlso O.Exists(Function(X) X.Ad = "PRIMARY") Then Continue For
                Temizle(O) : Cikti.Add(Birlestir(O)) : Continue For
            End If
            Dim k = 2
            If k < O.Count AndAlso O(k).Metin = "(" Then k = Kapanis(O, k) + 1
            Dim Tip = Tip_Esle(O(1).Ad), Kalan = O.Skip(k).ToList
            Dim c = Kalan.FindIndex(Function(X) X.Ad = "COLLATE")
            If c >= 0 Then Kalan.RemoveRange(c, 2)
            c = Kalan.FindIndex(Function(X) X.Ad = "IDENTITY")
            If c >= 0 Then
                ' The seed and increment of IDENTITY(seed, increment) are dropped, so ids start at
                ' 1 and step by 1 here, while SQL Server starts at the seed and adds the
                ' increment.
                If c + 1 < Kalan.Count AndAlso Kalan(c + 1).Metin = "(" Then Kalan.RemoveRange(c + 1, Kapanis(Kalan, c + 1) - c)
                Kalan.RemoveAt(c)
                c = Kalan.FindIndex(Function(X) X.Ad = "PRIMARY")
                If c >= 0 Then Kalan.RemoveRange(c, 2)
                Tip = "INTEGER PRIMARY KEY AUTOINCREMENT"
            ElseIf Tip = "T_float" Then
                ' A text that is not a number, such as N'abc', casts to 0 in SQLite and is stored
                ' as 0, where SQL Server rejects it with a conversion error.
                Duzelt.Add({O(0).Metin, "CAST(# AS REAL)", "typeof(#)='text'"})
            ElseIf Tip = "T_int" OrElse Tip = "T_bigint" Then
                Duzelt.Add({O(0).Metin, "CAST(# AS INTEGER)", "typeof(#)='text'"})
            ElseIf Tip.StartsWith("T_datetime") Then
                Duzelt.Add({O(0).Metin, "convert('DATETIME', #)", "length(#) <> 23"})
                Tarihler.Add("length(convert('DATETIME', NEW." & O(0).Metin & ")) <> 23")
            End If
            Temizle(Kalan)
            Cikti.Add(O(0).Metin & " " & Tip & " " & Birlestir(Kalan))
        Next
        Dim S = "CREATE TABLE " & Tablo & " (" & String.Join(", ", Cikti) & ")"
        If Duzelt.Count = 0 Then Return S
        Dim Kosul = String.Join(" OR ", Duzelt.Select(Function(X) X(2).Replace("#", "NEW." & X(0))))
        Dim Ata = String.Join(", ", Duzelt.Select(Function(X) X(0) & " = CASE WHEN " & X(2).Replace("#", X(0)) & " THEN " & X(1).Replace("#", X(0)) & " ELSE " & X(0) & " END"))
        Dim Ad = T(p - 1).Ad.Replace("""", "")
        For Each Olay In {"INSERT", "UPDATE"}
            S &= "; CREATE TRIGGER [" & Ad & "__" & Olay & "] AFTER " & Olay & " ON " & Tablo & " WHEN " & Kosul & " BEGIN " & If(Tarihler.Count = 0, "", "SELECT RAISE(ABORT, 'Conversion failed when converting date and/or time from character string.') WHERE " & String.Join(" OR ", Tarihler) & "; ") & "UPDATE " & Tablo & " SET " & Ata & " WHERE rowid = NEW.rowid; END"
        Next
        Return S
    End Function
#End Region

#Region "Islevler"
    ReadOnly Tarih_Bicim() As String = {"yyyy-MM-dd HH:mm:ss.FFFFFFF", "yyyy-MM-dd H:mm:ss", "yyyy-MM-dd H:mm", "yyyy-MM-dd", "yyyy-MM-ddTHH:mm:ss.FFFFFFF",
        "yyyyMMdd", "yyyyMMdd H:mm:ss", "H:mm:ss.FFFFFFF", "H:mm", "yyyy-M-d H:mm:ss", "yyyy-M-d"}

    ''' A date text as SQL Server reads it: '' is 1900-01-01, a time alone is on 1900-01-01.
    Public Function Tarih_Coz(ByVal S As String, ByRef D As DateTime) As Boolean
        S = S.Trim
        If S = "" Then D = New DateTime(1900, 1, 1) : Return True
        If Not DateTime.TryParseExact(S, Tarih_Bicim, CultureInfo.InvariantCulture, DateTimeStyles.NoCurrentDateDefault, D) Then Return False
        If D.Year = 1 Then D = New DateTime(1900, 1, 1).Add(D.TimeOfDay)
        Return True
    End Function

    Public Function Tarih_Yaz(ByVal D As DateTime) As String
        ' Any millisecond is kept, whereas SQL Server's datetime rounds to steps of .000, .003 and
        ' .007 seconds.
        Return D.ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture)
    End Function

    Public Function Metne(ByVal V As Object) As String
        If TypeOf V Is Double Then Return CDbl(V).ToString("R", CultureInfo.InvariantCulture)
        Return Convert.ToString(V, CultureInfo.InvariantCulture)
    End Function

    Public Function Sayi(ByVal V As Object) As Double
        If TypeOf V Is String Then Return Val(V)
        Return Convert.ToDouble(V, CultureInfo.InvariantCulture)
    End Function

    Dim Kayitli As Boolean

    Public Sub Islev_Kaydet()
        If Kayitli Then Exit Sub
        Kayitli = True
        For Each Tip In {GetType(TSTARIH), GetType(TSMETIN), GetType(GETDATE), GetType(LEN), GetType(REPLICATE), GetType(DATALENGTH), GetType(TSCONVERT)}
            SqliteFunction.RegisterFunction(Tip)
        Next
    End Sub
#End Region
End Module

<SqliteFunction(Name:="TSTARIH", FuncType:=FunctionType.Collation)>
Friend Class TSTARIH
    Inherits SqliteFunction
    Public Overrides Function Compare(ByVal a As String, ByVal b As String) As Integer
        Dim x, y As DateTime
        If Tarih_Coz(a, x) AndAlso Tarih_Coz(b, y) Then Return x.CompareTo(y)
        Return String.CompareOrdinal(a, b)
    End Function
End Class

<SqliteFunction(Name:="TSMETIN", FuncType:=FunctionType.Collation)>
Friend Class TSMETIN
    Inherits SqliteFunction
    Public Overrides Function Compare(ByVal a As String, ByVal b As String) As Integer
        Return CultureInfo.InvariantCulture.CompareInfo.Compare(a.TrimEnd(" "c), b.TrimEnd(" "c), CompareOptions.IgnoreCase)
    End Function
End Class

<SqliteFunction(Name:="getdate", Arguments:=0, FuncType:=FunctionType.Scalar)>
Friend Class GETDATE
    Inherits SqliteFunction
    Public Overrides Function Invoke(ByVal a() As Object) As Object
        Return Tarih_Yaz(Now)
    End Function
End Class

<SqliteFunction(Name:="len", Arguments:=1, FuncType:=FunctionType.Scalar)>
Friend Class LEN
    Inherits SqliteFunction
    Public Overrides Function Invoke(ByVal a() As Object) As Object
        If IsDBNull(a(0)) Then Return a(0)
        Return Metne(a(0)).TrimEnd(" "c).Length
    End Function
End Class

<SqliteFunction(Name:="replicate", Arguments:=2, FuncType:=FunctionType.Scalar)>
Friend Class REPLICATE
    Inherits SqliteFunction
    Public Overrides Function Invoke(ByVal a() As Object) As Object
        If IsDBNull(a(0)) OrElse IsDBNull(a(1)) OrElse CLng(a(1)) < 0 Then Return DBNull.Value
        Return String.Concat(Enumerable.Repeat(Metne(a(0)), CInt(a(1))))
    End Function
End Class

<SqliteFunction(Name:="datalength", Arguments:=1, FuncType:=FunctionType.Scalar)>
Friend Class DATALENGTH
    Inherits SqliteFunction
    Public Overrides Function Invoke(ByVal a() As Object) As Object
        If IsDBNull(a(0)) Then Return a(0)
        If TypeOf a(0) Is Long Then Return If(Math.Abs(CLng(a(0))) <= Integer.MaxValue, 4, 8)
        If TypeOf a(0) Is Double Then Return 8
        If TypeOf a(0) Is Byte() Then Return CType(a(0), Byte()).Length
        Return Metne(a(0)).Length * 2
    End Function
End Class

''' CONVERT(type, value[, style]); the rewrite turns the type into a text.
<SqliteFunction(Name:="convert", Arguments:=-1, FuncType:=FunctionType.Scalar)>
Friend Class TSCONVERT
    Inherits SqliteFunction
    Public Overrides Function Invoke(ByVal a() As Object) As Object
        Dim V = a(1), D As DateTime
        If IsDBNull(V) Then Return V
        ' The style argument a(2) is never read, so a date converted to text always comes back as
        ' yyyy-MM-dd HH:mm:ss.fff, whatever style SQL Server would apply.
        Select Case Tip_Esle(CStr(a(0))).Split(" "c)(0)
            ' Sayi reads text with Val, so N'abc' gives 0 and N'12abc' gives 12, where SQL Server
            ' raises a conversion error; nor is the result checked against the range of int.
            Case "T_int", "T_bigint" : Return CLng(Fix(Sayi(V)))
            Case "T_float" : Return Sayi(V)
            ' A text that is no date falls through and comes back unchanged, where SQL Server
            ' raises a conversion error.
            Case "T_datetime" : If Tarih_Coz(Metne(V), D) Then Return Tarih_Yaz(D)
        End Select
        ' A float turns into its shortest round-trip text, whereas SQL Server's default style for
        ' float keeps at most six digits.
        Return Metne(V)
    End Function
End Class
