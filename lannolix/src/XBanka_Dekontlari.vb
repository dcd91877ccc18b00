' Records bank-account entries in the nakitgc table: collections, payments, cash deposits and
' withdrawals, cheque and note collections, card collections and commission deductions. Each entry
' is keyed by a type code and a per-type id. Callers fill the public V-fields and then call
' Dekont_Ekle, Dekont_Duzelt or Dekont_Sil, and Dekont_Bul loads a stored row back into the same
' fields, so one instance carries state from call to call. Writing, editing or deleting an
' unblocked row also adjusts the bank balance through BG, adds or removes a mirror entry through
' TERS_ISLEM and, for most types, adjusts the customer or cash balance. Card collections (type 65)
' take their own path: XBANKAYA_TAHSIL_65 writes one customer record through XCari and then one
' blocked bank row per installment, and XBANKA_SIL_65 removes such rows as a group.
Imports VB = Microsoft.VisualBasic
''' <summary>
''' The public V-fields act as one shared record: callers set them before a write, Dekont_Bul fills
''' them from a stored row, and the date helpers write V05_VadeTarihi and V05_TahsilTarihi back into
''' them, so reusing an instance carries earlier values into the next call.
''' </summary>
Public Class XBanka_Dekontlari
    'Banka Dekontları = Banka Cari Defter Kayıtları
    'Dekont Kasa ve Banka dan tahsilat, ödeme ve diğer işlemlerdir
    '--------------------------------------------------------------
    Public X_Mesaj As Boolean = True
    ''' <summary>
    ''' V00_tur and V00_id are set only by Dekont_Bul; the write methods take the type and id as
    ''' arguments instead.
    ''' </summary>
    Public V00_tur As Long = 0
    Public V00_id As Long = 0
    ''' <summary>
    ''' Type name used in the default mirror-entry description; Dekont_Ekle and Dekont_Duzelt set it
    ''' from the type code, and Dekont_Bul reads it from the maxid table.
    ''' </summary>
    Public V00_TurAdi As String = ""
    ''' <summary>
    ''' Customer account id; required by Dekont_Ekle for types 27, 28, 65, 74 and 99, and used as
    ''' the fallback reference when V04_RefId is 0.
    ''' </summary>
    Public V01_Cari_Id As Long = 0
    ''' <summary>
    ''' Cash box id; required for types 25 and 26, whose cash balance moves in the opposite
    ''' direction to the bank.
    ''' </summary>
    Public V01_Kasa_Id As Long = 0
    ''' <summary>
    ''' Bank account id; Dekont_Ekle rejects 0 for every type it accepts, and the id selects the
    ''' bank settings row that supplies a_hesgun, a_isldov, a_secenek and the commission rates.
    ''' </summary>
    Public V01_Banka_Id As Long = 0
    Public V01_VBanka_Id As Long = 0
    ''' <summary>
    ''' Left empty, the operation and document numbers are filled by Dekont_Ekle with a type prefix
    ''' plus the new id, e.g. type 27 with id 15 gives AH15.
    ''' </summary>
    Public V02_IslemNosu As String = ""
    Public V03_BelgeNosu As String = ""
    Public V04_RefId As Long = 0
    ''' <summary>
    ''' Dates are held as text; they are checked with IsDate or parsed by implicit conversion, and
    ''' passed through TTAR.TR2UK when written into SQL.
    ''' </summary>
    Public V05_Tarihi As String = ""
    ''' <summary>
    ''' Dekont_Ekle overwrites both the due date and the collection date through
    ''' Vade_Tahsil_TarihiBul, so values set here do not reach a new row; Dekont_Duzelt does store
    ''' them.
    ''' </summary>
    Public V05_VadeTarihi As String = ""
    Public V05_TahsilTarihi As String = ""
    Public V06_Aciklama As String = ""
    ''' <summary>
    ''' Amount in local currency; Dekont_Ekle rejects exactly 0 (negative amounts pass), and
    ''' Dekont_Duzelt treats 0 as keep the stored amount.
    ''' </summary>
    Public V07_Tutar As Double = 0
    ''' <summary>
    ''' Dekont_Ekle rejects an empty value; card installment rows store it in a_yer while their
    ''' customer record gets the fixed text BANKA.
    ''' </summary>
    Public V08_IslemYeri As String = ""
    ''' <summary>
    ''' V09_YerTur and V10_YerId default to the row's own type and new id when left at 0.
    ''' </summary>
    Public V09_YerTur As Long = 0
    Public V10_YerId As Long = 0

    ''' <summary>
    ''' Currency id; 0 forces the rate to 1 and the foreign amount to equal V07_Tutar.
    ''' </summary>
    Public V11_Dovid As Long = 0
    ''' <summary>
    ''' A rate of 0 is replaced by 1 before each division by it, in Dekont_Ekle, Dekont_Duzelt and
    ''' XBANKAYA_TAHSIL_65.
    ''' </summary>
    Public V12_Dovkur As Double = 0
    ''' <summary>
    ''' Recomputed from V07_Tutar and the rate by Dekont_Ekle and Dekont_Duzelt, so a caller's value
    ''' is discarded.
    ''' </summary>
    Public V13_Dovtut As Double = 0
    Public V14_MasMer As Long = 0
    Public V14_MasYer As Long = 0
    Public V15_SubeId As Long = 0
    ''' <summary>
    ''' Numeric withdrawal kind used by XBANKAYA_TAHSIL_65 and written to a_tektal there; 0, 1 and 2
    ''' correspond to the texts Tek, Taksit and Diğer Banka, and decide which commission columns
    ''' apply and what a_taksay holds.
    ''' </summary>
    Public V16_Cekim_Tur As Long = 0
    ''' <summary>
    ''' Text form of the kind; Tek, Taksit and Diğer Banka map to a_tektal 0, 1 and 2 in Dekont_Ekle
    ''' and Komisyon_Ekle, and any other text maps to 0. Dekont_Bul maps back and stores other
    ''' numbers as their bare text.
    ''' </summary>
    Public V16_Cekim_Turu As String = ""
    ''' <summary>
    ''' Requested installment count; it is looked up in bankatakor by XBANKAYA_TAHSIL_65 and written
    ''' to a_taksay.
    ''' </summary>
    Public V17_Cekim_Taksit As Long = 0
    ''' <summary>
    ''' Written to a_hplan_id both on insert and on every edit, so an edit with 0 stores 0.
    ''' </summary>
    Public V20_HesapPlanID As Long = 0
    ''' <summary>
    ''' Set only by Dekont_Bul; the write paths decide the blocked flag from the type, not from this
    ''' field.
    ''' </summary>
    Public V18_Bloke As Long = 0
    ''' <summary>
    ''' Written to a_var_id by Dekont_Ekle, or Null when 0.
    ''' </summary>
    Public V19_VardiyaId As Long = 0
    ''' <summary>
    ''' V21_KKT_Mas and V22_KKT_Kom are filled by Dekont_Bul; V22_KKT_Kom is also the percentage
    ''' Komisyon_Ekle applies to V07_Tutar.
    ''' </summary>
    Public V21_KKT_Mas As Long = 0
    Public V22_KKT_Kom As Double = 0

    ''' <summary>
    ''' Doubles each single quote so the text fits inside a quoted SQL literal, e.g. a'b becomes
    ''' a''b; Nothing becomes an empty string.
    ''' </summary>
    Private Function SQL_METIN(ByVal Deger As String) As String
        If Deger Is Nothing Then Return ""
        Return Deger.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Returns ISLTar shifted by Artis months when AYGUN is AY or by Artis days when it is GUN; any
    ''' other AYGUN leaves the date unshifted. When parameter 082 reads as 0, a Saturday result
    ''' moves two days and a Sunday result one day, so it lands on Monday; e.g. a Friday plus one
    ''' day becomes the following Monday.
    ''' </summary>
    Public Function Vade_Tahsil_Tarihi_Dogrula(ByVal ISLTar As String, ByVal AYGUN As String, ByVal Artis As Long) As String
        Dim YENITARIH As Date
        YENITARIH = Nothing
        Try
            ' Implicit String-to-Date conversion throws on unparsable text, and the Catch turns
            ' that into today.
            YENITARIH = ISLTar
        Catch ex As Exception
            YENITARIH = Date.Today
        End Try
        ' The two Select blocks are independent, but AY and GUN cannot both match, so at most one
        ' shift applies.
        Select Case AYGUN
            Case "AY"
                YENITARIH = DateAdd(DateInterval.Month, Artis, YENITARIH)
        End Select
        Select Case AYGUN
            Case "GUN"
                YENITARIH = DateAdd(DateInterval.Day, Artis, YENITARIH)
        End Select

        ' Val gives 0 for empty or non-numeric parameter text, which switches the weekend shift
        ' on.
        Dim VADELERDE_TATIL_GOSTER = Val(lannolix.Parametre(-1, "082"))

        If VADELERDE_TATIL_GOSTER = 0 Then
            Select Case YENITARIH.DayOfWeek
                Case DayOfWeek.Saturday
                    YENITARIH = DateAdd(DateInterval.Day, 2, YENITARIH)
                Case DayOfWeek.Sunday
                    YENITARIH = DateAdd(DateInterval.Day, 1, YENITARIH)
                Case Else
                    YENITARIH = YENITARIH
            End Select
        End If

        ' Returned in the current culture's short date format; callers feed it back in as text,
        ' e.g. to shift an installment one more month.
        Return YENITARIH.ToShortDateString
    End Function

    ''' <summary>
    ''' Computes the due and collection date for the current fields: V05_Tarihi plus the bank's
    ''' a_hesgun days, with the same weekend shift as Vade_Tahsil_Tarihi_Dogrula. Besides returning
    ''' the date it writes it to V05_VadeTarihi and V05_TahsilTarihi, which is why Dekont_Ekle calls
    ''' it without using the result. E.g. a_hesgun 3 from a Thursday gives a Sunday, shifted to
    ''' Monday.
    ''' </summary>
    Public Function Vade_Tahsil_TarihiBul() As String
            Dim BANKA_GUN As Long = 0
            Dim YENITARIH As Date
        YENITARIH = Nothing

        ' If the lookup returns empty or non-numeric text, Val gives 0 and the date stays
        ' V05_Tarihi apart from the weekend shift.
        BANKA_GUN = Val(lannolix.VT_BILGI(KUL.tfrm & "banka", "a_id", "a_hesgun", V01_Banka_Id))

            Try
                YENITARIH = V05_Tarihi
            Catch ex As Exception
                YENITARIH = Date.Today
            End Try


            YENITARIH = DateAdd(DateInterval.Day, BANKA_GUN, YENITARIH)

        Dim VADELERDE_TATIL_GOSTER = Val(lannolix.Parametre(-1, "082"))

        If VADELERDE_TATIL_GOSTER = 0 Then
            Select Case YENITARIH.DayOfWeek
                Case DayOfWeek.Saturday
                    YENITARIH = DateAdd(DateInterval.Day, 2, YENITARIH)
                Case DayOfWeek.Sunday
                    YENITARIH = DateAdd(DateInterval.Day, 1, YENITARIH)
                Case Else
                    YENITARIH = YENITARIH
            End Select
        End If

            V05_VadeTarihi = YENITARIH.ToShortDateString
        V05_TahsilTarihi = YENITARIH.ToShortDateString

            Return YENITARIH.ToShortDateString
        End Function

        ''' <summary>
        ''' Writes one commission row for a card collection: type 66, direction C, blocked, linked
        ''' back to the collection through a_yertur 65 and a_yerid ID_65, with the customer in
        ''' a_ref_id. The new id is returned whether or not SQL_KOS reports success.
        ''' </summary>
        Public Function Komisyon_Ekle(ByVal ID_65 As Long) As Long
            Dim SQLCMD As String = ""
            Dim TABLO As New DataTable
            Dim MAXID As Long = 0
            Dim KOMISYON As Double = 0

            ' E.g. V07_Tutar 1000 and V22_KKT_Kom 2.5 give 1000 * 2.5 / 100 = 25 before kurus with
            ' 2 is applied.
            KOMISYON = kurus(Val(V_SIL(V07_Tutar)) * V22_KKT_Kom / 100, 2)
            ' The id is reserved before the insert, and the same number forms the KOM- operation
            ' and document numbers.
            MAXID = TSAY.MAX_FIS_BANKA(66, 1)

            SQLCMD = ""

            ' Unlike the installment rows, this column list has no currency, master or a_kkt_mas
            ' columns.
            SQLCMD = "INSERT INTO " & KUL.tper & "nakitgc ( "
            SQLCMD += " a_tur, "
            SQLCMD += " a_id, "
            SQLCMD += " a_gc, "
            SQLCMD += " a_banka_id, "
            SQLCMD += " a_islemno, "
            SQLCMD += " a_belgeno, "
            SQLCMD += " a_ref_id, "
            SQLCMD += " a_tarih, "
            SQLCMD += " a_vtarih, "
            SQLCMD += " a_ttarih, "
            SQLCMD += " a_ack, "
            SQLCMD += " a_mebla, "
            SQLCMD += " a_yer, "
            SQLCMD += " a_yerid, "
            SQLCMD += " a_yertur, "
            SQLCMD += " a_cuser, "
            SQLCMD += " a_cdate, "
            SQLCMD += " a_ctime, "
            SQLCMD += " a_muser, "
            SQLCMD += " a_mdate, "
            SQLCMD += " a_mtime, "
            SQLCMD += " a_bloke, "
            SQLCMD += " a_tektal, "
            SQLCMD += " a_taksay, "
            SQLCMD += " a_sube_id)"

            ' INSERT with a SELECT of literals writes exactly one row; the aliases are only
            ' labels, because values match the column list by position.
            SQLCMD += " SELECT "

            SQLCMD += " " & 66 & " AS a_tur, "
            SQLCMD += " " & MAXID & " AS a_id, "
            SQLCMD += " 'C' AS a_gc, "
            SQLCMD += " " & V01_Banka_Id & " AS a_banka_id, "
            ' E.g. id 12 gives KOM-12 for both the operation and the document number.
            SQLCMD += " 'KOM-" & MAXID & "' AS a_islemno, "
            SQLCMD += " 'KOM-" & MAXID & "' AS a_belgeno, "
            SQLCMD += "  " & V01_Cari_Id & "  AS a_ref_id, "
            SQLCMD += " N'" & TTAR.TR2UK(V05_Tarihi).ToString & "' AS a_tarih, "
            SQLCMD += " N'" & TTAR.TR2UK(V05_VadeTarihi).ToString & "' AS a_vtarih, "
            SQLCMD += " N'" & TTAR.TR2UK(V05_TahsilTarihi).ToString & "' AS a_ttarih, "
            SQLCMD += " N'" & SQL_METIN(V06_Aciklama) & "' AS a_ack, "
            SQLCMD += " " & KOMISYON & " AS a_mebla, "
            SQLCMD += " 'BANKA' AS a_yer, "
            SQLCMD += " " & ID_65 & " AS a_yerid, "
            SQLCMD += " " & 65 & " AS a_yertur, "
            SQLCMD += " N'" & KUL.KOD & "' AS a_cuser, "
            SQLCMD += " N'" & TTAR.TR2UK(Date.Now.ToShortDateString).ToString & "' AS a_cdate, "
            SQLCMD += " N'" & Date.Now.ToShortTimeString & "' AS a_ctime, "
            SQLCMD += " N'" & KUL.KOD & "' AS a_muser, "
            SQLCMD += " N'" & TTAR.TR2UK(Date.Now.ToShortDateString).ToString & "' AS a_mdate, "
            SQLCMD += " N'" & Date.Now.ToShortTimeString & "' AS a_mtime, "
            SQLCMD += " " & 1 & " AS a_bloke ,"

            ' Same text-to-number mapping as in Dekont_Ekle.
            Select Case V16_Cekim_Turu
                Case "Tek"
                    SQLCMD += " " & 0 & " AS a_tektal, "
                Case "Taksit"
                    SQLCMD += " " & 1 & " AS a_tektal, "
                Case "Diğer Banka"
                    SQLCMD += " " & 2 & " AS a_tektal, "
                Case Else
                    SQLCMD += " " & 0 & " AS a_tektal, "
            End Select

            SQLCMD += " " & V17_Cekim_Taksit & " AS a_taksay, "
            ' T-SQL alias form (alias = expression), so this still supplies the last value: Null
            ' when there is no branch, otherwise the branch id.
            If V15_SubeId = 0 Then
                SQLCMD += " a_sube_id =  Null  "
            Else
                SQLCMD += " a_sube_id =  " & V15_SubeId & "  "
            End If

            Dim SONUC As Boolean

            SONUC = lannolix.SQL_KOS(SQLCMD)

            If SONUC = True Then

            End If

            Return MAXID

        End Function
        ''' <summary>
        ''' Same computation as the parameterless overload, but for a given bank and date; it still
        ''' writes the result into V05_VadeTarihi and V05_TahsilTarihi of this instance.
        ''' </summary>
        Public Function Vade_Tahsil_TarihiBul(ByVal Banka_Id As Long, ByVal Tarih As String) As String


            Dim BANKA_GUN As Long = 0
            Dim YENITARIH As Date
            YENITARIH = Nothing

            BANKA_GUN = Val(lannolix.VT_BILGI(KUL.tfrm & "banka", "a_id", "a_hesgun", Banka_Id))

            Try
                YENITARIH = Tarih
            Catch ex As Exception
                YENITARIH = Date.Today
            End Try


            YENITARIH = DateAdd(DateInterval.Day, BANKA_GUN, YENITARIH)

            Dim VADELERDE_TATIL_GOSTER = Val(lannolix.Parametre(-1, "082"))

            If VADELERDE_TATIL_GOSTER = 0 Then
                Select Case YENITARIH.DayOfWeek
                    Case DayOfWeek.Saturday
                        YENITARIH = DateAdd(DateInterval.Day, 2, YENITARIH)
                    Case DayOfWeek.Sunday
                        YENITARIH = DateAdd(DateInterval.Day, 1, YENITARIH)
                    Case Else
                        YENITARIH = YENITARIH
                End Select
            End If

            V05_VadeTarihi = YENITARIH.ToShortDateString
            V05_TahsilTarihi = YENITARIH.ToShortDateString

            Return YENITARIH.ToShortDateString
        End Function

        ''' <summary>
        ''' Records a card collection. A type-23 customer record is written first through XCari; its
        ''' id, KAY_ID, goes into a_kkt_mas of each bank row and is returned. The bank's a_secenek
        ''' picks how the amount is split into installments and how each due date and commission
        ''' rate is found, and one blocked type-65 row is then written per installment, with any
        ''' rounding remainder on the last. No BG balance call is made here.
        ''' </summary>
        Public Function XBANKAYA_TAHSIL_65() As Long
            ' The customer record receives the full amount once, not one entry per installment.
            Dim XCariHesap As New XCari.XCari_Hesap_Dekontlari
            Dim CH_DOVIZ_TABLOSU As New DataTable
            Dim BltTablo As New DataTable
            Dim KAY_ID As Long = 0
            Dim BltVT_TABLO As New DataTable
            Dim TAK_TABLOSU As New DataTable
            Dim kt_taksay As Long = 1
            Dim ix As Long = 0
            Dim KESILECEK_TUTAR As Double = 0
            Dim YENITUTAR As Double = 0
            Dim SQLCMD As String = ""
            Dim KOMISYON As Double = 0
            Dim YENITAKSIT As String = ""

            XCariHesap.V01_Cari_Id = V01_Cari_Id
            XCariHesap.V02_IslemNosu = ""
            XCariHesap.V03_BelgeNosu = ""
            XCariHesap.V04_RefId = 0
            XCariHesap.V05_Tarihi = V05_Tarihi
            XCariHesap.V06_Aciklama = TIRNAK(V06_Aciklama)
            XCariHesap.V07_Tutar = V07_Tutar
            XCariHesap.V08_IslemYeri = "BANKA"
            XCariHesap.V09_YerTur = 0
            XCariHesap.V10_YerId = 0
            XCariHesap.V11_Dovid = V11_Dovid
            XCariHesap.V12_Dovkur = V12_Dovkur
            XCariHesap.V13_Dovtut = V13_Dovtut
            XCariHesap.V14_MasMer = V14_MasMer
            XCariHesap.V14_MasYer = V14_MasYer
            XCariHesap.V15_SubeId = V15_SubeId
            ' The customer record's due date is the transaction date, not the bank settlement date
            ' computed later.
            XCariHesap.V16_VadeTarihi = V05_Tarihi
            XCariHesap.V20_a_kkt_mas = 0
            ' A 0 id stops before any bank row is written, and the message box shows regardless of
            ' X_Mesaj.
            KAY_ID = XCariHesap.Dekont_Ekle(23)
            If KAY_ID = 0 Then
                MKUTU("Belge kaydedilemedi.", "T", "Hata")
                Return 0
            End If
            ' Guards the per-installment division KESILECEK_TUTAR / V12_Dovkur further down.
            If V12_Dovkur = 0 Then
                V12_Dovkur = 1
            End If
            '-------------------------------
            SQLCMD = ""
            SQLCMD = "SELECT a_id, a_kod, a_adi, a_tur, a_secenek, a_maxtaksay, a_hesgun, a_serkdv, a_takor, a_tekor, a_dbnkkor"
            SQLCMD += " FROM " & KUL.tfrm & "banka"
            SQLCMD += " WHERE(a_id = " & V01_Banka_Id & ")"
            ' Bank settings row: a_secenek selects the installment scheme, and a_tekor, a_takor,
            ' a_dbnkkor and a_serkdv feed the commission rate.
            BltVT_TABLO = SQL_TABLO_2005(B_SQL, SQLCMD, "T", False, False, False, False)
            Dim CKRT As Long = NULN(BltVT_TABLO, 0, "a_secenek")
            ' For a_secenek outside 0 to 3 no case runs, so kt_taksay stays 1 and both split
            ' amounts stay 0 unless V16_Cekim_Tur is 2.
            If CKRT >= 0 And CKRT <= 3 Then
                Select Case CKRT
                    Case 0 'Taksitsiz
                        kt_taksay = 1
                        ' Split rule used by every scheme: each share is the amount divided by the
                        ' count and passed through kurus with 2, and YENITUTAR keeps what the
                        ' shares miss. E.g. if kurus yields 33.33 for 100 / 3, the remainder is
                        ' 0.01 and the last row carries 33.34.
                        KESILECEK_TUTAR = kurus((V07_Tutar / kt_taksay), 2)
                        YENITUTAR = V07_Tutar - (KESILECEK_TUTAR * kt_taksay)
                        SQLCMD = ""
                        SQLCMD = "SELECT a_bankaid, a_taksay, a_oran, a_kes, a_puan , a_gun"
                        SQLCMD += " from " & KUL.tfrm & "bankatakor"
                        SQLCMD += " where a_bankaid = " & V01_Banka_Id & ""
                        SQLCMD += " and a_taksay = " & V17_Cekim_Taksit & ""

                        ' Rates for the requested installment count; its a_oran is used only when
                        ' V16_Cekim_Tur is 1.
                        TAK_TABLOSU = SQL_TABLO(SQLCMD, "xyz", True, True, True)
                    Case 1 'Esnek Taksit
                        SQLCMD = ""
                        SQLCMD = "SELECT a_bankaid, a_taksay, a_oran, a_kes, a_puan , a_gun"
                        SQLCMD += " from " & KUL.tfrm & "bankageriodeme"
                        SQLCMD += " where a_bankaid = " & V01_Banka_Id & ""
                        SQLCMD += " order by a_taksay"

                        ' One installment per bankageriodeme row, ordered by a_taksay; row ix-1
                        ' later gives installment ix its day offset a_gun and its rate a_oran.
                        ' With no rows a single installment is written.
                        BltTablo = SQL_TABLO(SQLCMD, "xyz", True, True, True)
                        If BltTablo.Rows.Count = 0 Then
                            kt_taksay = 1
                        Else
                            kt_taksay = BltTablo.Rows.Count
                        End If
                        ' E.g. four bankageriodeme rows split 1000 into four shares of 250 with no
                        ' remainder.
                        KESILECEK_TUTAR = kurus((V07_Tutar / kt_taksay), 2)
                        YENITUTAR = V07_Tutar - (KESILECEK_TUTAR * kt_taksay)

                    Case 2 'Minimum Taksit
                        kt_taksay = V17_Cekim_Taksit
                        SQLCMD = ""
                        SQLCMD = "SELECT a_bankaid, a_taksay, a_oran, a_kes, a_puan , a_gun "
                        SQLCMD += " from " & KUL.tfrm & "bankatakor"
                        SQLCMD += " where a_bankaid = " & V01_Banka_Id & ""
                        SQLCMD += " and a_taksay = " & kt_taksay & ""

                        TAK_TABLOSU = SQL_TABLO(SQLCMD, "xyz", True, True, True)
                        ' With no matching row the sale becomes one installment; a match keeps the
                        ' stored a_taksay, which the WHERE clause makes equal to the requested
                        ' count.
                        If TAK_TABLOSU.Rows.Count = 0 Then
                            kt_taksay = 1
                        Else
                            kt_taksay = NULN(TAK_TABLOSU, 0, "a_taksay")
                        End If
                        KESILECEK_TUTAR = kurus((V07_Tutar / kt_taksay), 2)
                        YENITUTAR = V07_Tutar - (KESILECEK_TUTAR * kt_taksay)

                    Case 3 'Sabit Taksit
                        ' A single row whose due date is the transaction date plus a_gun of the
                        ' bankatakor row for the requested count.
                        kt_taksay = 1
                        KESILECEK_TUTAR = kurus((V07_Tutar / kt_taksay), 2)
                        YENITUTAR = V07_Tutar - (KESILECEK_TUTAR * kt_taksay)
                        SQLCMD = ""
                        SQLCMD = "SELECT a_bankaid, a_taksay, a_oran, a_kes, a_puan  , a_gun"
                        SQLCMD += " from " & KUL.tfrm & "bankatakor"
                        SQLCMD += " where a_bankaid = " & V01_Banka_Id & ""
                        SQLCMD += " and a_taksay = " & V17_Cekim_Taksit & ""

                        TAK_TABLOSU = SQL_TABLO(SQLCMD, "xyz", True, True, True)

                End Select
            End If


            ' The other-bank kind overrides the scheme: one row carrying the whole amount with no
            ' remainder.
            If Val(V16_Cekim_Tur) = 2 Then
                kt_taksay = 1
                KESILECEK_TUTAR = V07_Tutar
                YENITUTAR = 0
            End If

            ' Each pass reserves its own id from MAX_FIS_BANKA(65, 1) and writes one row.
            For ix = 1 To kt_taksay

                Dim MAXID As Long = TSAY.MAX_FIS_BANKA(65, 1)

                ' The remainder goes on the last installment only, so the written amounts add back
                ' up to V07_Tutar.
                If ix = kt_taksay Then
                    KESILECEK_TUTAR = KESILECEK_TUTAR + YENITUTAR
                End If

                ' Each scheme sets the installment's due date in YENITAKSIT and the rate written
                ' to a_kkt_komy. The rate is a_tekor for kind 0, the installment's a_oran plus
                ' a_takor for kind 1, and a_dbnkkor for kind 2, each plus a_serkdv; any other kind
                ' gives 0.
                Select Case CKRT
                    Case 0 'Taksitsiz
                        ' Settlement date: the transaction date plus the bank's a_hesgun, which
                        ' also rewrites V05_VadeTarihi and V05_TahsilTarihi.
                        YENITAKSIT = Vade_Tahsil_TarihiBul()
                        Select Case Val(V16_Cekim_Tur)
                            Case 0
                                KOMISYON = NULD(BltVT_TABLO, 0, "a_tekor") + NULD(BltVT_TABLO, 0, "a_serkdv")
                            Case 1
                                KOMISYON = NULD(TAK_TABLOSU, 0, "a_oran") + NULD(BltVT_TABLO, 0, "a_takor") + NULD(BltVT_TABLO, 0, "a_serkdv")
                            Case 2
                                KOMISYON = NULD(BltVT_TABLO, 0, "a_dbnkkor") + NULD(BltVT_TABLO, 0, "a_serkdv")
                            Case Else
                                KOMISYON = 0
                        End Select

                    Case 1 'Esnek Taksit
                        ' Other-bank withdrawals use the settlement date whatever the scheme.
                        If Val(V16_Cekim_Tur) = 2 Then
                            YENITAKSIT = Vade_Tahsil_TarihiBul()
                        Else
                            ' Installment ix falls due a_gun days after the transaction date,
                            ' taken from row ix-1 of bankageriodeme.
                            YENITAKSIT = Vade_Tahsil_Tarihi_Dogrula(V05_Tarihi, "GUN", NULN(BltTablo, ix - 1, "a_gun"))
                        End If

                        Select Case V16_Cekim_Tur
                            Case 0, 1
                                KOMISYON = NULD(BltTablo, ix - 1, "a_oran") + NULD(BltVT_TABLO, 0, "a_takor") + NULD(BltVT_TABLO, 0, "a_serkdv")
                            Case 2
                                KOMISYON = NULD(BltVT_TABLO, 0, "a_dbnkkor") + NULD(BltVT_TABLO, 0, "a_serkdv")
                            Case Else
                                KOMISYON = 0
                        End Select

                    Case 2 'Minimum Taksit
                        If Val(V16_Cekim_Tur) = 2 Then
                            YENITAKSIT = Vade_Tahsil_TarihiBul()
                        Else
                            ' The first installment uses the settlement date, and each later one
                            ' adds one month to the previous installment's date, so installment 3
                            ' lands two months after the first, each shifted off a weekend when
                            ' parameter 082 is 0.
                            If ix = 1 Then
                                YENITAKSIT = Vade_Tahsil_TarihiBul()
                            Else
                                YENITAKSIT = Vade_Tahsil_Tarihi_Dogrula(YENITAKSIT, "AY", 1)
                            End If
                        End If

                        Select Case V16_Cekim_Tur
                            Case 0
                                KOMISYON = NULD(BltVT_TABLO, 0, "a_tekor") + NULD(BltVT_TABLO, 0, "a_serkdv")
                            Case 1
                                KOMISYON = NULD(TAK_TABLOSU, 0, "a_oran") + NULD(BltVT_TABLO, 0, "a_takor") + NULD(BltVT_TABLO, 0, "a_serkdv")
                            Case 2
                                KOMISYON = NULD(BltVT_TABLO, 0, "a_dbnkkor") + NULD(BltVT_TABLO, 0, "a_serkdv")
                            Case Else
                                KOMISYON = 0
                        End Select

                    Case 3 'Sabit Taksit
                        If Val(V16_Cekim_Tur) = 2 Then
                            YENITAKSIT = Vade_Tahsil_TarihiBul()
                        Else
                            ' Single due date: the transaction date plus a_gun of the bankatakor
                            ' row for the requested count.
                            YENITAKSIT = Vade_Tahsil_Tarihi_Dogrula(V05_Tarihi, "GUN", NULN(TAK_TABLOSU, 0, "a_gun"))
                        End If

                        Select Case Val(V16_Cekim_Tur)
                            Case 0
                                KOMISYON = NULD(BltVT_TABLO, 0, "a_tekor") + NULD(BltVT_TABLO, 0, "a_serkdv")
                            Case 1
                                KOMISYON = NULD(TAK_TABLOSU, 0, "a_oran") + NULD(BltVT_TABLO, 0, "a_takor") + NULD(BltVT_TABLO, 0, "a_serkdv")
                            Case 2
                                KOMISYON = NULD(BltVT_TABLO, 0, "a_dbnkkor") + NULD(BltVT_TABLO, 0, "a_serkdv")
                            Case Else
                                KOMISYON = 0
                        End Select

                End Select

                SQLCMD = ""

                ' This column order differs from Dekont_Ekle's insert; the SELECT values below
                ' follow this list by position.
                SQLCMD = "INSERT INTO " & KUL.tper & "nakitgc ( "
                SQLCMD += " a_tur, "
                SQLCMD += " a_id, "
                SQLCMD += " a_gc, "
                SQLCMD += " a_banka_id, "
                SQLCMD += " a_islemno, "
                SQLCMD += " a_belgeno, "
                SQLCMD += " a_ref_id, "
                SQLCMD += " a_tarih, "
                SQLCMD += " a_ack, "
                SQLCMD += " a_mebla, "
                SQLCMD += " a_yer, "
                SQLCMD += " a_yerid, "
                SQLCMD += " a_yertur, "
                SQLCMD += " a_cuser, "
                SQLCMD += " a_cdate, "
                SQLCMD += " a_ctime, "
                SQLCMD += " a_muser, "
                SQLCMD += " a_mdate, "
                SQLCMD += " a_mtime, "

                SQLCMD += " a_masmer, "
                SQLCMD += " a_masyer ,"
                SQLCMD += " a_bloke, "
                SQLCMD += " a_tektal, "
                SQLCMD += " a_taksay, "

                SQLCMD += " a_did, "
                SQLCMD += " a_dtut, "
                SQLCMD += " a_dkur, "
                SQLCMD += " a_sube_id, "
                SQLCMD += " a_vtarih, "
                SQLCMD += " a_ttarih, "
                SQLCMD += " a_kkt_mas, "
                SQLCMD += " a_kkt_komy)"
                SQLCMD += " SELECT "

                SQLCMD += " " & 65 & " AS a_tur, "
                SQLCMD += " " & MAXID & " AS a_id, "
                SQLCMD += " 'G' AS a_gc, "
                SQLCMD += " " & V01_Banka_Id & " AS a_banka_id, "
                SQLCMD += " '" & SQL_METIN(V02_IslemNosu) & "' AS a_islemno, "
                SQLCMD += " '" & SQL_METIN(V03_BelgeNosu) & "' AS a_belgeno, "
                SQLCMD += "  " & V01_Cari_Id & "  AS a_ref_id, "
                SQLCMD += "  N'" & TTAR.TR2UK(V05_Tarihi) & "'  AS a_tarih, "
                ' The description records the total and the position, e.g. Tut : 300 Tak : 2/3 for
                ' the second of three installments.
                SQLCMD += " N'" & TIRNAK(V06_Aciklama) & " Tut : " & V07_Tutar & " Tak : " & ix & "/" & kt_taksay & "' AS a_ack, "
                SQLCMD += " " & Val(V_SIL(KESILECEK_TUTAR)) & " AS a_mebla, "
                SQLCMD += " '" & SQL_METIN(V08_IslemYeri) & "' AS a_yer, "
                ' a_yerid points at the row itself with a_yertur 65, unlike Dekont_Ekle rows,
                ' which use V09_YerTur and V10_YerId.
                SQLCMD += " " & MAXID & " AS a_yerid, "
                SQLCMD += " " & 65 & " AS a_yertur, "
                SQLCMD += " N'" & KUL.KOD & "' AS a_cuser, "
                SQLCMD += " N'" & TTAR.TR2UK(Date.Now.ToShortDateString).ToString & "' AS a_cdate, "
                SQLCMD += " N'" & Date.Now.ToShortTimeString & "' AS a_ctime, "
                SQLCMD += " N'" & KUL.KOD & "' AS a_muser, "
                SQLCMD += " N'" & TTAR.TR2UK(Date.Now.ToShortDateString).ToString & "' AS a_mdate, "
                SQLCMD += " N'" & Date.Now.ToShortTimeString & "' AS a_mtime, "

                SQLCMD += " " & V14_MasMer & " AS a_masmer, "
                SQLCMD += " " & V14_MasYer & " AS a_masyer, "

                ' Blocked rows; XBANKA_SIL_65 refuses to delete a group once any of its rows has
                ' a_bloke 0.
                SQLCMD += " " & 1 & " AS a_bloke, "
                ' The numeric kind goes straight into a_tektal, without the text mapping used by
                ' the other inserts.
                SQLCMD += " " & V16_Cekim_Tur & " AS a_tektal, "

                ' a_taksay is 1 for kinds 0 and 2 and the requested count otherwise; the
                ' positional insert needs no alias for the bare 1.
                Select Case V16_Cekim_Tur
                    Case 0
                        SQLCMD += " " & 1 & ", "
                    Case 1
                        SQLCMD += " " & V17_Cekim_Taksit & " AS a_taksay, "
                    Case 2
                        SQLCMD += " " & 1 & ","
                    Case Else
                        SQLCMD += " " & V17_Cekim_Taksit & " AS a_taksay, "
                End Select

                SQLCMD += " " & V11_Dovid & " AS a_did, "
                ' Foreign share of this installment at the transaction rate, e.g. a share of 300
                ' at rate 30 stores 10.
                SQLCMD += " " & (KESILECEK_TUTAR / V12_Dovkur) & " AS a_dtut, "
                SQLCMD += " " & V12_Dovkur & " AS a_dkur, "
                ' Alias form again; the trailing comma keeps the following date values in
                ' position.
                If V15_SubeId = 0 Then
                    SQLCMD += " a_sube_id =  Null  ,"
                Else
                    SQLCMD += " a_sube_id =  " & V15_SubeId & " ,"
                End If
                ' Both the due date and the collection date carry this installment's own date from
                ' the scheme above.
                SQLCMD += " '" & TTAR.TR2UK(YENITAKSIT) & "' AS a_vtarih, "
                SQLCMD += " '" & TTAR.TR2UK(YENITAKSIT) & "' AS a_ttarih, "
                ' Link to the customer record; XBANKA_SIL_65 finds and deletes the whole group by
                ' this value.
                SQLCMD += " " & KAY_ID & " AS a_kkt_mas, "
                SQLCMD += " " & KOMISYON & " AS a_kkt_komy "
                If SQL_KOS(SQLCMD) = True Then
                End If

            Next

            ' The customer record id is returned, not a bank row id, and Dekont_Ekle passes it on
            ' to its own caller.
            Return KAY_ID

        End Function

    ''' <summary>
    ''' Checks the fields for the given type, fills missing numbers, dates and references, then
    ''' inserts one unblocked bank row and updates balances and the mirror entry; type 65 goes to
    ''' XBANKAYA_TAHSIL_65 instead. It returns the new id, or 0 after a failed check or a failed
    ''' insert; with X_Mesaj False the checks fail without a message box.
    ''' </summary>
    Public Function Dekont_Ekle(ByVal Tur As Long) As Long
        '25 Bankadan Çekilen
        '26 Bankaya Yatırılan
        '27 Bankadan Tahsilat
        '28 Bankadan Ödeme
        '65 Kredi Kartı ile Yapılan Tahsilat
        '66 Banka Komisyon Kesintisi
        '74 Kredi Kartı Bankadan Yapılan Ödeme
        '77 Bankadan Çek Tahsilatı
        '79 Bankadan Senet Tahsilatı
        '90 Bankaya Yatırılan
        '91 Bankadan Çekilen
        '99 Bankadan Çek Ödemesi
        Dim Tablo As New DataTable
        Dim Bloke_Durumu As Long = 0
        Dim SQLCMD As String = ""
        Dim ISARET As String = ""

        Dim Maxid As Long = 0

        Select Case Tur
            Case 25, 26, 27, 28, 65, 66, 74, 77, 79, 90, 91, 99
                '-----------------------------------
            Case Else
                If X_Mesaj = True Then MKUTU("Hatalı İşlem Türü : " & Tur & " ", "T", "Hata")
                Return 0
        End Select

        ' Customer-linked types need a customer and cash transfers 25 and 26 need a cash box;
        ' after that every type needs a bank, a place, a valid date and a nonzero amount.
        If Tur = 27 Or Tur = 28 Or Tur = 65 Or Tur = 99 Or Tur = 74 Then
            If V01_Cari_Id = 0 Then
                If X_Mesaj = True Then MKUTU("Cari Hesap Id 0 (Sıfır) Olamaz.", "T", "Uyarı")
                Return 0
            End If
        ElseIf Tur = 25 Or Tur = 26 Then
            If V01_Kasa_Id = 0 Then
                If X_Mesaj = True Then MKUTU("Kasa Id 0 (Sıfır) Olamaz.", "T", "Uyarı")
                Return 0
            End If
        ElseIf Tur = 67 Then
            If V01_VBanka_Id = 0 Then
                If X_Mesaj = True Then MKUTU("Virman Banka Id 0 (Sıfır) Olamaz.", "T", "Uyarı")
                Return 0

            End If
            If V01_Banka_Id = V01_VBanka_Id Then
                If X_Mesaj = True Then MKUTU("Aynı Banka Üzerine Virman Yapılamaz.", "T", "Uyarı")
                Return 0
            End If
        End If
        If V01_Banka_Id = 0 Then
            If X_Mesaj = True Then MKUTU("Banka Hesap Id 0 (Sıfır) Olamaz.", "T", "Uyarı")
            Return 0
        End If
        If V08_IslemYeri = "" Then
            If X_Mesaj = True Then MKUTU("İşlem Yeri Boş Olamaz.", "T", "Uyarı")
            Return 0
        End If

        If IsDate(V05_Tarihi) = False Then
            If X_Mesaj = True Then MKUTU("İşlem Tarihi Hatalı", "T", "Uyarı")
            Return 0
        End If

        ' An empty due date defaults to the transaction date so the IsDate check passes, although
        ' Vade_Tahsil_TarihiBul replaces it before the insert.
        If V05_VadeTarihi = "" Then V05_VadeTarihi = V05_Tarihi
        If IsDate(V05_VadeTarihi) = False Then
            If X_Mesaj = True Then MKUTU("İşlem Vade Tarihi Hatalı", "T", "Uyarı")
            Return 0
        End If

        If V07_Tutar = 0 Then
            If X_Mesaj = True Then MKUTU("Dikkat Tutar 0 Olamaz.", "T", "Uyarı")
            Return 0
        End If

        ' E.g. 3000 at rate 30 gives a foreign amount of 100; with currency id 0 the rate becomes
        ' 1 and the foreign amount 3000.
        If V12_Dovkur = 0 Then V12_Dovkur = 1
        V13_Dovtut = V07_Tutar / V12_Dovkur

        If V11_Dovid = 0 Then
            V12_Dovkur = 1
            V13_Dovtut = V07_Tutar
        End If

        ' An a_isldov of -1 lets the bank take any currency; any other value must equal V11_Dovid,
        ' e.g. a bank set to 0 accepts only entries with currency id 0.
        Dim GELEN_BANKA_DOVIZ As Long = Val(lannolix.VT_BILGI(KUL.tfrm & "banka", "a_id", "a_isldov", V01_Banka_Id))
        Dim GONDEEN_BANKA_DOVIZ As Long = Val(lannolix.VT_BILGI(KUL.tfrm & "banka", "a_id", "a_isldov", V01_VBanka_Id))

        If GELEN_BANKA_DOVIZ <> -1 Then
            If V11_Dovid <> GELEN_BANKA_DOVIZ Then
                If X_Mesaj = True Then MKUTU("Seçilen Bankanın İşlem Döviz Cinsi Uygun Değil.", "T", "Uyarı")
                Return 0
            End If
        End If

        ' Each type reserves its id (77 and 79 from MAX_FIS_BANKACS, the others from
        ' MAX_FIS_BANKA), sets the direction G or C, fills empty numbers with its prefix and sets
        ' the type name.
        Select Case Tur
            Case 77 'Bankadan Çek Tahsilat
                Maxid = TSAY.MAX_FIS_BANKACS(Tur, 1)
                ISARET = "G"
                If V02_IslemNosu = "" Then
                    V02_IslemNosu = "ÇTA" & Maxid
                End If
                If V03_BelgeNosu = "" Then
                    V03_BelgeNosu = "ÇTA" & Maxid
                End If
                V00_TurAdi = "Banka Çek Tahsilatı"
            Case 79 'Bankadan Senet Tahsilat
                Maxid = TSAY.MAX_FIS_BANKACS(Tur, 1)
                ISARET = "G"
                If V02_IslemNosu = "" Then
                    V02_IslemNosu = "TE" & Maxid
                End If
                If V03_BelgeNosu = "" Then
                    V03_BelgeNosu = "TE" & Maxid
                End If
                V00_TurAdi = "Banka Senet Tahsilatı"
            Case 27 'Bankadan Tahsilat
                Maxid = TSAY.MAX_FIS_BANKA(Tur, 1)
                ISARET = "G"
                If V02_IslemNosu = "" Then
                    V02_IslemNosu = "AH" & Maxid
                End If
                If V03_BelgeNosu = "" Then
                    V03_BelgeNosu = "AH" & Maxid
                End If
                V00_TurAdi = "Bankadan Yapılan Tahsilat"
            Case 28 'Bankadan Ödeme
                Maxid = TSAY.MAX_FIS_BANKA(Tur, 1)
                ISARET = "C"
                If V02_IslemNosu = "" Then
                    V02_IslemNosu = "GH" & Maxid
                End If
                If V03_BelgeNosu = "" Then
                    V03_BelgeNosu = "GH" & Maxid
                End If
                V00_TurAdi = "Bankadan Yapılan Ödeme"
            Case 74 'Kredi Kartı Bankadan Ödeme
                Maxid = TSAY.MAX_FIS_BANKA(Tur, 1)
                ISARET = "C"
                If V02_IslemNosu = "" Then
                    V02_IslemNosu = "KBO" & Maxid
                End If
                If V03_BelgeNosu = "" Then
                    V03_BelgeNosu = "KBO" & Maxid
                End If
                V00_TurAdi = "Kredi Kartı Bankadan Yapılan Ödeme"
            Case 65 'Kredi Kartı ile Tahsilat
                Maxid = TSAY.MAX_FIS_BANKA(Tur, 1)
                ISARET = "G"
                If V02_IslemNosu = "" Then
                    V02_IslemNosu = "KBY" & Maxid
                End If
                If V03_BelgeNosu = "" Then
                    V03_BelgeNosu = "KBY" & Maxid
                End If
                V00_TurAdi = "Kredi Kartı İle Yapılan Tahsilat"
            Case 66 'Banka Komisyon Kesintisi
                Maxid = TSAY.MAX_FIS_BANKA(Tur, 1)
                ISARET = "C"
                If V02_IslemNosu = "" Then
                    V02_IslemNosu = "KMS" & Maxid
                End If
                If V03_BelgeNosu = "" Then
                    V03_BelgeNosu = "KMS" & Maxid
                End If
                V00_TurAdi = "Banka Komisyon Kesintisi"
            Case 99 'Bankadan Çek Ödemesi
                Maxid = TSAY.MAX_FIS_BANKA(Tur, 1)
                ISARET = "C"
                If V02_IslemNosu = "" Then
                    V02_IslemNosu = "BCO" & Maxid
                End If
                If V03_BelgeNosu = "" Then
                    V03_BelgeNosu = "BCO" & Maxid
                End If
                V00_TurAdi = "Bankadan Çek Ödemesi"
            Case 25 'Bankadan Çekilen
                Maxid = TSAY.MAX_FIS_BANKA(Tur, 1)
                ISARET = "C"
                If V02_IslemNosu = "" Then
                    V02_IslemNosu = "BC" & Maxid
                End If
                If V03_BelgeNosu = "" Then
                    V03_BelgeNosu = "BC" & Maxid
                End If
                V00_TurAdi = "Bankadan Çekilen"
            Case 26 'Bankaya Yatırma
                Maxid = TSAY.MAX_FIS_BANKA(Tur, 1)
                ISARET = "G"
                If V02_IslemNosu = "" Then
                    V02_IslemNosu = "BY" & Maxid
                End If
                If V03_BelgeNosu = "" Then
                    V03_BelgeNosu = "BY" & Maxid
                End If
                V00_TurAdi = "Bankaya Yatırılan"
            Case 90 'Bankaya Yatırılan
                Maxid = TSAY.MAX_FIS_BANKA(Tur, 1)
                ISARET = "G"
                If V02_IslemNosu = "" Then
                    V02_IslemNosu = "BPG" & Maxid
                End If
                If V03_BelgeNosu = "" Then
                    V03_BelgeNosu = "BPG" & Maxid
                End If
                V00_TurAdi = "Bankaya Yatırılan"

            Case 91 'Bankadan Çekilen
                Maxid = TSAY.MAX_FIS_BANKA(Tur, 1)
                ISARET = "C"
                If V02_IslemNosu = "" Then
                    V02_IslemNosu = "BPC" & Maxid
                End If
                If V03_BelgeNosu = "" Then
                    V03_BelgeNosu = "BPC" & Maxid
                End If
                V00_TurAdi = "Bankadan Çekilen"
            Case Else
                MKUTU("Hatalı İşlem Türü : " & Tur & " ", "T", "Hata")
                Return 0
        End Select

        ' Except for commission rows, a missing reference is the cash box for 25 and 26, else the
        ' customer (Dekont_Sil reverses that account from it), or -1 when there is none.
        If Tur <> 66 Then
            If V04_RefId = 0 And (Tur = 25 Or Tur = 26) Then V04_RefId = V01_Kasa_Id
            If V04_RefId = 0 Then V04_RefId = V01_Cari_Id
            If V04_RefId = 0 Then
                V04_RefId = -1
            End If
        End If
        ' By default the row points at itself: its yer type is its own type and its yer id its new
        ' id.
        If V09_YerTur = 0 Then
            V09_YerTur = Tur
        End If
        If V10_YerId = 0 Then
            V10_YerId = Maxid
        End If
        ' Rewrites V05_VadeTarihi and V05_TahsilTarihi to the transaction date plus the bank's
        ' a_hesgun; the insert below stores that value for both a_vtarih and a_ttarih.
        Vade_Tahsil_TarihiBul()
        If Tur = 65 Then
            Bloke_Durumu = 1
            ' Card collections skip the single insert; the Maxid reserved above only shapes the
            ' KBY numbers, and each installment row takes its own id.
            Return XBANKAYA_TAHSIL_65()
        Else
            Bloke_Durumu = 0
            SQLCMD = ""
            SQLCMD = "INSERT INTO " & KUL.tper & "nakitgc ( "
            SQLCMD += " a_tur, "
            SQLCMD += " a_id, "
            SQLCMD += " a_gc, "
            SQLCMD += " a_banka_id, "
            SQLCMD += " a_islemno, "
            SQLCMD += " a_belgeno, "
            SQLCMD += " a_ref_id, "
            SQLCMD += " a_tarih, "
            SQLCMD += " a_vtarih, "
            SQLCMD += " a_ttarih, "
            SQLCMD += " a_ack, "
            SQLCMD += " a_mebla, "
            SQLCMD += " a_yer, "
            SQLCMD += " a_yertur, "
            SQLCMD += " a_yerid, "
            SQLCMD += " a_did, "
            SQLCMD += " a_dtut, "
            SQLCMD += " a_dkur, "
            SQLCMD += " a_masmer, "
            SQLCMD += " a_masyer, "
            SQLCMD += " a_sube_id, "
            SQLCMD += " a_var_id, "
            SQLCMD += " a_bloke, "
            SQLCMD += " a_cuser, "
            SQLCMD += " a_cdate, "
            SQLCMD += " a_ctime, "
            SQLCMD += " a_muser, "
            SQLCMD += " a_mdate, "
            SQLCMD += " a_mtime, "
            SQLCMD += " a_tektal, "
            SQLCMD += " a_taksay , "
            SQLCMD += " a_hplan_id)"
            ' The values must follow the column list above in order; a_vtarih and a_ttarih both
            ' receive V05_VadeTarihi.
            SQLCMD += " Values ( "
            SQLCMD += " " & Tur & " , "
            SQLCMD += " " & Maxid & ", "
            SQLCMD += " N'" & ISARET & "' , "
            SQLCMD += " " & V01_Banka_Id & " , "
            SQLCMD += " N'" & SQL_METIN(V02_IslemNosu) & "' , "
            SQLCMD += " N'" & SQL_METIN(V03_BelgeNosu) & "' , "
            SQLCMD += "  " & V04_RefId & " , "
            SQLCMD += " N'" & TTAR.TR2UK(V05_Tarihi) & "' , "
            SQLCMD += " N'" & TTAR.TR2UK(V05_VadeTarihi) & "' , "
            SQLCMD += " N'" & TTAR.TR2UK(V05_VadeTarihi) & "' , "
            SQLCMD += " N'" & TIRNAK_TEM(V06_Aciklama) & "', "
            SQLCMD += " " & V07_Tutar & " , "
            SQLCMD += " N'" & SQL_METIN(V08_IslemYeri) & "' , "
            SQLCMD += " " & V09_YerTur & " , "
            SQLCMD += " " & V10_YerId & " , "
            SQLCMD += " " & V11_Dovid & " , "
            SQLCMD += " " & V13_Dovtut & " , "
            SQLCMD += " " & V12_Dovkur & "  , "
            SQLCMD += " " & V14_MasMer & " , "
            SQLCMD += " " & V14_MasYer & " , "
            If V15_SubeId = 0 Then
                SQLCMD += "  Null , "
            Else
                SQLCMD += "  " & V15_SubeId & " , "
            End If
            If V19_VardiyaId = 0 Then
                SQLCMD += "  Null , "
            Else
                SQLCMD += "  " & V19_VardiyaId & " , "
            End If
            ' Always 0 on this path, so the bank balance is moved below.
            SQLCMD += " " & Bloke_Durumu & " , "
            SQLCMD += " N'" & KUL.KOD & "' , "
            SQLCMD += " N'" & TTAR.TR2UK(Date.Now.ToShortDateString).ToString & "' , "
            SQLCMD += " N'" & Date.Now.ToShortTimeString & "' , "
            SQLCMD += " N'" & KUL.KOD & "' , "
            SQLCMD += " N'" & TTAR.TR2UK(Date.Now.ToShortDateString).ToString & "' , "
            SQLCMD += " N'" & Date.Now.ToShortTimeString & "', "
            Select Case V16_Cekim_Turu
                Case "Tek"
                    SQLCMD += " " & 0 & " , "
                Case "Taksit"
                    SQLCMD += " " & 1 & " , "
                Case "Diğer Banka"
                    SQLCMD += " " & 2 & " , "
                Case Else
                    SQLCMD += " " & 0 & " , "
            End Select
            SQLCMD += " " & V17_Cekim_Taksit & " ,"
            SQLCMD += " " & V20_HesapPlanID & " "
            SQLCMD += " ) "

            ' Balances move only after the insert succeeds: G rows update the bank with B+ and C
            ' rows with A+, and the counterpart account gets the opposite letter.
            If SQL_KOS(SQLCMD, False) = True Then
                If ISARET = "G" Then
                    If Bloke_Durumu = 0 Then BG.banka_guncelle(V01_Banka_Id, V07_Tutar, "B+")
                End If
                If ISARET = "C" Then
                    If Bloke_Durumu = 0 Then BG.banka_guncelle(V01_Banka_Id, V07_Tutar, "A+")
                End If
                ' The mirror entry copies the row's data; with an empty description it builds one
                ' from the date, the operation number and the type name through Sozlukde_Bul.
                Dim TERS As New TERS_ISLEM
                TERS.T03_T_ID = V01_Cari_Id
                TERS.T04_ISLEM_NO = V02_IslemNosu
                TERS.T05_BELGE_NO = V03_BelgeNosu
                TERS.T06_REF_ID = V04_RefId
                TERS.T07_TARIH = V05_Tarihi
                TERS.T18_SUBE_ID = V15_SubeId
                If Trim(TIRNAK_TEM(V06_Aciklama)) = "" Then
                    TERS.T08_ACK = V05_Tarihi & Sozlukde_Bul(" Tarihli ", L_LISAN) & V02_IslemNosu & Sozlukde_Bul(" İşlem Nolu ", L_LISAN) & V00_TurAdi
                Else
                    TERS.T08_ACK = TIRNAK_TEM(V06_Aciklama)
                End If
                TERS.T09_MEBLA = V07_Tutar
                TERS.T10_YER = V08_IslemYeri
                TERS.T11_YER_ID = Maxid
                TERS.T12_YER_TUR = Tur
                TERS.T15_D_ID = V11_Dovid
                TERS.T16_D_TUT = V13_Dovtut
                TERS.T17_D_KUR = V12_Dovkur
                ' Counterpart balance: the cash box for 25 and 26, the customer for 27, 28, 74, 77
                ' and 79, and none for 66, 90, 91 and 99. If the mirror entry fails this step is
                ' skipped, but the bank row and bank balance stay and Maxid is still returned.
                If TERS.EKLE(Tur) = True Then
                    Select Case Tur
                        Case 99 '99 Bankadan Çek Ödemesi
                        Case 66 '66 Banka Komisyon Kesintisi
                        Case 90 '90 Bankaya Yatırılan
                        Case 91 '91 Bankadan Çekilen
                        Case 25, 26 '25 Bankadan Çekilen, 26 Bankaya Yatırılan
                            If ISARET = "G" Then BG.kasa_guncelle(V01_Kasa_Id, V07_Tutar, "A+")
                            If ISARET = "C" Then BG.kasa_guncelle(V01_Kasa_Id, V07_Tutar, "B+")
                        Case Else
                            If ISARET = "G" Then BG.cari_guncelle(V01_Cari_Id, V07_Tutar, "A+")
                            If ISARET = "C" Then BG.cari_guncelle(V01_Cari_Id, V07_Tutar, "B+")
                    End Select
                End If

                Return Maxid
            Else
                Return 0
            End If
        End If
    End Function

    ''' <summary>
    ''' Loads the row for Tur and Id into the fields and returns True; with no row it returns False
    ''' and leaves the fields as they were. a_ref_id fills both V01_Cari_Id and V04_RefId, so for
    ''' types 25 and 26 the customer field ends up holding the cash box that Dekont_Ekle stored as
    ''' the reference.
    ''' </summary>
    Public Function Dekont_Bul(ByVal Tur As Long, ByVal Id As Long) As Boolean
        Dim SQLCMD As String = ""
        Dim TABLO As New DataTable

        SQLCMD = ""
        SQLCMD = "SELECT a_tur, a_id, a_gc, a_kasa_id, a_cari_id, a_banka_id, a_personel_id, a_islemno, a_belgeno, a_ref_id, a_tarih, a_ack, a_mebla, a_odenen, a_yer, a_yerid, a_yertur, "
        SQLCMD += " a_odyer, a_odid, a_cuser, a_cdate, a_ctime, a_muser, a_mdate, a_mtime, a_bloke, a_did, a_dtut, a_dkur, mf_tur, mf_id, a_vtarih, a_ttarih, a_tip, a_cka, a_ckasa_id,"
        SQLCMD += " a_masmer, a_masyer, a_tektal, a_taksay, a_sube_id, a_var_id, a_kkt_mas, a_kkt_komy, a_hplan_id"
        SQLCMD += " FROM " & KUL.tper & "nakitgc"
        SQLCMD += " WHERE a_tur = " & Tur & " and a_id = " & Id & ""

        TABLO = SQL_TABLO(SQLCMD, "T", False, False, False)

        If TABLO.Rows.Count = 0 Then
            Return False
        Else
            V00_id = Id

            V00_tur = Tur
            ' The type name is read from the maxid table, where a_id is the type code.
            V00_TurAdi = lannolix.VT_BILGI(KUL.tper & "maxid", "a_id", "a_adi", Tur)


            V01_Banka_Id = NULN(TABLO, 0, "a_banka_id")
            V01_Cari_Id = NULN(TABLO, 0, "a_ref_id")
            V01_Kasa_Id = NULN(TABLO, 0, "a_kasa_id")
            ' The row stores no transfer bank, so the field is cleared.
            V01_VBanka_Id = 0

            V02_IslemNosu = NULA(TABLO, 0, "a_islemno")
            V03_BelgeNosu = NULA(TABLO, 0, "a_belgeno")
            V04_RefId = NULN(TABLO, 0, "a_ref_id")
            V05_Tarihi = NULA(TABLO, 0, "a_tarih")
            V05_VadeTarihi = NULA(TABLO, 0, "a_vtarih")
            V05_TahsilTarihi = NULA(TABLO, 0, "a_ttarih")
            V06_Aciklama = NULA(TABLO, 0, "a_ack")
            V07_Tutar = NULD(TABLO, 0, "a_mebla")
            V08_IslemYeri = NULA(TABLO, 0, "a_yer")
            V09_YerTur = NULN(TABLO, 0, "a_yertur")
            V10_YerId = NULN(TABLO, 0, "a_yerid")
            V11_Dovid = NULN(TABLO, 0, "a_did")
            V12_Dovkur = NULD(TABLO, 0, "a_dkur")
            V13_Dovtut = NULD(TABLO, 0, "a_dtut")
            V14_MasMer = NULN(TABLO, 0, "a_masmer")
            V14_MasYer = NULN(TABLO, 0, "a_masyer")
            V15_SubeId = NULN(TABLO, 0, "a_sube_id")

            Select Case NULN(TABLO, 0, "a_tektal")
                Case 0
                    V16_Cekim_Turu = "Tek"
                Case 1
                    V16_Cekim_Turu = "Taksit"
                Case 2
                    V16_Cekim_Turu = "Diğer Banka"
                Case Else
                    V16_Cekim_Turu = NULN(TABLO, 0, "a_tektal")
            End Select
            V17_Cekim_Taksit = NULN(TABLO, 0, "a_taksay")

            V18_Bloke = NULN(TABLO, 0, "a_bloke")
            V19_VardiyaId = NULN(TABLO, 0, "a_var_id")
            V20_HesapPlanID = NULN(TABLO, 0, "a_hplan_id")
            V21_KKT_Mas = NULN(TABLO, 0, "a_kkt_mas")
            V22_KKT_Kom = NULD(TABLO, 0, "a_kkt_komy")

            Return True
        End If
    End Function
    ''' <summary>
    ''' Edits an existing row in place, keeping its type and id. Fields left at 0 or empty are taken
    ''' from the stored row, so a caller sets only what changes, while V14_MasMer, V14_MasYer,
    ''' V15_SubeId and V20_HesapPlanID are written as they stand.
    ''' </summary>
    Public Function Dekont_Duzelt(ByVal Tur As Long, ByVal Id As Long) As Boolean

        ' Only these collection, payment, cheque, card and commission types can be edited; 25, 26,
        ' 74, 90 and 91 are refused.
        Select Case Tur
            Case 27, 28, 77, 79, 65, 99, 66
            Case Else
                MKUTU("Hatalı İşlem Türü : " & Tur & " ", "T", "Hata")
                Return False
        End Select

        Dim SQLCMD As String = ""
        Dim TABLO As New DataTable

        SQLCMD = ""
        SQLCMD = "SELECT a_tur, a_id, a_gc, a_kasa_id, a_cari_id, a_banka_id, a_personel_id, a_islemno, a_belgeno, a_ref_id, a_tarih, a_ack, a_mebla, a_odenen, a_yer, a_yerid, a_yertur, "
        SQLCMD += " a_odyer, a_odid, a_cuser, a_cdate, a_ctime, a_muser, a_mdate, a_mtime, a_bloke, a_did, a_dtut, a_dkur, mf_tur, mf_id, a_vtarih, a_ttarih, a_tip, a_cka, a_ckasa_id,"
        SQLCMD += " a_masmer, a_masyer, a_tektal, a_taksay, a_sube_id, a_var_id, a_hplan_id"
        SQLCMD += " FROM " & KUL.tper & "nakitgc"
        SQLCMD += " WHERE a_tur = " & Tur & " and a_id = " & Id & ""

        TABLO = SQL_TABLO(SQLCMD, "T", False, False, False)

        If TABLO.Rows.Count = 0 Then
            MKUTU("Düzeltilecek Dekont Kaydı Bulunamadı.", "T", "Uyarı")
            Return False
        End If

        ' Type names for the default mirror description; some differ in wording from the names
        ' Dekont_Ekle sets.
        Select Case Tur
            Case 77
                V00_TurAdi = "Bankadan Çek Tahsili"
            Case 79
                V00_TurAdi = "Bankadan Senet Tahsili"
            Case 27
                V00_TurAdi = "Bankadan Tahsilat"
            Case 28
                V00_TurAdi = "Bankadan Ödeme"
            Case 65
                V00_TurAdi = "Kredi Kartı İle Yapılan Tahsilat"
            Case 66
                V00_TurAdi = "Banka Komisyon Kesintisi"
            Case 99
                V00_TurAdi = "Bankadan Çek Ödemesi"
        End Select

        ' TABLO holds the old values read before the update, and they are used afterwards to
        ' reverse the old balances.
        If V01_Banka_Id = 0 Then V01_Banka_Id = NULN(TABLO, 0, "a_banka_id")
        ' Commission rows keep their reference fields as the caller set them.
        If Tur <> 66 Then
            If V01_Cari_Id = 0 Then V01_Cari_Id = NULN(TABLO, 0, "a_ref_id")
            If V04_RefId = 0 Then V04_RefId = NULN(TABLO, 0, "a_ref_id")
        End If
        If V01_Kasa_Id = 0 Then V01_Kasa_Id = NULN(TABLO, 0, "a_kasa_id")
        If V08_IslemYeri = "" Then V08_IslemYeri = NULA(TABLO, 0, "a_yer")
        If V09_YerTur = 0 Then V09_YerTur = NULN(TABLO, 0, "a_yertur")
        If V10_YerId = 0 Then V10_YerId = NULN(TABLO, 0, "a_yerid")
        If V05_Tarihi = "" Then V05_Tarihi = NULA(TABLO, 0, "a_tarih")
        If V05_VadeTarihi = "" Then V05_VadeTarihi = NULA(TABLO, 0, "a_vtarih")
        If V05_VadeTarihi = "" Then V05_VadeTarihi = V05_Tarihi
        If V05_TahsilTarihi = "" Then V05_TahsilTarihi = NULA(TABLO, 0, "a_ttarih")
        If V05_TahsilTarihi = "" Then V05_TahsilTarihi = V05_Tarihi
        If V02_IslemNosu = "" Then V02_IslemNosu = NULA(TABLO, 0, "a_islemno")
        If V03_BelgeNosu = "" Then V03_BelgeNosu = NULA(TABLO, 0, "a_belgeno")
        If V06_Aciklama = "" Then V06_Aciklama = NULA(TABLO, 0, "a_ack")
        If V11_Dovid = 0 Then V11_Dovid = NULN(TABLO, 0, "a_did")
        If V12_Dovkur = 0 Then V12_Dovkur = NULD(TABLO, 0, "a_dkur")
        If V12_Dovkur = 0 Then V12_Dovkur = 1
        ' A rate of 1 is treated as local currency, so the currency id is cleared; e.g. amount 600
        ' at rate 20 gives a foreign amount of 30.
        If V12_Dovkur = 1 Then V11_Dovid = 0
        If V07_Tutar = 0 Then V07_Tutar = NULD(TABLO, 0, "a_mebla")
        ' Recomputed from the final amount and rate rather than taken from the stored a_dtut.
        V13_Dovtut = V07_Tutar / V12_Dovkur
        If V04_RefId = 0 Then V04_RefId = V01_Cari_Id
        SQLCMD = ""
        SQLCMD = "UPDATE " & KUL.tper & "nakitgc "
        SQLCMD += " SET  "
        SQLCMD += " a_islemno = N'" & SQL_METIN(V02_IslemNosu) & "', "
        SQLCMD += " a_belgeno = N'" & SQL_METIN(V03_BelgeNosu) & "', "
        SQLCMD += " a_ref_id  =  " & V04_RefId & " , "
        SQLCMD += " a_tarih   = N'" & TTAR.TR2UK(V05_Tarihi) & "' , "
        SQLCMD += " a_vtarih  = N'" & TTAR.TR2UK(V05_VadeTarihi).ToString & "', "
        SQLCMD += " a_ttarih  = N'" & TTAR.TR2UK(V05_TahsilTarihi).ToString & "', "
        SQLCMD += " a_ack     = N'" & TIRNAK_TEM(V06_Aciklama) & "' , "
        SQLCMD += " a_mebla   = " & V07_Tutar & " , "
        SQLCMD += " a_yer     = '" & SQL_METIN(V08_IslemYeri) & "' , "
        SQLCMD += " a_yertur  = " & V09_YerTur & " , "
        SQLCMD += " a_yerid   = " & V10_YerId & " , "
        SQLCMD += " a_did     = " & V11_Dovid & " , "
        SQLCMD += " a_dtut    = " & V13_Dovtut & "  , "
        SQLCMD += " a_dkur    = " & V12_Dovkur & " , "
        SQLCMD += " a_masmer  = " & V14_MasMer & " , "
        SQLCMD += " a_masyer  = " & V14_MasYer & " , "
        SQLCMD += " a_hplan_id = " & V20_HesapPlanID & ","
        If V15_SubeId = 0 Then
            SQLCMD += "  a_sube_id = Null , "
        Else
            SQLCMD += "  a_sube_id = " & V15_SubeId & " , "
        End If
        SQLCMD += " a_muser    =  " & Val(KUL.KOD) & " , "
        SQLCMD += " a_mdate    = N'" & TTAR.TR2UK(Date.Now.ToShortDateString).ToString & "' , "
        SQLCMD += " a_mtime    = N'" & Date.Now.ToShortTimeString & "' "
        SQLCMD += " WHERE a_tur = " & Tur & " and a_id = " & Id & ""

        ' After the update the old mirror entry is removed and the customer reversed by the old
        ' reference and amount; then a new mirror entry and the bank moves for the new values are
        ' added.
        If SQL_KOS(SQLCMD) = True Then
            Dim TERS As New TERS_ISLEM
            If TERS.ISLEM_SIL(Tur, Id) = True Then

                Select Case Tur
                    Case 77, 79, 27, 65
                        ' Uses the old customer and old amount, so a changed customer or amount is
                        ' reversed on the account that first received it.
                        BG.cari_guncelle(NULN(TABLO, 0, "a_ref_id"), NULD(TABLO, 0, "a_mebla"), "A-")
                    Case 66, 99
                    Case 28
                        BG.cari_guncelle(NULN(TABLO, 0, "a_ref_id"), NULD(TABLO, 0, "a_mebla"), "B-")
                End Select
            End If
            ' A blocked row (a card collection, a commission from Komisyon_Ekle) has no mirror entry
            ' and moved no balance, so an edit adds none.
            If NULN(TABLO, 0, "a_bloke") = 1 Then Return True
            TERS.T03_T_ID = V01_Cari_Id
            TERS.T04_ISLEM_NO = V02_IslemNosu
            TERS.T05_BELGE_NO = V03_BelgeNosu
            TERS.T06_REF_ID = V04_RefId
            TERS.T07_TARIH = V05_Tarihi
            TERS.T18_SUBE_ID = V15_SubeId
            If Trim(TIRNAK_TEM(V06_Aciklama)) = "" Then
                TERS.T08_ACK = V05_Tarihi & Sozlukde_Bul(" Tarihli ", L_LISAN) & V02_IslemNosu & Sozlukde_Bul(" İşlem Nolu ", L_LISAN) & V00_TurAdi
            Else
                TERS.T08_ACK = TIRNAK_TEM(V06_Aciklama)
            End If
            TERS.T09_MEBLA = V07_Tutar
            TERS.T10_YER = V08_IslemYeri
            TERS.T11_YER_ID = Id
            TERS.T12_YER_TUR = Tur
            TERS.T15_D_ID = V11_Dovid
            TERS.T16_D_TUT = V13_Dovtut
            TERS.T17_D_KUR = V12_Dovkur
            ' Bank moves come in pairs: remove the old amount from the old bank, then add the new
            ' amount to the new bank. E.g. type 27 changed from 500 on bank 3 to 700 on bank 5
            ' gives bank 3 B- 500, bank 5 B+ 700 and customer A+ 700.
            If TERS.EKLE(Tur) = True Then

                Select Case Tur
                    Case 77, 79, 27, 65
                        BG.banka_guncelle(NULN(TABLO, 0, "a_banka_id"), NULD(TABLO, 0, "a_mebla"), "B-")
                        BG.banka_guncelle(V01_Banka_Id, V07_Tutar, "B+")
                        BG.cari_guncelle(V01_Cari_Id, V07_Tutar, "A+")
                    Case 66
                        BG.banka_guncelle(NULN(TABLO, 0, "a_banka_id"), NULD(TABLO, 0, "a_mebla"), "A-")
                        BG.banka_guncelle(V01_Banka_Id, V07_Tutar, "A+")
                    Case 99
                        BG.banka_guncelle(NULN(TABLO, 0, "a_banka_id"), NULD(TABLO, 0, "a_mebla"), "A-")
                        BG.banka_guncelle(V01_Banka_Id, V07_Tutar, "A+")
                    Case 28
                        BG.banka_guncelle(NULN(TABLO, 0, "a_banka_id"), NULD(TABLO, 0, "a_mebla"), "A-")
                        BG.banka_guncelle(V01_Banka_Id, V07_Tutar, "A+")
                        BG.cari_guncelle(V01_Cari_Id, V07_Tutar, "B+")
                End Select

            End If
            ' True once the update succeeds, whether or not the mirror and balance steps ran.
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Deletes one row and reverses what Dekont_Ekle did: first the bank balance from the stored
    ''' bank, amount and type, then the mirror entry, then the customer or cash box by the stored
    ''' reference. Type 65 goes to XBANKA_SIL_65, which deletes by installment group.
    ''' </summary>
    Public Function Dekont_Sil(ByVal Tur As Long, ByVal Id As Long) As Boolean
        Dim ISRT As String = ""
        Select Case Tur
            Case 25, 26, 27, 28, 65, 66, 74, 77, 79, 90, 91, 99
                '-----------------------------------
            Case Else
                MKUTU("Hatalı İşlem Türü : " & Tur & " ", "T", "Hata")
                Return False
        End Select

        If Tur = 65 Then Return XBANKA_SIL_65(Id)

        Dim SQLCMD As String = ""
        Dim TABLO As New DataTable

        SQLCMD = ""
        SQLCMD = "SELECT a_tur, a_id, a_gc, a_kasa_id, a_cari_id, a_banka_id, a_personel_id, a_islemno, a_belgeno, a_ref_id, a_tarih, a_ack, a_mebla, a_odenen, a_yer, a_yerid, a_yertur, "
        SQLCMD += " a_odyer, a_odid, a_cuser, a_cdate, a_ctime, a_muser, a_mdate, a_mtime, a_bloke, a_did, a_dtut, a_dkur, mf_tur, mf_id, a_vtarih, a_tip, a_cka, a_ckasa_id,"
        SQLCMD += " a_masmer, a_masyer, a_tektal, a_taksay, a_sube_id, a_var_id"
        SQLCMD += " FROM " & KUL.tper & "nakitgc"
        SQLCMD += " WHERE a_tur = " & Tur & " and a_id = " & Id & ""

        TABLO = SQL_TABLO(SQLCMD, "T", False, False, False)

        ' A missing row shows a message regardless of X_Mesaj and returns False.
        If TABLO.Rows.Count = 0 Then
            MKUTU("Silinecek Dekont Kaydı Bulunamadı.", "T", "Uyarı")
            Return False
        End If

        ISRT = NULA(TABLO, 0, "a_gc")

        SQLCMD = ""
        SQLCMD = "DELETE "
        SQLCMD += " FROM " & KUL.tper & "nakitgc"
        SQLCMD += " WHERE a_tur = " & Tur & " and a_id = " & Id & ""

        ' Reversals use the values read before the delete and the opposite letter to Dekont_Ekle,
        ' e.g. a type 27 that added B+ 500 to the bank now takes B- 500.
        If SQL_KOS(SQLCMD, False) = True Then

            Select Case Tur
                Case 26, 27, 77, 79
                    '26 Bankaya Yatırılan
                    '27 Bankadan Tahsilat
                    '77 Bankadan Çek Tahsilatı
                    '79 Bankadan Senet Tahsilatı
                    BG.banka_guncelle(NULN(TABLO, 0, "a_banka_id"), NULD(TABLO, 0, "a_mebla"), "B-")
                Case 25, 28, 74
                    '25 Bankadan Çekilen
                    '28 Bankadan Ödeme
                    '74 Kredi Kartı Bankadan Yapılan Ödeme
                    BG.banka_guncelle(NULN(TABLO, 0, "a_banka_id"), NULD(TABLO, 0, "a_mebla"), "A-")
                Case 99
                    BG.banka_guncelle(NULN(TABLO, 0, "a_banka_id"), NULD(TABLO, 0, "a_mebla"), "A-")
                Case 90
                    BG.banka_guncelle(NULN(TABLO, 0, "a_banka_id"), NULD(TABLO, 0, "a_mebla"), "B-")
                Case 91
                    BG.banka_guncelle(NULN(TABLO, 0, "a_banka_id"), NULD(TABLO, 0, "a_mebla"), "A-")
                Case 65
                Case 66
                    ' A commission from Komisyon_Ekle is stored blocked and never moved the bank.
                    If NULN(TABLO, 0, "a_bloke") = 0 Then BG.banka_guncelle(NULN(TABLO, 0, "a_banka_id"), NULD(TABLO, 0, "a_mebla"), "A-")
            End Select

            Dim TERS As New TERS_ISLEM
            ' Customer and cash reversals happen only if the mirror entry is removed; 66, 90, 91
            ' and 99 moved no counterpart balance.
            If TERS.ISLEM_SIL(Tur, Id) = True Then
                Select Case Tur
                    Case 27, 65, 77, 79 'Bankadan Tahsilat
                        BG.cari_guncelle(NULN(TABLO, 0, "a_ref_id"), NULD(TABLO, 0, "a_mebla"), "A-")
                    Case 28, 74 'Bankadan Ödeme
                        BG.cari_guncelle(NULN(TABLO, 0, "a_ref_id"), NULD(TABLO, 0, "a_mebla"), "B-")
                    Case 90 'Bankaya Yatırılan
                    Case 91 'Bankadan Çekilen
                    Case 99 'Bankadan Çek Ödemesi
                    Case 26 'Bankaya Yatırılan
                        ' For 26 and 25 the stored reference is the cash box set by Dekont_Ekle.
                        BG.kasa_guncelle(NULN(TABLO, 0, "a_ref_id"), NULD(TABLO, 0, "a_mebla"), "A-")
                    Case 25 'Bankadan Çekilen
                        BG.kasa_guncelle(NULN(TABLO, 0, "a_ref_id"), NULD(TABLO, 0, "a_mebla"), "B-")
                    Case 66 'Banka Komisyon Kesintisi
                End Select
            End If

            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Deletes a card collection by the id of one of its rows. A row linked to a customer record
    ''' (a_kkt_mas) is deleted with the whole group, and the customer record is then removed through
    ''' XCari, but only while every row of the group is still blocked. An unlinked row is deleted
    ''' alone, together with its mirror entry and the customer reversal.
    ''' </summary>
    Public Function XBANKA_SIL_65(ByVal IDD As Long) As Boolean
        Dim SQLCMD As String = ""
        Dim TABLO As New DataTable

        SQLCMD = ""
        SQLCMD = "SELECT a_tur, a_id, a_gc, a_kasa_id, a_cari_id, a_banka_id, a_personel_id, a_islemno, a_belgeno, a_ref_id, a_tarih, a_ack, a_mebla, a_odenen, a_yer, a_yerid, a_yertur, "
        SQLCMD += " a_odyer, a_odid, a_cuser, a_cdate, a_ctime, a_muser, a_mdate, a_mtime, a_bloke, a_did, a_dtut, a_dkur, mf_tur, mf_id, a_vtarih, a_tip, a_cka, a_ckasa_id,"
        SQLCMD += " a_masmer, a_masyer, a_tektal, a_taksay, a_sube_id, a_var_id , a_kkt_mas"
        SQLCMD += " FROM " & KUL.tper & "nakitgc"

        ' The type is fixed to 65, so the id alone selects the row.
        SQLCMD += " WHERE a_tur = 65 and a_id = " & IDD & ""

        TABLO = SQL_TABLO(SQLCMD, "T", False, False, False)

        If TABLO.Rows.Count = 0 Then
            Return False
        End If

        ' Any unblocked installment stops the whole delete, e.g. a three-row group with one row at
        ' a_bloke 0 returns False and keeps all three rows.
        If NULN(TABLO, 0, "a_kkt_mas") <> 0 Then
            Dim TABLO_CEKIMLER As New DataTable
            SQLCMD = "SELECT a_tur, a_id, a_bloke, a_kkt_mas, a_kkt_komy"
            SQLCMD += " FROM " & KUL.tper & "nakitgc"
            SQLCMD += " WHERE (a_tur = 65) AND (a_kkt_mas = " & NULN(TABLO, 0, "a_kkt_mas") & ") AND (a_bloke = 0)"

            TABLO_CEKIMLER = SQL_TABLO_2005(B_SQL, SQLCMD, "T", False, False, False, False)
            If TABLO_CEKIMLER.Rows.Count <> 0 Then
                Return False
            End If
        End If

        ' Deletes every type-65 row sharing the link, not only IDD; no mirror entry or BG reversal
        ' is made for the group here.
        If NULN(TABLO, 0, "a_kkt_mas") <> 0 Then
            SQLCMD = ""
            SQLCMD = "DELETE "
            SQLCMD += " FROM " & KUL.tper & "nakitgc "
            SQLCMD += " WHERE a_tur= 65 AND a_kkt_mas=" & NULN(TABLO, 0, "a_kkt_mas") & ""
            ' True is returned even if the group delete fails; the customer record is removed only
            ' when it succeeds.
            If SQL_KOS(SQLCMD) = True Then
                Dim XCARI_Hesap_KK As New XCari.XCari_Hesap_Dekontlari
                XCARI_Hesap_KK.Dekont_Sil(23, NULN(TABLO, 0, "a_kkt_mas"))
                Return True
            End If
            Return True
        End If

        SQLCMD = ""
        SQLCMD = "DELETE "
        SQLCMD += " FROM " & KUL.tper & "nakitgc"
        SQLCMD += " WHERE a_tur =65 and a_id = " & IDD & ""

        ' The result is True whether or not the delete succeeds; only the mirror and customer
        ' steps depend on it.
        If SQL_KOS(SQLCMD, False) = True Then
            Dim TERS As New TERS_ISLEM
            If TERS.ISLEM_SIL(65, IDD) = True Then BG.cari_guncelle(NULN(TABLO, 0, "a_ref_id"), NULD(TABLO, 0, "a_mebla"), "A-")
            Return True
        Else
            Return True

        End If

    End Function

End Class
