' Posts finished shop baskets into the lannolix accounting objects as invoices, cash and card
' vouchers and invoice-closing rows. Baskets, lines and payments are read from the jetsepet tables
' over L_SQL, while faturakapat and nakitgc go through SQL_TABLO and SQL_KOS under the KUL.tper
' prefix. The first pass fills the lists Satissiz and Hatali. The second pass uses Satissiz to
' decide where payments are booked and Hatali to skip failed baskets, and the closing flag loops
' read both. An invoice must get its id from Fatura_Ekle before approval or any closing row, and a
' voucher must exist before its payment row is marked.
Imports System.Data.SqlClient
Partial Public Class Ana
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Transfers the baskets with a_durum = 3 and a_aktar = 0 in two passes. The first pass builds,
    ''' per basket, a sales invoice of type ftur from the lines not sent as supplier orders. It adds
    ''' one sewing and one fitting line from the summed a_dikim and a_montaj, writes a type 18
    ''' tailor invoice for every line naming a tailor, and books the basket's cash and card
    ''' collections against the sales invoice. The second pass builds an invoice of type ftsiparis
    ''' from the order lines with a_siparis_durum = 1. Baskets are flagged a_aktar = 1 only after
    ''' both passes. A basket whose invoice insert fails goes into Hatali: the rest of its work is
    ''' skipped and it stays unflagged, while the other baskets of this run go on and are flagged.
    ''' </summary>
    Sub Senkron_SHOP(ByVal Senkron_Tur As Integer)

        Dim HATA_MESAJ As String = ""

        ' TBL_FIS holds the basket masters of the first pass. Its rows are indexed by PLA in the
        ' main loop and read again by the first flagging loop and the final log line.
        Dim TBL_FIS As New DataTable
        ' TBL_PLA holds the current basket's non-order lines. It is reloaded for each basket, and
        ' the sewing, fitting, serial/lot and tailor steps all read this same table.
        Dim TBL_PLA As New DataTable
        ' TBL_PLA_THS holds every payment row of the current first-pass basket, in a_id order.
        Dim TBL_PLA_THS As New DataTable
        ' TBL_PLA_SITE holds the masters of baskets that have order lines. It is read once, after
        ' the first pass, and then walked by the second loop and the second flagging loop.
        Dim TBL_PLA_SITE As New DataTable
        ' TBL_PLA_SITE_THS holds the payment rows of the current second-pass basket, with
        ' duplicates from the detail join removed by DISTINCT.
        Dim TBL_PLA_SITE_THS As New DataTable
        ' TBS holds the current second-pass basket's order lines, including the order link columns
        ' and the computed net price tutarx.
        Dim TBS As New DataTable

        Dim fib As Double = 0.0
        Dim plib As Double = 0.0
        Dim dph As Double = 0.0
        Dim AnaFiyat As Double
        Dim bedenFiyat As Double

        Dim TERS As New lannolix.eyazdll4.TERS_ISLEM
        ' TMP1 receives the single tbl_jettanim row looked up by a_id. The a_deg of its row 0 is
        ' handed to ST_KART.BUL as a stock card key.
        Dim TMP1 As New DataTable

        Dim SaVal_Say As Integer

        Dim VADE_TARIHI As String
        ' FAT_ID is the id Fatura_Ekle returned for the current basket's sales invoice. Every
        ' closing row written in the first pass uses it as a_fid together with ftur.
        Dim FAT_ID As Long = 0
        Dim FAT_ID2 As Long = 0
        ' FAT_ID_MALS is the id of the current basket's order invoice. It is the a_fid of every
        ' closing row written in the second pass.
        Dim FAT_ID_MALS As Long = 0
        Dim dkur As Double = 0
        ' ftur is the type on the sales invoice header. It is reused as a_ftur in faturakapat, so
        ' closing rows find their invoice by the pair of type and id.
        Dim ftur As Long = 10
        Dim saciklama As String = ""
        Dim dvid As Long = 0
        Dim satoplam As Double
        Dim MALHILIRS_ID As Long
        Dim ADISYON_ID As Long
        ' ADISYON_DEVIR_ID receives each tailor invoice id only so it can be tested for 0. It is
        ' not written anywhere afterwards.
        Dim ADISYON_DEVIR_ID As Long
        Dim adrst As String = "C"
        Dim tah_tur As Long
        Dim tah_kid As Long
        Dim TblTmp As New DataTable
        Dim PLU_ID As Long = 0

        Dim fkurus As Double
        Dim dkurus As Double

        Dim I As Long = 0
        Dim I2 As Long = 0
        Dim I_SAY As Integer
        Dim I_SAY2 As Integer
        Dim STOK_SAY As Integer
        Dim ANA_STOK_SAY As Integer
        Dim COKLU_KOD_SAY As Integer
        Dim SAY As Integer
        Dim SQL As String
        Dim HSQL As String = ""
        Dim FIRMA_ID As Integer
        Dim PER_ID As Integer
        Dim HATA_KODU As Integer
        Dim KOD_TIPI As Integer
        Dim ADAY As Integer
        Dim T_ADET As Integer
        ' T_PER is the number of first-pass baskets per progress-bar step, computed from the
        ' basket count below.
        Dim T_PER As Integer
        ' aralik is the next value given to PB1. It starts at 1 and grows by one at each bar step
        ' of the first pass.
        Dim aralik As Integer = 1

        Dim SiraNo As Long
        ' SiraNo is the a_sira given to the next faturakapat row. It is recomputed from the table
        ' before each insert rather than counted locally.
        Dim SiraNo_Kasa As Long
        Dim SiraNo_Banka As Long
        Dim TblEBSira As New DataTable
        Dim VadeTahsTarihi As String
        Dim Tur As Long = 65
        Dim Kod As Long = 0
        ' VTarih is the due date for a card voucher, computed per payment from the bank id and the
        ' basket date.
        Dim VTarih As String = ""

        ' SatisFaturaTahsilat_Id is the id Dekont_Ekle returns for the current payment. A value of
        ' 0 means no voucher was written, and then the payment row is left unmarked.
        Dim SatisFaturaTahsilat_Id As Long = 0
        ' SatisFaturaTahsilat_Tur is the voucher type of the current payment: 29 for cash, 65 for
        ' card. It is passed to Dekont_Ekle, written as a_etur and copied into a_tah_tur.
        Dim SatisFaturaTahsilat_Tur As Long = 0

        ' TblCekGecici receives the nakitgc rows produced by a card voucher. Each of those rows
        ' becomes its own closing row.
        Dim TblCekGecici As New DataTable

        ' tksec holds the first three characters of a card payment's a_tek_tak. The voucher's V16
        ' fields are chosen from it.
        Dim tksec As String
        Dim tksay As Long
        ' DPF_ID is the stock card id used on tailor invoices, found once from tbl_jettanim row 4.
        ' While it stays 0, neither pass writes a tailor invoice.
        Dim DPF_ID As Integer = 0
        Dim AKTAR As Integer
        Dim commandText As String

        Dim TEK_TUTAR As Double
        Dim TEK_TERZI_HIZMET As Double
        Dim KUR_FAT As Double
        Dim KUR_DEVIR As Double

        HSQL = ""
        TBL_PLA = New DataTable
        TBL_PLA_THS = New DataTable
        TBL_FIS = New DataTable
        TBS = New DataTable
        TBL_PLA_SITE = New DataTable
        TBL_PLA_SITE_THS = New DataTable
        Dim fak_list As New DataTable
        Dim siparislist As String = ""
        ' ftsiparis is the type of the order invoice. It also serves as a_ftur for closings
        ' written against that invoice.
        Dim ftsiparis As Long = 75
        ' Satissiz collects the ids of baskets that had no non-order lines. The second pass books
        ' tailor invoices and payments only for these baskets, and the first flagging loop
        ' compares its size to the basket count.
        Dim Satissiz As New List(Of Long)
        ' Hatali collects the ids of baskets where an invoice insert returned 0. Later steps of
        ' both passes, both flagging loops and the final count exclude them.
        Dim Hatali As New List(Of Long)

        '*******************************************************************************************************SİPARİS ALMAK VAR!!!!!!!!
        '[a_id], [a_kod], [a_bno], [a_ack], [a_tarih], [a_cari_id], [a_ambar_id], [a_isktop], [a_kdvtop], [a_tuttop], 
        '[a_cuser], [a_cdate], [a_ctime], [a_kesin], [a_durum], [a_aktar]
        '[a_id], [a_masid], [a_sira], [a_tarih], [a_cari_id], [a_stok_id], [a_ambar_id], [a_mik], [a_birim], [a_brmfiy], 
        '[a_kdv], [a_kdvtut], [a_isk], [a_isktut], [a_tutar], [a_ack], [a_kesin], [a_did], [a_dtut], [a_dkur], [a_gsisko], 
        '[a_gsiskt], [a_sube_id], [a_asorti_id], [a_asorti_mik], [a_serilot], [a_seriparti], [a_serilotmik], [a_seriack], 
        '[a_1en], [a_1boy], [a_2en], [a_2boy], [a_fire], [a_not], [a_cuser], [a_cdate], [a_ctime], [a_dikim], [a_montaj]
        '[a_id], [a_masid], [a_tur], [a_kasa_id], [a_banka_id], [a_cari_id], [a_mebla], [a_did], [a_dtut], [a_dkur],
        '[a_aktar], [a_tek_tak], [a_tak_say]

        '**********************************************************************************************************************************

        N_Text(Label1, "Sepet Kayıtları Aktarılıyor.")

        ' The bar runs from 0 to 110. The first pass steps it by one per group of T_PER baskets,
        ' and each completed second-pass basket sets it straight to 110.
        N_MinMax(PB1, 0, 110)
        N_Value(PB1, 0)

        '*** 
        HSQL = ""
        ' The a_deg of tbl_jettanim row 4 is looked up as a stock card. That card becomes the
        ' single item on every tailor invoice.
        HSQL = "SELECT a_id, a_adi, a_deg "
        HSQL = HSQL + " FROM tbl_jettanim"
        HSQL = HSQL + " WHERE a_id = 4"

        ' This lookup runs over L_SQL, while the later lookups of rows 1 and 2 run over Me.WSQL.
        TMP1 = lannolix.eyazdll4.SQL_TABLO_2005(lannolix.eyazdll4.L_SQL, HSQL, "T", False)

        With lannolix.eyazdll4.ST_KART
            ' On a hit, DPF_ID takes the card's S00_id rather than the raw a_deg, so later code
            ' can reload the card with BUL(DPF_ID). On a miss, DPF_ID is 0 and the tailor steps of
            ' both passes are skipped.
            If .BUL(lannolix.eyazdll4.NULA(TMP1, 0, "a_deg")) = True Then
                DPF_ID = lannolix.eyazdll4.ST_KART.SKART.S00_id
            Else
                DPF_ID = 0
            End If
        End With
        '*** 

        'SABİT DEĞERLERİN KULLANILMASI
        'fatura kısmı için gerekli

        HSQL = ""
        ' Only unflagged baskets with a_durum 3 are picked up. Ordering by a_id fixes the order in
        ' which baskets are posted, reported on Label1 and flagged.
        HSQL = "SELECT a_id, a_kod, a_bno, a_ack, a_tarih, a_cari_id, a_ambar_id, a_isktop, a_kdvtop, a_tuttop, a_cuser, a_cdate, a_ctime, a_kesin, a_durum, a_aktar"
        HSQL += " , a_fattur, a_fatid ,a_terzi_cid, a_terzi_tut , a_adsoy, a_telefon"
        HSQL += " FROM " & lannolix.eyazdll4.KUL.tfrm_L & "jetsepetmas"
        HSQL += " WHERE (a_durum = 3) AND (a_aktar = 0)"
        HSQL += " ORDER BY a_id"


        ' The basket list is read once. A basket reaching a_durum 3 during the run is not seen
        ' until the next call.
        TBL_FIS = lannolix.eyazdll4.SQL_TABLO_2005(lannolix.eyazdll4.L_SQL, HSQL, "T", False)

        ' The number to transfer is logged only when there is work, matching the final log line,
        ' which has the same condition.
        If TBL_FIS.Rows.Count <> 0 Then
            Me.Log_Yaz(TBL_FIS.Rows.Count & " " & "Adet Sepet Aktarılacak ")
        Else
            ' With no baskets, the label is cleared instead of keeping the start message.
            N_Text(Label1, "")
        End If
        '*********************

        SaVal_Say = 0

        ' T_PER is the count divided by 100, rounded up, so the first pass makes at most about 100
        ' bar steps. For example, 250 baskets give 2.5 > 2 and T_PER 3, 200 give exactly 2, and 50
        ' give 0.5 > 0 and T_PER 1.
        If (TBL_FIS.Rows.Count / 100) > (TBL_FIS.Rows.Count \ 100) Then
            T_PER = (TBL_FIS.Rows.Count \ 100) + 1
        Else
            T_PER = (TBL_FIS.Rows.Count \ 100)
        End If

        ' Only an empty list arrives here with 0. The clamp keeps T_PER at 1 or more.
        If T_PER < 1 Then
            T_PER = 1
        End If

        For PLA = 0 To TBL_FIS.Rows.Count - 1

            ' SaVal_Say counts baskets since the last bar step. With T_PER 3, the bar shows 1, 2
            ' and 3 after the 3rd, 6th and 9th baskets, so 250 baskets leave it at 83 when the
            ' first pass ends.
            SaVal_Say += 1

            If SaVal_Say >= T_PER Then
                SaVal_Say = 0
                N_Value(PB1, aralik)
                aralik += 1
            End If

            ' The label shows the running position as PLA + 1, so the first basket reads 1 of the
            ' total.
            Me.N_Text(Label1, "Sepet Kayıtları Aktarılıyor. Toplam : " & TBL_FIS.Rows.Count & "   Aktarılan : " & PLA + 1)

            '****************************************************

            'FATURA KAYIT
            HSQL = ""
            ' Only lines with a_siparis_ver 0 go on the sales invoice; order lines wait for the
            ' second pass. The join to cari brings in a_adi, the customer name used in tailor
            ' invoice descriptions.
            HSQL = "SELECT JSDT.a_id, JSDT.a_masid, JSDT.a_sira, JSDT.a_tarih, JSDT.a_cari_id, JSDT.a_stok_id, JSDT.a_ambar_id, JSDT.a_mik, JSDT.a_birim, JSDT.a_brmfiy, JSDT.a_kdv, JSDT.a_kdvtut, JSDT.a_isk, JSDT.a_isktut, JSDT.a_tutar, JSDT.a_ack, JSDT.a_kesin, "
            HSQL += " JSDT.a_did, JSDT.a_dtut, JSDT.a_dkur, JSDT.a_gsisko, JSDT.a_gsiskt, JSDT.a_sube_id, JSDT.a_asorti_id, JSDT.a_asorti_mik, JSDT.a_serilot, JSDT.a_seriparti, JSDT.a_serilotmik, JSDT.a_seriack, JSDT.a_1en, JSDT.a_1boy, JSDT.a_2en, JSDt.a_2boy,"
            HSQL += " JSDT.a_fire, JSDT.a_not, JSDT.a_cuser, JSDT.a_cdate, JSDT.a_ctime, JSDT.a_dikim, JSDT.a_montaj,JSDT.a_terzi_cid,JSDT.a_terzi_tut,CARI.a_adi"
            HSQL += " FROM " & lannolix.eyazdll4.KUL.tfrm_L & "jetsepetdet AS JSDT"
            HSQL += " LEFT OUTER JOIN " & lannolix.eyazdll4.KUL.tfrm_L & "cari AS CARI"
            HSQL += " ON JSDT.a_cari_id = CARI.a_id"
            HSQL += " WHERE(a_masid = " & lannolix.eyazdll4.NULN(TBL_FIS, PLA, "a_id") & ") AND JSDT.a_siparis_ver  = 0"
            HSQL += " ORDER BY a_id"

            TBL_PLA = lannolix.eyazdll4.SQL_TABLO_2005(lannolix.eyazdll4.L_SQL, HSQL, "T", False)


            'Ek TAHSİLAT ÇEKMEK İÇİNDİR
            HSQL = ""
            ' All payment rows of the basket are read with no a_aktar filter. Each one is booked
            ' below only if the basket gets past the invoice steps without landing in Hatali.
            HSQL += " SELECT  " & vbCrLf
            HSQL += " JSTH.a_id, JSTH.a_masid, JSTH.a_tur, JSTH.a_kasa_id, JSTH.a_banka_id, JSTH.a_cari_id,  " & vbCrLf
            HSQL += " JSTH.a_mebla, JSTH.a_did, JSTH.a_dtut, JSTH.a_dkur, JSTH.a_aktar, JSTH.a_tek_tak, JSTH.a_tak_say " & vbCrLf
            HSQL += " FROM " & lannolix.eyazdll4.KUL.tfrm_L & "jetsepettahsil AS JSTH  " & vbCrLf
            HSQL += " WHERE(JSTH.a_masid = " & lannolix.eyazdll4.NULN(TBL_FIS, PLA, "a_id") & ")  " & vbCrLf
            HSQL += " ORDER BY JSTH.a_id " & vbCrLf

            TBL_PLA_THS = lannolix.eyazdll4.SQL_TABLO_2005(lannolix.eyazdll4.L_SQL, HSQL, "T", False)

            ' Both sums are declared inside the loop with an initializer, so they restart at 0 for
            ' every basket and never carry over.
            Dim dserva_tutar As Double = 0
            Dim dserva_dikim As Double = 0

            ' A fresh invoice object per basket keeps lines of an earlier basket out of
            ' Fatura_Satirlari.
            Dim TblXFatMas As New lannolix.X_Fatura
            Dim TblXFatDet As New lannolix.X_Fatura.Veri_Detay

            ' ftur is set both as the invoice type and as Islem_Yeri_Tur, next to Islem_Yeri
            ' FATURA.
            TblXFatMas.Fatura_Baslik.Fatura_Turu = ftur
            TblXFatMas.Fatura_Baslik.Acik_Kapali = "A"
            ' The description joins the basket's a_kod, a_adsoy and a_telefon, each passed through
            ' TIRNAK, and then KUL.ADI, separated by semicolons in that order.
            TblXFatMas.Fatura_Baslik.Aciklaması = lannolix.eyazdll4.TIRNAK(lannolix.eyazdll4.NULA(TBL_FIS, PLA, "a_kod")) & ";" & lannolix.eyazdll4.TIRNAK(lannolix.eyazdll4.NULA(TBL_FIS, PLA, "a_adsoy")) & ";" & lannolix.eyazdll4.TIRNAK(lannolix.eyazdll4.NULA(TBL_FIS, PLA, "a_telefon")) & ";" & lannolix.eyazdll4.KUL.ADI
            TblXFatMas.Fatura_Baslik.Adres_Id = 0
            TblXFatMas.Fatura_Baslik.Belge_Nosu = ""
            TblXFatMas.Fatura_Baslik.Islem_Nosu = ""
            ' The customer comes from the basket master's a_cari_id. The lines' own a_cari_id is
            ' not used on this invoice.
            TblXFatMas.Fatura_Baslik.Cari_Id = lannolix.eyazdll4.NULN(TBL_FIS, PLA, "a_cari_id")
            TblXFatMas.Fatura_Baslik.Cikti_Turu = "E"
            ' The header warehouse is the master's a_ambar_id, while each sales line below carries
            ' its own line a_ambar_id.
            TblXFatMas.Fatura_Baslik.Depo_Id = lannolix.eyazdll4.NULN(TBL_FIS, PLA, "a_ambar_id")
            TblXFatMas.Fatura_Baslik.Depo_Id_Ters = 0
            ' The header uses currency id 0 at rate 1, and every line in this method does the
            ' same. Amounts are therefore taken as they stand.
            TblXFatMas.Fatura_Baslik.Doviz_Id = 0
            TblXFatMas.Fatura_Baslik.Doviz_Kuru = 1
            TblXFatMas.Fatura_Baslik.Fatura_Baglantisi = 0
            TblXFatMas.Fatura_Baslik.Fatura_Cari_Adi = ""
            TblXFatMas.Fatura_Baslik.Fatura_Cari_AdresSat1 = ""
            TblXFatMas.Fatura_Baslik.Fatura_Cari_AdresSat2 = ""
            TblXFatMas.Fatura_Baslik.Fatura_Cari_VergiDairesi = ""
            TblXFatMas.Fatura_Baslik.Fatura_Cari_VergiNo = ""
            TblXFatMas.Fatura_Baslik.Fatura_Grup_Turu = 0
            TblXFatMas.Fatura_Baslik.Fiyat_Listesi_Id = 0
            TblXFatMas.Fatura_Baslik.Genel_Iskontosu = 0
            TblXFatMas.Fatura_Baslik.Irsaliye_Nosu = ""
            ' Waybill date, invoice date and due date are all the basket's a_tarih, so the invoice
            ' falls due on the day it is dated.
            TblXFatMas.Fatura_Baslik.Irsaliye_Tarihi = lannolix.eyazdll4.NULA(TBL_FIS, PLA, "a_tarih")
            TblXFatMas.Fatura_Baslik.Islem_Yeri = "FATURA"
            TblXFatMas.Fatura_Baslik.Islem_Yeri_Id = 0
            TblXFatMas.Fatura_Baslik.Islem_Yeri_Tur = ftur
            TblXFatMas.Fatura_Baslik.Kapama_Taksit_Sayisi = 0
            TblXFatMas.Fatura_Baslik.Kapama_Turu = 1
            TblXFatMas.Fatura_Baslik.Kapama_Yeri = 0
            TblXFatMas.Fatura_Baslik.Kdv_Tevkifat_Orani = 0
            TblXFatMas.Fatura_Baslik.Komisyon_Tutari = 0
            TblXFatMas.Fatura_Baslik.Ozel_Iletisim_Vergi_Orani = 0
            TblXFatMas.Fatura_Baslik.Komisyon_Tutari = 0
            TblXFatMas.Fatura_Baslik.Personel_Id = 0

            TblXFatMas.Fatura_Baslik.Puan_Kapama_Taksit_Sayisi = 0
            TblXFatMas.Fatura_Baslik.Puan_Kapama_Turu = 0
            TblXFatMas.Fatura_Baslik.Puan_Kapama_Yeri = 0
            TblXFatMas.Fatura_Baslik.Siparis_Nosu = ""

            ' The branch comes from KUL.ID_SUBE. The same value goes on every voucher written
            ' below.
            TblXFatMas.Fatura_Baslik.Sube_Id = lannolix.eyazdll4.KUL.ID_SUBE
            TblXFatMas.Fatura_Baslik.Tarihi = lannolix.eyazdll4.NULA(TBL_FIS, PLA, "a_tarih")
            TblXFatMas.Fatura_Baslik.Vade_Tarihi = lannolix.eyazdll4.NULA(TBL_FIS, PLA, "a_tarih")
            TblXFatMas.Fatura_Baslik.Vardiya_Id = 0

            TblXFatMas.Fatura_Baslik.Bloke = 0
            TblXFatMas.Fatura_Baslik.RiskLimit_Kontrol = 1

            ' A basket with no non-order lines is recorded in Satissiz and left before any
            ' invoice, tailor invoice or payment work. The second pass then books its payments
            ' against the order invoice instead.
            If TBL_PLA.Rows.Count < 1 Then
                Satissiz.Add(lannolix.eyazdll4.NULN(TBL_FIS, PLA, "a_id")) : Continue For
            End If

            For v = 0 To TBL_PLA.Rows.Count - 1

                ' BUL is called for its effect of loading the line's stock card into
                ' ST_KART.SKART. That card's S03_birim becomes the line unit a few steps below.
                If lannolix.eyazdll4.ST_KART.BUL(lannolix.eyazdll4.NULN(TBL_PLA, v, "a_stok_id")) = False Then
                End If

                ' a_montaj sums into dserva_tutar and a_dikim into dserva_dikim over all non-order
                ' lines. For example, lines with a_dikim 40 and 60 give a single sewing line of
                ' 100 later on.
                dserva_tutar += lannolix.eyazdll4.NULD(TBL_PLA, v, "a_montaj")
                dserva_dikim += lannolix.eyazdll4.NULD(TBL_PLA, v, "a_dikim")

                TblXFatDet = New lannolix.X_Fatura.Veri_Detay
                TblXFatDet.Depo_Id = lannolix.eyazdll4.NULN(TBL_PLA, v, "a_ambar_id")
                TblXFatDet.Fatura_Cikti = "E"
                ' The same a_brmfiy fills both Fatura_Fiyat and the unit price. a_mik is read with
                ' NULA and assigned as the quantity.
                TblXFatDet.Fatura_Fiyat = lannolix.eyazdll4.NULD(TBL_PLA, v, "a_brmfiy")
                TblXFatDet.Masref_Merkezi = 0
                TblXFatDet.Masref_Yeri = 0
                TblXFatDet.Satir_Aciklamasi = lannolix.eyazdll4.NULA(TBL_PLA, v, "a_not")
                TblXFatDet.Satir_Doviz_Id = 0
                TblXFatDet.Satir_Doviz_Kuru = 1
                TblXFatDet.Satir_Durum_Tarihi = lannolix.eyazdll4.NULA(TBL_FIS, PLA, "a_tarih")
                TblXFatDet.Satir_Durumu = ""
                TblXFatDet.Satir_Genel_İskonto_Orani = 0
                TblXFatDet.Satir_Genel_İskonto_Tutari = 0

                ' Only the first discount slot carries the line's a_isk. Slots 2 to 6 and the
                ' general discount stay at 0.
                TblXFatDet.Satir_Iskonto_1_Oran = lannolix.eyazdll4.NULD(TBL_PLA, v, "a_isk")


                TblXFatDet.Satir_Iskonto_2_Oran = 0
                TblXFatDet.Satir_Iskonto_3_Oran = 0
                TblXFatDet.Satir_Iskonto_4_Oran = 0
                TblXFatDet.Satir_Iskonto_5_Oran = 0
                TblXFatDet.Satir_Iskonto_6_Oran = 0
                TblXFatDet.Satir_Islem_Birim_Fiyati = lannolix.eyazdll4.NULD(TBL_PLA, v, "a_brmfiy")
                TblXFatDet.Satir_Islem_Birim_Miktari = lannolix.eyazdll4.NULA(TBL_PLA, v, "a_mik")
                TblXFatDet.Satir_Islem_Birimi = lannolix.eyazdll4.ST_KART.SKART.S03_birim
                ' The VAT rate is the line's own a_kdv, unlike the sewing and fitting lines, which
                ' take the rate from their service card.
                TblXFatDet.Satir_Kdv_Orani = lannolix.eyazdll4.NULD(TBL_PLA, v, "a_kdv")
                TblXFatDet.Satir_Ozel_Iletisim_Vergi_Orani = 0
                TblXFatDet.Satir_Ozel_Tuketim_Vergisi_Orani = 0
                TblXFatDet.Satir_Personel_Id = 0
                ' These sales lines carry no order link. The second pass sets Siparis_Turu 33 with
                ' an order id and row instead.
                TblXFatDet.Stok_Id = lannolix.eyazdll4.NULN(TBL_PLA, v, "a_stok_id")
                TblXFatDet.Siparis_Turu = 0
                TblXFatDet.Siparis_Id = 0
                TblXFatDet.Siparis_Sira = 0
                TblXFatDet.Bloke = 0
                ' Fatura_Satir_Ekle adds to Fatura_Satirlari, whose count decides below whether
                ' the invoice is inserted at all.
                TblXFatMas.Fatura_Satir_Ekle(TblXFatDet)

            Next

            '*********************************************************************

            If dserva_dikim <> 0.0 Then

                ' Row 1 of tbl_jettanim names the stock card for the a_dikim sum, and the lookup
                ' happens only when that sum is nonzero. If the card is not found, the invoice
                ' goes out without this line and posting carries on.
                HSQL = ""
                HSQL = "SELECT a_id, a_adi, a_deg "
                HSQL = HSQL + " FROM tbl_jettanim"
                HSQL = HSQL + " WHERE a_id = 1"

                ' This read uses Me.WSQL, not the L_SQL connection used for the row 4 lookup.
                TMP1 = lannolix.eyazdll4.SQL_TABLO_2005(Me.WSQL, HSQL, "T", False)

                With lannolix.eyazdll4.ST_KART

                    If .BUL(lannolix.eyazdll4.NULA(TMP1, 0, "a_deg")) = True Then
                        TblXFatDet = New lannolix.X_Fatura.Veri_Detay
                        ' Warehouse and discount come from row 0 of TBL_PLA, which exists because
                        ' baskets without lines left the loop earlier. The whole summed amount
                        ' therefore gets the first line's a_isk.
                        TblXFatDet.Depo_Id = lannolix.eyazdll4.NULN(TBL_PLA, 0, "a_ambar_id")
                        TblXFatDet.Fatura_Cikti = "E"
                        ' Quantity 1 at a unit price equal to the sum makes the line total the sum
                        ' itself, for example 100 × 1 = 100.
                        TblXFatDet.Fatura_Fiyat = dserva_dikim
                        TblXFatDet.Masref_Merkezi = 0
                        TblXFatDet.Masref_Yeri = 0
                        TblXFatDet.Satir_Aciklamasi = "Dikim Bedeli"
                        TblXFatDet.Satir_Doviz_Id = 0
                        TblXFatDet.Satir_Doviz_Kuru = 1
                        TblXFatDet.Satir_Durum_Tarihi = lannolix.eyazdll4.NULA(TBL_FIS, PLA, "a_tarih")
                        TblXFatDet.Satir_Durumu = ""
                        TblXFatDet.Satir_Genel_İskonto_Orani = 0
                        TblXFatDet.Satir_Genel_İskonto_Tutari = 0
                        TblXFatDet.Satir_Iskonto_1_Oran = lannolix.eyazdll4.NULD(TBL_PLA, 0, "a_isk")
                        TblXFatDet.Satir_Iskonto_2_Oran = 0
                        TblXFatDet.Satir_Iskonto_3_Oran = 0
                        TblXFatDet.Satir_Iskonto_4_Oran = 0
                        TblXFatDet.Satir_Iskonto_5_Oran = 0
                        TblXFatDet.Satir_Iskonto_6_Oran = 0
                        TblXFatDet.Satir_Islem_Birim_Fiyati = dserva_dikim
                        TblXFatDet.Satir_Islem_Birim_Miktari = 1
                        TblXFatDet.Satir_Islem_Birimi = lannolix.eyazdll4.ST_KART.SKART.S03_birim
                        ' The VAT rate is the service card's S08_sakdvor, not the a_kdv of any
                        ' basket line.
                        TblXFatDet.Satir_Kdv_Orani = lannolix.eyazdll4.ST_KART.SKART.S08_sakdvor
                        TblXFatDet.Satir_Ozel_Iletisim_Vergi_Orani = 0
                        TblXFatDet.Satir_Ozel_Tuketim_Vergisi_Orani = 0
                        TblXFatDet.Satir_Personel_Id = 0
                        ' Stok_Id is the card just loaded by BUL, so the service line is booked
                        ' against that item rather than a basket stock.
                        TblXFatDet.Stok_Id = lannolix.eyazdll4.ST_KART.SKART.S00_id
                        TblXFatDet.Siparis_Turu = 0
                        TblXFatDet.Siparis_Id = 0
                        TblXFatDet.Siparis_Sira = 0
                        TblXFatDet.Bloke = 0
                        TblXFatMas.Fatura_Satir_Ekle(TblXFatDet)
                    End If
                End With
            End If

            If dserva_tutar <> 0.0 Then

                ' Row 2 of tbl_jettanim names the card for the a_montaj sum. It follows the sewing
                ' line's rules: warehouse and a_isk from row 0, quantity 1 at the summed price,
                ' and the card's S08_sakdvor as the rate.
                HSQL = ""
                HSQL = "SELECT a_id, a_adi, a_deg "
                HSQL = HSQL + " FROM tbl_jettanim"
                HSQL = HSQL + " WHERE a_id = 2"

                ' Like the row 1 lookup, this read goes over Me.WSQL.
                TMP1 = lannolix.eyazdll4.SQL_TABLO_2005(Me.WSQL, HSQL, "T", False)

                With lannolix.eyazdll4.ST_KART

                    If .BUL(lannolix.eyazdll4.NULA(TMP1, 0, "a_deg")) = True Then
                        TblXFatDet = New lannolix.X_Fatura.Veri_Detay
                        TblXFatDet.Depo_Id = lannolix.eyazdll4.NULN(TBL_PLA, 0, "a_ambar_id")
                        TblXFatDet.Fatura_Cikti = "E"
                        TblXFatDet.Fatura_Fiyat = dserva_tutar
                        TblXFatDet.Masref_Merkezi = 0
                        TblXFatDet.Masref_Yeri = 0
                        TblXFatDet.Satir_Aciklamasi = "Montaj Bedeli"
                        TblXFatDet.Satir_Doviz_Id = 0
                        TblXFatDet.Satir_Doviz_Kuru = 1
                        TblXFatDet.Satir_Durum_Tarihi = lannolix.eyazdll4.NULA(TBL_FIS, PLA, "a_tarih")
                        TblXFatDet.Satir_Durumu = ""
                        TblXFatDet.Satir_Genel_İskonto_Orani = 0
                        TblXFatDet.Satir_Genel_İskonto_Tutari = 0
                        TblXFatDet.Satir_Iskonto_1_Oran = lannolix.eyazdll4.NULD(TBL_PLA, 0, "a_isk")
                        TblXFatDet.Satir_Iskonto_2_Oran = 0
                        TblXFatDet.Satir_Iskonto_3_Oran = 0
                        TblXFatDet.Satir_Iskonto_4_Oran = 0
                        TblXFatDet.Satir_Iskonto_5_Oran = 0
                        TblXFatDet.Satir_Iskonto_6_Oran = 0
                        TblXFatDet.Satir_Islem_Birim_Fiyati = dserva_tutar
                        TblXFatDet.Satir_Islem_Birim_Miktari = 1
                        TblXFatDet.Satir_Islem_Birimi = lannolix.eyazdll4.ST_KART.SKART.S03_birim
                        TblXFatDet.Satir_Kdv_Orani = lannolix.eyazdll4.ST_KART.SKART.S08_sakdvor
                        TblXFatDet.Satir_Ozel_Iletisim_Vergi_Orani = 0
                        TblXFatDet.Satir_Ozel_Tuketim_Vergisi_Orani = 0
                        TblXFatDet.Satir_Personel_Id = 0
                        TblXFatDet.Stok_Id = lannolix.eyazdll4.ST_KART.SKART.S00_id
                        TblXFatDet.Siparis_Turu = 0
                        TblXFatDet.Siparis_Id = 0
                        TblXFatDet.Siparis_Sira = 0
                        TblXFatDet.Bloke = 0
                        TblXFatMas.Fatura_Satir_Ekle(TblXFatDet)
                    End If
                End With
            End If

            ' Fatura_Ekle returns the new invoice id, and 0 means the insert failed. Approval and
            ' the serial/lot exits follow only a nonzero id, since Seri_Lot_Cikis_Ekle needs that
            ' id. On failure Hata_text is shown and the basket is left unflagged for a later run.
            If TblXFatMas.Fatura_Satirlari.Count > 0 Then
                FAT_ID = TblXFatMas.Fatura_Ekle
                If FAT_ID = 0 Then
                    lannolix.eyazdll4.MKUTU("Hata : " & TblXFatMas.Hata_text, "T", "Uyarı")
                    ' Continue For also skips the tailor invoices and payments of this basket.
                    ' Hatali then keeps it out of the second pass and out of both flagging loops.
                    Hatali.Add(lannolix.eyazdll4.NULN(TBL_FIS, PLA, "a_id")) : Continue For
                End If
                TblXFatMas.Fatura_Onayla()
                'SERİ LOT
                Seri_Lot_Cikis_Ekle(TBL_PLA, ftur, FAT_ID)
            End If

            ' Tailor invoices are written only when row 4's card was found at the start.
            If DPF_ID <> 0 Then

                For fa = 0 To TBL_PLA.Rows.Count - 1

                    ' A line needs both a tailor account in a_terzi_cid and a nonzero a_terzi_tut.
                    ' Each such line gets its own type 18 invoice, so three tailored lines produce
                    ' three separate invoices.
                    If (lannolix.eyazdll4.NULN(TBL_PLA, fa, "a_terzi_cid") <> 0) Then
                        If (lannolix.eyazdll4.NULD(TBL_PLA, fa, "a_terzi_tut") <> 0) Then

                            ' New objects are created inside the loop, so each tailor invoice
                            ' starts with no lines.
                            Dim TblXFatMas_DpF As New lannolix.X_Fatura
                            Dim TblXFatDet_DpF As New lannolix.X_Fatura.Veri_Detay

                            TblXFatMas_DpF.Fatura_Baslik.Fatura_Turu = 18
                            TblXFatMas_DpF.Fatura_Baslik.Acik_Kapali = "A"
                            ' Here TIRNAK is applied once to the whole joined text: a_kod, the
                            ' literal Musteri : and the customer a_adi from the cari join, with no
                            ' separator after a_kod.
                            TblXFatMas_DpF.Fatura_Baslik.Aciklaması = lannolix.eyazdll4.TIRNAK(lannolix.eyazdll4.NULA(TBL_FIS, PLA, "a_kod") & "Musteri : " & lannolix.eyazdll4.NULA(TBL_PLA, fa, "a_adi"))
                            TblXFatMas_DpF.Fatura_Baslik.Adres_Id = 0
                            TblXFatMas_DpF.Fatura_Baslik.Belge_Nosu = ""
                            TblXFatMas_DpF.Fatura_Baslik.Islem_Nosu = ""
                            ' The party of this invoice is the tailor's account from the line, not
                            ' the basket's customer.
                            TblXFatMas_DpF.Fatura_Baslik.Cari_Id = lannolix.eyazdll4.NULN(TBL_PLA, fa, "a_terzi_cid")
                            TblXFatMas_DpF.Fatura_Baslik.Cikti_Turu = "E"
                            ' The header warehouse is the basket master's a_ambar_id, not the
                            ' line's.
                            TblXFatMas_DpF.Fatura_Baslik.Depo_Id = lannolix.eyazdll4.NULN(TBL_FIS, PLA, "a_ambar_id")
                            TblXFatMas_DpF.Fatura_Baslik.Depo_Id_Ters = 0
                            TblXFatMas_DpF.Fatura_Baslik.Doviz_Id = 0
                            TblXFatMas_DpF.Fatura_Baslik.Doviz_Kuru = 1
                            TblXFatMas_DpF.Fatura_Baslik.Fatura_Baglantisi = 0
                            TblXFatMas_DpF.Fatura_Baslik.Fatura_Cari_Adi = ""
                            TblXFatMas_DpF.Fatura_Baslik.Fatura_Cari_AdresSat1 = ""
                            TblXFatMas_DpF.Fatura_Baslik.Fatura_Cari_AdresSat2 = ""
                            TblXFatMas_DpF.Fatura_Baslik.Fatura_Cari_VergiDairesi = ""
                            TblXFatMas_DpF.Fatura_Baslik.Fatura_Cari_VergiNo = ""
                            TblXFatMas_DpF.Fatura_Baslik.Fatura_Grup_Turu = 0
                            TblXFatMas_DpF.Fatura_Baslik.Fiyat_Listesi_Id = 0
                            TblXFatMas_DpF.Fatura_Baslik.Genel_Iskontosu = 0
                            TblXFatMas_DpF.Fatura_Baslik.Irsaliye_Nosu = ""

                            TblXFatMas_DpF.Fatura_Baslik.Irsaliye_Tarihi = lannolix.eyazdll4.NULA(TBL_FIS, PLA, "a_tarih")
                            TblXFatMas_DpF.Fatura_Baslik.Islem_Yeri = "FATURA"
                            TblXFatMas_DpF.Fatura_Baslik.Islem_Yeri_Id = 0
                            TblXFatMas_DpF.Fatura_Baslik.Islem_Yeri_Tur = 18
                            TblXFatMas_DpF.Fatura_Baslik.Kapama_Taksit_Sayisi = 0
                            TblXFatMas_DpF.Fatura_Baslik.Kapama_Turu = 1
                            TblXFatMas_DpF.Fatura_Baslik.Kapama_Yeri = 0
                            TblXFatMas_DpF.Fatura_Baslik.Kdv_Tevkifat_Orani = 0
                            TblXFatMas_DpF.Fatura_Baslik.Komisyon_Tutari = 0
                            TblXFatMas_DpF.Fatura_Baslik.Ozel_Iletisim_Vergi_Orani = 0
                            TblXFatMas_DpF.Fatura_Baslik.Komisyon_Tutari = 0
                            TblXFatMas_DpF.Fatura_Baslik.Personel_Id = 0
                            TblXFatMas_DpF.Fatura_Baslik.Puan_Kapama_Taksit_Sayisi = 0
                            TblXFatMas_DpF.Fatura_Baslik.Puan_Kapama_Turu = 0
                            TblXFatMas_DpF.Fatura_Baslik.Puan_Kapama_Yeri = 0
                            TblXFatMas_DpF.Fatura_Baslik.Siparis_Nosu = ""
                            TblXFatMas_DpF.Fatura_Baslik.Sube_Id = lannolix.eyazdll4.KUL.ID_SUBE
                            TblXFatMas_DpF.Fatura_Baslik.Tarihi = lannolix.eyazdll4.NULA(TBL_FIS, PLA, "a_tarih")
                            TblXFatMas_DpF.Fatura_Baslik.Vade_Tarihi = lannolix.eyazdll4.NULA(TBL_FIS, PLA, "a_tarih")
                            TblXFatMas_DpF.Fatura_Baslik.Vardiya_Id = 0
                            TblXFatMas_DpF.Fatura_Baslik.Bloke = 0
                            TblXFatMas_DpF.Fatura_Baslik.RiskLimit_Kontrol = 1

                            ' BUL(DPF_ID) is called again for every tailored line because the
                            ' sales and service steps have since loaded other cards into SKART. If
                            ' it fails, the invoice has no line and is never inserted.
                            If lannolix.eyazdll4.ST_KART.BUL(DPF_ID) = True Then
                                TblXFatDet_DpF = New lannolix.X_Fatura.Veri_Detay
                                TblXFatDet_DpF.Depo_Id = lannolix.eyazdll4.NULN(TBL_FIS, PLA, "a_ambar_id")
                                TblXFatDet_DpF.Fatura_Cikti = "E"
                                ' Fatura_Fiyat is a_terzi_tut times a_mik, divided by 1 plus
                                ' S07_alkdvor / 100. For example, 118 with a_mik 2 at rate 18
                                ' gives 118 × 2 / 1.18 = 200. Val turns the rate into a Double,
                                ' and a rate Val reads as 0 leaves the divisor at 1.
                                TblXFatDet_DpF.Fatura_Fiyat = lannolix.eyazdll4.NULD(TBL_PLA, fa, "a_terzi_tut") * (lannolix.eyazdll4.NULD(TBL_PLA, fa, "a_mik") / (Val(lannolix.eyazdll4.ST_KART.SKART.S07_alkdvor) / 100.0 + 1))
                                TblXFatDet_DpF.Masref_Merkezi = 0
                                TblXFatDet_DpF.Masref_Yeri = 0
                                TblXFatDet_DpF.Satir_Aciklamasi = "Terzi Hizmet Bedeli"
                                TblXFatDet_DpF.Satir_Doviz_Id = 0
                                TblXFatDet_DpF.Satir_Doviz_Kuru = 1
                                TblXFatDet_DpF.Satir_Durum_Tarihi = lannolix.eyazdll4.NULA(TBL_FIS, PLA, "a_tarih")
                                TblXFatDet_DpF.Satir_Durumu = ""
                                TblXFatDet_DpF.Satir_Genel_İskonto_Orani = 0
                                TblXFatDet_DpF.Satir_Genel_İskonto_Tutari = 0
                                TblXFatDet_DpF.Satir_Iskonto_1_Oran = 0
                                TblXFatDet_DpF.Satir_Iskonto_2_Oran = 0
                                TblXFatDet_DpF.Satir_Iskonto_3_Oran = 0
                                TblXFatDet_DpF.Satir_Iskonto_4_Oran = 0
                                TblXFatDet_DpF.Satir_Iskonto_5_Oran = 0
                                TblXFatDet_DpF.Satir_Iskonto_6_Oran = 0
                                ' The unit price is a_terzi_tut net of the same rate, without
                                ' a_mik: 118 / 1.18 = 100, at quantity 1.
                                TblXFatDet_DpF.Satir_Islem_Birim_Fiyati = lannolix.eyazdll4.NULD(TBL_PLA, fa, "a_terzi_tut") / (Val(lannolix.eyazdll4.ST_KART.SKART.S07_alkdvor) / 100.0 + 1)
                                TblXFatDet_DpF.Satir_Islem_Birim_Miktari = 1
                                TblXFatDet_DpF.Satir_Islem_Birimi = lannolix.eyazdll4.ST_KART.SKART.S03_birim
                                ' The line rate is S07_alkdvor, the same rate divided out above,
                                ' so the net price plus this rate gives back a_terzi_tut per unit.
                                TblXFatDet_DpF.Satir_Kdv_Orani = lannolix.eyazdll4.ST_KART.SKART.S07_alkdvor
                                TblXFatDet_DpF.Satir_Ozel_Iletisim_Vergi_Orani = 0
                                TblXFatDet_DpF.Satir_Ozel_Tuketim_Vergisi_Orani = 0
                                TblXFatDet_DpF.Satir_Personel_Id = 0
                                ' Every tailor line is booked against the single card found
                                ' through row 4.
                                TblXFatDet_DpF.Stok_Id = DPF_ID
                                TblXFatDet_DpF.Siparis_Turu = 0
                                TblXFatDet_DpF.Siparis_Id = 0
                                TblXFatDet_DpF.Siparis_Sira = 0
                                TblXFatDet_DpF.Bloke = 0
                                TblXFatMas_DpF.Fatura_Satir_Ekle(TblXFatDet_DpF)

                                ' Same rule as the sales invoice: 0 means the insert failed, and
                                ' the basket's collections are skipped and it stays unflagged.
                                ADISYON_DEVIR_ID = TblXFatMas_DpF.Fatura_Ekle
                                If ADISYON_DEVIR_ID = 0 Then
                                    lannolix.eyazdll4.MKUTU("Hata : " & TblXFatMas_DpF.Hata_text, "T", "Uyarı")
                                    ' Exit For stops the remaining tailor invoices of this basket.
                                    ' Tailor invoices already inserted for earlier lines are not
                                    ' undone here.
                                    Hatali.Add(lannolix.eyazdll4.NULN(TBL_FIS, PLA, "a_id")) : Exit For
                                End If
                                ' Approval follows only a nonzero id, as with the sales invoice.
                                TblXFatMas_DpF.Fatura_Onayla()
                            End If
                        End If
                    End If


                Next

            End If

            ' Hatali can only hold this basket here through a tailor invoice failure, since a
            ' sales invoice failure already left the loop. Either way, no payment of the basket is
            ' booked.
            If Hatali.Contains(lannolix.eyazdll4.NULN(TBL_FIS, PLA, "a_id")) Then Continue For

            'TAHSİLAT İŞLEMLERİ
            For tah = 0 To TBL_PLA_THS.Rows.Count - 1

                ' a_tur selects the booking: 1 and 4 become a cash voucher, 2 and 5 a card
                ' voucher, and 3 is only marked. Any other value matches no case, so that row
                ' keeps a_aktar 0.
                Select Case lannolix.eyazdll4.NULN(TBL_PLA_THS, tah, "a_tur")
                    Case 1, 4
                        'Kasa Tahsil
                        SatisFaturaTahsilat_Tur = 29
                        SatisFaturaTahsilat_Id = 0
                        Dim tmp As New lannolix.XKasa_Dekontlari
                        tmp.V00_id = SatisFaturaTahsilat_Id
                        tmp.V00_tur = SatisFaturaTahsilat_Tur
                        tmp.V00_TurAdi = "Kasa Tahsilat Fişi"
                        ' The basket customer fills both V01_Cari_Id and V04_RefId, and the cash
                        ' box comes from the payment row.
                        tmp.V01_Cari_Id = lannolix.eyazdll4.NULN(TBL_FIS, PLA, "a_cari_id")
                        tmp.V01_Kasa_Id = lannolix.eyazdll4.NULN(TBL_PLA_THS, tah, "a_kasa_id")
                        tmp.V01_VKasa_Id = 0
                        tmp.V02_IslemNosu = ""
                        tmp.V03_BelgeNosu = ""
                        tmp.V04_RefId = lannolix.eyazdll4.NULN(TBL_FIS, PLA, "a_cari_id")
                        ' Voucher date and due date are both the basket's a_tarih.
                        tmp.V05_Tarihi = lannolix.eyazdll4.NULA(TBL_FIS, PLA, "a_tarih")
                        tmp.V05_VadeTarihi = lannolix.eyazdll4.NULA(TBL_FIS, PLA, "a_tarih")
                        tmp.V06_Aciklama = "Sepet Tahsiları : " & lannolix.eyazdll4.TIRNAK(lannolix.eyazdll4.NULA(TBL_FIS, PLA, "a_kod"))
                        ' a_mebla fills both V07_Tutar and V13_Dovtut, which agree because the
                        ' currency is 0 at rate 1.
                        tmp.V07_Tutar = lannolix.eyazdll4.NULD(TBL_PLA_THS, tah, "a_mebla")
                        tmp.V11_Dovid = 0
                        tmp.V12_Dovkur = 1
                        tmp.V13_Dovtut = lannolix.eyazdll4.NULD(TBL_PLA_THS, tah, "a_mebla")
                        tmp.V08_IslemYeri = "KASA"
                        tmp.V09_YerTur = 0
                        tmp.V10_YerId = 0
                        tmp.V14_MasMer = 0
                        tmp.V14_MasYer = 0
                        tmp.V15_SubeId = lannolix.eyazdll4.KUL.ID_SUBE
                        tmp.V16_VardiyaId = 0

                        ' A nonzero id lets the payment close the sales invoice and marks the
                        ' payment row. An id of 0 writes nothing further, and the row keeps
                        ' a_aktar 0 even though the basket is flagged at the end.
                        SatisFaturaTahsilat_Id = tmp.Dekont_Ekle(SatisFaturaTahsilat_Tur)

                        If SatisFaturaTahsilat_Id <> 0 Then

                            HSQL = ""
                            ' The next a_sira for this invoice is the current maximum plus 1, read
                            ' fresh before each insert. For example, with closings 1 and 2 already
                            ' present, the new row gets 3.
                            HSQL = "SELECT MAX(a_sira) AS EB"
                            HSQL = HSQL + " FROM " & lannolix.eyazdll4.KUL.tper & "faturakapat"
                            HSQL = HSQL + " WHERE(a_ftur = " & ftur & ") AND (a_fid = " & FAT_ID & ")"
                            TblEBSira = lannolix.eyazdll4.SQL_TABLO(HSQL, "T", False, False, False)

                            SiraNo = lannolix.eyazdll4.NULN(TblEBSira, 0, "EB") + 1

                            ' The closing row ties the invoice (a_ftur, a_fid) to the voucher
                            ' (a_etur, a_eid). a_refid holds the cash box id and a_tutar the
                            ' amount paid.
                            commandText = "INSERT INTO " & lannolix.eyazdll4.KUL.tper & "faturakapat (a_ftur, a_fid, a_sira, a_evrak, a_refid, a_etur, a_eid, a_cstur, a_masterid, a_cihazid, a_tarih, a_ack, a_tutar)"
                            commandText += " VALUES "
                            commandText += " ( "
                            commandText += " " & ftur & ", "
                            commandText += " " & FAT_ID & ", "
                            commandText += " " & SiraNo & ", "
                            commandText += " N'Kasa Tahsil', "
                            commandText += " " & lannolix.eyazdll4.NULN(TBL_PLA_THS, tah, "a_kasa_id") & ", "
                            commandText += " " & SatisFaturaTahsilat_Tur & ", "
                            commandText += " " & SatisFaturaTahsilat_Id & ", "
                            commandText += " '', "
                            commandText += " " & 0 & ", "
                            commandText += " " & 0 & ", "
                            ' a_tarih here is today's date from TTAR.TARIH, converted by TR2UK.
                            ' The card branch uses the basket date instead.
                            commandText += " '" & lannolix.eyazdll4.TTAR.TR2UK(lannolix.eyazdll4.TTAR.TARIH()) & "' , "
                            commandText += " N'Sepet Tahsiları : " & lannolix.eyazdll4.TIRNAK(lannolix.eyazdll4.NULA(TBL_FIS, PLA, "a_kod")) & "', "
                            ' The closing amount is the whole a_mebla of the payment row.
                            commandText += " " & lannolix.eyazdll4.NULD(TBL_PLA_THS, tah, "a_mebla") & " "
                            commandText += " ) "
                            ' Closing rows go through SQL_KOS, while the basket tables are updated
                            ' through SQL_KOS_2005 on L_SQL.
                            lannolix.eyazdll4.SQL_KOS(commandText, False)

                            ' The payment row is marked a_aktar 1 and linked back to its voucher
                            ' through a_tah_tur and a_tah_id. This happens only after the closing
                            ' insert has been issued.
                            commandText = "UPDATE " & lannolix.eyazdll4.KUL.tfrm_L & "jetsepettahsil "
                            commandText += " SET "
                            commandText += "   a_aktar    = " & "1" & "  "
                            commandText += " , a_tah_tur  = " & SatisFaturaTahsilat_Tur & "  "
                            commandText += " , a_tah_id   = " & SatisFaturaTahsilat_Id & "  "
                            commandText += " WHERE a_id = " & lannolix.eyazdll4.NULN(TBL_PLA_THS, tah, "a_id") & ""
                            lannolix.eyazdll4.SQL_KOS_2005(lannolix.eyazdll4.L_SQL, commandText, False)

                        End If

                    Case 2, 5
                        'Banka Kredi Kartı

                        SatisFaturaTahsilat_Tur = 65
                        SatisFaturaTahsilat_Id = 0
                        ' The due date comes from Vade_Tahsil_TarihiBul, given the payment's bank
                        ' id and the basket date. The voucher and collection dates stay at the
                        ' basket date.
                        VTarih = Vade_Tahsil_TarihiBul(lannolix.eyazdll4.NULN(TBL_PLA_THS, tah, "a_banka_id"), lannolix.eyazdll4.NULA(TBL_FIS, PLA, "a_tarih"))


                        Dim tmp As New lannolix.XBanka_Dekontlari
                        tmp.V00_id = SatisFaturaTahsilat_Id
                        tmp.V00_tur = SatisFaturaTahsilat_Tur
                        tmp.V00_TurAdi = "Kredi Kartı Satış Bankaya Yatan"
                        tmp.V01_Cari_Id = lannolix.eyazdll4.NULN(TBL_FIS, PLA, "a_cari_id")
                        tmp.V01_Banka_Id = lannolix.eyazdll4.NULN(TBL_PLA_THS, tah, "a_banka_id")
                        tmp.V01_Kasa_Id = 0
                        tmp.V01_VBanka_Id = 0
                        tmp.V02_IslemNosu = ""
                        tmp.V03_BelgeNosu = ""
                        tmp.V04_RefId = lannolix.eyazdll4.NULN(TBL_FIS, PLA, "a_cari_id")
                        tmp.V05_TahsilTarihi = lannolix.eyazdll4.NULA(TBL_FIS, PLA, "a_tarih")
                        tmp.V05_VadeTarihi = VTarih
                        tmp.V05_Tarihi = lannolix.eyazdll4.NULA(TBL_FIS, PLA, "a_tarih")
                        tmp.V06_Aciklama = "Sepet Tahsiları : " & lannolix.eyazdll4.TIRNAK(lannolix.eyazdll4.NULA(TBL_FIS, PLA, "a_kod"))
                        tmp.V07_Tutar = lannolix.eyazdll4.NULD(TBL_PLA_THS, tah, "a_mebla")
                        tmp.V08_IslemYeri = "BANKA"
                        tmp.V09_YerTur = 0
                        tmp.V10_YerId = 0
                        tmp.V11_Dovid = 0
                        tmp.V12_Dovkur = 1
                        tmp.V13_Dovtut = lannolix.eyazdll4.NULD(TBL_PLA_THS, tah, "a_mebla")
                        tmp.V14_MasMer = 0
                        tmp.V14_MasYer = 0
                        tmp.V15_SubeId = lannolix.eyazdll4.KUL.ID_SUBE

                        ' Mid takes characters 1 to 3 of the trimmed a_tek_tak. TEK, DİĞ and TAK
                        ' map to V16_Cekim_Tur 0, 2 and 1. Any other prefix, including an empty
                        ' one, sets neither V16 field.
                        tksec = Mid(Trim(lannolix.eyazdll4.NULA(TBL_PLA_THS, tah, "a_tek_tak")), 1, 3)

                        If tksec = "TEK" Then
                            tmp.V16_Cekim_Turu = "Tek" : tmp.V16_Cekim_Tur = 0
                        ElseIf tksec = "DİĞ" Then
                            tmp.V16_Cekim_Turu = "Diğer Banka" : tmp.V16_Cekim_Tur = 2
                        ElseIf tksec = "TAK" Then
                            tmp.V16_Cekim_Turu = "Taksit" : tmp.V16_Cekim_Tur = 1
                        End If

                        ' An a_tak_say above 0 becomes the installment count; 0 or below gives 1.
                        If lannolix.eyazdll4.NULN(TBL_PLA_THS, tah, "a_tak_say") > 0 Then
                            tmp.V17_Cekim_Taksit = lannolix.eyazdll4.NULN(TBL_PLA_THS, tah, "a_tak_say")
                        Else
                            tmp.V17_Cekim_Taksit = 1
                        End If

                        ' The voucher is written with V18_Bloke 1, while every invoice in this
                        ' method uses Bloke 0.
                        tmp.V18_Bloke = 1
                        tmp.V19_VardiyaId = 0

                        SatisFaturaTahsilat_Id = tmp.Dekont_Ekle(SatisFaturaTahsilat_Tur)

                        If SatisFaturaTahsilat_Id <> 0 Then

                            TblCekGecici = New DataTable
                            HSQL = ""
                            ' The card voucher is followed by its nakitgc rows of a_tur 65 whose
                            ' a_kkt_mas is the voucher id. Each row closes the invoice separately
                            ' with its own a_id and a_mebla, so a voucher with three such rows
                            ' writes three closings with consecutive a_sira.
                            HSQL = "SELECT a_tur, a_id, a_mebla"
                            HSQL = HSQL + " FROM " & lannolix.eyazdll4.KUL.tper & "nakitgc"
                            HSQL = HSQL + " WHERE a_tur=65 AND a_kkt_mas=" & SatisFaturaTahsilat_Id & ""
                            TblCekGecici = lannolix.eyazdll4.SQL_TABLO(HSQL, "T", False, False, False)


                            ' If no nakitgc row matches, nothing closes the invoice, yet the
                            ' payment row is still marked after the loop.
                            For h = 0 To TblCekGecici.Rows.Count - 1

                                '**  Tahsilatın Fatura Kapamaya Yapılması
                                HSQL = ""
                                HSQL = "SELECT MAX(a_sira) AS EB"
                                HSQL = HSQL + " FROM " & lannolix.eyazdll4.KUL.tper & "faturakapat"
                                HSQL = HSQL + " WHERE(a_ftur = " & ftur & ") AND (a_fid = " & FAT_ID & ")"
                                TblEBSira = lannolix.eyazdll4.SQL_TABLO(HSQL, "T", False, False, False)

                                ' The maximum is read again inside the loop, so each nakitgc row
                                ' gets the next number after the one just inserted.
                                SiraNo = lannolix.eyazdll4.NULN(TblEBSira, 0, "EB") + 1

                                commandText = "INSERT INTO " & lannolix.eyazdll4.KUL.tper & "faturakapat (a_ftur, a_fid, a_sira, a_evrak, a_refid, a_etur, a_eid, a_cstur, a_masterid, a_cihazid, a_tarih, a_ack, a_tutar)"
                                commandText += " VALUES "
                                commandText += " ( "
                                commandText += " " & ftur & ", "
                                commandText += " " & FAT_ID & ", "
                                commandText += " " & SiraNo & ", "
                                commandText += " N'Banka Tahsil', "
                                ' a_refid is the bank id and a_eid the nakitgc row's a_id, whereas
                                ' the cash branch stores the voucher id in a_eid.
                                commandText += " " & lannolix.eyazdll4.NULN(TBL_PLA_THS, tah, "a_banka_id") & ", "
                                commandText += " " & SatisFaturaTahsilat_Tur & ", "
                                commandText += " " & lannolix.eyazdll4.NULN(TblCekGecici, h, "a_id") & ", "
                                commandText += " '', "
                                commandText += " " & 0 & ", "
                                commandText += " " & 0 & ", "
                                ' Card closings are dated with the basket's a_tarih through TR2UK.
                                commandText += " '" & lannolix.eyazdll4.TTAR.TR2UK(lannolix.eyazdll4.NULA(TBL_FIS, PLA, "a_tarih")) & "' , "
                                commandText += " N'Sepet Tahsiları : " & lannolix.eyazdll4.TIRNAK(lannolix.eyazdll4.NULA(TBL_FIS, PLA, "a_kod")) & "', "
                                ' The amount is each nakitgc row's a_mebla, not the a_mebla of the
                                ' payment row.
                                commandText += " " & lannolix.eyazdll4.NULD(TblCekGecici, h, "a_mebla") & " "
                                commandText += " ) "
                                lannolix.eyazdll4.SQL_KOS(commandText, False)
                                '*** 

                            Next h

                            ' The payment row is linked to the voucher id returned by Dekont_Ekle,
                            ' not to the nakitgc rows.
                            commandText = "UPDATE " & lannolix.eyazdll4.KUL.tfrm_L & "jetsepettahsil "
                            commandText += " SET "
                            commandText += "   a_aktar    = " & "1" & "  "
                            commandText += " , a_tah_tur  = " & SatisFaturaTahsilat_Tur & "  "
                            commandText += " , a_tah_id   = " & SatisFaturaTahsilat_Id & "  "
                            commandText += " WHERE a_id = " & lannolix.eyazdll4.NULN(TBL_PLA_THS, tah, "a_id") & ""
                            lannolix.eyazdll4.SQL_KOS_2005(lannolix.eyazdll4.L_SQL, commandText, False)

                        End If
                    ' a_tur 3 writes no voucher and no closing. The row is only marked a_aktar 1,
                    ' with a_tah_tur and a_tah_id set to 0.
                    Case 3
                        commandText = "UPDATE " & lannolix.eyazdll4.KUL.tfrm_L & "jetsepettahsil "
                        commandText += " SET "
                        commandText += "   a_aktar    = " & "1" & "  "
                        commandText += " , a_tah_tur  = " & 0 & "  "
                        commandText += " , a_tah_id   = " & 0 & "  "
                        commandText += " WHERE a_id = " & lannolix.eyazdll4.NULN(TBL_PLA_THS, tah, "a_id") & ""
                        lannolix.eyazdll4.SQL_KOS_2005(lannolix.eyazdll4.L_SQL, commandText, False)
                End Select

            Next tah


        Next PLA


        ' The second list is read after the first pass but before any flagging, so a basket with
        ' both sales and order lines appears again here. The inner join keeps baskets with at
        ' least one line having a_siparis_ver 1 and a_siparis_durum 1. The GROUP BY over every
        ' selected master column reduces the joined rows to one per basket.
        HSQL = "SELECT JMAS.a_id, JMAS.a_kod, JMAS.a_bno, JMAS.a_ack, JMAS.a_tarih, JMAS.a_cari_id, JMAS.a_ambar_id, JMAS.a_isktop, JMAS.a_kdvtop, JMAS.a_tuttop, JMAS.a_cuser, JMAS.a_cdate, JMAS.a_ctime, JMAS.a_kesin, JMAS.a_durum, JMAS.a_aktar"
        HSQL += " , JMAS.a_fattur, JMAS.a_fatid ,JMAS.a_terzi_cid, JMAS.a_terzi_tut , JMAS.a_adsoy, JMAS.a_telefon"
        HSQL += " FROM " & lannolix.eyazdll4.KUL.tfrm_L & "jetsepetmas AS JMAS "
        HSQL += " INNER JOIN " & lannolix.eyazdll4.KUL.tfrm_L & "jetsepetdet AS JDET "
        HSQL += " ON JDET.a_masid =  JMAS.a_id"
        HSQL += " WHERE (JMAS.a_durum = 3) AND (JMAS.a_aktar = 0) AND JDET.a_siparis_ver = 1  AND JDET.a_siparis_durum  = 1"
        HSQL += "GROUP BY JMAS.a_id, JMAS.a_kod, JMAS.a_bno, JMAS.a_ack, JMAS.a_tarih, JMAS.a_cari_id, JMAS.a_ambar_id, JMAS.a_isktop, JMAS.a_kdvtop, JMAS.a_tuttop, JMAS.a_cuser, JMAS.a_cdate, JMAS.a_ctime, JMAS.a_kesin, JMAS.a_durum, JMAS.a_aktar"
        HSQL += " , JMAS.a_fattur, JMAS.a_fatid ,JMAS.a_terzi_cid, JMAS.a_terzi_tut , JMAS.a_adsoy, JMAS.a_telefon"
        HSQL += " ORDER BY JMAS.a_id"


        ' Baskets in Hatali from the first pass are still returned by this query and are skipped
        ' at the top of the loop.
        TBL_PLA_SITE = lannolix.eyazdll4.SQL_TABLO_2005(lannolix.eyazdll4.L_SQL, HSQL, "T", False)

        ' FAT_ID_MALS is reset once before the loop, not for each basket.
        FAT_ID_MALS = 0

        'SİPARİŞ FALAN İŞLER BAŞLIYOR
        For PLA_SITE = 0 To TBL_PLA_SITE.Rows.Count - 1

            ' A basket whose first pass failed is left whole for a later run.
            If Hatali.Contains(lannolix.eyazdll4.NULN(TBL_PLA_SITE, PLA_SITE, "a_id")) Then Continue For

            'SİPARİŞ İÇİN !!
            HSQL = ""
            ' Order lines are those with a_siparis_ver 1 and a_siparis_durum 1. The extra columns
            ' carry the order link a_siparis_id and a_siparis_sira, the stock's a_sakdvor and the
            ' computed tutarx.
            HSQL = "SELECT JSDT.a_id, JSDT.a_masid, JSDT.a_sira, JSDT.a_tarih, JSDT.a_cari_id, JSDT.a_stok_id, JSDT.a_ambar_id, JSDT.a_mik, JSDT.a_birim, JSDT.a_brmfiy, JSDT.a_kdv, JSDT.a_kdvtut, JSDT.a_isk, JSDT.a_isktut, JSDT.a_tutar, JSDT.a_ack, JSDT.a_kesin, "
            HSQL += " JSDT.a_did, JSDT.a_dtut, JSDT.a_dkur, JSDT.a_gsisko, JSDT.a_gsiskt, JSDT.a_sube_id, JSDT.a_asorti_id, JSDT.a_asorti_mik, JSDT.a_serilot, JSDT.a_seriparti, JSDT.a_serilotmik, JSDT.a_seriack, JSDT.a_1en, JSDT.a_1boy, JSDT.a_2en, JSDt.a_2boy,"
            ' tutarx is computed in SQL as a_brmfiy divided by 1 plus a_sakdvor / 100, using the
            ' stock row joined by a_stok_id. With no matching stock row, the left join makes it
            ' null.
            HSQL += " JSDT.a_fire, JSDT.a_not, JSDT.a_cuser, JSDT.a_cdate, JSDT.a_ctime, JSDT.a_dikim, JSDT.a_montaj,JSDT.a_terzi_cid,JSDT.a_terzi_tut,CARI.a_adi,JSDT.a_siparis_ver,JSDT.a_siparis_durum,JSDT.a_siparis_id,JSDT.a_siparis_sira,STOK.a_sakdvor,(JSDT.a_brmfiy / (1 + STOK.a_sakdvor / 100 )) AS tutarx"
            HSQL += " FROM " & lannolix.eyazdll4.KUL.tfrm_L & "jetsepetdet AS JSDT"
            HSQL += " LEFT OUTER JOIN " & lannolix.eyazdll4.KUL.tfrm_L & "cari AS CARI"
            HSQL += " ON JSDT.a_cari_id = CARI.a_id"
            HSQL += " LEFT OUTER JOIN " & lannolix.eyazdll4.KUL.tfrm_L & "stok AS STOK"
            HSQL += " ON JSDT.a_stok_id = STOK.a_id"
            HSQL += " WHERE(a_masid = " & lannolix.eyazdll4.NULN(TBL_PLA_SITE, PLA_SITE, "a_id") & ") AND JSDT.a_siparis_ver  = 1 AND JSDT.a_siparis_durum = 1 "
            HSQL += " ORDER BY a_id"

            TBS = lannolix.eyazdll4.SQL_TABLO_2005(lannolix.eyazdll4.L_SQL, HSQL, "T", False)

            HSQL = ""
            ' The join to jetsepetdet repeats each payment once per matching line, and DISTINCT
            ' folds the copies back. For example, two order lines and one payment give two joined
            ' rows but one result row.
            HSQL = "SELECT DISTINCT JSTH.a_id, JSTH.a_masid, JSTH.a_tur, JSTH.a_kasa_id, JSTH.a_banka_id, JSTH.a_cari_id, JSTH.a_mebla, JSTH.a_did, JSTH.a_dtut, JSTH.a_dkur, JSTH.a_aktar, JSTH.a_tek_tak, JSTH.a_tak_say"
            HSQL += " FROM " & lannolix.eyazdll4.KUL.tfrm_L & "jetsepettahsil AS JSTH"
            HSQL += " INNER JOIN " & lannolix.eyazdll4.KUL.tfrm_L & "jetsepetmas AS JSMS ON JSTH.a_masid = JSMS.a_id "
            HSQL += " INNER JOIN " & lannolix.eyazdll4.KUL.tfrm_L & "jetsepetdet AS JSDT ON JSMS.a_id = JSDT.a_masid"
            HSQL += " WHERE(JSTH.a_masid = " & lannolix.eyazdll4.NULN(TBL_PLA_SITE, PLA_SITE, "a_id") & ") AND JSDT.a_siparis_ver  = 1"
            HSQL += " ORDER BY JSTH.a_id"

            TBL_PLA_SITE_THS = lannolix.eyazdll4.SQL_TABLO_2005(lannolix.eyazdll4.L_SQL, HSQL, "T", False)

            ' A fresh order invoice of type ftsiparis is built per basket. Its description is the
            ' basket code alone, through TIRNAK.
            Dim TblXFatMas As New lannolix.X_Fatura
            Dim TblXFatDet As lannolix.X_Fatura.Veri_Detay

            TblXFatMas.Fatura_Baslik.Fatura_Turu = ftsiparis
            TblXFatMas.Fatura_Baslik.Acik_Kapali = "A"
            TblXFatMas.Fatura_Baslik.Aciklaması = lannolix.eyazdll4.TIRNAK(lannolix.eyazdll4.NULA(TBL_PLA_SITE, PLA_SITE, "a_kod"))
            TblXFatMas.Fatura_Baslik.Adres_Id = 0
            TblXFatMas.Fatura_Baslik.Belge_Nosu = String.Empty
            TblXFatMas.Fatura_Baslik.Islem_Nosu = String.Empty
            ' Customer, warehouse and dates come from the second-pass master row, just as the
            ' first pass takes them from TBL_FIS.
            TblXFatMas.Fatura_Baslik.Cari_Id = lannolix.eyazdll4.NULN(TBL_PLA_SITE, PLA_SITE, "a_cari_id")
            TblXFatMas.Fatura_Baslik.Cikti_Turu = "E"
            TblXFatMas.Fatura_Baslik.Depo_Id = lannolix.eyazdll4.NULN(TBL_PLA_SITE, PLA_SITE, "a_ambar_id")
            TblXFatMas.Fatura_Baslik.Depo_Id_Ters = 0
            TblXFatMas.Fatura_Baslik.Doviz_Id = 0
            TblXFatMas.Fatura_Baslik.Doviz_Kuru = 1
            TblXFatMas.Fatura_Baslik.Fatura_Baglantisi = 0
            TblXFatMas.Fatura_Baslik.Fatura_Cari_Adi = String.Empty
            TblXFatMas.Fatura_Baslik.Fatura_Cari_AdresSat1 = String.Empty
            TblXFatMas.Fatura_Baslik.Fatura_Cari_AdresSat2 = String.Empty
            TblXFatMas.Fatura_Baslik.Fatura_Cari_VergiDairesi = String.Empty
            TblXFatMas.Fatura_Baslik.Fatura_Cari_VergiNo = String.Empty
            TblXFatMas.Fatura_Baslik.Fatura_Grup_Turu = 0
            TblXFatMas.Fatura_Baslik.Fiyat_Listesi_Id = 0
            TblXFatMas.Fatura_Baslik.Genel_Iskontosu = 0
            TblXFatMas.Fatura_Baslik.Irsaliye_Nosu = String.Empty
            TblXFatMas.Fatura_Baslik.Irsaliye_Tarihi = lannolix.eyazdll4.NULA(TBL_PLA_SITE, PLA_SITE, "a_tarih")
            TblXFatMas.Fatura_Baslik.Islem_Yeri = "FATURA"
            TblXFatMas.Fatura_Baslik.Islem_Yeri_Id = 0
            TblXFatMas.Fatura_Baslik.Islem_Yeri_Tur = ftsiparis
            TblXFatMas.Fatura_Baslik.Kapama_Taksit_Sayisi = 0
            TblXFatMas.Fatura_Baslik.Kapama_Turu = 1
            TblXFatMas.Fatura_Baslik.Kapama_Yeri = 0
            TblXFatMas.Fatura_Baslik.Kdv_Tevkifat_Orani = 0
            TblXFatMas.Fatura_Baslik.Komisyon_Tutari = 0
            TblXFatMas.Fatura_Baslik.Ozel_Iletisim_Vergi_Orani = 0
            TblXFatMas.Fatura_Baslik.Personel_Id = 0

            TblXFatMas.Fatura_Baslik.Puan_Kapama_Taksit_Sayisi = 0
            TblXFatMas.Fatura_Baslik.Puan_Kapama_Turu = 0
            TblXFatMas.Fatura_Baslik.Puan_Kapama_Yeri = 0

            TblXFatMas.Fatura_Baslik.Sube_Id = lannolix.eyazdll4.KUL.ID_SUBE
            TblXFatMas.Fatura_Baslik.Tarihi = lannolix.eyazdll4.NULA(TBL_PLA_SITE, PLA_SITE, "a_tarih")
            TblXFatMas.Fatura_Baslik.Vade_Tarihi = lannolix.eyazdll4.NULA(TBL_PLA_SITE, PLA_SITE, "a_tarih")
            TblXFatMas.Fatura_Baslik.Vardiya_Id = 0

            TblXFatMas.Fatura_Baslik.Bloke = 0
            TblXFatMas.Fatura_Baslik.RiskLimit_Kontrol = 1

            For v2 = 0 To TBS.Rows.Count - 1

                TblXFatDet = New lannolix.X_Fatura.Veri_Detay

                ' The loop re-checks a_siparis_ver and a_siparis_durum, which the query already
                ' filtered, and also requires the stock card to load. A line whose card is not
                ' found is left off the invoice.
                If TBS.Rows(v2).Item("a_siparis_ver") <> 0 Then
                    If lannolix.eyazdll4.NULD(TBS, v2, "a_siparis_durum") <> 0 Then
                        If lannolix.eyazdll4.ST_KART.BUL(lannolix.eyazdll4.NULN(TBS, v2, "a_stok_id")) = True Then
                            ' Every order line takes the master's warehouse, unlike sales lines,
                            ' which use their own a_ambar_id.
                            TblXFatDet.Depo_Id = lannolix.eyazdll4.NULN(TBL_PLA_SITE, PLA_SITE, "a_ambar_id")
                            TblXFatDet.Fatura_Cikti = "E"
                            ' Price and unit price are tutarx, the price net of the stock's
                            ' a_sakdvor, and the line rate set below is that same a_sakdvor. Here
                            ' a_mik is read with NULD, whereas the first pass uses NULA.
                            TblXFatDet.Fatura_Fiyat = lannolix.eyazdll4.NULD(TBS, v2, "tutarx")
                            TblXFatDet.Masref_Merkezi = 0
                            TblXFatDet.Masref_Yeri = 0
                            TblXFatDet.Satir_Aciklamasi = lannolix.eyazdll4.NULA(TBS, v2, "a_not")
                            TblXFatDet.Satir_Doviz_Id = 0
                            TblXFatDet.Satir_Doviz_Kuru = 1
                            TblXFatDet.Satir_Durum_Tarihi = lannolix.eyazdll4.NULA(TBL_PLA_SITE, PLA_SITE, "a_tarih")
                            TblXFatDet.Satir_Durumu = String.Empty
                            TblXFatDet.Satir_Genel_İskonto_Orani = 0
                            TblXFatDet.Satir_Genel_İskonto_Tutari = 0
                            TblXFatDet.Satir_Iskonto_1_Oran = lannolix.eyazdll4.NULD(TBS, v2, "a_isk")
                            TblXFatDet.Satir_Iskonto_2_Oran = 0
                            TblXFatDet.Satir_Iskonto_3_Oran = 0
                            TblXFatDet.Satir_Iskonto_4_Oran = 0
                            TblXFatDet.Satir_Iskonto_5_Oran = 0
                            TblXFatDet.Satir_Iskonto_6_Oran = 0
                            TblXFatDet.Satir_Islem_Birim_Fiyati = lannolix.eyazdll4.NULD(TBS, v2, "tutarx")
                            TblXFatDet.Satir_Islem_Birim_Miktari = lannolix.eyazdll4.NULD(TBS, v2, "a_mik")
                            TblXFatDet.Satir_Islem_Birimi = lannolix.eyazdll4.ST_KART.SKART.S03_birim
                            TblXFatDet.Satir_Kdv_Orani = lannolix.eyazdll4.NULD(TBS, v2, "a_sakdvor")


                            TblXFatDet.Satir_Ozel_Iletisim_Vergi_Orani = 0
                            TblXFatDet.Satir_Ozel_Tuketim_Vergisi_Orani = 0
                            TblXFatDet.Satir_Personel_Id = 0
                            TblXFatDet.Stok_Id = lannolix.eyazdll4.NULN(TBS, v2, "a_stok_id")
                            ' Siparis_Turu 33 together with a_siparis_id and a_siparis_sira ties
                            ' each line to its order row. The first pass leaves all three at 0.
                            TblXFatDet.Siparis_Turu = 33
                            TblXFatDet.Siparis_Id = lannolix.eyazdll4.NULN(TBS, v2, "a_siparis_id")
                            TblXFatDet.Siparis_Sira = lannolix.eyazdll4.NULN(TBS, v2, "a_siparis_sira")
                            TblXFatDet.Bloke = 0

                            TblXFatMas.Fatura_Satir_Ekle(TblXFatDet)

                        End If

                    End If
                End If

            Next

            ' The order invoice is created before its collections, which close it. Id 0
            ' shows Hata_text and leaves the basket unflagged for a later run.
            If TblXFatMas.Fatura_Satirlari.Count > 0 Then
                FAT_ID_MALS = TblXFatMas.Fatura_Ekle
                If FAT_ID_MALS = 0 Then
                    lannolix.eyazdll4.MKUTU("Hata : " & TblXFatMas.Hata_text, "T", "Uyarı")
                    ' Continue For skips this basket's tailor invoices and payments. Hatali also
                    ' keeps it out of both flagging loops.
                    Hatali.Add(lannolix.eyazdll4.NULN(TBL_PLA_SITE, PLA_SITE, "a_id")) : Continue For
                End If
                TblXFatMas.Fatura_Onayla()
            End If

            ' Only baskets with no sales lines take their tailor invoices and payments here. For
            ' the others both were already done in the first pass against the sales invoice, so
            ' this check keeps them from being booked twice.
            If Satissiz.Contains(lannolix.eyazdll4.NULN(TBL_PLA_SITE, PLA_SITE, "a_id")) Then

                If DPF_ID <> 0 Then

                    ' Tailor invoices come from the order lines in TBS, by the same rules and
                    ' price formula as the first pass: one type 18 invoice per line that has both
                    ' a tailor account and an amount.
                    For fa = 0 To TBS.Rows.Count - 1

                        If (lannolix.eyazdll4.NULN(TBS, fa, "a_terzi_cid") <> 0) Then
                            If (lannolix.eyazdll4.NULD(TBS, fa, "a_terzi_tut") <> 0) Then

                                Dim TblXFatMas_DpF As New lannolix.X_Fatura
                                Dim TblXFatDet_DpF As New lannolix.X_Fatura.Veri_Detay

                                TblXFatMas_DpF.Fatura_Baslik.Fatura_Turu = 18
                                TblXFatMas_DpF.Fatura_Baslik.Acik_Kapali = "A"
                                ' The description has the same shape as in the first pass: a_kod,
                                ' then Musteri : and the customer a_adi, all through one TIRNAK.
                                TblXFatMas_DpF.Fatura_Baslik.Aciklaması = lannolix.eyazdll4.TIRNAK(lannolix.eyazdll4.NULA(TBL_PLA_SITE, PLA_SITE, "a_kod") & "Musteri : " & lannolix.eyazdll4.NULA(TBS, fa, "a_adi"))
                                TblXFatMas_DpF.Fatura_Baslik.Adres_Id = 0
                                TblXFatMas_DpF.Fatura_Baslik.Belge_Nosu = ""
                                TblXFatMas_DpF.Fatura_Baslik.Islem_Nosu = ""
                                TblXFatMas_DpF.Fatura_Baslik.Cari_Id = lannolix.eyazdll4.NULN(TBS, fa, "a_terzi_cid")
                                TblXFatMas_DpF.Fatura_Baslik.Cikti_Turu = "E"
                                TblXFatMas_DpF.Fatura_Baslik.Depo_Id = lannolix.eyazdll4.NULN(TBL_PLA_SITE, PLA_SITE, "a_ambar_id")
                                TblXFatMas_DpF.Fatura_Baslik.Depo_Id_Ters = 0
                                TblXFatMas_DpF.Fatura_Baslik.Doviz_Id = 0
                                TblXFatMas_DpF.Fatura_Baslik.Doviz_Kuru = 1
                                TblXFatMas_DpF.Fatura_Baslik.Fatura_Baglantisi = 0
                                TblXFatMas_DpF.Fatura_Baslik.Fatura_Cari_Adi = ""
                                TblXFatMas_DpF.Fatura_Baslik.Fatura_Cari_AdresSat1 = ""
                                TblXFatMas_DpF.Fatura_Baslik.Fatura_Cari_AdresSat2 = ""
                                TblXFatMas_DpF.Fatura_Baslik.Fatura_Cari_VergiDairesi = ""
                                TblXFatMas_DpF.Fatura_Baslik.Fatura_Cari_VergiNo = ""
                                TblXFatMas_DpF.Fatura_Baslik.Fatura_Grup_Turu = 0
                                TblXFatMas_DpF.Fatura_Baslik.Fiyat_Listesi_Id = 0
                                TblXFatMas_DpF.Fatura_Baslik.Genel_Iskontosu = 0
                                TblXFatMas_DpF.Fatura_Baslik.Irsaliye_Nosu = ""

                                TblXFatMas_DpF.Fatura_Baslik.Irsaliye_Tarihi = lannolix.eyazdll4.NULA(TBL_PLA_SITE, PLA_SITE, "a_tarih")
                                TblXFatMas_DpF.Fatura_Baslik.Islem_Yeri = "FATURA"
                                TblXFatMas_DpF.Fatura_Baslik.Islem_Yeri_Id = 0
                                TblXFatMas_DpF.Fatura_Baslik.Islem_Yeri_Tur = 18
                                TblXFatMas_DpF.Fatura_Baslik.Kapama_Taksit_Sayisi = 0
                                TblXFatMas_DpF.Fatura_Baslik.Kapama_Turu = 1
                                TblXFatMas_DpF.Fatura_Baslik.Kapama_Yeri = 0
                                TblXFatMas_DpF.Fatura_Baslik.Kdv_Tevkifat_Orani = 0
                                TblXFatMas_DpF.Fatura_Baslik.Komisyon_Tutari = 0
                                TblXFatMas_DpF.Fatura_Baslik.Ozel_Iletisim_Vergi_Orani = 0
                                TblXFatMas_DpF.Fatura_Baslik.Komisyon_Tutari = 0
                                TblXFatMas_DpF.Fatura_Baslik.Personel_Id = 0
                                TblXFatMas_DpF.Fatura_Baslik.Puan_Kapama_Taksit_Sayisi = 0
                                TblXFatMas_DpF.Fatura_Baslik.Puan_Kapama_Turu = 0
                                TblXFatMas_DpF.Fatura_Baslik.Puan_Kapama_Yeri = 0
                                TblXFatMas_DpF.Fatura_Baslik.Siparis_Nosu = ""
                                TblXFatMas_DpF.Fatura_Baslik.Sube_Id = lannolix.eyazdll4.KUL.ID_SUBE
                                TblXFatMas_DpF.Fatura_Baslik.Tarihi = lannolix.eyazdll4.NULA(TBL_PLA_SITE, PLA_SITE, "a_tarih")
                                TblXFatMas_DpF.Fatura_Baslik.Vade_Tarihi = lannolix.eyazdll4.NULA(TBL_PLA_SITE, PLA_SITE, "a_tarih")
                                TblXFatMas_DpF.Fatura_Baslik.Vardiya_Id = 0
                                TblXFatMas_DpF.Fatura_Baslik.Bloke = 0
                                TblXFatMas_DpF.Fatura_Baslik.RiskLimit_Kontrol = 1

                                ' The card is reloaded for each line because the order lines above
                                ' replaced SKART.
                                If lannolix.eyazdll4.ST_KART.BUL(DPF_ID) = True Then
                                    TblXFatDet_DpF = New lannolix.X_Fatura.Veri_Detay
                                    TblXFatDet_DpF.Depo_Id = lannolix.eyazdll4.NULN(TBL_PLA_SITE, PLA_SITE, "a_ambar_id")
                                    TblXFatDet_DpF.Fatura_Cikti = "E"
                                    ' For example, 118 with a_mik 2 at rate 18 gives 200 here too,
                                    ' and the unit price below is 100.
                                    TblXFatDet_DpF.Fatura_Fiyat = lannolix.eyazdll4.NULD(TBS, fa, "a_terzi_tut") * (lannolix.eyazdll4.NULD(TBS, fa, "a_mik") / (Val(lannolix.eyazdll4.ST_KART.SKART.S07_alkdvor) / 100.0 + 1))
                                    TblXFatDet_DpF.Masref_Merkezi = 0
                                    TblXFatDet_DpF.Masref_Yeri = 0
                                    TblXFatDet_DpF.Satir_Aciklamasi = "Terzi Hizmet Bedeli"
                                    TblXFatDet_DpF.Satir_Doviz_Id = 0
                                    TblXFatDet_DpF.Satir_Doviz_Kuru = 1
                                    TblXFatDet_DpF.Satir_Durum_Tarihi = lannolix.eyazdll4.NULA(TBL_PLA_SITE, PLA_SITE, "a_tarih")
                                    TblXFatDet_DpF.Satir_Durumu = ""
                                    TblXFatDet_DpF.Satir_Genel_İskonto_Orani = 0
                                    TblXFatDet_DpF.Satir_Genel_İskonto_Tutari = 0
                                    TblXFatDet_DpF.Satir_Iskonto_1_Oran = 0
                                    TblXFatDet_DpF.Satir_Iskonto_2_Oran = 0
                                    TblXFatDet_DpF.Satir_Iskonto_3_Oran = 0
                                    TblXFatDet_DpF.Satir_Iskonto_4_Oran = 0
                                    TblXFatDet_DpF.Satir_Iskonto_5_Oran = 0
                                    TblXFatDet_DpF.Satir_Iskonto_6_Oran = 0
                                    TblXFatDet_DpF.Satir_Islem_Birim_Fiyati = lannolix.eyazdll4.NULD(TBS, fa, "a_terzi_tut") / (Val(lannolix.eyazdll4.ST_KART.SKART.S07_alkdvor) / 100.0 + 1)
                                    TblXFatDet_DpF.Satir_Islem_Birim_Miktari = 1
                                    TblXFatDet_DpF.Satir_Islem_Birimi = lannolix.eyazdll4.ST_KART.SKART.S03_birim
                                    TblXFatDet_DpF.Satir_Kdv_Orani = lannolix.eyazdll4.ST_KART.SKART.S07_alkdvor
                                    TblXFatDet_DpF.Satir_Ozel_Iletisim_Vergi_Orani = 0
                                    TblXFatDet_DpF.Satir_Ozel_Tuketim_Vergisi_Orani = 0
                                    TblXFatDet_DpF.Satir_Personel_Id = 0
                                    TblXFatDet_DpF.Stok_Id = DPF_ID
                                    TblXFatDet_DpF.Siparis_Turu = 0
                                    TblXFatDet_DpF.Siparis_Id = 0
                                    TblXFatDet_DpF.Siparis_Sira = 0
                                    TblXFatDet_DpF.Bloke = 0
                                    TblXFatMas_DpF.Fatura_Satir_Ekle(TblXFatDet_DpF)

                                    ADISYON_DEVIR_ID = TblXFatMas_DpF.Fatura_Ekle
                                    If ADISYON_DEVIR_ID = 0 Then
                                        lannolix.eyazdll4.MKUTU("Hata : " & TblXFatMas_DpF.Hata_text, "T", "Uyarı")
                                        ' Exit For leaves the remaining tailor lines, and the
                                        ' check that follows then skips the payments.
                                        Hatali.Add(lannolix.eyazdll4.NULN(TBL_PLA_SITE, PLA_SITE, "a_id")) : Exit For
                                    End If
                                    TblXFatMas_DpF.Fatura_Onayla()
                                End If
                            End If
                        End If

                    Next

                End If

                ' A tailor invoice failure puts the basket in Hatali, so its payments are not
                ' booked.
                If Hatali.Contains(lannolix.eyazdll4.NULN(TBL_PLA_SITE, PLA_SITE, "a_id")) Then Continue For

                'TAHSİLAT İŞLEMLERİ
                For tah = 0 To TBL_PLA_SITE_THS.Rows.Count - 1

                    Select Case lannolix.eyazdll4.NULN(TBL_PLA_SITE_THS, tah, "a_tur")
                        ' Payments follow the first-pass rules but close the order invoice: a_ftur
                        ' is ftsiparis and a_fid is FAT_ID_MALS.
                        Case 1, 4
                            'Kasa Tahsil
                            SatisFaturaTahsilat_Tur = 29
                            SatisFaturaTahsilat_Id = 0
                            Dim tmp As New lannolix.XKasa_Dekontlari
                            tmp.V00_id = SatisFaturaTahsilat_Id
                            tmp.V00_tur = SatisFaturaTahsilat_Tur
                            tmp.V00_TurAdi = "Kasa Tahsilat Fişi"
                            tmp.V01_Cari_Id = lannolix.eyazdll4.NULN(TBL_PLA_SITE, PLA_SITE, "a_cari_id")
                            tmp.V01_Kasa_Id = lannolix.eyazdll4.NULN(TBL_PLA_SITE_THS, tah, "a_kasa_id")
                            tmp.V01_VKasa_Id = 0
                            tmp.V02_IslemNosu = ""
                            tmp.V03_BelgeNosu = ""
                            tmp.V04_RefId = lannolix.eyazdll4.NULN(TBL_PLA_SITE, PLA_SITE, "a_cari_id")
                            tmp.V05_Tarihi = lannolix.eyazdll4.NULA(TBL_PLA_SITE, PLA_SITE, "a_tarih")
                            tmp.V05_VadeTarihi = lannolix.eyazdll4.NULA(TBL_PLA_SITE, PLA_SITE, "a_tarih")
                            tmp.V06_Aciklama = "Sepet Tahsiları : " & lannolix.eyazdll4.TIRNAK(lannolix.eyazdll4.NULA(TBL_PLA_SITE, PLA_SITE, "a_kod"))
                            tmp.V07_Tutar = lannolix.eyazdll4.NULD(TBL_PLA_SITE_THS, tah, "a_mebla")
                            tmp.V11_Dovid = 0
                            tmp.V12_Dovkur = 1
                            tmp.V13_Dovtut = lannolix.eyazdll4.NULD(TBL_PLA_SITE_THS, tah, "a_mebla")
                            tmp.V08_IslemYeri = "KASA"
                            tmp.V09_YerTur = 0
                            tmp.V10_YerId = 0
                            tmp.V14_MasMer = 0
                            tmp.V14_MasYer = 0
                            tmp.V15_SubeId = lannolix.eyazdll4.KUL.ID_SUBE
                            tmp.V16_VardiyaId = 0

                            SatisFaturaTahsilat_Id = tmp.Dekont_Ekle(SatisFaturaTahsilat_Tur)

                            If SatisFaturaTahsilat_Id <> 0 Then

                                HSQL = ""
                                HSQL = "SELECT MAX(a_sira) AS EB"
                                HSQL = HSQL + " FROM " & lannolix.eyazdll4.KUL.tper & "faturakapat"
                                ' The sequence is kept per order invoice, so a_sira restarts from
                                ' 1 for an invoice with no closings yet.
                                HSQL = HSQL + " WHERE(a_ftur = " & ftsiparis & ") AND (a_fid = " & FAT_ID_MALS & ")"
                                TblEBSira = lannolix.eyazdll4.SQL_TABLO(HSQL, "T", False, False, False)

                                SiraNo = lannolix.eyazdll4.NULN(TblEBSira, 0, "EB") + 1

                                commandText = "INSERT INTO " & lannolix.eyazdll4.KUL.tper & "faturakapat (a_ftur, a_fid, a_sira, a_evrak, a_refid, a_etur, a_eid, a_cstur, a_masterid, a_cihazid, a_tarih, a_ack, a_tutar)"
                                commandText += " VALUES "
                                commandText += " ( "
                                commandText += " " & ftsiparis & ", "
                                commandText += " " & FAT_ID_MALS & ", "
                                commandText += " " & SiraNo & ", "
                                commandText += " N'Kasa Tahsil', "
                                commandText += " " & lannolix.eyazdll4.NULN(TBL_PLA_SITE_THS, tah, "a_kasa_id") & ", "
                                commandText += " " & SatisFaturaTahsilat_Tur & ", "
                                commandText += " " & SatisFaturaTahsilat_Id & ", "
                                commandText += " '', "
                                commandText += " " & 0 & ", "
                                commandText += " " & 0 & ", "
                                ' Cash closings are dated today, as in the first pass.
                                commandText += " '" & lannolix.eyazdll4.TTAR.TR2UK(lannolix.eyazdll4.TTAR.TARIH()) & "' , "
                                commandText += " N'Sepet Tahsiları : " & lannolix.eyazdll4.TIRNAK(lannolix.eyazdll4.NULA(TBL_PLA_SITE, PLA_SITE, "a_kod")) & "', "
                                commandText += " " & lannolix.eyazdll4.NULD(TBL_PLA_SITE_THS, tah, "a_mebla") & " "
                                commandText += " ) "
                                lannolix.eyazdll4.SQL_KOS(commandText, False)

                                commandText = "UPDATE " & lannolix.eyazdll4.KUL.tfrm_L & "jetsepettahsil "
                                commandText += " SET "
                                commandText += "   a_aktar    = " & "1" & "  "
                                commandText += " , a_tah_tur  = " & SatisFaturaTahsilat_Tur & "  "
                                commandText += " , a_tah_id   = " & SatisFaturaTahsilat_Id & "  "
                                commandText += " WHERE a_id = " & lannolix.eyazdll4.NULN(TBL_PLA_SITE_THS, tah, "a_id") & ""
                                lannolix.eyazdll4.SQL_KOS_2005(lannolix.eyazdll4.L_SQL, commandText, False)

                            End If

                        Case 2, 5
                            'Banka Kredi Kartı

                            SatisFaturaTahsilat_Tur = 65
                            SatisFaturaTahsilat_Id = 0
                            ' The due date is taken from the second-pass master's a_tarih and the
                            ' payment's bank id.
                            VTarih = Vade_Tahsil_TarihiBul(lannolix.eyazdll4.NULN(TBL_PLA_SITE_THS, tah, "a_banka_id"), lannolix.eyazdll4.NULA(TBL_PLA_SITE, PLA_SITE, "a_tarih"))


                            Dim tmp As New lannolix.XBanka_Dekontlari
                            tmp.V00_id = SatisFaturaTahsilat_Id
                            tmp.V00_tur = SatisFaturaTahsilat_Tur
                            tmp.V00_TurAdi = "Kredi Kartı Satış Bankaya Yatan"
                            tmp.V01_Cari_Id = lannolix.eyazdll4.NULN(TBL_PLA_SITE, PLA_SITE, "a_cari_id")
                            tmp.V01_Banka_Id = lannolix.eyazdll4.NULN(TBL_PLA_SITE_THS, tah, "a_banka_id")
                            tmp.V01_Kasa_Id = 0
                            tmp.V01_VBanka_Id = 0
                            tmp.V02_IslemNosu = ""
                            tmp.V03_BelgeNosu = ""
                            tmp.V04_RefId = lannolix.eyazdll4.NULN(TBL_PLA_SITE, PLA_SITE, "a_cari_id")
                            tmp.V05_TahsilTarihi = lannolix.eyazdll4.NULA(TBL_PLA_SITE, PLA_SITE, "a_tarih")
                            tmp.V05_VadeTarihi = VTarih
                            tmp.V05_Tarihi = lannolix.eyazdll4.NULA(TBL_PLA_SITE, PLA_SITE, "a_tarih")
                            tmp.V06_Aciklama = "Sepet Tahsiları : " & lannolix.eyazdll4.TIRNAK(lannolix.eyazdll4.NULA(TBL_PLA_SITE, PLA_SITE, "a_kod"))
                            tmp.V07_Tutar = lannolix.eyazdll4.NULD(TBL_PLA_SITE_THS, tah, "a_mebla")
                            tmp.V08_IslemYeri = "BANKA"
                            tmp.V09_YerTur = 0
                            tmp.V10_YerId = 0
                            tmp.V11_Dovid = 0
                            tmp.V12_Dovkur = 1
                            tmp.V13_Dovtut = lannolix.eyazdll4.NULD(TBL_PLA_SITE_THS, tah, "a_mebla")
                            tmp.V14_MasMer = 0
                            tmp.V14_MasYer = 0
                            tmp.V15_SubeId = lannolix.eyazdll4.KUL.ID_SUBE

                            tksec = Mid(Trim(lannolix.eyazdll4.NULA(TBL_PLA_SITE_THS, tah, "a_tek_tak")), 1, 3)

                            If tksec = "TEK" Then
                                tmp.V16_Cekim_Turu = "Tek" : tmp.V16_Cekim_Tur = 0
                            ElseIf tksec = "DİĞ" Then
                                tmp.V16_Cekim_Turu = "Diğer Banka" : tmp.V16_Cekim_Tur = 2
                            ElseIf tksec = "TAK" Then
                                tmp.V16_Cekim_Turu = "Taksit" : tmp.V16_Cekim_Tur = 1
                            End If

                            If lannolix.eyazdll4.NULN(TBL_PLA_SITE_THS, tah, "a_tak_say") > 0 Then
                                tmp.V17_Cekim_Taksit = lannolix.eyazdll4.NULN(TBL_PLA_SITE_THS, tah, "a_tak_say")
                            Else
                                tmp.V17_Cekim_Taksit = 1
                            End If

                            tmp.V18_Bloke = 1
                            tmp.V19_VardiyaId = 0

                            SatisFaturaTahsilat_Id = tmp.Dekont_Ekle(SatisFaturaTahsilat_Tur)

                            If SatisFaturaTahsilat_Id <> 0 Then

                                TblCekGecici = New DataTable
                                HSQL = ""
                                HSQL = "SELECT a_tur, a_id, a_mebla"
                                HSQL = HSQL + " FROM " & lannolix.eyazdll4.KUL.tper & "nakitgc"
                                ' Only nakitgc rows produced by the voucher just written are
                                ' taken, each becoming one closing of the order invoice.
                                HSQL = HSQL + " WHERE a_tur=65 AND a_kkt_mas=" & SatisFaturaTahsilat_Id & ""
                                TblCekGecici = lannolix.eyazdll4.SQL_TABLO(HSQL, "T", False, False, False)


                                For h = 0 To TblCekGecici.Rows.Count - 1

                                    '**  Tahsilatın Fatura Kapamaya Yapılması
                                    HSQL = ""
                                    HSQL = "SELECT MAX(a_sira) AS EB"
                                    HSQL = HSQL + " FROM " & lannolix.eyazdll4.KUL.tper & "faturakapat"
                                    HSQL = HSQL + " WHERE(a_ftur = " & ftsiparis & ") AND (a_fid = " & FAT_ID_MALS & ")"
                                    TblEBSira = lannolix.eyazdll4.SQL_TABLO(HSQL, "T", False, False, False)

                                    SiraNo = lannolix.eyazdll4.NULN(TblEBSira, 0, "EB") + 1

                                    commandText = "INSERT INTO " & lannolix.eyazdll4.KUL.tper & "faturakapat (a_ftur, a_fid, a_sira, a_evrak, a_refid, a_etur, a_eid, a_cstur, a_masterid, a_cihazid, a_tarih, a_ack, a_tutar)"
                                    commandText += " VALUES "
                                    commandText += " ( "
                                    commandText += " " & ftsiparis & ", "
                                    commandText += " " & FAT_ID_MALS & ", "
                                    commandText += " " & SiraNo & ", "
                                    commandText += " N'Banka Tahsil', "
                                    commandText += " " & lannolix.eyazdll4.NULN(TBL_PLA_SITE_THS, tah, "a_banka_id") & ", "
                                    commandText += " " & SatisFaturaTahsilat_Tur & ", "
                                    commandText += " " & lannolix.eyazdll4.NULN(TblCekGecici, h, "a_id") & ", "
                                    commandText += " '', "
                                    commandText += " " & 0 & ", "
                                    commandText += " " & 0 & ", "
                                    ' Card closings carry the basket date rather than today's
                                    ' date.
                                    commandText += " '" & lannolix.eyazdll4.TTAR.TR2UK(lannolix.eyazdll4.NULA(TBL_PLA_SITE, PLA_SITE, "a_tarih")) & "' , "
                                    commandText += " N'Sepet Tahsiları : " & lannolix.eyazdll4.TIRNAK(lannolix.eyazdll4.NULA(TBL_PLA_SITE, PLA_SITE, "a_kod")) & "', "
                                    commandText += " " & lannolix.eyazdll4.NULD(TblCekGecici, h, "a_mebla") & " "
                                    commandText += " ) "
                                    lannolix.eyazdll4.SQL_KOS(commandText, False)
                                    '*** 

                                Next h

                                commandText = "UPDATE " & lannolix.eyazdll4.KUL.tfrm_L & "jetsepettahsil "
                                commandText += " SET "
                                commandText += "   a_aktar    = " & "1" & "  "
                                commandText += " , a_tah_tur  = " & SatisFaturaTahsilat_Tur & "  "
                                commandText += " , a_tah_id   = " & SatisFaturaTahsilat_Id & "  "
                                commandText += " WHERE a_id = " & lannolix.eyazdll4.NULN(TBL_PLA_SITE_THS, tah, "a_id") & ""
                                lannolix.eyazdll4.SQL_KOS_2005(lannolix.eyazdll4.L_SQL, commandText, False)

                            End If
                        ' As in the first pass, a_tur 3 is only marked, with a zero type and id.
                        Case 3
                            commandText = "UPDATE " & lannolix.eyazdll4.KUL.tfrm_L & "jetsepettahsil "
                            commandText += " SET "
                            commandText += "   a_aktar    = " & "1" & "  "
                            commandText += " , a_tah_tur  = " & 0 & "  "
                            commandText += " , a_tah_id   = " & 0 & "  "
                            commandText += " WHERE a_id = " & lannolix.eyazdll4.NULN(TBL_PLA_SITE_THS, tah, "a_id") & ""
                            lannolix.eyazdll4.SQL_KOS_2005(lannolix.eyazdll4.L_SQL, commandText, False)
                    End Select

                Next tah

            End If

            ' Only baskets that pass every skip reach this step. After the first of them, the bar
            ' stays at 110.
            N_Value(PB1, 110)

        Next PLA_SITE

        'sipariş aktarma var !!!

        If TBL_FIS.Rows.Count > 0 Then
            ' Flagging runs only after both passes, so a basket read by both queries has been
            ' through both before it is marked. Once any basket had sales lines, every basket is
            ' marked except those in Hatali.
            For PLA = 0 To TBL_FIS.Rows.Count - 1
                ' When no basket had sales lines, the condition is false for every row, so this
                ' loop marks nothing and the baskets with order lines are marked by the next loop.
                If Satissiz.Count < TBL_FIS.Rows.Count And Not Hatali.Contains(lannolix.eyazdll4.NULN(TBL_FIS, PLA, "a_id")) Then
                    commandText = "UPDATE " & lannolix.eyazdll4.KUL.tfrm_L & "jetsepetmas "
                    commandText += " SET "
                    commandText += "   a_aktar  = " & "1" & "  "
                    ' The basket id is read from the row directly and concatenated into the
                    ' statement as written.
                    commandText = commandText + " WHERE a_id = " & TBL_FIS.Rows(PLA).Item("a_id") & ""
                    lannolix.eyazdll4.SQL_KOS_2005(lannolix.eyazdll4.L_SQL, commandText, True)
                End If
            Next
        End If

        ' Every second-pass basket not in Hatali is marked here, which covers baskets made only of
        ' order lines. A basket already marked by the loop above gets the same update again, with
        ' the same result.
        If TBL_PLA_SITE.Rows.Count > 0 Then
            For PLA_SITE = 0 To TBL_PLA_SITE.Rows.Count - 1
                If Not Hatali.Contains(lannolix.eyazdll4.NULN(TBL_PLA_SITE, PLA_SITE, "a_id")) Then
                    commandText = "UPDATE " & lannolix.eyazdll4.KUL.tfrm_L & "jetsepetmas "
                    commandText += " SET "
                    commandText += "   a_aktar  = " & "1" & "  "
                    commandText = commandText + " WHERE a_id = " & TBL_PLA_SITE.Rows(PLA_SITE).Item("a_id") & ""
                    lannolix.eyazdll4.SQL_KOS_2005(lannolix.eyazdll4.L_SQL, commandText, True)
                End If
            Next
        End If

        ' Logged only when the first list was not empty, matching the message written at the
        ' start. The baskets left in Hatali are not counted.
        If TBL_FIS.Rows.Count <> 0 Then
            ' For example, 10 listed baskets with 2 in Hatali log 8.
            Me.Log_Yaz(TBL_FIS.Rows.Count - Hatali.Count & " " & "Adet Sepet Aktarıldı. ")
        End If
        '*******************************************************************

    End Sub

End Class
