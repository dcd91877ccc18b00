' Keeps one invoice header and an in-memory list of its lines, and handles adding and deleting
' lines. Fatura_Satir_Ekle fills a line from the header's invoice type and id and from the stock
' card, then appends it to Fatura_Satirlari without touching the database. Fatura_Satir_Sil does
' the reverse: it leaves the list alone and removes the line's stored rows with SQL, undoing the
' order link first. The header's type and id must be set before either call.
Partial Public Class X_Fatura
    Public Fatura_Baslik As New Veri_Master
    Public Fatura_Satirlari As New List(Of Veri_Detay)
    ''' <summary>
    ''' Set only by Fatura_Satir_Sil, and never cleared on success, so it is meaningful only right
    ''' after that method returns False.
    ''' </summary>
    Public Hata_text As String = ""
    Public Sub Fatura_Baslik_Temizle()
        Me.Fatura_Baslik.Temizle()
    End Sub
    Public Sub Fatura_Satirlari_Temizle()
        Me.Fatura_Satirlari.Clear()
    End Sub

    ''' <summary>
    ''' Replaces the objects the field initializers already created, so a new instance starts with
    ''' an empty header and no lines.
    ''' </summary>
    Public Sub New()
        Me.Fatura_Baslik = New lannolix.X_Fatura.Veri_Master
        Me.Fatura_Satirlari = New System.Collections.Generic.List(Of lannolix.X_Fatura.Veri_Detay)
    End Sub

    ''' <summary>
    ''' Works on database rows keyed by the line's a_tur, a_id and a_sira. The line stays in
    ''' Fatura_Satirlari, so callers that keep the list in sync must remove it there themselves.
    ''' </summary>
    Public Function Fatura_Satir_Sil(ByVal Sat As Veri_Detay) As Boolean
        Dim _TABLO As New DataTable
        Dim _SQL As String = ""
        Dim STK As bririrex.STOK_BILGI
        Dim Stok_id As Int64 = 0
        Dim sntl As Int64 = 0

        STK = New bririrex.STOK_BILGI

        If Fatura_Baslik.a_tur = 0 Or Fatura_Baslik.a_id = 0 Then
            Hata_text = "Satırı Silinecek Evrak Seçilmemiş."
            Return False
        End If
        ' Any nonzero a_kesin counts as approved, and the whole delete is refused.
        If Fatura_Baslik.a_kesin <> 0 Then
            Hata_text = "Onaylı Evrakdan Satır Silinemez. Önce Onayını Kaldırınız."
            Return False
        End If
        If Sat.a_tur = 0 Or Sat.a_id = 0 Then
            Hata_text = "Satırı Silinecek Evrak Seçilmemiş."
            Return False
        End If

        Dim SATTUR As Int64 = Me.Fatura_Baslik.a_tur

        ' Header types outside both lists fall through to Return True without running any SQL.
        Select Case SATTUR
            ' This group clears stkcdet rows. The second group clears stkgdet rows and is
            ' otherwise step-for-step the same.
            Case 10, 11, 12, 13, 14, 16, 40, 41, 42, 70, 75, 96
                STK.BOSALT()
                STK.BUL(Sat.a_stok_id)

                ' A line whose type differs from the header came from a linked document. For
                ' example, a header of type 10 with a line of type 40 is refused.
                If Not Fatura_Baslik.a_tur = Sat.a_tur Then
                    Hata_text = "Bağlı İrsaliye Satırı Silinemez."
                    Return False
                End If

                _SQL = ""
                ' Looks up the order line this invoice line closed. Only its first row is used
                ' below.
                _SQL = "SELECT a_siptur, a_sipid, a_sipsira, a_fistur, a_fisid, a_fissira "
                _SQL = _SQL & " FROM " & bririrex.KUL.tper & "sipbag"
                _SQL = _SQL & " WHERE "
                _SQL = _SQL & " a_fistur  = " & Sat.a_tur & " and "
                _SQL = _SQL & " a_fisid   = " & Sat.a_id & " and "
                _SQL = _SQL & " a_fissira = " & Sat.a_sira & " "
                _TABLO = bririrex.SQL_TABLO(_SQL, "T", False, False, False)

                _SQL = ""
                _SQL = "Update " & bririrex.KUL.tper & "sipdet"
                ' Gives the quantity back to the order line. For example, a_kapamik 10 minus a_mik
                ' 4 leaves 6. This must run before the sipbag delete, because that link row
                ' supplies the order keys.
                _SQL = _SQL & " SET a_kapamik = a_kapamik - " & Sat.a_mik
                _SQL = _SQL & " WHERE (a_tur = " & bririrex.NULN(_TABLO, 0, "a_siptur") & ") AND (a_id = " & bririrex.NULN(_TABLO, 0, "a_sipid") & ") AND (a_sira = " & bririrex.NULN(_TABLO, 0, "a_sipsira") & ")"
                bririrex.SQL_KOS(_SQL, False)

                _SQL = "DELETE "
                _SQL = _SQL & " FROM " & bririrex.KUL.tper & "sipbag"
                _SQL = _SQL & " WHERE "
                _SQL = _SQL & " a_fistur  = " & Sat.a_tur & " and "
                _SQL = _SQL & " a_fisid   = " & Sat.a_id & " and "
                _SQL = _SQL & " a_fissira = " & Sat.a_sira & " "
                bririrex.SQL_KOS(_SQL, False)

                _SQL = ""
                _SQL = "DELETE FROM " & bririrex.KUL.tper & "stkcdet"
                _SQL = _SQL & " WHERE a_tur = " & Sat.a_tur & " AND a_id = " & Sat.a_id & " AND a_sira = " & Sat.a_sira & ""
                ' The batch rows in stokparti are deleted only when SQL_KOS reports success for
                ' the stock movement delete.
                If bririrex.SQL_KOS(_SQL) Then
                    _SQL = ""
                    _SQL = "DELETE FROM " & bririrex.KUL.tfrm & "stokparti"
                    _SQL = _SQL & " WHERE "
                    _SQL = _SQL & " (a_tur = " & Sat.a_tur & ") AND "
                    _SQL = _SQL & " (a_id = " & Sat.a_id & ") AND "
                    _SQL = _SQL & " (a_sira = " & Sat.a_sira & ") AND "
                    _SQL = _SQL & " (a_stok_id = " & Sat.a_stok_id & ") "
                    bririrex.SQL_KOS(_SQL, False)
                End If

                ' For stock cards whose reference type is "A", the extra stock rows that point
                ' back to this line through a_refsira are removed too.
                If STK.SKART.S43_a_reftip = "A" Then
                    _SQL = "DELETE FROM " & bririrex.KUL.tper & "stkcdet"
                    _SQL = _SQL & " WHERE (a_tur = " & Sat.a_tur & ") AND (a_id = " & Sat.a_id & ") AND (a_refsira = " & Sat.a_sira & ")"
                    bririrex.SQL_KOS(_SQL, False)
                End If
            Case 17, 18, 19, 20, 21, 22, 43, 44, 54, 69, 71, 87, 88
                STK.BOSALT()
                STK.BUL(Sat.a_stok_id)

                If Not Fatura_Baslik.a_tur = Sat.a_tur Then
                    Hata_text = "Bağlı İrsaliye Satırı Silinemez."
                    Return False
                End If

                _SQL = ""
                _SQL = "SELECT a_siptur, a_sipid, a_sipsira, a_fistur, a_fisid, a_fissira "
                _SQL = _SQL & " FROM " & bririrex.KUL.tper & "sipbag"
                _SQL = _SQL & " WHERE "
                _SQL = _SQL & " a_fistur  = " & Sat.a_tur & " and "
                _SQL = _SQL & " a_fisid   = " & Sat.a_id & " and "
                _SQL = _SQL & " a_fissira = " & Sat.a_sira & " "
                _TABLO = bririrex.SQL_TABLO(_SQL, "T", False, False, False)

                _SQL = ""
                _SQL = "Update " & bririrex.KUL.tper & "sipdet"
                _SQL = _SQL & " SET a_kapamik = a_kapamik - " & Sat.a_mik
                _SQL = _SQL & " WHERE (a_tur = " & bririrex.NULN(_TABLO, 0, "a_siptur") & ") AND (a_id = " & bririrex.NULN(_TABLO, 0, "a_sipid") & ") AND (a_sira = " & bririrex.NULN(_TABLO, 0, "a_sipsira") & ")"
                bririrex.SQL_KOS(_SQL, False)

                _SQL = "DELETE "
                _SQL = _SQL & " FROM " & bririrex.KUL.tper & "sipbag"
                _SQL = _SQL & " WHERE "
                _SQL = _SQL & " a_fistur  = " & Sat.a_tur & " and "
                _SQL = _SQL & " a_fisid   = " & Sat.a_id & " and "
                _SQL = _SQL & " a_fissira = " & Sat.a_sira & " "
                bririrex.SQL_KOS(_SQL, False)

                _SQL = ""
                _SQL = "DELETE FROM " & bririrex.KUL.tper & "stkgdet"
                _SQL = _SQL & " WHERE a_tur = " & Sat.a_tur & " AND a_id = " & Sat.a_id & " AND a_sira = " & Sat.a_sira & ""
                If bririrex.SQL_KOS(_SQL) Then
                    _SQL = ""
                    _SQL = "DELETE FROM " & bririrex.KUL.tfrm & "stokparti"
                    _SQL = _SQL & " WHERE "
                    _SQL = _SQL & " (a_tur = " & Sat.a_tur & ") AND "
                    _SQL = _SQL & " (a_id = " & Sat.a_id & ") AND "
                    _SQL = _SQL & " (a_sira = " & Sat.a_sira & ") AND "
                    _SQL = _SQL & " (a_stok_id = " & Sat.a_stok_id & ") "
                    bririrex.SQL_KOS(_SQL, False)
                End If

                If STK.SKART.S43_a_reftip = "A" Then
                    _SQL = "DELETE FROM " & bririrex.KUL.tper & "stkgdet"
                    _SQL = _SQL & " WHERE (a_tur = " & Sat.a_tur & ") AND (a_id = " & Sat.a_id & ") AND (a_refsira = " & Sat.a_sira & ")"
                    bririrex.SQL_KOS(_SQL, False)
                End If
        End Select

        ' Returns True even when the later SQL calls fail, because their results are ignored apart
        ' from the check before the stokparti delete.
        Return True
    End Function
    ''' <summary>
    ''' Prepares the line in place and appends it. Failures show a message box or return silently,
    ''' and Hata_text is not set.
    ''' </summary>
    Public Function Fatura_Satir_Ekle(ByVal Sat As Veri_Detay) As Boolean
        If Fatura_Baslik.Fatura_Turu = 0 Then
            bririrex.MKUTU("Fatura Başlık Türü Belirtilmemiş.", "T", "Hata")
            Return False
        End If

        Dim _STK As New bririrex.STOK_BILGI
        ' An unknown stock id returns False without any message.
        If Not _STK.BUL(Sat.Stok_Id) Then
            Return False
        End If

        ' Both the document keys and the invoice keys come from the header, so a_tur and a_fattur
        ' end up equal.
        Sat.a_tur = Me.Fatura_Baslik.Fatura_Turu
        Sat.a_id = Me.Fatura_Baslik.Fatura_Id
        Sat.a_fattur = Me.Fatura_Baslik.Fatura_Turu
        Sat.a_fatid = Me.Fatura_Baslik.Fatura_Id
        ' For an abroad invoice (a_yurtdisi = 1), the VAT rate, a_otv and a_oivy are forced to
        ' zero, overriding any values the caller set.
        If Me.Fatura_Baslik.a_yurtdisi = 1 Then
            Sat.Satir_Kdv_Orani = 0
            Sat.a_otv = 0
            Sat.a_oivy = 0
        End If

        ' A zero unit multiplier becomes 1, and a blank or whitespace-only unit becomes "Adet".
        If Sat.Satir_Islem_Birim_Miktari = 0 Then
            Sat.Satir_Islem_Birim_Miktari = 1
        End If
        If Trim(Sat.Satir_Islem_Birimi) = "" Then
            Sat.Satir_Islem_Birimi = "Adet"
        End If

        ' Only an exactly empty description is replaced by the stock card name, so whitespace is
        ' kept, unlike the trimmed unit check.
        If Sat.Satir_Aciklamasi = "" Then
            Sat.Satir_Aciklamasi = _STK.SKART.S02_adi
        End If

        ' The caller's object is added itself, so the changes made above are visible through both
        ' references.
        Me.Fatura_Satirlari.Add(Sat)
        Return True
    End Function
End Class
