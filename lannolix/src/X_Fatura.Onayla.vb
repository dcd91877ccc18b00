' Approves the invoice loaded in Fatura_Baslik and Fatura_Satirlari. At the first failed check it
' puts a message in Hata_text and returns False; otherwise it returns True. Fatura_Onayla first
' checks the header, the user's approval right and the account and depot codes, then calls
' Fatura_Hesapla so totals are current before any rule compares them. The type codes are split
' into two groups: one checks document numbers, withholding, risk limits, instalments, zero totals
' and minimum stock, then posts through belge_kredi, belge_yansit, stok_yansit and Boyut_Yansit.
' The other checks maximum stock, may update purchase prices, posts through belge_yansit and
' stok_yansit, and writes extra rows for types 22 and 88; both groups add an agenda entry when the
' due date is later than the document date.
Partial Public Class X_Fatura


    Public Function Fatura_Onayla() As Boolean

        Dim SSQL As String = ""

        Dim dt As New DataTable
        Dim dt1 As DataTable
        Dim dt2 As DataTable
        Dim dt3 As New DataTable

        Dim idx1 As Long = 0
        Dim idx2 As Long = 0


        Dim d1 As Long = 0
        Dim d2 As Long = 0


        Dim STKKART As New bririrex.STOK_BILGI
        Dim ust_sip As New CCARD
        Dim bakiye_y As Double
        Dim risk_l As Double
        Dim bakiye As Double
        Dim bakiye_t As String = ""
        Dim risklimitkontrol As Boolean = False
        Dim uyarikontrol As Boolean = False
        Dim Maliyet_son As Double = 0
        Dim acikstk As Double = 0

        Dim kurid As Double
        Dim kurspalis As Double


        If bririrex.Parametre(-1, "061") = "1" Then
            uyarikontrol = True
        End If

        ' The resulting risklimitkontrol flag is read only in the second type group, where it
        ' decides whether purchase prices are offered for update.
        If bririrex.Parametre(-1, "062") = "1" Then
            risklimitkontrol = True
        End If

        ' Either a zero type or a zero id counts as no document selected.
        If Me.Fatura_Baslik.a_tur = 0 Or Me.Fatura_Baslik.a_id = 0 Then
            Me.Hata_text = "Onaylanacak Evrak Seçilmemiş."
            Return False

        End If

        ' Any nonzero a_kesin marks an already approved document, so this method approves a
        ' document at most once.
        If Me.Fatura_Baslik.a_kesin <> 0 Then
            Me.Hata_text = "Onaylı Evrak Tekrar Onaylanamaz."
            Return False
        End If

        If bririrex.KUL.PRM_BelgeOnay = bririrex.XL_Hayir Then
            Me.Hata_text = "Kullanıcınızın Belge Onaylama Hakkı yok."
            Return False
        End If

        Dim st As String = ""

        ' VT_BILGI looks up a_kod by a_id in the KUL.tfrm-prefixed cari table; an empty result is
        ' treated as an invalid account, and the same pattern checks the depot below.
        st = bririrex.VT_BILGI(bririrex.KUL.tfrm & "cari", "a_id", "a_kod", Me.Fatura_Baslik.a_cari_id)
        If st = "" Then
            Me.Hata_text = "Cari Hesap Kodu Hatalı"
            Return False
        End If

        st = bririrex.VT_BILGI(bririrex.KUL.tfrm & "ambar", "a_id", "a_kod", Me.Fatura_Baslik.a_ambar_id)
        If st = "" Then
            Me.Hata_text = "Depo Kodu Hatalı"
            Return False
        End If


        ' Loads the account card into ust_sip; its CARI.C02_adi is used later in the agenda
        ' message text.
        ust_sip.BUL_ID(Me.Fatura_Baslik.a_cari_id)    'Cari Kart  TICARI BUL


        Fatura_Hesapla()  'Önce Dipnotları Bulalım.

        Select Case Me.Fatura_Baslik.a_tur
            Case 10, 11, 12, 13, 14, 16, 40, 41, 42, 70, 75, 96

                ' The duplicate number check runs unless parameter 050 is XL_Hayir, and never for
                ' types 12, 13 and 70. It looks for the same number and type under a different id,
                ' so the current document does not match itself; single quotes are doubled so a
                ' number containing one stays inside the string literal.
                If bririrex.Parametre(-1, "050") <> bririrex.XL_Hayir Then
                    If Me.Fatura_Baslik.a_tur <> 12 And Me.Fatura_Baslik.a_tur <> 13 And Me.Fatura_Baslik.a_tur <> 70 Then
                        SSQL = "SELECT a_bno, a_id"
                        SSQL = SSQL & " FROM " & bririrex.KUL.tper & "stkcmas"
                        SSQL = SSQL & " WHERE a_bno=N'" & Replace(Me.Fatura_Baslik.a_bno, "'", "''") & "' AND a_id <> " & Me.Fatura_Baslik.a_id
                        SSQL = SSQL & " AND a_tur = " & Me.Fatura_Baslik.a_tur & ""
                        dt = bririrex.SQL_TABLO(SSQL, "T", False, False, False)
                        If dt.Rows.Count <> 0 Then
                            Me.Hata_text = "Bu Belge nosu başka bir evrakta kullanılmış"
                            Return False
                        End If
                    End If
                End If


                ' With parameter 066 = 1, parameter 069 is a threshold and 067 a rate. At or above
                ' the threshold, a_kdvtevora is filled only while it is still zero, so a rate
                ' already entered is kept; below it the rate is cleared. Example: threshold 1000,
                ' total 1500, rate 0 gives the parameter 067 rate. Val of a non-numeric 069 is 0,
                ' so every total then meets the threshold.
                Maliyet_son = Val(bririrex.Parametre(-1, "069"))
                If bririrex.Parametre(-1, "066") = "1" Then
                    If Me.Fatura_Baslik.a_tuttop >= Maliyet_son Then
                        If Me.Fatura_Baslik.a_kdvtevora = 0.0 Then
                            Me.Fatura_Baslik.a_kdvtevora = Val(bririrex.Parametre(-1, "067"))
                            Fatura_Hesapla()  'Teveruat Tekrar Hesaplandı
                        End If
                    Else
                        Me.Fatura_Baslik.a_kdvtevora = 0.0
                        Fatura_Hesapla()  'Teveruat Silindi
                    End If
                End If


                ' Skipped when the header's x_risklimitkontrol is True. The account's a_risk picks
                ' the mode: 0 skips the check, 1 warns and lets the user continue, 2 stops; any
                ' other value runs the comparison but takes no action.
                If Me.Fatura_Baslik.x_risklimitkontrol = False Then
                    risk_l = Val(bririrex.VT_BILGI(bririrex.KUL.tfrm & "cari", "a_id", "a_risk", Me.Fatura_Baslik.a_cari_id))
                    If risk_l <> 0 Then
                        bakiye_y = Val(bririrex.VT_BILGI(bririrex.KUL.tfrm & "cari", "a_id", "a_risklim", Me.Fatura_Baslik.a_cari_id))
                        bakiye = Val(bririrex.VT_BILGI(bririrex.KUL.tfrm & "cari", "a_id", "a_bakiye", Me.Fatura_Baslik.a_cari_id))
                        bakiye_t = Trim(bririrex.VT_BILGI(bririrex.KUL.tfrm & "cari", "a_id", "a_bakiyetur", Me.Fatura_Baslik.a_cari_id))
                        ' When parameter 057 is XL_Hayir, the sum of ÇG and SG bordro details
                        ' still in 'Portföyde' for this account is taken off the limit; otherwise
                        ' acikstk stays 0.
                        If bririrex.Parametre(-1, "057") = bririrex.XL_Hayir Then
                            SSQL = "SELECT  SUM(Det.a_tutar) AS TOPLAM"
                            SSQL = SSQL & " FROM "
                            SSQL = SSQL & " " & bririrex.KUL.tfrm & "bordro AS Mas INNER JOIN"
                            SSQL = SSQL & " " & bririrex.KUL.tfrm & "bordrodetay AS Det ON Mas.a_tur = Det.a_tur AND Mas.a_id = Det.a_masterid"
                            SSQL = SSQL & " WHERE (Mas.a_tur = N'ÇG' OR Mas.a_tur = N'SG') AND (Mas.a_cariid = " & Me.Fatura_Baslik.a_cari_id & ") AND (Det.a_durum = N'Portföyde')"
                            dt = bririrex.SQL_TABLO(SSQL, "T", False, False, False)
                            acikstk = bririrex.NULD(dt, 0, "TOPLAM")
                        Else
                            acikstk = 0
                        End If
                        ' For a balance type of B or blank, exposure is balance plus invoice
                        ' total. Example: limit 10000, portfolio 2000, balance 7000, invoice 1500
                        ' gives 8500 >= 8000, so the limit counts as exceeded.
                        If bakiye_t = "B" Or bakiye_t = "" Then
                            If (bakiye + Me.Fatura_Baslik.a_tuttop) >= bakiye_y - acikstk Then
                                If risk_l = 1 Then
                                    If Me.Fatura_Baslik.x_uyarikontrol = False Then
                                        If bririrex.SORU("Bilgi", "Müşteri Risk Limitini Aşıyor İşleme Devamedilsin mi ?", "HE") = bririrex.XL_Hayir Then
                                            Me.Hata_text = "Müşteri Risk Limitini Aşıyor"
                                            Return False
                                        End If
                                    End If
                                End If

                                ' In mode 2 the message is shown and approval stops, but only
                                ' while x_uyarikontrol is False; with it True this branch lets the
                                ' invoice through.
                                If risk_l = 2 Then
                                    If Me.Fatura_Baslik.x_uyarikontrol = False Then
                                        bririrex.SORU("Bilgi", "Müşteri Risk Limitini Aşıyor İşleme Durduruluyor !", "T")
                                        Me.Hata_text = "Müşteri Risk Limitini Aşıyor"
                                        Return False
                                    End If
                                End If

                            End If

                        End If

                        ' For balance type A the balance is subtracted from the total instead.
                        ' Example: limit 5000, portfolio 0, balance 1000, invoice 7000 gives 6000
                        ' >= 5000, exceeded. Here mode 2 stops even when x_uyarikontrol is True.
                        If bakiye_t = "A" Then
                            If (Me.Fatura_Baslik.a_tuttop - bakiye) >= bakiye_y - acikstk Then
                                If risk_l = 1 Then
                                    If Me.Fatura_Baslik.x_uyarikontrol = False Then
                                        If bririrex.SORU("Bilgi", "Müşteri Risk Limitini Aşıyor İşleme Devamedilsin mi ?", "HE") = bririrex.XL_Hayir Then
                                            Me.Hata_text = "Müşteri Risk Limitini Aşıyor"
                                            Return False
                                        End If
                                    End If
                                End If

                                If risk_l = 2 Then
                                    Me.Hata_text = "Müşteri Risk Limitini Aşıyor"
                                    Return False
                                End If

                            End If

                        End If

                    End If

                End If


                ' Keeps the instalment plan in takdet in line with the header. Only the first row
                ' for this type and id is compared, but each UPDATE matches every row of the
                ' document.
                SSQL = ""
                SSQL = "SELECT a_tur, a_id, a_cari, a_tutar"
                SSQL = SSQL & " FROM " & bririrex.KUL.tper & "takdet"
                SSQL = SSQL & " WHERE (a_tur = " & Me.Fatura_Baslik.a_tur & ") AND (a_id = " & Me.Fatura_Baslik.a_id & ")"
                dt = bririrex.SQL_TABLO(SSQL, "T", False, False, False)


                If dt.Rows.Count > 0 Then
                    If bririrex.NULN(dt, 0, "a_cari") <> Me.Fatura_Baslik.a_cari_id Then
                        SSQL = ""
                        SSQL = " Update " & bririrex.KUL.tper & "takdet"
                        SSQL = SSQL & " SET a_cari = " & Me.Fatura_Baslik.a_cari_id & ""
                        SSQL = SSQL & " WHERE (a_tur = " & Me.Fatura_Baslik.a_tur & ") AND (a_id = " & Me.Fatura_Baslik.a_id & ")"
                        bririrex.SQL_KOS(SSQL, False)
                    End If

                    ' Only a_tutar is rewritten, so the user is warned to check the plan itself
                    ' unless prompts are suppressed.
                    If bririrex.NULD(dt, 0, "a_tutar") <> Me.Fatura_Baslik.a_tuttop Then
                        SSQL = ""
                        SSQL = " Update " & bririrex.KUL.tper & "takdet"
                        SSQL = SSQL & " SET a_tutar = " & Me.Fatura_Baslik.a_tuttop & ""
                        SSQL = SSQL & " WHERE (a_tur = " & Me.Fatura_Baslik.a_tur & ") AND (a_id = " & Me.Fatura_Baslik.a_id & ")"
                        bririrex.SQL_KOS(SSQL, False)
                        If Me.Fatura_Baslik.x_uyarikontrol = False Then
                            bririrex.SORU("Uyarı", "Taksitli ödeme planı fatura tutarı ile uyumlu değil. Kontrol ediniz.", "T")
                        End If
                    End If
                End If
                ' A zero total needs confirmation; with x_uyarikontrol True it is approved without
                ' asking.
                If Me.Fatura_Baslik.a_tuttop = 0 Then
                    If Me.Fatura_Baslik.x_uyarikontrol = False Then
                        If bririrex.SORU("Uyarı", "Tutarı Sıfır (0) olan belgeyi onaylamak istiyormusunuz ? ", "HE") = bririrex.XL_Hayir Then
                            Me.Hata_text = "Tutarı Sıfır (0)"
                            Return False
                        End If
                    End If
                End If
                ' idx2 counts lines for which Stok_Min_Max reports the Min condition for that
                ' line's depot, item and quantity, and one confirmation covers all of them.
                idx2 = 0
                For idx1 = 0 To Me.Fatura_Satirlari.Count - 1
                    If bririrex.Stok_Min_Max(Me.Fatura_Satirlari(idx1).a_ambar_id,
                                 Me.Fatura_Satirlari(idx1).a_stok_id,
                                 Me.Fatura_Satirlari(idx1).a_mik, "Min") = True Then
                        idx2 = idx2 + 1  '.................... Stok_Min_Max Fatura Evrak
                    End If
                Next
                If idx2 <> 0 Then
                    If Me.Fatura_Baslik.x_uyarikontrol = False Then
                        If bririrex.SORU("Uyarı", "Minimum Seviye Altına Düşen Stoklar Var.  Devam Etmek İstiyor musunzuz?", "HE") = bririrex.XL_Hayir Then
                            Me.Hata_text = "Minimum Seviye Altına Düşen Stoklar Var."
                            Return False
                        End If
                    End If
                End If
                ' Every early return lies above this point, so a rejected document never reaches
                ' these posting calls, each made with argument 1.
                belge_kredi(1)

                belge_yansit(1)
                stok_yansit(1)
                Boyut_Yansit(1, Me.Fatura_Baslik.a_tur, Me.Fatura_Baslik.a_id)

                If Me.Fatura_Baslik.a_ka = "A" Then
                    ' When a_ka is "A" and the due date is at least one day after the document
                    ' date, an agenda entry dated on the due date is written with the document
                    ' type and id. CDate throws if either date string cannot be converted.
                    If DateDiff("d", CDate(Me.Fatura_Baslik.a_tarih), CDate(Me.Fatura_Baslik.a_vadetarihi)) > 0 Then
                        ' Tahsil edilecek
                        Dim Msg_metin_t As String
                        Msg_metin_t = "Tahsil Edilecek Fatura" & vbNewLine
                        Msg_metin_t = Msg_metin_t & "Cari Hesap  : " & ust_sip.CARI.C02_adi & vbNewLine
                        Msg_metin_t = Msg_metin_t & "İşlem Tarih : " & Me.Fatura_Baslik.a_tarih & vbNewLine
                        Msg_metin_t = Msg_metin_t & "Vade Tarih  : " & Me.Fatura_Baslik.a_vadetarihi & vbNewLine
                        Msg_metin_t = Msg_metin_t & "Belge No    : " & Me.Fatura_Baslik.a_bno & vbNewLine
                        Msg_metin_t = Msg_metin_t & "Açıklama    : " & Me.Fatura_Baslik.a_ack & vbNewLine
                        Msg_metin_t = Msg_metin_t & "Tutar       : " & Me.Fatura_Baslik.a_tuttop & vbNewLine
                        bririrex.Ajanda_Kayit(Me.Fatura_Baslik.a_vadetarihi, 1, Msg_metin_t, Me.Fatura_Baslik.a_tur, Me.Fatura_Baslik.a_id)
                    End If
                End If

            Case 17, 18, 19, 20, 21, 22, 43, 44, 54, 69, 71, 87, 88

                ' Same count-then-ask pattern as the first group, but with the Max condition.
                idx2 = 0
                For idx1 = 0 To Me.Fatura_Satirlari.Count - 1
                    If bririrex.Stok_Min_Max(Me.Fatura_Satirlari(idx1).a_ambar_id,
                            Me.Fatura_Satirlari(idx1).a_stok_id,
                            Me.Fatura_Satirlari(idx1).a_mik, "Max") = True Then
                        idx2 = idx2 + 1   '.................... Stok_Min_Max Fatura Evrak
                    End If
                Next
                If idx2 <> 0 Then
                    If Me.Fatura_Baslik.x_uyarikontrol = False Then
                        If bririrex.SORU("Uyarı", "Maksimum Seviye Üzerine Çıkan Stoklar Var.  Devam Etmek İstiyor musunzuz?", "HE") = bririrex.XL_Hayir Then
                            Me.Hata_text = "Maksimum Seviye Üzerine Çıkan Stoklar Var."
                            Return False
                        End If
                    End If
                End If

                ' Price update is offered only when parameter 062 set risklimitkontrol and prompts
                ' are not suppressed. For each line, the item's a_afkurid chooses a rate. A
                ' nonzero id needs a tbl_dovkur row for the document date, or the line is skipped
                ' through atla; a zero id uses a rate of 1.
                If risklimitkontrol = True Then
                    If Me.Fatura_Baslik.x_uyarikontrol = False Then
                        If bririrex.MKUTU("Alış Fiyatları Güncellenecektir.", "HE", "Uyarı") = bririrex.XL_Evet Then
                            For d1 = 0 To Me.Fatura_Satirlari.Count - 1
                                kurid = Val(bririrex.VT_BILGI_D(bririrex.KUL.tfrm & "stok", "a_id", "a_afkurid", Me.Fatura_Satirlari(d1).a_stok_id))
                                If kurid <> 0 Then
                                    SSQL = ""
                                    SSQL = "SELECT a_spalis "
                                    SSQL = SSQL & " FROM tbl_dovkur"
                                    SSQL = SSQL & " WHERE a_did=" & kurid & " AND a_tarih=N'" & bririrex.TTAR.TR2UK(Me.Fatura_Baslik.a_tarih) & "'"
                                    dt3 = bririrex.SQL_TABLO(SSQL, "DTF", False, False, False)
                                    If dt3.Rows.Count > 0 Then
                                        kurspalis = bririrex.NULD(dt3, 0, "a_spalis")
                                    Else
                                        GoTo atla
                                    End If
                                Else
                                    kurspalis = 1
                                End If
                                ' ST_KART.BUL loads the item card so S23_kdvdh and S08_sakdvor can
                                ' adjust the line's unit price.
                                bririrex.ST_KART.BUL(Me.Fatura_Satirlari(d1).a_stok_id)
                                Maliyet_son = Me.Fatura_Satirlari(d1).a_sbrmfiy
                                ' For types in the first list, a flag of H divides the rate out: a
                                ' price of 118 at rate 18 becomes 118 / 1.18 = 100. For the second
                                ' list, a flag of D multiplies it in: 100 becomes 118. Types in
                                ' neither list keep the line price.
                                Select Case Me.Fatura_Baslik.a_tur
                                    Case 10, 12, 40, 54
                                        If bririrex.ST_KART.SKART.S23_kdvdh = "H" Then
                                            Maliyet_son = Maliyet_son / (1 + CDbl(bririrex.ST_KART.SKART.S08_sakdvor) / 100)
                                        End If

                                    Case 11, 13, 14, 15, 16, 17, 18, 19, 20, 21, 33, 34, 41, 42, 43, 44, 69, 70, 71, 75, 87

                                        If bririrex.ST_KART.SKART.S23_kdvdh = "D" Then
                                            Maliyet_son = Maliyet_son * (1 + CDbl(bririrex.ST_KART.SKART.S08_sakdvor) / 100)
                                        End If

                                End Select
                                ' Dividing by the rate gives the stored price: 100 at rate 25 is
                                ' stored as 4, and a rate of 1 leaves it unchanged.
                                Maliyet_son = Maliyet_son / kurspalis
                                SSQL = "UPDATE " & bririrex.KUL.tfrm & "stok"
                                SSQL = SSQL & " SET a_afiyat = " & Maliyet_son
                                SSQL = SSQL & " WHERE(a_id = " & Me.Fatura_Satirlari(d1).a_stok_id & ")"
                                bririrex.SQL_KOS(SSQL, False)
' Target for lines with no rate row for the date; the loop goes on with the next line.
atla:

                            Next

                        End If


                    End If
                End If


                ' This group posts only through belge_yansit and stok_yansit; belge_kredi and
                ' Boyut_Yansit are not called here.
                belge_yansit(1)
                stok_yansit(1)

                If Me.Fatura_Baslik.a_ka = "A" Then
                    ' Same agenda entry as in the first group, with the payable heading.
                    If DateDiff("d", CDate(Me.Fatura_Baslik.a_tarih), CDate(Me.Fatura_Baslik.a_vadetarihi)) > 0 Then
                        ' Ödenecek
                        Dim Msg_metin_t As String
                        Msg_metin_t = "Ödenecek Fatura" & vbNewLine
                        Msg_metin_t = Msg_metin_t & "Cari Hesap  : " & ust_sip.CARI.C02_adi & vbNewLine
                        Msg_metin_t = Msg_metin_t & "İşlem Tarih : " & Me.Fatura_Baslik.a_tarih & vbNewLine
                        Msg_metin_t = Msg_metin_t & "Vade Tarih  : " & Me.Fatura_Baslik.a_vadetarihi & vbNewLine
                        Msg_metin_t = Msg_metin_t & "Belge No    : " & Me.Fatura_Baslik.a_bno & vbNewLine
                        Msg_metin_t = Msg_metin_t & "Açıklama    : " & Me.Fatura_Baslik.a_ack & vbNewLine
                        Msg_metin_t = Msg_metin_t & "Tutar       : " & Me.Fatura_Baslik.a_tuttop & vbNewLine
                        bririrex.Ajanda_Kayit(Me.Fatura_Baslik.a_vadetarihi, 1, Msg_metin_t, Me.Fatura_Baslik.a_tur, Me.Fatura_Baslik.a_id)
                    End If
                End If
                ' HIZ_MALIYET runs only when parameter 060 is 1, prompts are not suppressed and
                ' the user answers Yes, and always after stok_yansit has posted this document.
                If Val(bririrex.Parametre(-1, "060")) = 1 Then     'Parametre Maliyet Hesap Otomatik Olsun
                    If Me.Fatura_Baslik.x_uyarikontrol = False Then
                        If bririrex.MKUTU("Malıyetlendirme Başlatılsın mı ?", "EH", "Bilgi") = bririrex.XL_Evet Then
                            HIZ_MALIYET()
                        End If
                    End If
                End If
                ' For type 22, any mustahsil row for this type and id is deleted before one is
                ' inserted from the header, so at most one row is left; a_toplam takes a_topkes.
                If Me.Fatura_Baslik.a_tur = 22 Then
                    SSQL = ""
                    SSQL = "DELETE FROM " & bririrex.KUL.tper & "mustahsil"
                    SSQL = SSQL & " WHERE (a_tur = " & Me.Fatura_Baslik.a_tur & ") AND (a_id = " & Me.Fatura_Baslik.a_id & ")"
                    bririrex.SQL_KOS(SSQL, False)
                    SSQL = ""
                    SSQL = "INSERT INTO " & bririrex.KUL.tper & "mustahsil"
                    SSQL = SSQL & " (a_tur, a_id, a_stopajoran, a_stopajtutar, a_meraoran, a_meratutar, a_bagkuroran, a_bagkurtutar, a_toplam)"
                    SSQL = SSQL & " VALUES(" & Me.Fatura_Baslik.a_tur & ", " & Me.Fatura_Baslik.a_id & ", " & Me.Fatura_Baslik.a_stopajoran & ", " & Me.Fatura_Baslik.a_stopajtutar & ", "
                    SSQL = SSQL & Me.Fatura_Baslik.a_meraoran & ", " & Me.Fatura_Baslik.a_meratutar & ", " & Me.Fatura_Baslik.a_bagkuroran & ", " & Me.Fatura_Baslik.a_bagkurtutar & ", "
                    SSQL = SSQL & Me.Fatura_Baslik.a_topkes & ")"
                    bririrex.SQL_KOS(SSQL, False)

                End If

                ' Type 88 uses the same delete-then-insert pattern. a_toplam is a_tutar1 +
                ' a_tutar2, added as numbers before concatenation because + binds tighter than &;
                ' for example 10 and 5 write 15.
                If Me.Fatura_Baslik.a_tur = 88 Then
                    SSQL = ""
                    SSQL = "DELETE FROM " & bririrex.KUL.tper & "gidermakbuz"
                    SSQL = SSQL & " WHERE (a_tur = " & Me.Fatura_Baslik.a_tur & ") AND (a_id = " & Me.Fatura_Baslik.a_id & ")"
                    bririrex.SQL_KOS(SSQL, False)
                    SSQL = ""
                    SSQL = "INSERT INTO " & bririrex.KUL.tper & "gidermakbuz"
                    SSQL = SSQL & " ( a_tur, a_id, a_oran1, a_tutar1, a_oran2, a_tutar2, a_toplam )"
                    SSQL = SSQL & " VALUES(" & Me.Fatura_Baslik.a_tur & ", " & Me.Fatura_Baslik.a_id & ", " & Me.Fatura_Baslik.a_oran1 & ", " & Me.Fatura_Baslik.a_tutar1 & ", "
                    SSQL = SSQL & Me.Fatura_Baslik.a_oran2 & ", " & Me.Fatura_Baslik.a_tutar2 & ", " & Me.Fatura_Baslik.a_tutar1 + Me.Fatura_Baslik.a_tutar2 & ")"

                    bririrex.SQL_KOS(SSQL, False)
                End If
        End Select

        ' Reached once no check has failed, including for type codes in neither group, which get
        ' only the common checks and the Fatura_Hesapla call.
        Return True


    End Function

End Class
