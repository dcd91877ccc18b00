''' <summary>
''' Records and removes cash-box receipt slips (type 29, direction "G") and payment slips (type 30,
''' direction "C") in the nakitgc table named by the KUL.tper prefix, and keeps current-account and
''' cash-box balances in step through bg. Callers fill the shared VERI object before calling any of
''' the four methods, which read their inputs only from it. Adding inserts one nakitgc row, then a
''' second record through TERS_ISLEM.EKLE, and only after both succeed applies balance changes.
''' Deleting finds the cash row by its source fields, then the account row that points back at it,
''' deletes both and reverses the balances with the "-" forms of the letters used when adding.
''' </summary>
Public Class Kasa_Dekont
    ''' <summary>
    ''' Shared input for every method here. It is created once with the object, so values left from
    ''' one call stay for the next unless the caller sets them again or calls Temizle.
    ''' </summary>
    Public VERI As New BILGI

    ''' <summary>
    ''' Reversal works as a chain of two lookups: the cash row is found by cash box plus the source
    ''' type and id in VERI, and its own type and id then locate the matching account row.
    ''' </summary>
    Sub SIL_Kasa_Tahsilat_Fisi(ByVal YER As String)
        Dim SQL As String = ""
        Dim RCP1 = New DataTable
        Dim RCP2 = New DataTable

        Dim t12_tur As Long = 0
        Dim t12_gc As String = ""

        t12_tur = 29
        t12_gc = "G"

        Dim t01_tur As Long = 0
        Dim t01_id As Long = 0
        Dim t02_tur As Long = 0
        Dim t02_id As Long = 0

        SQL = ""
        SQL = "select a_kasa_id, a_tur, a_id"
        SQL = SQL & " from " & KUL.tper & "nakitgc"
        SQL = SQL & " where a_kasa_id = " & VERI.K04_a_kasa_id & " and a_yertur = " & VERI.K17_a_yertur & " and a_yerid = " & VERI.K16_a_yerid & ""
        ' Row 0 of the result supplies the type and id that key the second lookup and the later
        ' DELETE of the cash row.
        RCP1 = SQL_TABLO(SQL, "T", False, False, False)
        t01_tur = NULN(RCP1, 0, "a_tur")
        t01_id = NULN(RCP1, 0, "a_id")

        SQL = ""
        SQL = "select a_cari_id, a_tur, a_id"
        SQL = SQL & " from " & KUL.tper & "nakitgc"
        ' The account row is matched by its source fields equal to the cash row's type and id. For
        ' example, a cash row with a_tur 29 and a_id 15 leads to the account row with a_yertur 29
        ' and a_yerid 15 for the same cari.
        SQL = SQL & " where a_cari_id = " & VERI.K05_a_cari_id & " and a_yertur = " & t01_tur & " and a_yerid = " & t01_id & ""
        RCP2 = SQL_TABLO(SQL, "T", False, False, False)
        t02_tur = NULN(RCP2, 0, "a_tur")
        t02_id = NULN(RCP2, 0, "a_id")

        '----------------------------------------------------------------------
        'BAKIYELERI GUNCELLE
        '----------------------------------------------------------------------
        ' Balances are reversed only after both rows were found and both deletes succeed. "A-"
        ' and "B-" undo the "A+" and "B+" applied when a receipt is added.
        '----------------------------------------------------------------------

        'NAKIT-GC SILINIYOR
        SQL = ""
        SQL = "DELETE "
        SQL = SQL & " FROM " & KUL.tper & "nakitgc "
        SQL = SQL + " WHERE a_cari_id = " & VERI.K05_a_cari_id & " and a_tur=" & t02_tur & " AND a_id=" & t02_id & ";"
        ' AndAlso stops at the first false test, so the DELETE is only sent when both lookups
        ' returned rows. The account row goes first; the cash row DELETE and the balance reversal
        ' only run once that DELETE reports success.
        If RCP1.Rows.Count > 0 AndAlso RCP2.Rows.Count > 0 AndAlso SQL_KOS(SQL) = True Then

            SQL = ""
            SQL = "DELETE "
            SQL = SQL & " FROM " & KUL.tper & "nakitgc "
            SQL = SQL + " WHERE  a_kasa_id = " & VERI.K04_a_kasa_id & " and a_tur=" & t01_tur & " AND a_id=" & t01_id & ";"
            If SQL_KOS(SQL) = True Then
                bg.cari_guncelle(VERI.K05_a_cari_id, VERI.K13_a_mebla, "A-")  'mebla = 100 burası eksilen 3 ise , ekleyilen 1 
                bg.kasa_guncelle(VERI.K04_a_kasa_id, VERI.K13_a_mebla, "B-")  'mebla = 100 burası eksilen 3 ise , ekleyilen 1 
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same chain as the receipt delete, for payment slips. The balance letters are swapped
    ''' relative to the receipt delete, so the account gets "B-" and the cash box "A-", matching the
    ''' "B+" and "A+" applied by EKLE_Kasa_Tediye_Fisi.
    ''' </summary>
    Sub SIL_Kasa_Tediye_Fisi(ByVal YER As String)
        Dim SQL As String = ""
        Dim RCP1 = New DataTable
        Dim RCP2 = New DataTable

        Dim t12_tur As Long = 0
        Dim t12_gc As String = 0

        t12_tur = 30
        t12_gc = "C"

        Dim t01_tur As Long = 0
        Dim t01_id As Long = 0
        Dim t02_tur As Long = 0
        Dim t02_id As Long = 0

        SQL = ""
        SQL = "select a_kasa_id, a_tur, a_id"
        SQL = SQL & " from " & KUL.tper & "nakitgc"
        SQL = SQL & " where a_kasa_id = " & VERI.K04_a_kasa_id & " and a_yertur = " & VERI.K17_a_yertur & " and a_yerid = " & VERI.K16_a_yerid & ""
        RCP1 = SQL_TABLO(SQL, "T", False, False, False)
        t01_tur = NULN(RCP1, 0, "a_tur")
        t01_id = NULN(RCP1, 0, "a_id")

        SQL = ""
        SQL = "select a_cari_id, a_tur, a_id"
        SQL = SQL & " from " & KUL.tper & "nakitgc"
        SQL = SQL & " where a_cari_id = " & VERI.K05_a_cari_id & " and a_yertur = " & t01_tur & " and a_yerid = " & t01_id & ""
        RCP2 = SQL_TABLO(SQL, "T", False, False, False)
        t02_tur = NULN(RCP2, 0, "a_tur")
        t02_id = NULN(RCP2, 0, "a_id")



        '----------------------------------------------------------------------
        'BAKIYELERI GUNCELLE
        '----------------------------------------------------------------------
        ' Balances are reversed only after both rows were found and both deletes succeed. Cash is
        ' reduced with "A-" here, the opposite of the receipt delete. The letters must stay paired
        ' with EKLE_Kasa_Tediye_Fisi.
        '----------------------------------------------------------------------

        'NAKIT-GC SILINIYOR
        SQL = ""
        SQL = "DELETE "
        SQL = SQL & " FROM " & KUL.tper & "nakitgc "
        SQL = SQL + " WHERE a_cari_id = " & VERI.K05_a_cari_id & " and a_tur=" & t02_tur & " AND a_id=" & t02_id & ";"
        If RCP1.Rows.Count > 0 AndAlso RCP2.Rows.Count > 0 AndAlso SQL_KOS(SQL) = True Then

            SQL = ""
            SQL = "DELETE "
            SQL = SQL & " FROM " & KUL.tper & "nakitgc "
            SQL = SQL + " WHERE a_kasa_id = " & VERI.K04_a_kasa_id & " and a_tur=" & t01_tur & " AND a_id=" & t01_id & ";"
            If SQL_KOS(SQL) = True Then
                bg.cari_guncelle(VERI.K05_a_cari_id, VERI.K13_a_mebla, "B-")  'mebla = 100 burası eksilen 3 ise , ekleyilen 1 
                bg.kasa_guncelle(VERI.K04_a_kasa_id, VERI.K13_a_mebla, "A-")  'mebla = 100 burası eksilen 3 ise , ekleyilen 1 
            End If
        End If

    End Sub

    ''' <summary>
    ''' Writes a receipt slip of type 29. YER chooses the source stored on the TERS_ISLEM record.
    ''' With "CARI" it points at the new cash slip, and with "FATURA" it copies the source fields
    ''' from VERI. Any other value leaves those three fields as TERS_ISLEM's defaults.
    ''' </summary>
    Sub EKLE_Kasa_Tahsilat_Fisi(ByVal YER As String)
        Dim SQL As String = ""
        Dim fis_no As Long = 0
        Dim fis_nos As String = ""
        Dim t12_tur As Long = 0
        Dim t12_gc As String = ""

        t12_tur = 29
        t12_gc = "G"

        '-----------------------------------------------------------------------
        ' FIS NO NUMARASI VEREN
        '-----------------------------------------------------------------------
        fis_no = TSAY.MAX_FIS_KASA(t12_tur, 1)
        ' Str puts a leading space before a non-negative number, and Trim removes it before the
        ' length is measured for padding.
        fis_nos = Trim(Str(fis_no))
        ' Left-pads the slip number with zeros to ten characters, so 123 becomes "0000000123". A
        ' number that already has ten or more digits is kept as it is. The same text is used for
        ' both a_islemno and a_belgeno.
        If fis_nos.Length < 10 Then fis_nos = New String("0", 10 - fis_nos.Length) & fis_nos
        '-----------------------------------------------------------------------

        'CARI 
        SQL = ""
        ' INSERT ... SELECT with only literal columns adds exactly one row. The column order in
        ' the list must match the order of the SELECT items that follow.
        SQL = SQL & "INSERT INTO " & KUL.tper & "nakitgc ( a_tur, a_id, a_gc, a_kasa_id, a_islemno, a_belgeno, a_ref_id, a_tarih, a_ack, a_mebla, a_yer, a_yertur, a_yerid, a_did, a_dtut, a_dkur, a_sube_id, a_cuser, a_cdate, a_ctime, a_muser, a_mdate, a_mtime )"

        SQL = SQL & " SELECT "
        SQL = SQL & " " & t12_tur & " AS a_tur, "
        SQL = SQL & " " & fis_no & " AS a_id, "
        SQL = SQL & " N'" & t12_gc & "' AS a_gc, "
        SQL = SQL & " " & VERI.K04_a_kasa_id & " AS a_kasa_id, "
        SQL = SQL & " N'" & fis_nos & "' AS a_islemno, "
        SQL = SQL & " N'" & fis_nos & "' AS a_belgeno, "
        SQL = SQL & "  " & VERI.K05_a_cari_id & "  AS a_ref_id, "
        ' Text values go into N'' literals. Replace doubles any single quote so that an apostrophe
        ' in the date, place or user code does not end the literal early.
        SQL = SQL & " N'" & Replace(TTAR.TR2UK(VERI.K11_a_tarih).ToString, "'", "''") & "' AS a_tarih, "
        SQL = SQL & " N'" & TIRNAK_TEM(VERI.K12_a_ack) & "' AS a_ack, "
        SQL = SQL & " " & Val(V_SIL(VERI.K13_a_mebla)) & " AS a_mebla, "
        SQL = SQL & " N'" & Replace(VERI.K15_a_yer, "'", "''") & "' AS a_yer, "
        SQL = SQL & " " & VERI.K17_a_yertur & " AS a_yertur, "
        SQL = SQL & " " & VERI.K16_a_yerid & " AS a_yerid, "
        SQL = SQL & " " & VERI.K15_D_ID & " AS a_did, "
        SQL = SQL & " " & VERI.K16_D_TUT & " AS a_dtut, "
        SQL = SQL & " " & VERI.K17_D_KUR & " AS a_dkur, "
        ' A zero branch id is written as NULL, not 0. Any other value is written as a number.
        If VERI.K18_a_sube_id = 0 Then
            SQL = SQL & "  Null As a_sube_id, "
        Else
            SQL = SQL & "  " & VERI.K18_a_sube_id & " as a_sube_id, "
        End If
        SQL = SQL & " N'" & Replace(KUL.KOD, "'", "''") & "' AS a_cuser, "
        ' On a new row, both the creation stamps and the modification stamps get the same current
        ' user, date and time.
        SQL = SQL & " N'" & TTAR.TR2UK(Date.Now.ToShortDateString).ToString & "' AS a_cdate, "
        SQL = SQL & " N'" & Date.Now.ToShortTimeString & "' AS a_ctime, "
        SQL = SQL & " N'" & Replace(KUL.KOD, "'", "''") & "' AS a_muser, "
        SQL = SQL & " N'" & TTAR.TR2UK(Date.Now.ToShortDateString).ToString & "' AS a_mdate, "
        SQL = SQL & " N'" & Date.Now.ToShortTimeString & "' AS a_mtime;"
        ' The TERS_ISLEM record is built only when the nakitgc insert reports success. Otherwise
        ' the method ends with no second record and no balance change.
        If SQL_KOS(SQL, False) = True Then
            Dim ti As New TERS_ISLEM
            ti.T03_T_ID = VERI.K05_a_cari_id
            ti.T04_ISLEM_NO = fis_nos
            ti.T05_BELGE_NO = fis_nos
            ti.T06_REF_ID = VERI.K05_a_cari_id
            ti.T07_TARIH = VERI.K11_a_tarih
            ti.T08_ACK = TIRNAK_TEM(VERI.K12_a_ack)
            ti.T09_MEBLA = Val(V_SIL(Trim(Str(VERI.K13_a_mebla))))
            ti.T18_SUBE_ID = VERI.K18_a_sube_id
            ' The two YER checks are separate Ifs, but "CARI" and "FATURA" cannot both match. The
            ' cash-box slip number and type set here are what SIL_Kasa_Tahsilat_Fisi later follows
            ' to find the account row.
            If YER = "CARI" Then
                ti.T10_YER = "KASA"
                ti.T12_YER_TUR = t12_tur
                ti.T11_YER_ID = fis_no
            End If
            If YER = "FATURA" Then
                ti.T10_YER = VERI.K15_a_yer
                ti.T12_YER_TUR = VERI.K17_a_yertur
                ti.T11_YER_ID = VERI.K16_a_yerid
            End If
            ti.T15_D_ID = VERI.K15_D_ID
            ti.T16_D_TUT = VERI.K16_D_TUT
            ti.T17_D_KUR = VERI.K17_D_KUR
            ' Balances change only when both inserts succeeded. For a receipt, the account gets
            ' "A+" and the cash box "B+"; SIL_Kasa_Tahsilat_Fisi undoes these with "A-" and "B-".
            If ti.EKLE(t12_tur) = True Then
                bg.cari_guncelle(VERI.K05_a_cari_id, Val(V_SIL(Trim(Str(VERI.K13_a_mebla)))), "A+")
                bg.kasa_guncelle(VERI.K04_a_kasa_id, Val(V_SIL(Trim(Str(VERI.K13_a_mebla)))), "B+")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Mirror of EKLE_Kasa_Tahsilat_Fisi for payment slips: type 30, direction "C", and the same
    ''' row layout, numbering and YER handling. Only the balance letters differ, and
    ''' SIL_Kasa_Tediye_Fisi depends on that pairing.
    ''' </summary>
    Sub EKLE_Kasa_Tediye_Fisi(ByVal YER As String)
        Dim SQL As String = ""
        Dim fis_no As Long = 0
        Dim fis_nos As String = ""
        Dim t12_tur As Long = 0
        Dim t12_gc As String = ""

        t12_tur = 30
        t12_gc = "C"

        '-----------------------------------------------------------------------
        ' FIS NO NUMARASI VEREN
        '-----------------------------------------------------------------------
        fis_no = TSAY.MAX_FIS_KASA(t12_tur, 1)
        fis_nos = Trim(Str(fis_no))
        If fis_nos.Length < 10 Then fis_nos = New String("0", 10 - fis_nos.Length) & fis_nos
        '-----------------------------------------------------------------------

        'CARI 
        SQL = ""
        SQL = SQL & "INSERT INTO " & KUL.tper & "nakitgc ( a_tur, a_id, a_gc, a_kasa_id, a_islemno, a_belgeno, a_ref_id, a_tarih, a_ack, a_mebla, a_yer, a_yertur, a_yerid, a_did, a_dtut, a_dkur, a_sube_id, a_cuser, a_cdate, a_ctime, a_muser, a_mdate, a_mtime )"
        SQL = SQL & " SELECT "
        SQL = SQL & " " & t12_tur & " AS a_tur, "
        SQL = SQL & " " & fis_no & " AS a_id, "
        SQL = SQL & " N'" & t12_gc & "' AS a_gc, "
        SQL = SQL & " " & VERI.K04_a_kasa_id & " AS a_kasa_id, "
        SQL = SQL & " N'" & fis_nos & "' AS a_islemno, "
        SQL = SQL & " N'" & fis_nos & "' AS a_belgeno, "
        SQL = SQL & "  " & VERI.K05_a_cari_id & "  AS a_ref_id, "
        SQL = SQL & " N'" & Replace(TTAR.TR2UK(VERI.K11_a_tarih).ToString, "'", "''") & "' AS a_tarih, "
        SQL = SQL & " N'" & TIRNAK_TEM(VERI.K12_a_ack) & "' AS a_ack, "
        SQL = SQL & " " & Val(V_SIL(VERI.K13_a_mebla)) & " AS a_mebla, "
        SQL = SQL & " N'" & Replace(VERI.K15_a_yer, "'", "''") & "' AS a_yer, "
        SQL = SQL & " " & VERI.K17_a_yertur & " AS a_yertur, "
        SQL = SQL & " " & VERI.K16_a_yerid & " AS a_yerid, "
        SQL = SQL & " " & VERI.K15_D_ID & " AS a_did, "
        SQL = SQL & " " & VERI.K16_D_TUT & " AS a_dtut, "
        SQL = SQL & " " & VERI.K17_D_KUR & " AS a_dkur, "
        If VERI.K18_a_sube_id = 0 Then
            SQL = SQL & "  Null As a_sube_id, "
        Else
            SQL = SQL & "  " & VERI.K18_a_sube_id & " as a_sube_id, "
        End If
        SQL = SQL & " N'" & Replace(KUL.KOD, "'", "''") & "' AS a_cuser, "
        SQL = SQL & " N'" & TTAR.TR2UK(Date.Now.ToShortDateString).ToString & "' AS a_cdate, "
        SQL = SQL & " N'" & Date.Now.ToShortTimeString & "' AS a_ctime, "
        SQL = SQL & " N'" & Replace(KUL.KOD, "'", "''") & "' AS a_muser, "
        SQL = SQL & " N'" & TTAR.TR2UK(Date.Now.ToShortDateString).ToString & "' AS a_mdate, "
        SQL = SQL & " N'" & Date.Now.ToShortTimeString & "' AS a_mtime;"
        ' As with receipts, a failed nakitgc insert skips both the TERS_ISLEM record and the
        ' balance updates.
        If SQL_KOS(SQL, False) = True Then
            Dim ti As New TERS_ISLEM
            ti.T03_T_ID = VERI.K05_a_cari_id
            ti.T04_ISLEM_NO = fis_nos
            ti.T05_BELGE_NO = fis_nos
            ti.T06_REF_ID = VERI.K05_a_cari_id
            ti.T07_TARIH = VERI.K11_a_tarih
            ti.T08_ACK = TIRNAK_TEM(VERI.K12_a_ack)
            ti.T09_MEBLA = Val(V_SIL(Trim(Str(VERI.K13_a_mebla))))
            ti.T18_SUBE_ID = VERI.K18_a_sube_id
            If YER = "CARI" Then
                ti.T10_YER = "KASA"
                ti.T12_YER_TUR = t12_tur
                ti.T11_YER_ID = fis_no
            End If
            If YER = "FATURA" Then
                ti.T10_YER = VERI.K15_a_yer
                ti.T12_YER_TUR = VERI.K17_a_yertur
                ti.T11_YER_ID = VERI.K16_a_yerid
            End If
            ti.T15_D_ID = VERI.K15_D_ID
            ti.T16_D_TUT = VERI.K16_D_TUT
            ti.T17_D_KUR = VERI.K17_D_KUR
            ' Letters are swapped relative to the receipt: the account gets "B+" and the cash box
            ' "A+". Changing them here means changing the "-" pair in SIL_Kasa_Tediye_Fisi as
            ' well.
            If ti.EKLE(t12_tur) = True Then
                bg.cari_guncelle(VERI.K05_a_cari_id, Val(V_SIL(Trim(Str(VERI.K13_a_mebla)))), "B+")
                bg.kasa_guncelle(VERI.K04_a_kasa_id, Val(V_SIL(Trim(Str(VERI.K13_a_mebla)))), "A+")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Plain public fields that carry one slip's data into Kasa_Dekont. K15, K16 and K17 each
    ''' prefix two different fields, so these fields must be referred to by their full names.
    ''' </summary>
    Public Class BILGI     'BU ALANDAKI VERILERU DISARIDAN OKUNABILIR YAPAR
        Public K01_a_tur As Long
        Public K02_a_id As Long
        Public K03_a_gc As String
        Public K04_a_kasa_id As Long
        Public K05_a_cari_id As Long
        Public K08_a_islemno As String
        Public K09_a_belgeno As String
        Public K10_a_ref_id As Long
        Public K11_a_tarih As String
        Public K12_a_ack As String
        Public K13_a_mebla As Double
        Public K15_a_yer As String
        Public K16_a_yerid As Long
        Public K17_a_yertur As Long
        Public K18_a_sube_id As Long
        Public K15_D_ID As Long
        Public K16_D_TUT As Double
        Public K17_D_KUR As Double
        ''' <summary>
        ''' Resets the slip fields to zero or empty text. K15_D_ID, K16_D_TUT and K17_D_KUR keep
        ''' their current values.
        ''' </summary>
        Public Sub Temizle()
            K01_a_tur = 0
            K02_a_id = 0
            K03_a_gc = ""
            K04_a_kasa_id = 0
            K05_a_cari_id = 0
            K08_a_islemno = ""
            K09_a_belgeno = ""
            K10_a_ref_id = 0
            K11_a_tarih = ""
            K12_a_ack = ""
            K13_a_mebla = 0
            K15_a_yer = ""
            K16_a_yerid = 0
            K17_a_yertur = 0
            ' The branch is reset to the numeric value of KUL.ID_SUBE, not to zero. A later insert
            ' therefore writes that branch instead of NULL unless the caller sets it to 0.
            K18_a_sube_id = Val(KUL.ID_SUBE)
        End Sub

    End Class
End Class
