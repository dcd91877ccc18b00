''' <summary>
''' A message-box style form. On load it colours the title label by its exact text and sets the
''' button and link captions from the language code in L_LISAN. Each of the three buttons stores its
''' own result value in CIKAN and hides the form rather than closing it, so the instance and its
''' result remain readable afterwards. The link copies the message body to the clipboard.
''' </summary>
Public Class bilgi
    ''' <summary>
    ''' Stays Nothing until a button is clicked, then holds XL_Evet, XL_Tamam or XL_Hayir, whatever
    ''' language the captions were shown in.
    ''' </summary>
    Public CIKAN As String
    Private Sub bilgi_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.DoubleBuffered = True
        ' Exact matches only; any other title keeps the colour set in the designer.
        If BASLIK.Text = "Uyarı" Then BASLIK.ForeColor = Color.Red
        If BASLIK.Text = "Bilgi" Then BASLIK.ForeColor = Color.Green
        If BASLIK.Text = "Hata" Then BASLIK.ForeColor = Color.Black
        ' A language code matching no case leaves the designer's captions unchanged.
        Select Case L_LISAN
            Case "a_turkce" 'TÜRKÇE
                BEVET.Text = "&Evet"
                BHAYIR.Text = "&Hayır"
                BTAMAM.Text = "&Tamam"
                LinkLabel1.Text = "Bilgi mesajını kopyala"
            Case "a_english" 'İNGİLİZCE
                BEVET.Text = "&Yes"
                BHAYIR.Text = "&No"
                BTAMAM.Text = "&Ok"
                LinkLabel1.Text = "Copy Message"
            Case "a_german" 'ALMANCA
                BEVET.Text = "&Ja"
                BHAYIR.Text = "&Nein"
                BTAMAM.Text = "&Ok"
                LinkLabel1.Text = "Kopieren Nachricht"
            Case "a_french" 'FRANSIZCA
                BEVET.Text = "&Oui"
                BHAYIR.Text = "&Non"
                BTAMAM.Text = "&D'accord "
                LinkLabel1.Text = "Une copie du message"
            Case "a_russian" 'RUSÇA
                BEVET.Text = "&Да"
                BHAYIR.Text = "&Нет"
                BTAMAM.Text = "&Хорошо"
                LinkLabel1.Text = "Копия сообщения"
            Case "a_flameng" 'FLAMENGÇA
                BEVET.Text = "&Ja"
                BHAYIR.Text = "&Nee"
                BTAMAM.Text = "&Oke"
                LinkLabel1.Text = "Copy Bericht"
            Case "a_farsca" 'FARSÇA
                ' Captions in these scripts carry no ampersand, so these buttons get no keyboard
                ' access key.
                BEVET.Text = "بله"
                BHAYIR.Text = "بدون"
                BTAMAM.Text = "خوب"
                LinkLabel1.Text = "کپی پیام"
            Case "a_cince" 'ÇİNCE
                BEVET.Text = "是"
                BHAYIR.Text = "否"
                BTAMAM.Text = "好的"
                LinkLabel1.Text = "复制消息"
            Case "a_arapca" 'ARAPÇA
                BEVET.Text = "نعم"
                BHAYIR.Text = "لا"
                BTAMAM.Text = "موافق"
                LinkLabel1.Text = "نسخة رسالة"
            Case "a_japonca" 'JAPONCA
                BEVET.Text = "はい"
                BHAYIR.Text = "いいえ"
                BTAMAM.Text = "玉"
                LinkLabel1.Text = "コピーメッセージ"
            Case "a_italyan" 'İTALYANCA
                BEVET.Text = "&Sì"
                BHAYIR.Text = "&No"
                BTAMAM.Text = "&Ok"
                LinkLabel1.Text = "Copia dei messaggi"
            Case "a_ispanyol" 'İSPANYOLCA
                BEVET.Text = "&Sí"
                BHAYIR.Text = "&No"
                BTAMAM.Text = "&Vale"
                LinkLabel1.Text = "Copia del mensaje"
            Case "a_azeri" 'AZERİCE
                ' Only this case uses the XL_ values as captions, so the button text here equals
                ' the value later stored in CIKAN.
                BEVET.Text = XL_Evet
                BHAYIR.Text = XL_Hayir
                BTAMAM.Text = XL_Tamam
                LinkLabel1.Text = "Məlumat mesajını kopyala"
        End Select
    End Sub
    Private Sub BEVET_Click(sender As Object, e As EventArgs) Handles BEVET.Click
        CIKAN = XL_Evet
        ' Setting Visible to False ends a ShowDialog call while keeping the form undisposed, so
        ' CIKAN can still be read.
        Visible = False
    End Sub
    Private Sub BTAMAM_Click(sender As Object, e As EventArgs) Handles BTAMAM.Click
        CIKAN = XL_Tamam
        Visible = False
    End Sub
    Private Sub BHAYIR_Click(sender As Object, e As EventArgs) Handles BHAYIR.Click
        CIKAN = XL_Hayir
        Visible = False
    End Sub
    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' Only the message body from METIN is copied, without the title.
        Clipboard.SetDataObject(METIN.Text)
    End Sub
    Private Sub BASLIK_Click(sender As Object, e As EventArgs) Handles BASLIK.Click
    End Sub
    Private Sub METIN_VScroll(sender As Object, e As EventArgs) Handles METIN.VScroll
    End Sub
End Class
