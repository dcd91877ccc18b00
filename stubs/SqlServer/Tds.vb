' Stands in for Microsoft SQL Server; not part of the product.
' The TDS 7.4 packets and tokens that Mono's SqlClient exchanges with the server.
Imports System.IO
Imports System.Text

Friend Module Tds
    Public ReadOnly Harmanlama() As Byte = {&H9, &H4, &HD0, &H0, &H34}

    ''' Reads one message (all its packets); Nothing when the client has gone.
    Public Function Paket_Oku(ByVal Ak As Stream, ByRef Tip As Integer) As Byte()
        Dim M As New MemoryStream, H(7) As Byte
        Do
            If Not Tam_Oku(Ak, H) Then Return Nothing
            Tip = H(0)
            Dim V(H(2) * 256 + H(3) - 9) As Byte
            If Not Tam_Oku(Ak, V) Then Return Nothing
            M.Write(V, 0, V.Length)
            If (H(1) And 1) = 1 Then Return M.ToArray
        Loop
    End Function

    Function Tam_Oku(ByVal Ak As Stream, ByVal B() As Byte) As Boolean
        Dim i = 0
        Do While i < B.Length
            Dim n = Ak.Read(B, i, B.Length - i)
            If n <= 0 Then Return False
            i += n
        Loop
        Return True
    End Function

    Public Sub Paket_Yaz(ByVal Ak As Stream, ByVal Veri() As Byte)
        Dim i = 0, No = 1
        Do
            Dim n = Math.Min(4088, Veri.Length - i)
            ' Every reply packet goes out with type 4, SPID 0 and at most 4088 data bytes,
            ' whatever packet size the client asked for at login. A real SQL Server puts the
            ' session's SPID in the header and splits replies by the negotiated packet size.
            Dim H() As Byte = {4, If(i + n = Veri.Length, 1, 0), CByte((n + 8) >> 8), CByte((n + 8) And 255), 0, 0, CByte(No And 255), 0}
            Ak.Write(H, 0, 8) : Ak.Write(Veri, i, n)
            i += n : No += 1
        Loop While i < Veri.Length
        Ak.Flush()
    End Sub

    Public Function On_Giris() As Byte()
        ' VERSION, ENCRYPTION = not supported, INSTOPT, MARS
        Return {0, 0, 21, 0, 6, 1, 0, 27, 0, 1, 2, 0, 28, 0, 1, 4, 0, 29, 0, 1, &HFF, 15, 0, 7, &HD0, 0, 0, 2, 0, 0}
    End Function
End Module

Friend Class TdsOkuyucu
    Public B() As Byte, i As Integer
    Public Sub New(ByVal B() As Byte, ByVal i As Integer)
        Me.B = B : Me.i = i
    End Sub
    Public Function Bayt() As Integer
        i += 1 : Return B(i - 1)
    End Function
    Public Function Kisa() As Integer
        i += 2 : Return BitConverter.ToUInt16(B, i - 2)
    End Function
    Public Function Tam() As Integer
        i += 4 : Return BitConverter.ToInt32(B, i - 4)
    End Function
    Public Function Uzun() As Long
        i += 8 : Return BitConverter.ToInt64(B, i - 8)
    End Function
    Public Function Baytlar(ByVal n As Integer) As Byte()
        Dim S(n - 1) As Byte
        Array.Copy(B, i, S, 0, n) : i += n
        Return S
    End Function
    Public Function Metin(ByVal n As Integer) As String
        i += n * 2 : Return Encoding.Unicode.GetString(B, i - n * 2, n * 2)
    End Function

    ''' One RPC parameter value, after its TYPE_INFO.
    Public Function Deger() As Object
        Dim Tip = Bayt()
        Select Case Tip
            Case &H26, &H68, &H6D, &H6F
                Bayt()
                Dim n = Bayt()
                If n = 0 Then Return Nothing
                Dim V = Baytlar(n)
                Select Case Tip
                    Case &H26 : Return If(n = 1, CLng(V(0)), If(n = 2, CLng(BitConverter.ToInt16(V, 0)), If(n = 4, CLng(BitConverter.ToInt32(V, 0)), BitConverter.ToInt64(V, 0))))
                    Case &H68 : Return CLng(V(0))
                    Case &H6D : Return If(n = 4, CDbl(BitConverter.ToSingle(V, 0)), BitConverter.ToDouble(V, 0))
                    Case Else : Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(V, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(V, 4) / 0.3))
                End Select
            Case &H6A, &H6C
                Bayt() : Bayt()
                Dim Olcek = Bayt(), n = Bayt()
                If n = 0 Then Return Nothing
                Dim Isaret = Bayt(), V = Baytlar(n - 1), D = 0.0
                For k = V.Length - 1 To 0 Step -1 : D = D * 256 + V(k) : Next
                Return If(Isaret = 1, 1, -1) * D / Math.Pow(10, Olcek)
            Case &HE7, &HA7
                Dim Azami = Kisa(), V As Byte()
                i += 5
                If Azami = &HFFFF Then
                    If Uzun() = -1 Then Return Nothing
                    Dim M As New MemoryStream, n = Tam()
                    Do While n > 0 : M.Write(Baytlar(n), 0, n) : n = Tam() : Loop
                    V = M.ToArray
                Else
                    Dim n = Kisa()
                    If n = &HFFFF Then Return Nothing
                    V = Baytlar(n)
                End If
                Return If(Tip = &HE7, Encoding.Unicode, Encoding.GetEncoding(1252)).GetString(V)
        End Select
        ' Parameter types not handled above stop the call with error 8016, whereas a real SQL
        ' Server reads RPC parameters of every TDS type.
        Throw New TsqlHata(8016, "The stand-in does not read parameters of TDS type 0x" & Hex(Tip) & ".")
    End Function
End Class

Friend Class TdsYazici
    Public B As New MemoryStream
    Dim Son_Bitti As Long = -1

    Public Sub Bayt(ByVal x As Integer)
        B.WriteByte(CByte(x And 255))
    End Sub
    Public Sub Yaz(ByVal V() As Byte)
        B.Write(V, 0, V.Length)
    End Sub
    Public Sub Kisa(ByVal x As Integer)
        Yaz(BitConverter.GetBytes(CUShort(x And &HFFFF)))
    End Sub
    Public Sub Tam(ByVal x As Integer)
        Yaz(BitConverter.GetBytes(x))
    End Sub
    Public Sub B_Metin(ByVal S As String)
        Bayt(S.Length) : Yaz(Encoding.Unicode.GetBytes(S))
    End Sub

    ''' A token whose body starts with its USHORT length.
    Sub Uzunluklu(ByVal Token As Integer, ByVal Govde As TdsYazici)
        Bayt(Token) : Kisa(CInt(Govde.B.Length)) : Yaz(Govde.B.ToArray)
    End Sub

    Public Sub Ortam(ByVal Tur As Integer, ByVal Yeni As String, ByVal Eski As String)
        Dim G As New TdsYazici
        G.Bayt(Tur) : G.B_Metin(Yeni) : G.B_Metin(Eski)
        Uzunluklu(&HE3, G)
    End Sub

    Public Sub Giris_Onayi(ByVal Vt As String)
        Ortam(1, Vt, "master")
        Dim G As New TdsYazici
        G.Bayt(7) : G.Bayt(5) : G.Yaz(Harmanlama) : G.Bayt(0)
        Uzunluklu(&HE3, G)
        Ortam(2, "us_english", "")
        G = New TdsYazici
        G.Bayt(1) : G.Yaz({&H74, 0, 0, 4}) : G.B_Metin("Microsoft SQL Server") : G.Yaz({15, 0, 7, &HD0})
        Uzunluklu(&HAD, G)
        Bitti(&HFD, 0, 0, 0)
    End Sub

    Public Sub Hata(ByVal No As Integer, ByVal Sinif As Integer, ByVal Mesaj As String)
        Dim G As New TdsYazici
        G.Tam(No) : G.Bayt(1) : G.Bayt(Sinif)
        G.Kisa(Mesaj.Length) : G.Yaz(Encoding.Unicode.GetBytes(Mesaj))
        G.B_Metin("SqlServer") : G.B_Metin("") : G.Tam(1)
        Uzunluklu(&HAA, G)
    End Sub

    ''' DONE / DONEPROC / DONEINPROC; every one says "more follows" until Son closes the reply.
    Public Sub Bitti(ByVal Token As Integer, ByVal Durum As Integer, ByVal Komut As Integer, ByVal Sayi As Long)
        Bayt(Token)
        If Token = &HFD Then Son_Bitti = B.Position
        Kisa(Durum Or If(Token = &HFE, 0, 1)) : Kisa(Komut) : Yaz(BitConverter.GetBytes(Sayi))
    End Sub

    Public Function Son() As Byte()
        If Son_Bitti < 0 Then Bitti(&HFD, 0, 0, 0)
        Dim V = B.ToArray
        V(CInt(Son_Bitti)) = CByte(V(CInt(Son_Bitti)) And &HFE)
        Return V
    End Function

    ''' COLMETADATA and ROWs. Tipler: i int, l bigint, f float, t datetime, s nvarchar.
    Public Sub Tablo(ByVal Adlar As List(Of String), ByVal Tipler() As Char, ByVal Satirlar As List(Of Object()))
        Bayt(&H81) : Kisa(Adlar.Count)
        For k = 0 To Adlar.Count - 1
            Tam(0) : Kisa(1)
            Select Case Tipler(k)
                Case "i"c : Yaz({&H26, 4})
                Case "l"c : Yaz({&H26, 8})
                Case "f"c : Yaz({&H6D, 8})
                Case "t"c : Yaz({&H6F, 8})
                Case Else : Bayt(&HE7) : Kisa(&HFFFF) : Yaz(Harmanlama)
            End Select
            B_Metin(Adlar(k))
        Next
        For Each S In Satirlar
            Bayt(&HD1)
            For k = 0 To Adlar.Count - 1
                Dim V = S(k)
                If V Is Nothing Then
                    If Tipler(k) = "s"c Then Yaz(BitConverter.GetBytes(-1L)) Else Bayt(0)
                    Continue For
                End If
                Select Case Tipler(k)
                    Case "i"c : Bayt(4) : Tam(CInt(V))
                    Case "l"c : Bayt(8) : Yaz(BitConverter.GetBytes(CLng(V)))
                    Case "f"c : Bayt(8) : Yaz(BitConverter.GetBytes(CDbl(V)))
                    Case "t"c
                        Dim D = CDate(V), Gun = CInt((D.Date - New DateTime(1900, 1, 1)).TotalDays), Tik = CLng(Math.Round(D.TimeOfDay.TotalMilliseconds * 0.3))
                        If Tik >= 25920000 Then Gun += 1 : Tik = 0
                        Bayt(8) : Tam(Gun) : Yaz(BitConverter.GetBytes(CUInt(Tik)))
                    Case Else
                        Dim M = Encoding.Unicode.GetBytes(CStr(V))
                        Yaz(BitConverter.GetBytes(CLng(M.Length)))
                        If M.Length > 0 Then Tam(M.Length) : Yaz(M)
                        Tam(0)
                End Select
            Next
        Next
    End Sub
End Class
