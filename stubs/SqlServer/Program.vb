' Stands in for Microsoft SQL Server; not part of the product.
' SqlServer.exe <port> <datafolder> [DB=script.sql ...] runs until killed.
Module Program
    Sub Main(ByVal Args() As String)
        Dim S As New Sunucu(CInt(Args(0)), Args(1))
        For Each A In Args.Skip(2)
            S.Betik_Ekle(A.Substring(0, A.IndexOf("="c)), A.Substring(A.IndexOf("="c) + 1))
        Next
        S.Baslat()
        Console.WriteLine("SQL Server stand-in on 127.0.0.1," & S.Port & ", data in " & Args(1))
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub
End Module
