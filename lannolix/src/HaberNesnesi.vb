Imports System.ComponentModel

''' <summary>
''' Bilgilendirme mesajlarını sıralı bir biçimde görüntüleyen nesne.
''' </summary>
Public Class HaberNesnesi
    Private haberListesi As New List(Of SiteHaber)

    ''' <summary>
    ''' Sitede yayınlanmış haberlerin görüntülenmesini sağlar
    ''' </summary>
    Public Sub New()

        ' Bu çağrı Windows Form Tasarımcısı için gereklidir.
        InitializeComponent()

        ' InitializeComponent() çağrısından sonra ilk eklemeyi yapın.
        Me.DoubleBuffered = True
        ' bririrex.GetHaberListe may return Nothing, and that replaces the list created at
        ' declaration. A Nothing list is treated as offline: no items are laid out and Paint draws
        ' the connect prompt.
        haberListesi = bririrex.GetHaberListe

        If Not haberListesi Is Nothing Then 'internet bağlantısı kurulu mu
            ' Son gelen 10 haberi alabilmek için haberListesi sıralanır ve ters çevirilir.
            haberListesi.Sort(Function(x, y) x.YayinTarihi.CompareTo(y.YayinTarihi))
            ' Sorting ascending by YayinTarihi and then reversing puts the newest first, so index
            ' 0 is the latest item.
            haberListesi.Reverse()
            've sonra son 10 haberi seçmek için alınan diğer kalan kayıtlar silinir.
            If haberListesi.Count > 10 Then
                ' This keeps only the first ten. For example, 14 items gives RemoveRange(10, 4).
                haberListesi.RemoveRange(10, haberListesi.Count - 10)
            End If
            ItemsDegisti()
        End If
    End Sub

    ''' <summary>
    ''' Görüntülenecek uygulama haberleri
    ''' </summary>
    ''' <value>List(Of SiteHaber) türünde bir değer ver</value>
    ''' <returns>kontroldeki haberleri döndürür.</returns>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overridable Property Haberler() As List(Of SiteHaber)
        Get
            Return haberListesi
        End Get
        Set(ByVal value As List(Of SiteHaber))
            ' Nothing is ignored here. Assigning a list lays it out again through ItemsDegisti.
            If Not value Is Nothing Then
                Me.haberListesi = value
                ItemsDegisti()
                Invalidate()
            End If
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Protected Overridable Sub ItemsDegisti()
        ' An empty list leaves the current child controls in place. Callers must ensure the list
        ' is not Nothing.
        If haberListesi.Count > 0 Then
            Controls.Clear()
            Dim PLeft As Integer = 3
            Dim PTop As Integer = 5
            Dim columnNumber As Integer = 0
            Dim rowNumber As Integer = 0
            For i As Integer = 0 To haberListesi.Count - 1
                ' columnNumber stays 0, so items stack in one column at x = 3. y = 5*row + 5 +
                ' height*row; with height 40, row 2 is at 95. Each item's own height is used, so
                ' rows line up only when items share a height.
                Dim p As New Point(PLeft * columnNumber + PLeft + (haberListesi.Item(i).Size.Width * columnNumber), PTop * rowNumber + PTop + (haberListesi.Item(i).Size.Height * rowNumber))
                haberListesi.Item(i).Location = p
                rowNumber = rowNumber + 1
                haberListesi.Item(i).Size = New Size(Width - 5, haberListesi.Item(i).Height)
                haberListesi.Item(i).LinkLabel1.Font = New Font("Segoe UI", 10)
                haberListesi.Item(i).Label1.Font = New Font("Segoe UI", 8.75)
                Me.Controls.Add(haberListesi.Item(i))
            Next
            Invalidate()
        End If
    End Sub

    Private Sub HaberNesnesi_Paint(sender As Object, e As PaintEventArgs) Handles MyBase.Paint
        ' The prompt is centred as (control size - text size) / 2; for width 361 and text width
        ' 200, x = 80.5.
        If haberListesi Is Nothing Then
            Dim m As String = "Haberleri görüntülemek için internete bağlanın."
            Using f As Font = New Font("Segoe UI", 8.75, FontStyle.Bold)
                Dim s As SizeF = e.Graphics.MeasureString(m, f)
                Dim x As Single = Convert.ToSingle(Size.Width) / 2 - Convert.ToSingle(s.Width) / 2
                Dim y As Single = Convert.ToSingle(Size.Height) / 2 - Convert.ToSingle(s.Height) / 2
                Using b As New SolidBrush(Color.FromArgb(160, 160, 160))
                    e.Graphics.DrawString(m, f, b, New PointF(x, y))
                End Using
            End Using
        End If
    End Sub
End Class
