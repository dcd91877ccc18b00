' Takes back the approval of the invoice loaded in Fatura_Baslik and Fatura_Satirlari and undoes
' what that approval posted. Fatura_OnayIptal runs its checks first and reports a refusal through
' Hata_text and a False result. It then removes agenda entries, writes a log text, and calls the
' reflection routines with 0 for the document's type group. belge_kredi works on the document's
' installment row. With 0 it deletes the down-payment and maturity-difference movements and
' reverses the balances they changed. With 1 it deletes and then posts those movements again.
Partial Public Class X_Fatura


    ''' <summary>
    ''' Every refusal happens before anything is changed. A document whose a_kesin is not 1 counts
    ''' as already unapproved and returns True with no log entry and no changes.
    ''' </summary>
    Public Function Fatura_OnayIptal() As Boolean
        Dim Ack_ As String = ""
        Dim DT As New DataTable
        Dim T_Count As Long = 0
        Dim IND_ As New STOK_BILGI
        Dim SAYAC_ As Long = 0
        Dim CARI_ As New CCARD
        Dim SQL_IPTAL_COMMAND As String = ""
        Dim TUR_NAME As String = ""
        Dim AMBARKOD As String = ""
        Dim AMBARADI As String = ""
        ' Either key being zero means no document is loaded.
        If Fatura_Baslik.a_tur = 0 Or Fatura_Baslik.a_id = 0 Then
            Hata_text = "Onayı İptal Edilecek Evrak Seçilmemiş."
            Return False
        End If

        If Fatura_Baslik.a_kesin <> 1 Then
            Return True
        End If
        If KUL.PRM_BelgeIptal = XL_Hayir Then
            Hata_text = "Kullanıcınızın Belge Onayı Kaldırma Hakkı yok."
            Return False
        End If
        ' The customer, type name and warehouse code and name are fetched only to fill the log
        ' text built below.
        CARI_.BUL_ID(Fatura_Baslik.a_cari_id)
        TUR_NAME = VT_BILGI(KUL.tper & "maxid", "a_id", "a_adi", Fatura_Baslik.a_tur)
        AMBARKOD = VT_BILGI(KUL.tfrm & "ambar", "a_id", "a_kod", Fatura_Baslik.a_ambar_id)
        AMBARADI = VT_BILGI(KUL.tfrm & "ambar", "a_id", "a_adi", Fatura_Baslik.a_ambar_id)
        ' This check runs before Ajanda_Kayit_Sil, so a refused document keeps its agenda entries.
        If TAKSITLI_MI() Then
            Hata_text = "Taksitli satış ile ödemesi olan evrak geri alınamaz. Önce ödemiyi iptal ediniz."
            Return False
        End If

        ' Agenda entries are removed for every type that passes the checks. A type in neither Case
        ' group loses only these entries, and the function still returns True.
        Ajanda_Kayit_Sil(Fatura_Baslik.a_tur, Fatura_Baslik.a_id)

        ' The first group is logged as a sale and the second as a purchase. Only the first group
        ' calls belge_kredi and Boyut_Yansit.
        Select Case Fatura_Baslik.a_tur
            Case 10, 11, 12, 13, 14, 16, 40, 41, 42, 70, 75, 96
                Ack_ = ""
                ' The log text has one labelled field per line.
                Ack_ = Ack_ + "Tür Id        : " & CStr(Fatura_Baslik.a_tur) & vbNewLine
                Ack_ = Ack_ + "Tür Adı       : " & TUR_NAME & vbNewLine
                Ack_ = Ack_ + "Kayıt Id      : " & CStr(Fatura_Baslik.a_id) & vbNewLine
                Ack_ = Ack_ + "İşlem No      : " & Fatura_Baslik.a_kod & vbNewLine
                Ack_ = Ack_ + "Belge Nosu    : " & Fatura_Baslik.a_bno & vbNewLine
                Ack_ = Ack_ + "İşlem Tarihi  : " & Fatura_Baslik.a_tarih & vbNewLine
                Ack_ = Ack_ + "İrsaliye No   : " & Fatura_Baslik.a_irsaliye & vbNewLine
                Ack_ = Ack_ + "İrsaliye Tar. : " & Fatura_Baslik.a_irsaliyetar & vbNewLine
                Ack_ = Ack_ + "Vade Tar.     : " & Fatura_Baslik.a_vadetarihi & vbNewLine
                Ack_ = Ack_ + "Cari Kodu     : " & CARI_.CARI.C01_kod & vbNewLine
                Ack_ = Ack_ + "Cari Adı      : " & CARI_.CARI.C02_adi & vbNewLine
                Ack_ = Ack_ + "Depo Kodu     : " & AMBARKOD & vbNewLine
                Ack_ = Ack_ + "Depo Adı      : " & AMBARADI & vbNewLine
                Ack_ = Ack_ + "Fatura Tipi   : " & Fatura_Baslik.a_ka & vbNewLine
                Ack_ = Ack_ + "Fatura Grubu  : " & Fatura_Baslik.a_fattur & vbNewLine
                Ack_ = Ack_ + "Fatura Satır S: " & Fatura_Satirlari.Count & vbNewLine
                Ack_ = Ack_ + "Fatura Açıklam: " & Fatura_Baslik.a_ack & vbNewLine
                Ack_ = Ack_ + " * Gen İskont : " & Fatura_Baslik.a_giskonto & vbNewLine
                ' Ara Toplam is the grand total minus a_indirtop; for example, 1180 and 100 give
                ' 1080.
                Ack_ = Ack_ + " * Ara Toplam : " & CStr(Fatura_Baslik.a_tuttop - Fatura_Baslik.a_indirtop) & vbNewLine
                Ack_ = Ack_ + " * Ötv Toplam : " & Fatura_Baslik.a_otvtop & vbNewLine
                Ack_ = Ack_ + " * Öiv Toplam : " & Fatura_Baslik.a_oivt & vbNewLine
                Ack_ = Ack_ + " * Kdv Toplam : " & Fatura_Baslik.a_kdvtop & vbNewLine
                Ack_ = Ack_ + " * İsk Toplam : " & Fatura_Baslik.a_isktop & vbNewLine
                Ack_ = Ack_ + " * Gen Toplam : " & Fatura_Baslik.a_tuttop & vbNewLine
                ' The log entry is written before any reversal call runs.
                Sil_Log("Satış Faturası", XL_ONAYIPTAL, Fatura_Baslik.a_tur, Fatura_Baslik.a_id, Fatura_Baslik.a_kod, Fatura_Baslik.a_bno, TUR_NAME, Ack_)
                ' belge_kredi returns at once for types 40, 41, 42 and 96. In this group, only 10
                ' to 16, 70 and 75 have installment movements removed.
                belge_kredi(0)
                belge_yansit(0)
                stok_yansit(0)
                Boyut_Yansit(0, Fatura_Baslik.a_tur, Fatura_Baslik.a_id)
            ' Purchase types skip belge_kredi and Boyut_Yansit. Only belge_yansit and stok_yansit
            ' run, plus the extra delete for type 88.
            Case 17, 18, 19, 20, 21, 22, 43, 44, 54, 69, 71, 87, 88
                Ack_ = ""
                Ack_ = Ack_ + "Tür Id        : " & CStr(Fatura_Baslik.a_tur) & vbNewLine
                Ack_ = Ack_ + "Tür Adı       : " & TUR_NAME & vbNewLine
                Ack_ = Ack_ + "Kayıt Id      : " & CStr(Fatura_Baslik.a_id) & vbNewLine
                Ack_ = Ack_ + "İşlem No      : " & Fatura_Baslik.a_kod & vbNewLine
                Ack_ = Ack_ + "Belge Nosu    : " & Fatura_Baslik.a_bno & vbNewLine
                Ack_ = Ack_ + "İşlem Tarihi  : " & Fatura_Baslik.a_tarih & vbNewLine
                Ack_ = Ack_ + "İrsaliye No   : " & Fatura_Baslik.a_irsaliye & vbNewLine
                Ack_ = Ack_ + "İrsaliye Tar. : " & Fatura_Baslik.a_irsaliyetar & vbNewLine
                Ack_ = Ack_ + "Vade Tar.     : " & Fatura_Baslik.a_vadetarihi & vbNewLine
                Ack_ = Ack_ + "Cari Kodu     : " & CARI_.CARI.C01_kod & vbNewLine
                Ack_ = Ack_ + "Cari Adı      : " & CARI_.CARI.C02_adi & vbNewLine
                Ack_ = Ack_ + "Depo Kodu     : " & AMBARKOD & vbNewLine
                Ack_ = Ack_ + "Depo Adı      : " & AMBARADI & vbNewLine
                Ack_ = Ack_ + "Fatura Tipi   : " & Fatura_Baslik.a_ka & vbNewLine
                Ack_ = Ack_ + "Fatura Grubu  : " & Fatura_Baslik.a_fattur & vbNewLine
                Ack_ = Ack_ + "Fatura Satır S: " & Fatura_Satirlari.Count & vbNewLine
                Ack_ = Ack_ + "Fatura Açıklam: " & Fatura_Baslik.a_ack & vbNewLine
                Ack_ = Ack_ + " * Gen İskont : " & Fatura_Baslik.a_giskonto & vbNewLine
                Ack_ = Ack_ + " * Ara Toplam : " & CStr(Fatura_Baslik.a_tuttop - Fatura_Baslik.a_indirtop) & vbNewLine
                Ack_ = Ack_ + " * Ötv Toplam : " & Fatura_Baslik.a_otvtop & vbNewLine
                Ack_ = Ack_ + " * Öiv Toplam : " & Fatura_Baslik.a_oivt & vbNewLine
                Ack_ = Ack_ + " * Kdv Toplam : " & Fatura_Baslik.a_kdvtop & vbNewLine
                Ack_ = Ack_ + " * İsk Toplam : " & Fatura_Baslik.a_isktop & vbNewLine
                Ack_ = Ack_ + " * Gen Toplam : " & Fatura_Baslik.a_tuttop & vbNewLine
                Sil_Log("Alış Faturası", XL_ONAYIPTAL, Fatura_Baslik.a_tur, Fatura_Baslik.a_id, Fatura_Baslik.a_kod, Fatura_Baslik.a_bno, TUR_NAME, Ack_)
                ' For type 88, the gidermakbuz rows keyed by this type and id are deleted before
                ' the document and stock reflections are reversed.
                If Fatura_Baslik.a_tur = 88 Then
                    SQL_IPTAL_COMMAND = ""
                    SQL_IPTAL_COMMAND = "DELETE FROM " & KUL.tper & "gidermakbuz"
                    SQL_IPTAL_COMMAND = SQL_IPTAL_COMMAND + " WHERE (a_tur = " & CStr(Fatura_Baslik.a_tur) & ") AND (a_id = " & CStr(Fatura_Baslik.a_id) & ")"
                    SQL_KOS(SQL_IPTAL_COMMAND, False)
                End If
                belge_yansit(0)
                stok_yansit(0)
        End Select
        ' True is returned whatever the reflection calls did.
        Return True
    End Function

    ''' <summary>
    ''' Reads the document's takdet row and acts on its a_pesinat and a_vadefark amounts. kesin 0
    ''' removes the matching nakitgc movements and reverses balances. kesin 1 re-posts them. Any
    ''' other value does nothing after the query.
    ''' </summary>
    Public Sub belge_kredi(ByVal kesin As Long)

        Dim Ack_ As String = ""
        Dim _CARI As New TERS_ISLEM
        Dim SAYAC_ As Integer = 0
        Dim Kredi_ileri As New DataTable
        Dim DT As New DataTable
        Dim E_kasa_id As Long = 0
        Dim Cname As String = ""
        Dim CARI_ As New CCARD
        ' These types never have installment movements handled here.
        Select Case Fatura_Baslik.a_tur
            Case 40, 41, 42, 43, 44, 69, 96
                Exit Sub
        End Select
        ' The customer code and type name are used only in the descriptions written in the kesin 1
        ' branch.
        CARI_.BUL_ID(Fatura_Baslik.a_cari_id)
        Cname = VT_BILGI(KUL.tper & "maxid", "a_id", "a_adi", Fatura_Baslik.a_tur)
        Ack_ = ""
        Ack_ = "SELECT a_tur, a_id, a_cari, a_tutar, a_pesinat, a_vadefark"
        Ack_ = Ack_ & " FROM " & KUL.tper & "takdet"
        Ack_ = Ack_ & " WHERE (a_tur = " & CStr(Fatura_Baslik.a_tur) & ") AND (a_id = " & CStr(Fatura_Baslik.a_id) & ")"
        ' Only row 0 is used. If no row exists, the document has no installment and nothing
        ' changes.
        DT = SQL_TABLO(Ack_, "T", False, False, False)
        If DT.Rows.Count = 0 Then Exit Sub

        If kesin = 0 Then
            ' If the down payment is zero, both its cash-side and account-side movements are left
            ' alone.
            If NULD(DT, 0, "a_pesinat") <> 0 Then

                ' The cash id must be read before the delete below removes the row that holds it.
                ' E_kasa_id stays 0 when no row is found.
                Ack_ = "Select a_kasa_id"
                Ack_ = Ack_ & " FROM " & KUL.tper & "nakitgc"
                Ack_ = Ack_ & " WHERE (a_yer = N'TAKSITPESK') AND (a_yerid = " & CStr(Fatura_Baslik.a_id) & ") AND (a_yertur = " & Fatura_Baslik.a_tur & ")"
                Kredi_ileri = SQL_TABLO(Ack_)

                If Kredi_ileri.Rows.Count > 0 Then
                    E_kasa_id = NULN(Kredi_ileri, 0, "a_kasa_id")
                End If


                Ack_ = ""
                Ack_ = "DELETE FROM " & KUL.tper & "nakitgc"
                Ack_ = Ack_ + " WHERE     (a_yer = N'TAKSITPESK') AND (a_yerid = " & Fatura_Baslik.a_id & ") AND (a_yertur =" & Fatura_Baslik.a_tur & ")"

                ' The cash balance is reduced by the down payment only when SQL_KOS reports
                ' success for the delete.
                If SQL_KOS(Ack_) Then
                    BG.kasa_guncelle(E_kasa_id, NULD(DT, 0, "a_pesinat"), "B-")
                End If

                Ack_ = ""
                Ack_ = "DELETE FROM " & KUL.tper & "nakitgc"
                Ack_ = Ack_ + " WHERE (a_yer = N'TAKSITPESC') AND (a_yerid = " & Fatura_Baslik.a_id & ") AND (a_yertur =" & Fatura_Baslik.a_tur & ")"
                ' The account-side copy is reversed with A-, matching the A+ used when kesin 1
                ' posts it. The cash side uses B-, matching B+.
                If SQL_KOS(Ack_) Then
                    BG.cari_guncelle(Fatura_Baslik.a_cari_id, NULD(DT, 0, "a_pesinat"), "A-")
                End If

            End If


            ' Reverses the maturity difference, which kesin 1 posts to the customer with B+.
            If NULD(DT, 0, "a_vadefark") <> 0 Then
                Ack_ = ""
                Ack_ = "DELETE FROM " & KUL.tper & "nakitgc"
                Ack_ = Ack_ + " WHERE (a_yer = N'TAKSITVADE') AND (a_yerid = " & Fatura_Baslik.a_id & ") AND (a_yertur =" & Fatura_Baslik.a_tur & ")"
                If SQL_KOS(Ack_) Then
                    BG.cari_guncelle(Fatura_Baslik.a_cari_id, NULD(DT, 0, "a_vadefark"), "B-")
                End If

            End If

        End If
        ' Each movement is deleted before it is added again. A repeated call therefore replaces
        ' the nakitgc rows instead of duplicating them.
        If kesin = 1 Then


            If NULD(DT, 0, "a_vadefark") <> 0 Then
                Ack_ = ""
                Ack_ = "DELETE FROM " & KUL.tper & "nakitgc"
                Ack_ = Ack_ + " WHERE (a_yer = N'TAKSITVADE') AND (a_yerid = " & Fatura_Baslik.a_id & ") AND (a_yertur =" & Fatura_Baslik.a_tur & ")"

                ' The balance is reversed only when P_KOS returns more than zero. A first posting
                ' with no earlier row leaves the balance unchanged before the new amount is added.
                If P_KOS(Ack_) > 0 Then
                    BG.cari_guncelle(Fatura_Baslik.a_cari_id, NULD(DT, 0, "a_vadefark"), "B-")
                End If

                ' The new account entry carries the customer as both the target and the reference.
                ' Its description joins the customer code, process number, document number and
                ' type name.
                _CARI.T03_T_ID = Fatura_Baslik.a_cari_id
                _CARI.T05_BELGE_NO = "0"
                _CARI.T06_REF_ID = Fatura_Baslik.a_cari_id
                _CARI.T07_TARIH = Fatura_Baslik.a_tarih
                _CARI.T08_ACK = "" & CARI_.CARI.C01_kod & " Nolu Müşterinin," & Fatura_Baslik.a_kod & " İşlem Nolu," & Fatura_Baslik.a_bno & " Belge Nolu," & Cname & "nın Vade Farkı"
                _CARI.T09_MEBLA = NULD(DT, 0, "a_vadefark")
                _CARI.T10_YER = "TAKSITVADE"
                _CARI.T11_YER_ID = Fatura_Baslik.a_id
                _CARI.T12_YER_TUR = Fatura_Baslik.a_tur
                ' The balance rises by the maturity difference only if CARI_EKLE(24) succeeds.
                If _CARI.CARI_EKLE(24) Then
                    BG.cari_guncelle(Fatura_Baslik.a_cari_id, NULD(DT, 0, "a_vadefark"), "B+")
                End If


            End If

            ' The down payment is posted twice: first as a cash entry, then as an account entry.
            ' The second is attempted only if the first succeeds.
            If NULD(DT, 0, "a_pesinat") <> 0 Then
                Ack_ = "Select a_kasa_id"
                Ack_ = Ack_ & " FROM " & KUL.tper & "nakitgc"
                Ack_ = Ack_ & " WHERE (a_yer = N'TAKSITPESK') AND (a_yerid = " & CStr(Fatura_Baslik.a_id) & ") AND (a_yertur = " & Fatura_Baslik.a_tur & ")"
                Kredi_ileri = SQL_TABLO(Ack_)

                ' The old movement's cash id is used for the reversal. If no earlier row exists,
                ' E_kasa_id stays 0.
                If Kredi_ileri.Rows.Count > 0 Then
                    E_kasa_id = NULN(Kredi_ileri, 0, "a_kasa_id")
                End If


                Ack_ = ""
                Ack_ = "DELETE FROM " & KUL.tper & "nakitgc"
                Ack_ = Ack_ + " WHERE     (a_yer = N'TAKSITPESK') AND (a_yerid = " & Fatura_Baslik.a_id & ") AND (a_yertur =" & Fatura_Baslik.a_tur & ")"

                If P_KOS(Ack_) > 0 Then
                    BG.kasa_guncelle(E_kasa_id, NULD(DT, 0, "a_pesinat"), "B-")
                End If

                Ack_ = ""
                Ack_ = "DELETE FROM " & KUL.tper & "nakitgc"
                Ack_ = Ack_ + " WHERE (a_yer = N'TAKSITPESC') AND (a_yerid = " & Fatura_Baslik.a_id & ") AND (a_yertur =" & Fatura_Baslik.a_tur & ")"

                If P_KOS(Ack_) > 0 Then
                    BG.cari_guncelle(Fatura_Baslik.a_cari_id, NULD(DT, 0, "a_pesinat"), "A-")
                End If

                ' The new cash entry goes to KUL.ID_KASA, not to E_kasa_id. Re-posting can
                ' therefore move the down payment to a different cash id than the one it was
                ' reversed from.
                _CARI.T03_T_ID = KUL.ID_KASA
                _CARI.T05_BELGE_NO = "0"
                _CARI.T06_REF_ID = Fatura_Baslik.a_cari_id
                _CARI.T07_TARIH = Fatura_Baslik.a_tarih
                _CARI.T08_ACK = "" & CARI_.CARI.C01_kod & " Nolu Müşterinin " & Fatura_Baslik.a_tarih & " Başlangıç Tarihli Taksidin Peşinat Ödemesi"
                _CARI.T09_MEBLA = NULD(DT, 0, "a_pesinat")
                _CARI.T10_YER = "TAKSITPESK"
                _CARI.T11_YER_ID = Fatura_Baslik.a_id
                _CARI.T12_YER_TUR = Fatura_Baslik.a_tur
                If _CARI.KASA_EKLE(29) Then
                    BG.kasa_guncelle(KUL.ID_KASA, NULD(DT, 0, "a_pesinat"), "B+")

                    ' _CARI is reused, so every field is set again. Only the target id and the
                    ' location code differ from the cash entry.
                    _CARI.T03_T_ID = Fatura_Baslik.a_cari_id
                    _CARI.T05_BELGE_NO = "0"
                    _CARI.T06_REF_ID = Fatura_Baslik.a_cari_id
                    _CARI.T07_TARIH = Fatura_Baslik.a_tarih
                    _CARI.T08_ACK = "" & CARI_.CARI.C01_kod & " Nolu Müşterinin " & Fatura_Baslik.a_tarih & " Başlangıç Tarihli Taksidin Peşinat Ödemesi"
                    _CARI.T09_MEBLA = NULD(DT, 0, "a_pesinat")
                    _CARI.T10_YER = "TAKSITPESC"
                    _CARI.T11_YER_ID = Fatura_Baslik.a_id
                    _CARI.T12_YER_TUR = Fatura_Baslik.a_tur

                    ' If CARI_EKLE(23) fails, the cash entry and its B+ balance change stay in
                    ' place without the matching account entry.
                    If _CARI.CARI_EKLE(23) Then
                        BG.cari_guncelle(Fatura_Baslik.a_cari_id, NULD(DT, 0, "a_pesinat"), "A+")
                    End If


                End If


            End If


        End If

    End Sub

End Class
