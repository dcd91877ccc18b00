Imports lannolix.lannolixSMTP

' The list with change events and the mail recipient / attachment collections.
Public Class Koleksiyonlar

    <Fact>
    Public Sub LannolixList_her_degisiklikte_olay_verir()
        Dim L As New LannolixList(Of String)
        Dim Eklenen As New List(Of Object), Silinen As Integer = 0
        ' ItemAdded passes the added item. Add gives "a", but AddRange raises the event once with
        ' Nothing rather than once per item, giving {"a", Nothing}.
        AddHandler L.ItemAdded, Sub(s, i) Eklenen.Add(i)
        ' Remove, RemoveAt, RemoveAll and Clear each raise ItemRemoved once. Each call here
        ' removes one item ("b", "a", "c" and "d"), for a count of 4.
        AddHandler L.ItemRemoved, Sub(s, i) Silinen += 1
        L.Add("a")
        L.AddRange({"b", "c", "d"})
        L.Remove("b")
        L.RemoveAt(0)
        L.RemoveAll(Function(x) x = "c")
        Assert.Equal({"d"}, L.ToArray())
        L.Clear()
        Assert.Equal(New Object() {"a", Nothing}, Eklenen.ToArray())
        Assert.Equal(4, Silinen)
        Assert.Empty(L)
    End Sub

    <Fact>
    Public Sub Alicilar_ekle_sil_ve_dolas()
        Dim R As New Recipients, A As New Recipient("a@x.com", "A"), B As New Recipient("b@x.com", "B")
        R.AddRecipient(A) : R.AddRecipient(B)
        ' A new Recipient with the same address and name is not removed, so removal matches the
        ' instance rather than its values, and the count stays at 2.
        R.RemoveRecipient(New Recipient("a@x.com", "A"))
        Assert.Equal(2, R.Count)
        R.RemoveRecipient(A)
        Dim Adlar As New List(Of String)
        For Each X As Recipient In R
            Adlar.Add(X.EMailAddress)
        Next
        Assert.Equal({"b@x.com"}, Adlar.ToArray())
    End Sub

    <Fact>
    Public Sub Ekler_ekle_sil_ve_dolas()
        Dim E As New Attachments
        E.AddAttachment("/tmp/a.pdf") : E.AddAttachment("/tmp/b.pdf")
        ' Attachments are plain path strings: removal is by path, and enumeration yields the
        ' strings.
        E.RemovemAttachment("/tmp/a.pdf")
        Dim Dosyalar As New List(Of String)
        For Each D As String In E
            Dosyalar.Add(D)
        Next
        Assert.Equal(1, E.Count)
        Assert.Equal({"/tmp/b.pdf"}, Dosyalar.ToArray())
    End Sub

End Class
