' Holds one record of the nakitgc table (name prefixed by KUL.tper) in public fields, with
' routines to insert, load, update and delete it by operation type and id. Callers set the
' V-fields and then call Dekont_Ekle or Dekont_Duzelt. Dekont_Bul fills the same fields from a
' stored row, and because the fields stay on the instance, values left by one call feed the next.
' Each write is followed by TERS_ISLEM work (EKLE, or ISLEM_SIL before adding again) and by
' kasa_guncelle and cari_guncelle calls through BG. A new record passes "+" codes; a changed or
' removed record passes the matching "-" codes with the stored row's values. Only types 29, 30,
' 114 and 115 pass the opening type check of the three writing routines.
Imports bririrex

Public Class XKasa_Dekontlari

    ''' <summary>
    ''' When False, Dekont_Ekle returns its failure values without passing any text to MKUTU;
    ''' Dekont_Duzelt and Dekont_Sil do not read this flag and always pass their messages.
    ''' </summary>
    Public X_Mesaj As Boolean = True

    ''' <summary>
    ''' V00_tur and V00_id are set only by Dekont_Bul; V00_TurAdi is also set from the type code by
    ''' Dekont_Ekle and Dekont_Duzelt and goes into the generated description.
    ''' </summary>
    Public V00_tur As Int64 = 0
    Public V00_id As Int64 = 0
    Public V00_TurAdi As String = ""

    ''' <summary>
    ''' Dekont_Ekle requires a nonzero V01_Cari_Id for types 29 and 30, while 114 and 115 skip that
    ''' check; Dekont_Bul loads it from a_ref_id, the same column as V04_RefId.
    ''' </summary>
    Public V01_Cari_Id As Int64 = 0
    Public V01_Kasa_Id As Int64 = 0
    ''' <summary>
    ''' Checked only on the type-72 path of Dekont_Ekle and never filled by Dekont_Bul.
    ''' </summary>
    Public V01_VKasa_Id As Int64 = 0

    ''' <summary>
    ''' When left empty, Dekont_Ekle builds both numbers from a per-type prefix plus the new id.
    ''' </summary>
    Public V02_IslemNosu As String = ""
    Public V03_BelgeNosu As String = ""
    Public V04_RefId As Int64 = 0

    ''' <summary>
    ''' Dates are held as strings, must pass IsDate, and go through TTAR.TR2UK before entering SQL;
    ''' an empty due date takes the transaction date.
    ''' </summary>
    Public V05_Tarihi As String = ""
    Public V05_VadeTarihi As String = ""

    Public V06_Aciklama As String = ""

    ''' <summary>
    ''' Written to a_mebla and passed to the balance calls; Dekont_Ekle rejects zero.
    ''' </summary>
    Public V07_Tutar As Double = 0

    Public V08_IslemYeri As String = ""
    Public V09_YerTur As Int64 = 0
    Public V10_YerId As Int64 = 0

    ''' <summary>
    ''' A V11_Dovid of zero means no currency, and Dekont_Ekle then forces V12_Dovkur to 1 and
    ''' V13_Dovtut to V07_Tutar. V13_Dovtut is recomputed before every write, so a caller's value is
    ''' overwritten.
    ''' </summary>
    Public V11_Dovid As Int64 = 0
    Public V12_Dovkur As Double = 0
    Public V13_Dovtut As Double = 0

    Public V14_MasMer As Int64 = 0
    Public V14_MasYer As Int64 = 0


    ''' <summary>
    ''' A zero branch or shift id is written as SQL Null, not 0; Dekont_Duzelt writes the branch but
    ''' leaves a_var_id as stored.
    ''' </summary>
    Public V15_SubeId As Int64 = 0
    Public V16_VardiyaId As Int64 = 0

    ''' <summary>
    ''' Returns the new id on success and 0 on any rejected input or failed write, so callers must
    ''' test for 0. All validation runs before TSAY.MAX_FIS_KASA is called.
    ''' </summary>
    Function Dekont_Ekle(ByVal Tur As Int64) As Int64

        ' Any type outside these four returns 0 at once, before any field is checked.
        Select Case Tur
            Case 29, 30, 114, 115
            Case Else
                If X_Mesaj = True Then MKUTU("Hatalı İşlem Türü : " & Tur & " ", "T", "Hata")
                Return 0
        End Select

        Dim SQL_TEXT As String = ""
        Dim ISLEM_TABLO As New DataTable
        Dim ISLEM_ID As Int64 = 0
        Dim G_C As String = ""
        Dim IDVKASA As Int64 = 0
        Dim IDKASA As Int64 = 0

        ' Types 72, 114 and 115 need no current account, while the others must carry one; for 72
        ' the transfer cash box id must be nonzero.
        If Tur <> 72 And Tur <> 114 And Tur <> 115 Then
            If V01_Cari_Id = 0 Then
                If X_Mesaj = True Then MKUTU("Cari Hesap Id 0 (Sıfır) Olamaz.", "T", "Uyarı")
                Return 0
            End If
        Else
            If Tur = 72 Then
                If V01_VKasa_Id = 0 Then
                    If X_Mesaj = True Then MKUTU("Virman Kasa Id 0 (Sıfır) Olamaz.", "T", "Uyarı")
                    Return 0
                End If
                If V01_Kasa_Id = V01_VKasa_Id Then
                    If X_Mesaj = True Then MKUTU("Aynı Kasa Üzerine Virman Yapılamaz.", "T", "Uyarı")
                End If
            End If
        End If

        ' The remaining checks apply to every accepted type in this order: cash box id, place,
        ' date, due date, amount. The first failure returns 0.
        If V01_Kasa_Id = 0 Then
            If X_Mesaj = True Then MKUTU("Kasa Hesap Id 0 (Sıfır) Olamaz.", "T", "Uyarı")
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

        ' Because a blank due date is filled before the IsDate test, it can fail only when the
        ' transaction date would also have failed.
        If V05_VadeTarihi = "" Then V05_VadeTarihi = V05_Tarihi
        If IsDate(V05_VadeTarihi) = False Then
            If X_Mesaj = True Then MKUTU("İşlem Vade Tarihi Hatalı", "T", "Uyarı")
            Return 0
        End If

        If V07_Tutar = 0 Then
            If X_Mesaj = True Then MKUTU("Dikkat Tutar 0 Olamaz.", "T", "Uyarı")
            Return 0
        End If

        ' A zero rate becomes 1 so the division cannot fail. For example, amount 500 at rate 25
        ' with currency 3 gives V13_Dovtut 20; with currency 0 the rate is reset to 1 and
        ' V13_Dovtut is 500.
        If V12_Dovkur = 0 Then V12_Dovkur = 1
        V13_Dovtut = V07_Tutar / V12_Dovkur

        If V11_Dovid = 0 Then
            V12_Dovkur = 1
            V13_Dovtut = V07_Tutar
        End If

        ' Reads a_isldov of the selected cash box from the kasa table (prefixed by KUL.tfrm) and
        ' converts it with Val.
        IDKASA = Val(VT_BILGI(KUL.tfrm & "kasa", "a_id", "a_isldov", V01_Kasa_Id))
        IDVKASA = Val(VT_BILGI(KUL.tfrm & "kasa", "a_id", "a_isldov", V01_VKasa_Id))

        ' A lookup result of -1 skips this check. Otherwise the record's currency id must equal
        ' the cash box value, so a box holding 0 accepts only V11_Dovid 0.
        If IDKASA <> -1 Then
            If V11_Dovid <> IDKASA Then
                If X_Mesaj = True Then MKUTU("Seçilen Kasanın İşlem Döviz Cinsi Uygun Değil.", "T", "Uyarı")
                Return 0
            End If
        End If

        ' Each type takes its id from TSAY.MAX_FIS_KASA and sets G_C ("G" for 29 and 114, "C" for
        ' 30 and 115) and a number prefix. For example, type 29 with id 57 and empty numbers gives
        ' "TA57" for both.
        Select Case Tur
            Case 29
                ISLEM_ID = TSAY.MAX_FIS_KASA(Tur, 1)
                G_C = "G"
                If V02_IslemNosu = "" Then V02_IslemNosu = "TA" & ISLEM_ID
                If V03_BelgeNosu = "" Then V03_BelgeNosu = "TA" & ISLEM_ID
                V00_TurAdi = "Kasa Tahsilatı"
            Case 30
                ISLEM_ID = TSAY.MAX_FIS_KASA(Tur, 1)
                G_C = "C"
                If V02_IslemNosu = "" Then V02_IslemNosu = "TE" & ISLEM_ID
                If V03_BelgeNosu = "" Then V03_BelgeNosu = "TE" & ISLEM_ID
                V00_TurAdi = "Kasa Tediyesi"
            Case 114
                ISLEM_ID = TSAY.MAX_FIS_KASA(Tur, 1)
                G_C = "G"
                If V02_IslemNosu = "" Then V02_IslemNosu = "KG" & ISLEM_ID
                If V03_BelgeNosu = "" Then V03_BelgeNosu = "KG" & ISLEM_ID
                V00_TurAdi = "Kasa Nakit Girişi"
            Case 115
                ISLEM_ID = TSAY.MAX_FIS_KASA(Tur, 1)
                G_C = "C"
                If V02_IslemNosu = "" Then V02_IslemNosu = "KC" & ISLEM_ID
                If V03_BelgeNosu = "" Then V03_BelgeNosu = "KC" & ISLEM_ID
                V00_TurAdi = "Kasa Nakit Çıkışı"
            Case 72
                ISLEM_ID = TSAY.MAX_FIS_KASA(Tur, 1)
                G_C = "V"
                If V02_IslemNosu = "" Then V02_IslemNosu = "VR" & ISLEM_ID
                If V03_BelgeNosu = "" Then V03_BelgeNosu = "VR" & ISLEM_ID
                V00_TurAdi = "Kasa Virmanı"
        End Select

        ' Defaults: the reference id falls back to the account id, the place type to Tur and the
        ' place id to the new id; nonzero caller values are kept.
        If V04_RefId = 0 Then V04_RefId = V01_Cari_Id
        If V09_YerTur = 0 Then V09_YerTur = Tur
        If V10_YerId = 0 Then V10_YerId = ISLEM_ID

        SQL_TEXT = ""
        ' Text values pass through TIRNAK_TEM inside N'...', and numbers are appended as converted
        ' strings. The 27 values below follow this column order, so a_dtut takes V13_Dovtut before
        ' a_dkur takes V12_Dovkur.
        SQL_TEXT = "INSERT INTO " & KUL.tper & "nakitgc ( a_tur, a_id, a_gc, a_kasa_id, a_islemno, a_belgeno, a_ref_id, a_tarih, a_vtarih, a_ack, a_mebla, "
        SQL_TEXT &= " a_yer, a_yertur, a_yerid, a_did, a_dtut, a_dkur, a_masmer, a_masyer, a_sube_id, a_var_id, a_cuser, a_cdate, a_ctime, a_muser, a_mdate, a_mtime )"
        SQL_TEXT &= " Values ( "
        SQL_TEXT = SQL_TEXT & " " & (Tur) & " , "
        SQL_TEXT = SQL_TEXT & " " & (ISLEM_ID) & ", "
        SQL_TEXT = SQL_TEXT & " N'" & (G_C) & "' , "
        SQL_TEXT = SQL_TEXT & " " & (V01_Kasa_Id) & " , "
        SQL_TEXT = SQL_TEXT & " N'" & (TIRNAK_TEM(V02_IslemNosu)) & "' , "
        SQL_TEXT = SQL_TEXT & " N'" & (TIRNAK_TEM(V03_BelgeNosu)) & "' , "
        SQL_TEXT = SQL_TEXT & "  " & (V04_RefId) & " , "
        SQL_TEXT = SQL_TEXT & " N'" & (TTAR.TR2UK(V05_Tarihi)) & "' , "
        SQL_TEXT = SQL_TEXT & " N'" & (TTAR.TR2UK(V05_VadeTarihi)) & "' , "
        SQL_TEXT = SQL_TEXT & " N'" & (TIRNAK_TEM(V06_Aciklama)) & "', "
        SQL_TEXT = SQL_TEXT & " " & (V07_Tutar) & " , "
        SQL_TEXT = SQL_TEXT & " N'" & (TIRNAK_TEM(V08_IslemYeri)) & "' , "
        SQL_TEXT = SQL_TEXT & " " & (V09_YerTur) & " , "
        SQL_TEXT = SQL_TEXT & " " & (V10_YerId) & " , "
        SQL_TEXT = SQL_TEXT & " " & (V11_Dovid) & " , "
        SQL_TEXT = SQL_TEXT & " " & (V13_Dovtut) & " , "
        SQL_TEXT = SQL_TEXT & " " & (V12_Dovkur) & "  , "
        SQL_TEXT = SQL_TEXT & " " & (V14_MasMer) & " , "
        SQL_TEXT = SQL_TEXT & " " & (V14_MasYer) & " , "

        If V15_SubeId = 0 Then
            SQL_TEXT &= "  Null , "
        Else
            SQL_TEXT = SQL_TEXT & "  " & (V15_SubeId) & " , "
        End If

        If V16_VardiyaId = 0 Then
            SQL_TEXT &= "  Null , "
        Else
            SQL_TEXT = SQL_TEXT & "  " & (V16_VardiyaId) & " , "
        End If

        ' Creator and modifier columns both get KUL.KOD and the current date and time, so a new
        ' row starts with matching created and modified stamps.
        SQL_TEXT = SQL_TEXT & " N'" & (KUL.KOD) & "' , "
        SQL_TEXT = SQL_TEXT & " N'" & (TTAR.TR2UK(Date.Now.ToShortDateString)).ToString & "' , "
        SQL_TEXT = SQL_TEXT & " N'" & (Date.Now.ToShortTimeString) & "' , "
        SQL_TEXT = SQL_TEXT & " N'" & (KUL.KOD) & "' , "
        SQL_TEXT = SQL_TEXT & " N'" & (TTAR.TR2UK(Date.Now.ToShortDateString)).ToString & "' , "
        SQL_TEXT = SQL_TEXT & " N'" & (Date.Now.ToShortTimeString) & "' "
        SQL_TEXT &= " ) "

        ' The TERS_ISLEM entry is written only after the insert succeeds. Its place id and type
        ' are the new id and Tur, the same pair that Dekont_Duzelt and Dekont_Sil later pass to
        ' ISLEM_SIL.
        If SQL_KOS(SQL_TEXT, False) = True Then
            Dim TERS As New TERS_ISLEM
            TERS.T03_T_ID = V01_Cari_Id
            TERS.T04_ISLEM_NO = V02_IslemNosu
            TERS.T05_BELGE_NO = V03_BelgeNosu
            TERS.T06_REF_ID = V04_RefId
            TERS.T07_TARIH = V05_Tarihi
            TERS.T18_SUBE_ID = V15_SubeId
            ' When the trimmed description is empty, one is built from the date, the translated "
            ' Tarihli " text, the operation number, the translated " İşlem Nolu " text and the
            ' type name, such as date + " Tarihli " + "TA57" + " İşlem Nolu " + "Kasa Tahsilatı".
            If Trim(TIRNAK_TEM(V06_Aciklama)) = "" Then
                TERS.T08_ACK = V05_Tarihi & Sozlukde_Bul(" Tarihli ", L_LISAN) & V02_IslemNosu & Sozlukde_Bul(" İşlem Nolu ", L_LISAN) & V00_TurAdi
            Else
                TERS.T08_ACK = TIRNAK_TEM(V06_Aciklama)
            End If
            TERS.T09_MEBLA = V07_Tutar
            TERS.T10_YER = V08_IslemYeri
            TERS.T11_YER_ID = ISLEM_ID
            TERS.T12_YER_TUR = Tur
            TERS.T15_D_ID = V11_Dovid
            TERS.T16_D_TUT = V13_Dovtut
            TERS.T17_D_KUR = V12_Dovkur
            ' The balance calls run only when EKLE succeeds, and the method returns 0 if either
            ' the insert or EKLE fails.
            If TERS.EKLE(Tur) = True Then

                ' Types 29 and 114 pass "B+" for the cash box and 30 and 115 pass "A+"; 29 and 30
                ' also update the account with the other letter. Dekont_Duzelt and Dekont_Sil undo
                ' these with the same letters and "-".
                Select Case Tur
                    Case 29
                        BG.kasa_guncelle(V01_Kasa_Id, V07_Tutar, "B+")
                        BG.cari_guncelle(V01_Cari_Id, V07_Tutar, "A+")
                    Case 30
                        BG.kasa_guncelle(V01_Kasa_Id, V07_Tutar, "A+")
                        BG.cari_guncelle(V01_Cari_Id, V07_Tutar, "B+")
                    Case 114
                        BG.kasa_guncelle(V01_Kasa_Id, V07_Tutar, "B+")
                    Case 115
                        BG.kasa_guncelle(V01_Kasa_Id, V07_Tutar, "A+")
                    Case 72
                    Case Else
                End Select

                Return ISLEM_ID
            End If
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Loads the row matching type and id into the fields and returns True. When no row exists it
    ''' returns False with no message and leaves every field unchanged; only row 0 is read.
    ''' </summary>
    Function Dekont_Bul(ByVal Tur As Int64, ByVal Id As Int64) As Boolean

        Dim SQL_TEXT As String = ""
        Dim ISLEM_TABLO As New DataTable

        SQL_TEXT = "SELECT a_tur, a_id, a_gc, a_kasa_id, a_cari_id, a_banka_id, a_personel_id, a_islemno, a_belgeno, a_ref_id, a_tarih, a_ack, a_mebla, a_odenen, a_yer, a_yerid, a_yertur, "
        SQL_TEXT &= " a_odyer, a_odid, a_cuser, a_cdate, a_ctime, a_muser, a_mdate, a_mtime, a_bloke, a_did, a_dtut, a_dkur, mf_tur, mf_id, a_vtarih, a_ttarih a_tip, a_cka, a_ckasa_id,"
        SQL_TEXT &= " a_masmer, a_masyer, a_tektal, a_taksay, a_sube_id, a_var_id"

        SQL_TEXT = SQL_TEXT & " FROM " & KUL.tper & "nakitgc"
        SQL_TEXT &= " WHERE a_tur = " & Tur & " and a_id = " & Id & ""

        ISLEM_TABLO = SQL_TABLO(SQL_TEXT, "T", False, False, False)              ' Tablodaki verileri oku.

        If ISLEM_TABLO.Rows.Count = 0 Then
            Return False
        Else
            V00_id = Id
            V00_tur = Tur
            ' The type name comes from the maxid table by type id, not from the fixed names used
            ' by the writing routines.
            V00_TurAdi = VT_BILGI(KUL.tper & "maxid", "a_id", "a_adi", Tur)
            ' V01_Cari_Id and V04_RefId are both read from a_ref_id.
            V01_Cari_Id = NULN(ISLEM_TABLO, 0, "a_ref_id")
            V01_Kasa_Id = NULN(ISLEM_TABLO, 0, "a_kasa_id")
            V02_IslemNosu = NULA(ISLEM_TABLO, 0, "a_islemno")
            V03_BelgeNosu = NULA(ISLEM_TABLO, 0, "a_belgeno")
            V04_RefId = NULN(ISLEM_TABLO, 0, "a_ref_id")
            V05_Tarihi = NULA(ISLEM_TABLO, 0, "a_tarih")
            V05_VadeTarihi = NULA(ISLEM_TABLO, 0, "a_vtarih")
            V06_Aciklama = NULA(ISLEM_TABLO, 0, "a_ack")
            V07_Tutar = NULD(ISLEM_TABLO, 0, "a_mebla")
            V08_IslemYeri = NULA(ISLEM_TABLO, 0, "a_yer")
            V09_YerTur = NULN(ISLEM_TABLO, 0, "a_yertur")
            V10_YerId = NULN(ISLEM_TABLO, 0, "a_yerid")
            V11_Dovid = NULN(ISLEM_TABLO, 0, "a_did")
            V12_Dovkur = NULD(ISLEM_TABLO, 0, "a_dkur")
            V13_Dovtut = NULD(ISLEM_TABLO, 0, "a_dtut")
            V14_MasMer = NULN(ISLEM_TABLO, 0, "a_masmer")
            V14_MasYer = NULN(ISLEM_TABLO, 0, "a_masyer")
            V15_SubeId = NULN(ISLEM_TABLO, 0, "a_sube_id")
            V16_VardiyaId = NULN(ISLEM_TABLO, 0, "a_var_id")
            Return True
        End If

    End Function

    ''' <summary>
    ''' Updates the stored row in place. Zero or empty fields are first filled from the stored row,
    ''' so a caller can set only the values that change. Values left by an earlier call on the same
    ''' instance count as new values. Returns True only when both the UPDATE and the new TERS_ISLEM
    ''' entry succeed.
    ''' </summary>
    Function Dekont_Duzelt(ByVal Tur As Int64, ByVal Id As Int64) As Boolean

        Select Case Tur
            Case 29, 30, 114, 115
            Case Else
                MKUTU("Hatalı İşlem Türü : " & Tur & " ", "T", "Hata")
                Return False
        End Select

        Dim SQL_TEXT As String = ""
        Dim ISLEM_TABLO As New DataTable

        SQL_TEXT = "SELECT a_tur, a_id, a_gc, a_kasa_id, a_cari_id, a_banka_id, a_personel_id, a_islemno, a_belgeno, a_ref_id, a_tarih, a_ack, a_mebla, a_odenen, a_yer, a_yerid, a_yertur, "
        SQL_TEXT &= " a_odyer, a_odid, a_cuser, a_cdate, a_ctime, a_muser, a_mdate, a_mtime, a_bloke, a_did, a_dtut, a_dkur, mf_tur, mf_id, a_vtarih, a_tip, a_cka, a_ckasa_id,"
        SQL_TEXT &= " a_masmer, a_masyer, a_tektal, a_taksay, a_sube_id, a_var_id"

        SQL_TEXT = SQL_TEXT & " FROM " & KUL.tper & "nakitgc"
        SQL_TEXT &= " WHERE a_tur = " & Tur & " and a_id = " & Id & ""

        ' The old row is read before the update because its a_kasa_id, a_ref_id and a_mebla are
        ' needed later to undo the old balance effects.
        ISLEM_TABLO = SQL_TABLO(SQL_TEXT, "T", False, False, False)              ' Tablodaki verileri oku.

        If ISLEM_TABLO.Rows.Count = 0 Then
            MKUTU("Düzeltilecek Dekont Kaydı Bulunamadı.", "T", "Uyarı")
            Return False
        End If

        ' These fixed names replace any name loaded by Dekont_Bul and feed the generated
        ' description.
        Select Case Tur
            Case 29
                V00_TurAdi = "Kasa Tahsilatı"
            Case 30
                V00_TurAdi = "Kasa Tediyesi"
            Case 114
                V00_TurAdi = "Kasa Nakit Girişi"
            Case 115
                V00_TurAdi = "Kasa Nakit Çıkışı"
            Case 72
                V00_TurAdi = "Kasa Virmanı"
        End Select

        ' Each field keeps a nonzero or nonempty caller value and only zero or empty ones take the
        ' stored value, so this routine cannot set a field to 0 or empty.
        If V01_Kasa_Id = 0 Then
            V01_Kasa_Id = NULN(ISLEM_TABLO, 0, "a_kasa_id")
        End If
        If V01_Cari_Id = 0 Then
            V01_Cari_Id = NULN(ISLEM_TABLO, 0, "a_ref_id")
        End If
        If V08_IslemYeri = "" Then
            V08_IslemYeri = NULA(ISLEM_TABLO, 0, "a_yer")
        End If
        If V09_YerTur = 0 Then
            V09_YerTur = NULN(ISLEM_TABLO, 0, "a_yertur")
        End If
        If V10_YerId = 0 Then
            V10_YerId = NULN(ISLEM_TABLO, 0, "a_yerid")
        End If
        If V05_Tarihi = "" Then
            V05_Tarihi = NULA(ISLEM_TABLO, 0, "a_tarih")
        End If
        If V05_VadeTarihi = "" Then
            V05_VadeTarihi = NULA(ISLEM_TABLO, 0, "a_vtarih")
        End If
        If V05_VadeTarihi = "" Then V05_VadeTarihi = V05_Tarihi
        If V02_IslemNosu = "" Then
            V02_IslemNosu = NULA(ISLEM_TABLO, 0, "a_islemno")
        End If
        If V03_BelgeNosu = "" Then
            V03_BelgeNosu = NULA(ISLEM_TABLO, 0, "a_belgeno")
        End If
        If V06_Aciklama = "" Then
            V06_Aciklama = NULA(ISLEM_TABLO, 0, "a_ack")
        End If

        If V11_Dovid = 0 Then
            V11_Dovid = NULN(ISLEM_TABLO, 0, "a_did")
        End If
        If V12_Dovkur = 0 Then
            V12_Dovkur = NULD(ISLEM_TABLO, 0, "a_dkur")
        End If
        ' A rate of 1 counts as no currency and clears V11_Dovid. For example, a stored rate of 0
        ' becomes 1, the currency id becomes 0, and an amount of 200 gives V13_Dovtut 200; a rate
        ' of 25 on 500 gives 20.
        If V12_Dovkur = 0 Then V12_Dovkur = 1
        If V12_Dovkur = 1 Then V11_Dovid = 0
        If V07_Tutar = 0 Then
            V07_Tutar = NULD(ISLEM_TABLO, 0, "a_mebla")
        End If
        V13_Dovtut = V07_Tutar / V12_Dovkur

        If V04_RefId = 0 Then V04_RefId = V01_Cari_Id

        SQL_TEXT = ""
        SQL_TEXT = "UPDATE " & KUL.tper & "nakitgc "
        SQL_TEXT &= " SET  "
        SQL_TEXT = SQL_TEXT & " a_kasa_id = " & (V01_Kasa_Id) & " , "
        SQL_TEXT = SQL_TEXT & " a_islemno = N'" & (TIRNAK_TEM(V02_IslemNosu)) & "', "
        SQL_TEXT = SQL_TEXT & " a_belgeno = N'" & (TIRNAK_TEM(V03_BelgeNosu)) & "', "
        SQL_TEXT = SQL_TEXT & " a_ref_id  =  " & (V04_RefId) & " , "
        SQL_TEXT = SQL_TEXT & " a_tarih   = N'" & (TTAR.TR2UK(V05_Tarihi)) & "' , "
        SQL_TEXT = SQL_TEXT & " a_ack     = N'" & (TIRNAK_TEM(V06_Aciklama)) & "' , "
        SQL_TEXT = SQL_TEXT & " a_mebla   = " & (V07_Tutar) & " , "
        SQL_TEXT = SQL_TEXT & " a_yer     = '" & (TIRNAK_TEM(V08_IslemYeri)) & "' , "
        SQL_TEXT = SQL_TEXT & " a_yertur  = " & (V09_YerTur) & " , "
        SQL_TEXT = SQL_TEXT & " a_yerid   = " & (V10_YerId) & " , "
        SQL_TEXT = SQL_TEXT & " a_did     = " & (V11_Dovid) & " , "
        SQL_TEXT = SQL_TEXT & " a_dtut    = " & (V13_Dovtut) & "  , "
        SQL_TEXT = SQL_TEXT & " a_dkur    = " & (V12_Dovkur) & " , "
        ' The V14 fields are not filled from the stored row, so zero values overwrite what is
        ' stored.
        SQL_TEXT = SQL_TEXT & " a_masmer  = " & (V14_MasMer) & " , "
        SQL_TEXT = SQL_TEXT & " a_masyer  = " & (V14_MasYer) & " , "

        If V15_SubeId = 0 Then
            SQL_TEXT &= "  a_sube_id = Null , "
        Else
            SQL_TEXT = SQL_TEXT & "  a_sube_id = " & (V15_SubeId) & " , "
        End If

        ' Only the modifier and due-date columns are stamped; the creator columns and a_var_id
        ' keep their stored values.
        SQL_TEXT = SQL_TEXT & " a_muser    =  " & (Val(KUL.KOD)) & " , "
        SQL_TEXT = SQL_TEXT & " a_mdate    = N'" & (TTAR.TR2UK(Date.Now.ToShortDateString)).ToString & "' , "
        SQL_TEXT = SQL_TEXT & " a_mtime    = N'" & (Date.Now.ToShortTimeString) & "' ,"
        SQL_TEXT = SQL_TEXT & " a_vtarih   = N'" & (TTAR.TR2UK(V05_VadeTarihi)).ToString & "' "
        SQL_TEXT &= " WHERE a_tur = " & Tur & " and a_id = " & Id & ""

        ' After the update, the old TERS_ISLEM entry for (Tur, Id) is removed. Only if that
        ' removal succeeds is the old account effect reversed, using the stored ref id and amount
        ' with "A-" for 29 and "B-" for 30.
        If SQL_KOS(SQL_TEXT) = True Then
            Dim TERS As New TERS_ISLEM


            If TERS.ISLEM_SIL(Tur, Id) = True Then

                Select Case Tur
                    Case 29
                        BG.cari_guncelle(NULN(ISLEM_TABLO, 0, "a_ref_id"), NULD(ISLEM_TABLO, 0, "a_mebla"), "A-")
                    Case 30
                        BG.cari_guncelle(NULN(ISLEM_TABLO, 0, "a_ref_id"), NULD(ISLEM_TABLO, 0, "a_mebla"), "B-")
                    Case 114
                    Case 115
                    Case 72
                    Case Else
                End Select

            End If

            ' A new entry is built from the merged fields as in Dekont_Ekle, with the existing Id
            ' as its place id.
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

            ' The cash balances change only after the new entry is added: the stored amount is
            ' taken from the stored box, then the new amount is applied to the current box and
            ' account. For example, a type-29 record moving from 100 in box 1 to 150 in box 2
            ' passes (1, 100, "B-") then (2, 150, "B+").
            If TERS.EKLE(Tur) = True Then

                Select Case Tur
                    Case 29
                        BG.kasa_guncelle(NULN(ISLEM_TABLO, 0, "a_kasa_id"), NULD(ISLEM_TABLO, 0, "a_mebla"), "B-")
                        BG.kasa_guncelle(V01_Kasa_Id, V07_Tutar, "B+")
                        BG.cari_guncelle(V01_Cari_Id, V07_Tutar, "A+")
                    Case 30
                        BG.kasa_guncelle(NULN(ISLEM_TABLO, 0, "a_kasa_id"), NULD(ISLEM_TABLO, 0, "a_mebla"), "A-")
                        BG.kasa_guncelle(V01_Kasa_Id, V07_Tutar, "A+")
                        BG.cari_guncelle(V01_Cari_Id, V07_Tutar, "B+")
                    Case 114
                        BG.kasa_guncelle(NULN(ISLEM_TABLO, 0, "a_kasa_id"), NULD(ISLEM_TABLO, 0, "a_mebla"), "B-")
                        BG.kasa_guncelle(V01_Kasa_Id, V07_Tutar, "B+")
                    Case 115
                        BG.kasa_guncelle(NULN(ISLEM_TABLO, 0, "a_kasa_id"), NULD(ISLEM_TABLO, 0, "a_mebla"), "A-")
                        BG.kasa_guncelle(V01_Kasa_Id, V07_Tutar, "A+")
                    Case 72
                    Case Else
                End Select

                Return True

            End If

        End If
        Return False

    End Function

    ''' <summary>
    ''' Deletes the row for the given type and id and reverses its effects. Returns True once the
    ''' DELETE succeeds, whether or not the TERS_ISLEM entry is removed.
    ''' </summary>
    Function Dekont_Sil(ByVal Tur As Int64, ByVal Id As Int64) As Boolean

        Select Case Tur
            Case 29, 30, 114, 115
            Case Else
                MKUTU("Hatalı İşlem Türü : " & Tur & " ", "T", "Hata")
                Return False
        End Select

        Dim SQL_TEXT As String = ""
        Dim ISLEM_TABLO As New DataTable

        SQL_TEXT = "SELECT a_tur, a_id, a_gc, a_kasa_id, a_cari_id, a_banka_id, a_personel_id, a_islemno, a_belgeno, a_ref_id, a_tarih, a_ack, a_mebla, a_odenen, a_yer, a_yerid, a_yertur, "
        SQL_TEXT &= " a_odyer, a_odid, a_cuser, a_cdate, a_ctime, a_muser, a_mdate, a_mtime, a_bloke, a_did, a_dtut, a_dkur, mf_tur, mf_id, a_vtarih, a_tip, a_cka, a_ckasa_id,"
        SQL_TEXT &= " a_masmer, a_masyer, a_tektal, a_taksay, a_sube_id, a_var_id"

        SQL_TEXT = SQL_TEXT & " FROM " & KUL.tper & "nakitgc"
        SQL_TEXT &= " WHERE a_tur = " & Tur & " and a_id = " & Id & ""

        ' The row is read first because its cash box, reference id and amount are gone after the
        ' delete but are needed for the reversal calls.
        ISLEM_TABLO = SQL_TABLO(SQL_TEXT, "T", False, False, False)              ' Tablodaki verileri oku.

        If ISLEM_TABLO.Rows.Count = 0 Then
            MKUTU("Silinecek Dekont Kaydı Bulunamadı.", "T", "Uyarı")
            Return False
        End If

        SQL_TEXT = ""
        SQL_TEXT = "DELETE "

        SQL_TEXT = SQL_TEXT & " FROM " & KUL.tper & "nakitgc"
        SQL_TEXT &= " WHERE a_tur = " & Tur & " and a_id = " & Id & ""

        If SQL_KOS(SQL_TEXT, False) = True Then

            ' The cash box reversal uses the stored values, with "B-" for 29 and 114 and "A-" for
            ' 30 and 115, matching Dekont_Ekle's "+" codes. It runs before ISLEM_SIL and does not
            ' depend on it.
            Select Case Tur
                Case 29
                    BG.kasa_guncelle(NULN(ISLEM_TABLO, 0, "a_kasa_id"), NULD(ISLEM_TABLO, 0, "a_mebla"), "B-")
                Case 30
                    BG.kasa_guncelle(NULN(ISLEM_TABLO, 0, "a_kasa_id"), NULD(ISLEM_TABLO, 0, "a_mebla"), "A-")
                Case 114
                    BG.kasa_guncelle(NULN(ISLEM_TABLO, 0, "a_kasa_id"), NULD(ISLEM_TABLO, 0, "a_mebla"), "B-")
                Case 115
                    BG.kasa_guncelle(NULN(ISLEM_TABLO, 0, "a_kasa_id"), NULD(ISLEM_TABLO, 0, "a_mebla"), "A-")
                Case 72
                Case Else
            End Select

            Dim TERS As New TERS_ISLEM
            ' The account reversal for 29 and 30 runs only when the TERS_ISLEM entry is removed.
            If TERS.ISLEM_SIL(Tur, Id) = True Then

                Select Case Tur
                    Case 29
                        BG.cari_guncelle(NULN(ISLEM_TABLO, 0, "a_ref_id"), NULD(ISLEM_TABLO, 0, "a_mebla"), "A-")
                    Case 30
                        BG.cari_guncelle(NULN(ISLEM_TABLO, 0, "a_ref_id"), NULD(ISLEM_TABLO, 0, "a_mebla"), "B-")
                    Case 114
                    Case 115
                    Case 72
                    Case Else
                End Select

            End If

            Return True

        End If
        Return False

    End Function

End Class
