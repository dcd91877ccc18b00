' Computes invoice amounts held in the header (Fatura_Baslik) and the line list
' (Fatura_Satirlari), and writes the results back into those same objects. Fatura_Hesapla is the
' entry point. It fills missing line fields from the header, recalculates every line with
' Fatura_Satir_Hesapla, and lets Genel_Iskonto_Hesapla spread a header-level discount over the
' lines and recalculate them. It then totals the lines into the header and applies deductions that
' depend on the invoice type. Line calculation reads the header's type and abroad flag, so the
' header must be set before any line is calculated.
Imports System.Data.SqlClient
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors.Controls
Imports lannolix.bririrex
Partial Public Class X_Fatura
#Region "Fatura Satir Hesaplama Kodları"

    ''' <summary>
    ''' Recalculates the line at index SATIR in place. It derives the base quantity and price from
    ''' the sale unit and takes tax out of gross prices for types 10, 12, 54 and 40. It then applies
    ''' the fixed or percentage discount, five cascading discounts and the general discount share,
    ''' adds excise (otv), oiv and VAT, and stores the amounts on the line. Example for type 10 at
    ''' 20% VAT: sale price 120, multiplier 1 and quantity 2 give a net unit price of 100 and a
    ''' total of 200. isk 10 takes 20, VAT is (200-20)/100*20 = 36, and a_tutar = 200+36-20 = 216.
    ''' </summary>
    Public Sub Fatura_Satir_Hesapla(ByVal SATIR As Long)

        Dim dkur, dtut, mik, Brmfiy As Double
        Dim kdv, isk, isk1, isk2, isk3, isk4, isk5, indirim As Double
        Dim Tutar, otvtut, oivtut, gsiskto, gsiskt As Double
        Dim Kdvsiz_tutar, k_tutar, Kdvsiz_toplam, G_tutar, kdvtut_yuvarlak, loop2, loop3 As Double
        Dim hatakip As String = ""
        Dim stdv, stdv2 As Double
        mik = 0
        Brmfiy = 0
        kdv = 0
        dkur = 0
        dtut = 0
        isk = 0
        isk1 = 0
        isk2 = 0
        isk3 = 0
        isk4 = 0
        isk5 = 0
        otvtut = 0
        oivtut = 0
        Kdvsiz_tutar = 0
        k_tutar = 0
        Kdvsiz_toplam = 0
        G_tutar = 0
        Tutar = 0
        stdv = 0 : stdv2 = 0
        kdvtut_yuvarlak = 0
        gsiskto = 0
        indirim = 0
        gsiskt = 0
        loop2 = 0
        loop3 = 0

        ' A zero unit multiplier or exchange rate is replaced by 1 and written back, so the
        ' division by a_sbrmcrp below and by a_dkur at the end never divides by zero.
        If Fatura_Satirlari.Item(SATIR).a_sbrmcrp = 0 Then Fatura_Satirlari.Item(SATIR).a_sbrmcrp = 1
        If Fatura_Satirlari.Item(SATIR).a_dkur = 0 Then Fatura_Satirlari.Item(SATIR).a_dkur = 1
        ' Base quantity and base unit price are rebuilt from the sale-unit fields on every call.
        ' Sale quantity 3 with multiplier 12 gives a_mik 36, and sale price 24 gives a_brmfiy 2.
        Fatura_Satirlari.Item(SATIR).a_mik = Fatura_Satirlari.Item(SATIR).a_sbrmmik * Fatura_Satirlari.Item(SATIR).a_sbrmcrp
        Fatura_Satirlari.Item(SATIR).a_brmfiy = Fatura_Satirlari.Item(SATIR).a_sbrmfiy / Fatura_Satirlari.Item(SATIR).a_sbrmcrp
        dkur = Fatura_Satirlari.Item(SATIR).a_dkur : dtut = Fatura_Satirlari.Item(SATIR).a_dtut
        mik = Fatura_Satirlari.Item(SATIR).a_mik
        Brmfiy = Fatura_Satirlari.Item(SATIR).a_brmfiy
        ' For an abroad invoice every tax rate and stored tax amount on the line is cleared, so
        ' the locals read from them are zero too.
        If Fatura_Baslik.a_yurtdisi = 1 Then
            Fatura_Satirlari.Item(SATIR).a_kdv = 0
            Fatura_Satirlari.Item(SATIR).a_otv = 0
            Fatura_Satirlari.Item(SATIR).a_oivy = 0
            Fatura_Satirlari.Item(SATIR).a_kdvtut = 0
            Fatura_Satirlari.Item(SATIR).a_otvtut = 0
            Fatura_Satirlari.Item(SATIR).a_oivt = 0
            kdv = Fatura_Satirlari.Item(SATIR).a_kdv : stdv = Fatura_Satirlari.Item(SATIR).a_otv : stdv2 = Fatura_Satirlari.Item(SATIR).a_oivy
        Else
            kdv = Fatura_Satirlari.Item(SATIR).a_kdv : stdv = Fatura_Satirlari.Item(SATIR).a_otv : stdv2 = Fatura_Satirlari.Item(SATIR).a_oivy
        End If
        isk = Fatura_Satirlari.Item(SATIR).a_isk : isk1 = Fatura_Satirlari.Item(SATIR).a_isk1 : isk2 = Fatura_Satirlari.Item(SATIR).a_isk2 : isk3 = Fatura_Satirlari.Item(SATIR).a_isk3 : isk4 = Fatura_Satirlari.Item(SATIR).a_isk4 : isk5 = Fatura_Satirlari.Item(SATIR).a_isk5
        indirim = Fatura_Satirlari.Item(SATIR).a_indirim
        gsiskto = Fatura_Satirlari.Item(SATIR).a_gsisko


        ' For types 10, 12, 54 and 40 the unit price is treated as including VAT and oiv, and
        ' dividing by loop2 gives the pre-tax price. For example, 118 at 18% VAT with no oiv
        ' becomes 118/1.18 = 100. Type 22 keeps its price but carries no VAT.
        Select Case Fatura_Baslik.a_tur
            Case 10, 12, 54, 40
                If Fatura_Baslik.a_yurtdisi = 1 Then
                    loop2 = 1
                    Brmfiy = Brmfiy
                    kdv = 0

                Else
                    loop2 = 1 + ((kdv + stdv2) / 100)
                    Brmfiy = Brmfiy / loop2
                End If
            Case 22
                kdv = 0
            Case Else
                'doğrudur
                Brmfiy = Brmfiy
        End Select

        ' G_tutar keeps the gross before kurus so that VAT is later based on it, while
        ' Kdvsiz_toplam goes through kurus before any discount is taken.
        Kdvsiz_toplam = mik * Brmfiy

        G_tutar = Kdvsiz_toplam
        Kdvsiz_toplam = kurus(Kdvsiz_toplam, 2)
        ' With no fixed discount amount, isk is a percentage of the total. Kdvsiz_tutar
        ' accumulates every discount taken so far, and k_tutar is what remains.
        If indirim = 0 Then
            Kdvsiz_tutar = Kdvsiz_toplam / 100 * isk
            Kdvsiz_tutar = kurus(Kdvsiz_tutar, 2)
            k_tutar = Kdvsiz_toplam - Kdvsiz_tutar

        Else

            ' A fixed discount amount (a_indirim) is turned into the percentage it represents. For
            ' the tax-inclusive types the base is the total grossed up by loop2, so 24 off a net
            ' 200 at 20% VAT gives 24 / (240/100) = 10%. A zero base yields 0% instead of a
            ' division by zero.
            If Fatura_Baslik.a_tur = 10 Or Fatura_Baslik.a_tur = 12 Or Fatura_Baslik.a_tur = 54 Or Fatura_Baslik.a_tur = 40 Then
                If Kdvsiz_toplam * loop2 / 100 = 0 Then
                    isk = 0
                Else
                    isk = indirim / (Kdvsiz_toplam * loop2 / 100)
                End If

            Else
                If (Kdvsiz_toplam / 100) = 0 Then
                    isk = 0
                Else
                    isk = indirim / (Kdvsiz_toplam / 100)
                End If
            End If

            Kdvsiz_tutar = Kdvsiz_toplam / 100 * isk
            Kdvsiz_tutar = kurus(Kdvsiz_tutar, 2)


            k_tutar = Kdvsiz_toplam - Kdvsiz_tutar
            ' The amount is consumed: a_indirim is cleared and the derived percentage is stored in
            ' a_isk. Later recalculations therefore treat it as an ordinary percentage discount.
            Fatura_Satirlari.Item(SATIR).a_indirim = 0
            Fatura_Satirlari.Item(SATIR).a_isk = isk
        End If
        ' Discounts isk1 to isk5 cascade, each taking a percentage of what remains after the
        ' previous ones. On 200, 10% and then 10% take 20 and then 18, leaving 162.
        Kdvsiz_tutar = Kdvsiz_tutar + (k_tutar / 100 * isk1)
        Kdvsiz_tutar = kurus(Kdvsiz_tutar, 2)
        k_tutar = Kdvsiz_toplam - Kdvsiz_tutar
        Kdvsiz_tutar = Kdvsiz_tutar + (k_tutar / 100 * isk2)
        Kdvsiz_tutar = kurus(Kdvsiz_tutar, 2)
        k_tutar = Kdvsiz_toplam - Kdvsiz_tutar
        Kdvsiz_tutar = Kdvsiz_tutar + (k_tutar / 100 * isk3)
        Kdvsiz_tutar = kurus(Kdvsiz_tutar, 2)
        k_tutar = Kdvsiz_toplam - Kdvsiz_tutar
        Kdvsiz_tutar = Kdvsiz_tutar + (k_tutar / 100 * isk4)
        Kdvsiz_tutar = kurus(Kdvsiz_tutar, 2)
        k_tutar = Kdvsiz_toplam - Kdvsiz_tutar
        Kdvsiz_tutar = Kdvsiz_tutar + (k_tutar / 100 * isk5)
        Kdvsiz_tutar = kurus(Kdvsiz_tutar, 2)
        k_tutar = Kdvsiz_toplam - Kdvsiz_tutar

        ' The general discount percentage set by Genel_Iskonto_Hesapla applies to the remainder
        ' after all line discounts. Its amount is written to the line even when zero, so an
        ' earlier value never survives a recalculation.
        If gsiskto <> 0 Then

            gsiskt = ((k_tutar / 100) * gsiskto)
            gsiskt = kurus(gsiskt, 2)

            Fatura_Satirlari.Item(SATIR).a_gsiskt = gsiskt
        Else
            gsiskt = 0
            Fatura_Satirlari.Item(SATIR).a_gsiskt = gsiskt
        End If
        ' k_tutar becomes the net after every discount, the general one included.
        k_tutar = Kdvsiz_toplam - (Kdvsiz_tutar + gsiskt)
        If Fatura_Baslik.a_yurtdisi = 1 Then
            otvtut = 0
            oivtut = 0

            Kdvsiz_toplam = Kdvsiz_toplam + otvtut
            G_tutar = G_tutar + otvtut

            kdvtut_yuvarlak = 0
            kdvtut_yuvarlak = 0
        Else
            ' Excise and oiv are percentages of the discounted net. Excise is added into both
            ' Kdvsiz_toplam and G_tutar, so VAT is charged on the amount including excise. Oiv
            ' stays out of the VAT base and is only added into Tutar.
            otvtut = ((Kdvsiz_toplam - (Kdvsiz_tutar + gsiskt)) / 100) * stdv
            otvtut = kurus(otvtut, 2)
            oivtut = ((Kdvsiz_toplam - (Kdvsiz_tutar + gsiskt)) / 100) * stdv2
            oivtut = kurus(oivtut, 2)
            Kdvsiz_toplam = Kdvsiz_toplam + otvtut
            G_tutar = G_tutar + otvtut
            kdvtut_yuvarlak = ((G_tutar - (Kdvsiz_tutar + gsiskt)) / 100) * kdv
            kdvtut_yuvarlak = kurus(kdvtut_yuvarlak, 2)
        End If

        ' The line total is the net including excise, plus VAT and oiv, less all discounts.
        ' x_stutar holds the pre-discount net with excise, which Genel_Iskonto_Hesapla sums as its
        ' base.
        Tutar = (Kdvsiz_toplam + kdvtut_yuvarlak + oivtut) - (Kdvsiz_tutar + gsiskt)
        Fatura_Satirlari.Item(SATIR).x_stutar = Kdvsiz_toplam
        Fatura_Satirlari.Item(SATIR).a_kdvtut = kdvtut_yuvarlak
        Fatura_Satirlari.Item(SATIR).a_isktut = Kdvsiz_tutar + gsiskt
        Fatura_Satirlari.Item(SATIR).a_tutar = Tutar
        Fatura_Satirlari.Item(SATIR).a_otvtut = otvtut
        Fatura_Satirlari.Item(SATIR).a_oivt = oivtut
        ' The foreign-currency amount is the line total divided by the exchange rate, which cannot
        ' be zero here because of the default applied earlier.
        Fatura_Satirlari.Item(SATIR).a_dtut = Tutar / Fatura_Satirlari.Item(SATIR).a_dkur
        Fatura_Satirlari.Item(SATIR).a_dtut = kurus(Fatura_Satirlari.Item(SATIR).a_dtut, 2)

    End Sub
    ''' <summary>
    ''' Spreads the header's general discount amount (Genel_Iskontosu) over all lines as one shared
    ''' percentage, stored in each line's a_gsisko. Types 22 and 88 are skipped because
    ''' Fatura_Hesapla computes their deductions itself, and nothing happens when the amount is
    ''' zero.
    ''' </summary>
    Public Sub Genel_Iskonto_Hesapla()
        Dim Loop1 As Long = 0
        Dim STK As New STOK_BILGI
        Dim giskonto, giskonto_hesap, tp_kdv, tp_isk, tp_nettutar, gisko As Double
        giskonto = 0 : giskonto_hesap = 0 : tp_kdv = 0 : tp_isk = 0 : tp_nettutar = 0 : gisko = 0

        If Fatura_Baslik.a_tur = 22 Or Fatura_Baslik.a_tur = 88 Then Exit Sub
        giskonto = Fatura_Baslik.Genel_Iskontosu

        If giskonto <> 0 Then

            ' The first pass refreshes the line figures without the general discount, so that the
            ' totals below are current and a repeated call spreads the same amount.
            For Loop1 = 0 To Fatura_Satirlari.Count - 1
                Fatura_Satirlari.Item(Loop1).a_gsisko = 0
                Fatura_Satir_Hesapla(Loop1)
            Next
            ' These totals cover every line, including those with a_refsira set, unlike the header
            ' totals in Fatura_Hesapla.
            For Loop1 = 0 To Fatura_Satirlari.Count - 1
                tp_nettutar += Fatura_Satirlari.Item(Loop1).x_stutar
                tp_kdv += Fatura_Satirlari.Item(Loop1).a_kdvtut
                tp_isk += Fatura_Satirlari.Item(Loop1).a_isktut
            Next
            For Loop1 = 0 To Fatura_Satirlari.Count - 1
                ' Without a positive net total no percentage is set, and the lines keep the zero
                ' a_gsisko from the first pass.
                If tp_nettutar > 0 Then

                    ' F5 and any unlisted kind divide by net plus VAT minus discounts, while SF5
                    ' divides by net minus discounts only. With net 1000, VAT 180 and discounts
                    ' 100, an amount of 54 gives 54*100/1080 = 5% under F5. SF5 also clears the
                    ' header amount, so later calls return early while the lines keep their
                    ' a_gsisko.
                    Select Case Fatura_Baslik.Genel_Iskonto_Turu
                        Case "F5"
                            giskonto_hesap = (giskonto * 100) / (tp_nettutar + tp_kdv - tp_isk)
                        Case "SF5"
                            giskonto_hesap = (giskonto * 100) / (tp_nettutar - tp_isk)
                            Fatura_Baslik.Genel_Iskontosu = 0
                        Case Else
                            giskonto_hesap = (giskonto * 100) / (tp_nettutar + tp_kdv - tp_isk)

                    End Select

                    If giskonto_hesap <> 0 Then
                        gisko = giskonto_hesap
                        Fatura_Satirlari.Item(Loop1).a_gsisko = gisko
                    End If

                End If
            Next
            ' A second pass recalculates each line so that its gsiskt, taxes and totals reflect
            ' the new percentage.
            For Loop1 = 0 To Fatura_Satirlari.Count - 1
                Fatura_Satir_Hesapla(Loop1)
            Next

        End If

    End Sub

#End Region

#Region "Fatura Hesaplama Kodları"
    ''' <summary>
    ''' Recalculates the whole invoice. It fills line fields from the header, recalculates each
    ''' line, applies the general discount, totals the lines into the header and then applies
    ''' withholdings and deductions for specific invoice types.
    ''' </summary>
    Public Sub Fatura_Hesapla()
        Dim Loop1 As Long = 0
        Dim STK As New STOK_BILGI
        Dim T1 As Double
        Dim toplam_ktutar, tp_tutar, toplam_ikutar, toplam_otvt, toplam_oivt As Double

        ' Empty dispatch and due dates default to the invoice date.
        If Fatura_Baslik.a_irsaliyetar = "" Then Fatura_Baslik.a_irsaliyetar = Fatura_Baslik.a_tarih
        If Fatura_Baslik.a_vadetarihi = "" Then Fatura_Baslik.a_vadetarihi = Fatura_Baslik.a_tarih
        For Loop1 = 0 To Fatura_Satirlari.Count - 1
            ' The account id is always copied from the header. Date, warehouse and entry date are
            ' copied only when empty or zero, and type and header id are copied together when
            ' either one is missing.
            Fatura_Satirlari.Item(Loop1).a_cari_id = Fatura_Baslik.a_cari_id
            If Fatura_Satirlari.Item(Loop1).a_tarih = "" Then Fatura_Satirlari.Item(Loop1).a_tarih = Fatura_Baslik.a_tarih
            If Fatura_Satirlari.Item(Loop1).a_ambar_id = 0 Then Fatura_Satirlari.Item(Loop1).a_ambar_id = Fatura_Baslik.a_ambar_id
            If Fatura_Satirlari.Item(Loop1).a_atar = "" Then Fatura_Satirlari.Item(Loop1).a_atar = Fatura_Baslik.a_tarih
            If Fatura_Satirlari.Item(Loop1).a_fattur = 0 Or Fatura_Satirlari.Item(Loop1).a_fatid = 0 Then
                Fatura_Satirlari.Item(Loop1).a_fattur = Fatura_Baslik.a_tur
                Fatura_Satirlari.Item(Loop1).a_fatid = Fatura_Baslik.a_id
            End If
            ' Currency and unit fields are filled only when the stock card is found and the line
            ' has a quantity, but every line is still recalculated afterwards.
            STK.BUL(Fatura_Satirlari.Item(Loop1).a_stok_id)
            If Val(STK.SKART.S00_id) <> 0 And Fatura_Satirlari.Item(Loop1).a_mik <> 0 Then
                ' A line without a currency id is in local currency with rate 1. With a currency
                ' but a zero rate the foreign amount is set to 0 here, and Fatura_Satir_Hesapla
                ' later sets that rate to 1.
                If Fatura_Satirlari.Item(Loop1).a_did = 0 Then
                    Fatura_Satirlari.Item(Loop1).a_dkur = 1
                    Fatura_Satirlari.Item(Loop1).a_dtut = Fatura_Satirlari.Item(Loop1).a_tutar
                Else
                    If Fatura_Satirlari.Item(Loop1).a_dkur = 0 Then
                        Fatura_Satirlari.Item(Loop1).a_dtut = 0
                    Else
                        Fatura_Satirlari.Item(Loop1).a_dtut = Fatura_Satirlari.Item(Loop1).a_tutar / Fatura_Satirlari.Item(Loop1).a_dkur
                    End If
                End If
                ' When no sale unit is set, the stock card's unit becomes the sale unit with
                ' multiplier 1, and the base quantity and price are copied. The recalculation,
                ' which rebuilds a_mik and a_brmfiy from the sale fields, then leaves them
                ' unchanged.
                If Fatura_Satirlari.Item(Loop1).a_sbrm = "" And Fatura_Satirlari.Item(Loop1).a_mik <> 0 Then
                    Fatura_Satirlari.Item(Loop1).a_sbrm = STK.SKART.S03_birim
                    Fatura_Satirlari.Item(Loop1).a_sbrmcrp = 1
                    Fatura_Satirlari.Item(Loop1).a_sbrmmik = Fatura_Satirlari.Item(Loop1).a_mik
                    Fatura_Satirlari.Item(Loop1).a_sbrmfiy = Fatura_Satirlari.Item(Loop1).a_brmfiy
                End If

                If Fatura_Satirlari.Item(Loop1).a_sbrmcrp = 0 And Fatura_Satirlari.Item(Loop1).a_mik <> 0 Then
                    Fatura_Satirlari.Item(Loop1).a_sbrmcrp = 1
                    Fatura_Satirlari.Item(Loop1).a_sbrmmik = Fatura_Satirlari.Item(Loop1).a_mik
                    Fatura_Satirlari.Item(Loop1).a_sbrmfiy = Fatura_Satirlari.Item(Loop1).a_brmfiy
                End If
                ' A missing sale quantity is derived from the base figures. Base quantity 36 with
                ' multiplier 12 gives 3, and base price 2 gives a sale price of 24.
                If Fatura_Satirlari.Item(Loop1).a_sbrmmik = 0 And Fatura_Satirlari.Item(Loop1).a_mik <> 0 Then
                    Fatura_Satirlari.Item(Loop1).a_sbrmmik = Fatura_Satirlari.Item(Loop1).a_mik / Fatura_Satirlari.Item(Loop1).a_sbrmcrp
                    Fatura_Satirlari.Item(Loop1).a_sbrmfiy = Fatura_Satirlari.Item(Loop1).a_brmfiy * Fatura_Satirlari.Item(Loop1).a_sbrmcrp
                End If

                If Fatura_Satirlari.Item(Loop1).a_ambar_id = 0 Then Fatura_Satirlari.Item(Loop1).a_ambar_id = Fatura_Baslik.a_ambar_id


            End If
            Fatura_Satir_Hesapla(Loop1)

        Next
        toplam_ktutar = 0 : toplam_ikutar = 0 : tp_tutar = 0 : toplam_otvt = 0 : toplam_oivt = 0
        ' Genel_Iskonto_Hesapla runs only after every line is current, since it sums their figures
        ' and then recalculates them again.
        Genel_Iskonto_Hesapla()

        ' With no lines the header totals are zeroed here. Otherwise they are written only inside
        ' the loop, so if no line has a_refsira = 0 they keep their previous values.
        If Fatura_Satirlari.Count = 0 Then
            Fatura_Baslik.a_kdvtop = 0
            Fatura_Baslik.a_isktop = 0
            Fatura_Baslik.a_tuttop = 0
            Fatura_Baslik.a_otvtop = 0
            Fatura_Baslik.a_oivt = 0
        End If

        For Loop1 = 0 To Fatura_Satirlari.Count - 1

            ' Only lines whose a_refsira is 0 count toward the header totals.
            If Fatura_Satirlari.Item(Loop1).a_refsira = 0 Then
                toplam_ktutar += Fatura_Satirlari.Item(Loop1).a_kdvtut
                toplam_ikutar += Fatura_Satirlari.Item(Loop1).a_isktut
                tp_tutar += Fatura_Satirlari.Item(Loop1).a_tutar
                toplam_otvt += Fatura_Satirlari.Item(Loop1).a_otvtut
                toplam_oivt += Fatura_Satirlari.Item(Loop1).a_oivt

                Fatura_Baslik.a_kdvtop = toplam_ktutar
                Fatura_Baslik.a_isktop = toplam_ikutar
                Fatura_Baslik.a_tuttop = tp_tutar
                Fatura_Baslik.a_otvtop = toplam_otvt
                Fatura_Baslik.a_oivt = toplam_oivt
            End If

        Next


        ' Type 22 computes three deductions as percentages of the total. With a total of 1000 and
        ' rates 2, 1 and 1 they are 20, 10 and 10, so a_giskonto is 40.
        If Fatura_Baslik.a_tur = 22 Then
            Fatura_Baslik.a_stopajtutar = (Fatura_Baslik.a_tuttop / 100) * Fatura_Baslik.a_stopajoran
            Fatura_Baslik.a_meratutar = (Fatura_Baslik.a_tuttop / 100) * Fatura_Baslik.a_meraoran
            Fatura_Baslik.a_bagkurtutar = (Fatura_Baslik.a_tuttop / 100) * Fatura_Baslik.a_bagkuroran
            Fatura_Baslik.a_topkes = Fatura_Baslik.a_stopajtutar + Fatura_Baslik.a_meratutar + Fatura_Baslik.a_bagkurtutar
            Fatura_Baslik.a_giskonto = Fatura_Baslik.a_topkes
        End If

        ' VAT withholding removes a share of the VAT from both the VAT total and the invoice
        ' total, so VAT of 200 at rate 50 withholds 100. T1 starts at 0, so a_kdvtevtut is 0 when
        ' no rate is set.
        If Fatura_Baslik.a_kdvtevora <> 0 Then
            T1 = 0
            T1 = ((toplam_ktutar / 100) * Val(Fatura_Baslik.a_kdvtevora))
            toplam_ktutar -= T1 : tp_tutar -= T1
            Fatura_Baslik.a_kdvtop = toplam_ktutar
            Fatura_Baslik.a_tuttop = tp_tutar
        End If
        Fatura_Baslik.a_kdvtevtut = T1


        ' Type 88 takes a_oran1 percent of the total, then a_oran2 percent of that amount. A total
        ' of 1000 with rates 2 and 10 gives 20 and 2, so a_giskonto is 22.
        If Fatura_Baslik.a_tur = 88 Then
            Fatura_Baslik.a_tutar1 = Fatura_Baslik.a_tuttop / 100 * Fatura_Baslik.a_oran1
            Fatura_Baslik.a_tutar2 = Fatura_Baslik.a_tutar1 / 100 * Fatura_Baslik.a_oran2
            Fatura_Baslik.a_giskonto = Fatura_Baslik.a_tutar1 + Fatura_Baslik.a_tutar2
        End If

        ' Abroad invoices clear every header tax field, while a_tuttop stays as summed because the
        ' lines already carried no tax.
        If Fatura_Baslik.a_yurtdisi = 1 Then
            Fatura_Baslik.a_kdvtevora = 0
            Fatura_Baslik.a_kdvtevtut = 0
            Fatura_Baslik.a_kdvtop = 0
            Fatura_Baslik.a_kdvyuv = 0
            Fatura_Baslik.a_otvtop = 0
            Fatura_Baslik.a_oivt = 0
        End If
        ' The withholding of types 22 and 88 (a_giskonto) is subtracted last, after VAT withholding.
        ' Other types already carry their general discount in the lines.
        If Fatura_Baslik.a_tur = 22 Or Fatura_Baslik.a_tur = 88 Then Fatura_Baslik.a_tuttop = Fatura_Baslik.a_tuttop - Fatura_Baslik.a_giskonto

    End Sub
#End Region

End Class
