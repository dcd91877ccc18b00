' Wraps a checked list that lives on a separate pop-up form, F, into a compact control. Each item
' is stored as text made of a zero-padded ID, one space and a name: Deger builds that text, and
' Oku and X_Val split it back apart. The adding methods fill the list, while the reading methods
' and count properties walk every item in order and return IDs, names and check states as a list,
' a DataTable or a joined string. Button3 toggles the pop-up, Goster places it using the current
' mouse position, and leaving the control hides it. At load F receives TextBox1, and F's XX_OLAY
' event is passed on as X_OLAY.
Imports System.ComponentModel
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.ViewInfo
Imports System.Windows.Forms

Public Class CbMs
#Region "TANIMLAMALAR"
    ''' <summary>
    ''' One item as read back from the list: ID is parsed from the padded prefix, AD is the name,
    ''' and DR is whether its box is checked.
    ''' </summary>
    Class Liste_Tipi
        Public ID As Long
        Public AD As String
        Public DR As Boolean
    End Class
#End Region

    Sub New()
        ' Bu çağrı Tasarımcı için gereklidir.
        InitializeComponent()

        ' InitializeComponent() çağrısından sonra başlangıç işlemlerini ekleyin.
    End Sub

#Region "NESNELER"
    ''' <summary>
    ''' Pop-up form holding CheckedListBox1; it is created with the control, so items can be added
    ''' and read while it is hidden.
    ''' </summary>
    Public WithEvents F As New CBForm                                 'Referans alinan formun degiskeni
#End Region

#Region "SEKLINI AYARLA"
    ''' <summary>
    ''' Pop-up height in pixels; Goster also uses it to decide how far above the button an upward
    ''' list opens.
    ''' </summary>
    Public X_Yukseklik As Integer = 300                        'Cikacak liste
    ''' <summary>
    ''' "AY" or an empty string opens the list below the button; any other value opens it above.
    ''' </summary>
    Public X_Yon As String = "AY"                             'Açilacak yön (AÇILACAK LİSTENİN YÖNÜDÜR)

#End Region

#Region "OLAYLAR"
    Public Event X_OLAY(ID As Long, AD As String, SEC As Boolean)                    'Olaylar
#End Region

#Region "ASAGI AÇILIR LISTE KISMI"
    ''' <summary>
    ''' Width of the ID prefix in each item's text, which is ID_LEN digits, one space, then the
    ''' name, so the name starts at character ID_LEN + 2.
    ''' </summary>
    Public Const ID_LEN As Integer = 4
    ''' <summary>
    ''' Turns the ID prefix into a number by blanking leading "0" characters up to the first other
    ''' character, then trimming and applying Val, e.g. "0042" becomes "  42" and then 42; empty or
    ''' blank input returns 0.
    ''' </summary>
    Public Function X_Val(ByVal G As String) As Long
        Dim Deger As String = ""
        Dim PK() As Char
        Dim I As Integer = 0
        Deger = Trim(G)
        If Deger = "" Then Return 0
        PK = Deger.ToCharArray
        For I = 0 To PK.GetUpperBound(0)
            If PK(I) = "0" Then
                PK(I) = " "
            Else
                Deger = New String(PK)
                Deger = Trim(Deger)
                Return Val(Deger)
            End If
        Next I
        Deger = PK.ToString
        Deger = Trim(Deger)
        Return Val(Deger)
    End Function
    ''' <summary>
    ''' Unchecks every item and writes "Hiçbiri" into TextBox1 directly.
    ''' </summary>
    Public Sub X_Temizle()
        'Tüm seçimleri kaldır.
        For I As Integer = 0 To F.CheckedListBox1.Items.Count - 1
            F.CheckedListBox1.SetItemChecked(I, False)
        Next I
        TextBox1.Text = "Hiçbiri"
    End Sub
    ''' <summary>
    ''' Only the first item whose parsed ID equals ID is changed, so any later duplicates keep their
    ''' state; F.Yenile runs afterwards even if nothing matched.
    ''' </summary>
    Public Sub X_Sec(ByVal ID As Long, ByVal Secim As Boolean)
        'Secilmek istenilen ID durumunu degistir.
        Dim Dz As String = ""
        For I As Integer = 0 To F.CheckedListBox1.Items.Count - 1
            Dz = F.CheckedListBox1.GetItemText(F.CheckedListBox1.Items(I)).ToString
            If X_Val(Oku(Dz, "ID")) = ID Then
                F.CheckedListBox1.SetItemChecked(I, Secim)
                Exit For
            End If
        Next I
        F.Yenile()
    End Sub
    ''' <summary>
    ''' Splits an item at fixed positions: the first ID_LEN characters are the ID and everything
    ''' from ID_LEN + 2 onward is the name, both trimmed, e.g. "0007 Elma" gives "0007" and "Elma";
    ''' any key other than "AD" or "ID", in any case, returns the name.
    ''' </summary>
    Private Function Oku(ByVal V As String, ByVal AD_ID As String) As String
        'Sadece bir kısmının okunması.
        Dim ID As String = ""
        Dim AD As String = ""
        ID = Trim(Mid$(V, 1, ID_LEN))
        AD = Trim(Mid$(V, ID_LEN + 2, Len(V)))
        Oku = AD
        Select Case UCase(AD_ID)
            Case "AD" : Oku = AD
            Case "ID" : Oku = ID
        End Select
    End Function
    ''' <summary>
    ''' One entry per item in list order, whether checked or not.
    ''' </summary>
    Public Function X_Genel_Liste() As List(Of Liste_Tipi)
        'Toplu olarak degiskene alma.
        Dim DegerListe As New List(Of Liste_Tipi)
        Dim Dz As String = "", I As Integer = 0
        Dim S_AD As String = "", S_ID As Long = 0, S_DR As Boolean = False
        For I = 0 To F.CheckedListBox1.Items.Count - 1
            Dz = F.CheckedListBox1.GetItemText(F.CheckedListBox1.Items(I)).ToString
            S_ID = X_Val(Oku(Dz, "ID"))
            S_AD = Trim(Oku(Dz, "AD"))
            S_DR = F.CheckedListBox1.GetItemChecked(I)
            Dim Degis As New Liste_Tipi
            Degis.ID = S_ID
            Degis.AD = S_AD
            Degis.DR = S_DR
            DegerListe.Add(Degis)
        Next I
        Return DegerListe
    End Function
    ''' <summary>
    ''' Counts by testing every item; added to X_Secilmeyen_Adet it gives X_Toplam_Adet.
    ''' </summary>
    Public ReadOnly Property X_Secilen_Adet() As Long
        Get
            Dim I As Long = 0
            X_Secilen_Adet = 0
            For I = 0 To F.CheckedListBox1.Items.Count - 1
                If F.CheckedListBox1.GetItemChecked(I) = True Then
                    X_Secilen_Adet = X_Secilen_Adet + 1
                End If
            Next I
        End Get
    End Property
    Public ReadOnly Property X_Secilmeyen_Adet() As Long
        Get
            Dim I As Long = 0
            X_Secilmeyen_Adet = 0
            For I = 0 To F.CheckedListBox1.Items.Count - 1
                If F.CheckedListBox1.GetItemChecked(I) = False Then
                    X_Secilmeyen_Adet = X_Secilmeyen_Adet + 1
                End If
            Next I
        End Get
    End Property
    Public ReadOnly Property X_Toplam_Adet() As Long
        Get
            X_Toplam_Adet = F.CheckedListBox1.Items.Count
        End Get
    End Property

    ''' <summary>
    ''' Same rows as X_Genel_Liste but in a DataTable; the Long ID is written into an Int32 column.
    ''' </summary>
    Public Function X_Liste() As System.Data.DataTable
        Dim Dz As String = "", S_AD As String = "", R As DataRow
        Dim I As Integer = 0, S_ID As Long = 0, S_DR As Boolean = False
        X_Liste = New DataTable()
        X_Liste.Columns.Add("ID", GetType(System.Int32))
        X_Liste.Columns.Add("AD", GetType(System.String))
        X_Liste.Columns.Add("DR", GetType(System.Boolean))
        For I = 0 To F.CheckedListBox1.Items.Count - 1
            Dz = F.CheckedListBox1.GetItemText(F.CheckedListBox1.Items(I)).ToString
            S_ID = X_Val(Oku(Dz, "ID"))
            S_AD = Trim(Oku(Dz, "AD"))
            S_DR = F.CheckedListBox1.GetItemChecked(I)
            R = X_Liste.NewRow()
            R("ID") = S_ID
            R("AD") = S_AD
            R("DR") = S_DR
            X_Liste.Rows.Add(R)
        Next I
    End Function
    ''' <summary>
    ''' Joins checked items in list order with ", ": for "ID" the parsed numbers, e.g. "7, 42"; for
    ''' any other key the names in single quotes, e.g. "'Elma', 'Armut'". Returns "" when nothing is
    ''' checked.
    ''' </summary>
    Public Function X_Secilenler(ByVal AD_ID As String) As String
        'Seçili olanları geriye döndürür.
        Dim Dz As String = ""
        X_Secilenler = ""
        Dim I As Integer = 0
        AD_ID = UCase(AD_ID)
        For I = 0 To F.CheckedListBox1.Items.Count - 1
            Dz = F.CheckedListBox1.GetItemText(F.CheckedListBox1.Items(I)).ToString
            If F.CheckedListBox1.GetItemChecked(I) = True Then
                If X_Secilenler = "" Then
                    If AD_ID = "ID" Then X_Secilenler = Trim(Str(X_Val(Oku(Dz, AD_ID)))) Else X_Secilenler = "'" & Oku(Dz, AD_ID) & "'"
                Else
                    If AD_ID = "ID" Then X_Secilenler = X_Secilenler & ", " & Trim(Str(X_Val(Oku(Dz, AD_ID)))) Else X_Secilenler = X_Secilenler & ", '" & Oku(Dz, AD_ID) & "'"
                End If
            End If
        Next I
    End Function
    ''' <summary>
    ''' Builds an item's text by left-padding the ID with zeros to ID_LEN, e.g. 7 and "Elma" give
    ''' "0007 Elma"; a longer ID keeps only its first ID_LEN characters, so 12345 is stored and read
    ''' back as 1234.
    ''' </summary>
    Private Function Deger(ByVal Id As Long, ByVal Adi As String) As String
        Dim X As String = ""
        X = ""
        X = Trim(Str(Id))
        If Len(X) < ID_LEN Then X = New String("0", ID_LEN - Len(X)) & X Else X = Mid$(X, 1, ID_LEN)
        Deger = X & " " & Adi
    End Function
    ''' <summary>
    ''' Replaces the whole list: existing items are cleared, then each row of Dat adds one item, all
    ''' with the same starting check state Secili.
    ''' </summary>
    Public Sub Ekle_Data(ByVal Dat As System.Data.DataTable, ByVal FId As String, ByVal FAdi As String, ByVal Secili As Boolean)
        Dim I As Integer = 0
        Dim Dz As String = ""
        F.CheckedListBox1.Items.Clear()
        For I = 0 To Dat.Rows.Count - 1
            Dz = Deger(NULN(Dat, I, FId), NULA(Dat, I, FAdi))
            F.CheckedListBox1.Items.Add(Dz, Secili)
        Next I
    End Sub
    ''' <summary>
    ''' Appends one item without clearing the list or checking for a duplicate ID.
    ''' </summary>
    Public Sub Ekle_Veri(ByVal Id As Long, ByVal Adi As String, ByVal Secili As Boolean)
        'Listeye veri ekleme.
        Dim Dz As String = ""
        Dz = Deger(Id, Adi)
        F.CheckedListBox1.Items.Add(Dz, Secili)
    End Sub
    ''' <summary>
    ''' BX and BY are the click point inside Button3 from MouseDown, so subtracting them from the
    ''' screen mouse position gives the button's screen corner.
    ''' </summary>
    Public Sub Goster(ByVal BX As Integer, ByVal BY As Integer)
        Dim TX As Integer = 0
        Dim TY As Integer = 0

        If X_Yon = "AY" Or X_Yon = "" Then
            F.Width = Me.Width
            F.Height = X_Yukseklik

            ' Example: mouse X 500, BX 10, Button3.Left 180, control and pop-up width 200, button
            ' width 20: 500 - 200 + 170 = 470, minus 200 = 270, plus 60 = 330.
            TX = MousePosition.X - Me.Width + (Button3.Left - BX)
            TX = TX - F.Width
            TX = TX + Button3.Width + 40

            ' Top edge 25 pixels below the button's top, so the list drops underneath it.
            TY = MousePosition.Y - BY + 25

            F.Location = New Point(TX, TY)
            F.Visible = True
        Else
            F.Width = Me.Width
            F.Height = X_Yukseklik

            TX = MousePosition.X - Me.Width + (Button3.Left - BX)
            TX = TX - F.Width
            TX = TX + Button3.Width + 40

            ' Upward case: the list's bottom edge sits at the button's top.
            TY = MousePosition.Y - BY - X_Yukseklik

            F.Location = New Point(TX, TY)
            F.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Moving focus away from the control hides the pop-up.
    ''' </summary>
    Private Sub CbMs_Leave(sender As Object, e As System.EventArgs) Handles Me.Leave
        F.Visible = False
    End Sub

    ''' <summary>
    ''' Each press toggles the pop-up, passing the click point inside the button on to Goster.
    ''' </summary>
    Private Sub Button3_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Button3.MouseDown
        If F.Visible = True Then
            'Gizle
            F.Visible = False
        ElseIf F.Visible = False Then
            'acil
            Goster(e.X, e.Y)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Hands TextBox1 to F so the pop-up form can work with it.
    ''' </summary>
    Private Sub CbMs_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ''Listenin ad aliyor
        F.TX = TextBox1
    End Sub

    ''' <summary>
    ''' Re-raises F's XX_OLAY with the same ID, name and check state, so users of the control only
    ''' need to handle X_OLAY.
    ''' </summary>
    Sub OLAY(ByVal ID As Long, ByVal AD As String, ByVal SEC As Boolean) Handles F.XX_OLAY
        ''Diger forma gecme islemi
        RaiseEvent X_OLAY(ID, AD, SEC)
    End Sub
End Class
