Imports System.IO
Imports System.Threading

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

' What the tests run in: the SQL Server stand-in in-process on a free loopback port, a fresh database with the ERP
' schema for each test class, the library's session set as the program sets it, and a hand that answers the bilgi
' dialog (MKUTU / SORU) and keeps its messages.
Public Module Ortam
    Private Sunucu As SqlServer.Sunucu
    Private Sayac As Integer = 0
    Private El As Thread

    ''' <summary>The messages that the bilgi dialog showed since the last Yeni_Oturum.</summary>
    Public Mesajlar As New List(Of String)
    ''' <summary>The button the hand presses: XL_Evet, XL_Hayir (where shown; else Tamam).</summary>
    Public Cevap As String = ""

    Public ReadOnly Property Kok() As String
        Get
            Dim D As String = AppDomain.CurrentDomain.BaseDirectory
            Do Until File.Exists(Path.Combine(D, "lannolix.sln"))
                D = Path.GetDirectoryName(D.TrimEnd("/"c))
            Loop
            Return D
        End Get
    End Property

    ''' <summary>A new database with the ERP schema on the stand-in; returns its connection string.</summary>
    Public Function Yeni_Veritabani() As String
        If Sunucu Is Nothing Then
            Sunucu = New SqlServer.Sunucu(0, Path.Combine(Path.GetTempPath(), "erp-test-" & Process.GetCurrentProcess().Id))
            Sunucu.Baslat()
            El = New Thread(AddressOf Dialog_Cevapla) With {.IsBackground = True}
            El.Start()
        End If
        Sayac += 1
        Dim Ad As String = "ERP" & Sayac
        For Each Betik As String In Directory.GetFiles(Path.Combine(Kok, "lannolix", "sql"), "*.sql")
            Sunucu.Betik_Ekle(Ad, Betik)
        Next
        Return Sunucu.Baglanti(Ad)
    End Function

    ''' <summary>A new database, with the library's session set on it as the program sets it (firm 001, user 1).</summary>
    Public Function Yeni_Oturum() As String
        Dim Baglanti As String = Yeni_Veritabani()
        lannolix.eyazdll4.B_SQL = Baglanti
        lannolix.eyazdll4.KUL.tfrm = "tbl_001_" : lannolix.eyazdll4.KUL.tper = "tbl_001_01_"
        lannolix.eyazdll4.KUL.KOD = "1"
        lannolix.eyazdll4.KUL.ID_DEPO = 0 : lannolix.eyazdll4.KUL.ID_KASA = 0 : lannolix.eyazdll4.KUL.ID_SUBE = 0
        lannolix.eyazdll4.KUL.PRM_Silme = lannolix.eyazdll4.XL_Evet : lannolix.eyazdll4.KUL.PRM_BelgeIptal = lannolix.eyazdll4.XL_Evet
        lannolix.eyazdll4.KUL.PRM_BelgeOnay = lannolix.eyazdll4.XL_Evet
        Mesajlar.Clear() : Cevap = lannolix.eyazdll4.XL_Evet
        Return Baglanti
    End Function

    ''' <summary>Runs a statement on a database of the stand-in (test data).</summary>
    Public Sub Calistir(ByVal Baglanti As String, ByVal Sql As String)
        Using C As New SqlClient.SqlConnection(Baglanti)
            C.Open()
            Using K As New SqlClient.SqlCommand(Sql, C)
                K.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>Reads one value from a database of the stand-in.</summary>
    Public Function Deger(ByVal Baglanti As String, ByVal Sql As String) As Object
        Using C As New SqlClient.SqlConnection(Baglanti)
            C.Open()
            Using K As New SqlClient.SqlCommand(Sql, C)
                Return K.ExecuteScalar()
            End Using
        End Using
    End Function

    Private Sub Dialog_Cevapla()
        Do
            Thread.Sleep(50)
            Try
                For Each F As Form In Application.OpenForms.Cast(Of Form).ToList()
                    Dim B As lannolix.bilgi = TryCast(F, lannolix.bilgi)
                    If B Is Nothing OrElse Not B.Visible OrElse B.Tag IsNot Nothing Then Continue For
                    B.Tag = "cevaplandi"
                    B.BeginInvoke(New MethodInvoker(
                        Sub()
                            SyncLock Mesajlar
                                Mesajlar.Add(B.METIN.Text)
                            End SyncLock
                            If Cevap = lannolix.eyazdll4.XL_Hayir AndAlso B.BHAYIR.Visible Then
                                B.BHAYIR.PerformClick()
                            ElseIf B.BEVET.Visible Then
                                B.BEVET.PerformClick()
                            Else
                                B.BTAMAM.PerformClick()
                            End If
                            B.Tag = Nothing
                        End Sub))
                Next
            Catch ex As InvalidOperationException
            End Try
        Loop
    End Sub
End Module
