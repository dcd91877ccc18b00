' Holds thread-safe helpers that set properties on form controls, a background loop that runs a
' full sync at a fixed interval, and a logger that writes to a database table. Each N_ helper
' checks InvokeRequired and, when called off the UI thread, re-invokes itself on the form's thread
' through Me.Invoke. Servis loops on a worker thread and reads the shared STATU flag to decide
' whether to wait, stop or sync.
Imports System.Threading
Imports System.Security.Cryptography
Imports Microsoft.Win32
Imports System.Data.SqlClient
Imports lannolix.eyazdll4

Partial Public Class Ana
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When called off the UI thread, this builds a delegate to itself and calls Me.Invoke, which
    ''' blocks until the UI thread runs it again and takes the Else branch. Ne is late-bound, so a
    ''' control without these members fails only at run time.
    ''' </summary>
    Private Sub N_MinMax(ByVal Ne As Object, ByVal Dmin As Integer, ByVal Dmax As Integer)
        If Ne.InvokeRequired Then
            Dim d As New N_MinMaxCallback(AddressOf N_MinMax)
            Me.Invoke(d, New Object() {Ne, Dmin, Dmax})
        Else
            Ne.Minimum = Dmin
            Ne.Maximum = Dmax
        End If
    End Sub

    Private Sub N_ValueEkle(ByVal Ne As Object, ByVal Deger As Integer)
        If Ne.InvokeRequired Then
            Dim d As New N_ValueEkleCallback(AddressOf N_ValueEkle)
            Me.Invoke(d, New Object() {Ne, Deger})
        Else
            ' The sum is not clamped here, so callers keep it within the range set by N_MinMax.
            Ne.Value = Ne.Value + Deger
        End If
    End Sub

    Private Sub N_Value(ByVal Ne As Object, ByVal Deger As Integer)
        If Ne.InvokeRequired Then
            Dim d As New N_ValueCallback(AddressOf N_Value)
            Me.Invoke(d, New Object() {Ne, Deger})
        Else
            Ne.Value = Deger
        End If
    End Sub

    Private Sub N_TextEkle(ByVal Ne As Object, ByVal Deger As String)
        If Ne.InvokeRequired Then
            Dim d As New N_TextEkleCallback(AddressOf N_TextEkle)
            Me.Invoke(d, New Object() {Ne, Deger})
        Else
            ' Appends the result of Sozlukde_Bul for Deger and L_LISAN, not Deger itself, on a new
            ' line.
            Ne.Text = Ne.Text & vbNewLine & Sozlukde_Bul(Deger, L_LISAN)
        End If
    End Sub

    Private Sub N_Text(ByVal Ne As Object, ByVal Deger As String)
        If Ne.InvokeRequired Then
            Dim d As New N_TextCallback(AddressOf N_Text)
            Me.Invoke(d, New Object() {Ne, Deger})
        Else
            Ne.Text = Sozlukde_Bul(Deger, L_LISAN)
        End If
    End Sub

    Private Sub N_Enabled(ByVal Ne As Object, ByVal Deger As Boolean)
        If Ne.InvokeRequired Then
            Dim d As New N_EnabledCall(AddressOf N_Enabled)
            Me.Invoke(d, New Object() {Ne, Deger})
        Else
            Ne.Enabled = Deger
        End If
    End Sub

    Private Sub N_Visibled(ByVal Ne As Object, ByVal Deger As Boolean)
        If Ne.InvokeRequired Then
            Dim d As New N_VisibleCall(AddressOf N_Visibled)
            Me.Invoke(d, New Object() {Ne, Deger})
        Else
            Ne.Visible = Deger
        End If
    End Sub

    Private Sub N_Checked(ByVal Ne As Object, ByVal Deger As Boolean)
        If Ne.InvokeRequired Then
            Dim d As New N_ChackedCall(AddressOf N_Checked)
            Me.Invoke(d, New Object() {Ne, Deger})
        Else
            Ne.Checked = Deger
        End If
    End Sub

    Public Sub Servis()
        ' kont holds the time the last sync ended, so the first sync waits SENK seconds from the
        ' start.
        Dim kont As Date = Now()
        Dim saydir As Long = 0
        ' Sets a floor of 10 seconds, so a SENK of 5 becomes 10.
        If SENK < 10 Then SENK = 10
        While (True)
            Thread.Sleep(500)
            If STATU = 0 Then Continue While
            If STATU = 3 Then Continue While
            ' A STATU of 2 shows the message once and ends the loop for good, so Servis returns.
            If STATU = 2 Then
                MKUTU("Servis Kapatıldı. Yazılımı Yeniden Başlatınız.", "T", "Hata")
                Exit While
            End If
            If STATU = 1 Then

            End If
            ' Counts whole seconds since kont. With SENK at 10, 9 elapsed seconds skips this pass
            ' and 10 runs the sync.
            saydir = DateDiff(DateInterval.Second, kont, Now())
            If saydir < SENK Then Continue While
            ' STATU stays 3 while Senkron_Full runs, which is a state this loop treats as paused.
            ' It is set back to 1 afterwards only if it is still 3, so a 0 or 2 set elsewhere
            ' during the sync is kept.
            STATU = 3 ' KUYRUK DURMAMASI İÇİN KAPATTIM
            Senkron_Full(0)
            If STATU = 3 Then STATU = 1 ' KUYRUK DURMAMASI İÇİN KAPATTIM
            ' The interval is timed from the end of one sync, not from its start.
            kont = Now()
        End While

    End Sub

    ''' <summary>
    ''' Table names get the KUL.tfrm prefix. GetDate() stamps the server's time, and quotes are
    ''' doubled so the text stays inside the N'' literal.
    ''' </summary>
    Public Sub Log_Yaz(ByVal Log As String)
        Dim sorgu$ = ""
        sorgu = "INSERT INTO " & KUL.tfrm & "JetTrans_Log (a_tarih, a_not)"
        sorgu = sorgu & " VALUES "
        sorgu = sorgu & " ( "
        sorgu = sorgu & " GetDate() "
        sorgu = sorgu & " , N'" & Replace(Log, "'", "''") & "' "
        sorgu = sorgu & " ) "
        Call SQL_KOS_2005(B_SQL, sorgu, False)

    End Sub


End Class
