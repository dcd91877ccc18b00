' Holds two query routines of X_Fatura and two nested data holders. TAKSITLI_MI and HIZ_MALIYET
' read the header's type, id and date from Fatura_Baslik, and each line's stock id from
' Fatura_Satirlari. Both reach the database only through bririrex helpers, and they build SQL text
' by concatenation using table prefixes from bririrex.KUL. Veri_Master holds header values and
' Veri_Detay holds line values, each as Friend fields wrapped by properties whose setters clip
' strings with Mid. Read-only properties expose values that code in the same assembly writes
' straight into the fields. Temizle resets a Veri_Master so one instance can be reused.
Partial Public Class X_Fatura

    ''' <summary>
    ''' Returns True when at least one takdet row belongs to the current header and has a nonzero
    ''' a_odenen, and False otherwise. For example, with header a_tur 3 and a_id 120, the WHERE
    ''' becomes "a_tur = 3 AND a_id = 120 AND a_odenen &lt;&gt; 0". Two matching rows give True and
    ''' none gives False. Fatura_Baslik must be set before the call.
    ''' </summary>
    Public Function TAKSITLI_MI() As Boolean
        Dim tablo As DataTable
        Dim sorgu As String = ""
        tablo = New DataTable
        sorgu = ""
        ' Ten columns are selected, but the method only tests the row count, so the column list
        ' has no effect on the result.
        sorgu = "SELECT a_tur, a_id, a_sira, a_tbtarih, a_tutar, a_pesinat, a_gun, a_ttarih, a_borcu, a_odenen"
        ' The table name is the bririrex.KUL.tper prefix joined directly to "takdet", with no
        ' separator between them.
        sorgu = sorgu & " FROM " & bririrex.KUL.tper & "takdet "
        ' The numeric header fields are concatenated in as literals. Under standard SQL
        ' comparison, a row whose a_odenen is NULL fails "<> 0" and is not counted.
        sorgu = sorgu & " WHERE a_tur = " & Fatura_Baslik.a_tur & " AND a_id = " & Fatura_Baslik.a_id & " AND a_odenen <> 0"
        ' The three False flags and the "T" argument are passed to bririrex.SQL_TABLO as they
        ' stand. Whatever table it returns replaces the empty one created above.
        tablo = bririrex.SQL_TABLO(sorgu, "T", False, False, False)
        ' Any count other than zero, whether 1 or 50, yields True. Only an empty result yields
        ' False.
        If tablo.Rows.Count <> 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' For every line in Fatura_Satirlari, this asks bririrex.maliyet for three cost figures
    ''' (mode 1, 2 and 3) as of the header date. Each figure is written, together with that
    ''' date, into the stok row whose a_id is the line's stock id. Each UPDATE goes to
    ''' bririrex.SQL_KOS as a separate call, and no transaction is opened here. A stock id that
    ''' appears on several lines is recalculated and written once per line, with the same
    ''' arguments each time. Fatura_Baslik and Fatura_Satirlari must both be set, or the first
    ''' access to them raises.
    ''' </summary>
    Public Sub HIZ_MALIYET()
        ' Holds the result of the most recent bririrex.maliyet call. It is overwritten before each
        ' of the three UPDATEs, so no value carries over from one mode to the next.
        Dim birimMaliyet As Double
        ' These labels are filled once before the loop and are only read after that.
        Dim etiket1, etiket2 As String
        Dim stokId As Long
        Dim sorgu As String
        ' The loop index. Its bound comes from Fatura_Satirlari.Count, so an empty collection
        ' skips the loop body entirely.
        Dim i As Integer = 0
        stokId = 0
        sorgu = ""
        birimMaliyet = 0
        etiket1 = ""
        etiket2 = ""
        ' Both labels come from bririrex.Sozlukde_Bul for bririrex.L_LISAN. They are looked up
        ' once before the loop and passed unchanged to every maliyet call.
        etiket1 = bririrex.Sozlukde_Bul("Son Alış Fiyatı", bririrex.L_LISAN)
        etiket2 = bririrex.Sozlukde_Bul("Son Alış Fiyatı", bririrex.L_LISAN)
        ' Each line runs the same three steps in a fixed order: mode 1, then mode 2, then mode 3.
        ' If one bririrex.SQL_KOS call raises, the updates already sent for earlier lines and
        ' modes stay applied.
        For i = 0 To Fatura_Satirlari.Count - 1
            ' Lines are processed by stock id without checking for duplicates. Three lines that
            ' share one id produce nine identical UPDATEs against that stok row.
            stokId = Fatura_Satirlari(i).a_stok_id

            ' Mode 1 feeds a_mailkgilkc and its date column. The header date and both labels are
            ' the same for every line.
            birimMaliyet = bririrex.maliyet(stokId, 1, Fatura_Baslik.a_tarih, etiket1, etiket2)
            sorgu = ""
            sorgu = "Update " & bririrex.KUL.tfrm & "stok"
            ' The Double is turned into text by the & operator, which follows the current
            ' culture's number format. That text is inserted unquoted into the SET clause.
            sorgu = sorgu & " SET a_mailkgilkc = " & birimMaliyet & ", "
            ' All three date columns get the same header date, converted by bririrex.TTAR.TR2UK
            ' and written as an N'' literal.
            sorgu = sorgu & " a_mailkgilkctar = N'" & bririrex.TTAR.TR2UK(Fatura_Baslik.a_tarih) & "'"
            ' Every UPDATE targets exactly one stok a_id. A line whose stock id is 0 produces
            ' "WHERE(a_id = 0)" and changes only a row with that id, if one exists.
            sorgu = sorgu & " WHERE(a_id = " & stokId & ")"
            ' The False flag is passed on to bririrex.SQL_KOS unchanged. This runs once per mode,
            ' which makes three calls per line.
            bririrex.SQL_KOS(sorgu, False)

            ' Mode 2 feeds a_masongilkc and its date column, using the same stock id, date and
            ' labels as mode 1.
            birimMaliyet = bririrex.maliyet(stokId, 2, Fatura_Baslik.a_tarih, etiket1, etiket2)
            sorgu = ""
            sorgu = "Update " & bririrex.KUL.tfrm & "stok"
            sorgu = sorgu & " SET a_masongilkc = " & birimMaliyet & ", "
            sorgu = sorgu & " a_masongilkctar = N'" & bririrex.TTAR.TR2UK(Fatura_Baslik.a_tarih) & "'"
            sorgu = sorgu & " WHERE(a_id = " & stokId & ")"
            bririrex.SQL_KOS(sorgu, False)

            ' Mode 3 feeds a_mayuragort and its date column. After this the loop moves to the next
            ' line.
            birimMaliyet = bririrex.maliyet(stokId, 3, Fatura_Baslik.a_tarih, etiket1, etiket2)
            sorgu = ""
            sorgu = "Update " & bririrex.KUL.tfrm & "stok"
            sorgu = sorgu & " SET a_mayuragort = " & birimMaliyet & ", "
            sorgu = sorgu & " a_mayuragorttar = N'" & bririrex.TTAR.TR2UK(Fatura_Baslik.a_tarih) & "'"
            sorgu = sorgu & " WHERE(a_id = " & stokId & ")"
            bririrex.SQL_KOS(sorgu, False)
        Next
        ' Shown once after the loop finishes, even when Fatura_Satirlari is empty and nothing was
        ' updated.
        bririrex.MKUTU("Maliyetlendirme Tamamlandı", "T", "Bilgi")
    End Sub

    Public Sub Kodparca()
    End Sub

    ''' <summary>
    ''' Holds one header's values. Settable properties validate or clip what callers pass, while
    ''' read-only properties expose totals and audit values that only assembly code assigns through
    ''' the Friend fields.
    ''' </summary>
    Public Class Veri_Master

#Region "Değişkenler"

        ''' <summary>
        ''' Friend fields let code in the same assembly assign values directly, bypassing the Mid
        ''' clipping and the F5/SF5 normalisation done in the property setters.
        ''' </summary>
        Friend a_gc As String = ""
        Friend a_tur As Long = 0
        Friend a_id As Long = 0
        Friend a_kod As String = ""
        Friend a_bno As String = ""
        Friend a_irsaliye As String = ""
        Friend a_vadetarihi As String = ""
        Friend a_irsaliyetar As String = ""
        Friend a_fatbag As Long = 0
        Friend a_ack As String = ""
        Friend a_tarih As String = ""
        Friend a_cari_id As Long = 0
        Friend a_ambar_id As Long = 0
        Friend a_oplan_id As Long = 0
        Friend a_giskonto As Double = 0
        ''' <summary>
        ''' Starts as "F5", matching the value that both Temizle and the Genel_Iskonto_Turu getter
        ''' restore.
        ''' </summary>
        Friend a_gisktur As String = "F5"
        Friend a_isktop As Double = 0
        Friend a_kdvtop As Double = 0
        Friend a_otvtop As Double = 0
        Friend a_tuttop As Double = 0
        Friend a_cuser As Long = 0
        Friend a_cdate As String = ""
        Friend a_ctime As String = ""
        Friend a_muser As Long = 0
        Friend a_mdate As String = ""
        Friend a_mtime As String = ""
        Friend a_bloke As Long = 0
        Friend a_kesin As Long = 0
        Friend a_ciktur As String = ""
        Friend a_fcari As String = ""
        Friend a_fadres1 As String = ""
        Friend a_fadres2 As String = ""
        Friend a_fvno As String = ""
        Friend a_fvda As String = ""
        Friend a_ka As String = ""
        Friend a_personel As Long = 0
        Friend mf_tur As Long = 0
        Friend mf_id As Long = 0
        Friend a_fattur As Long = 0
        Friend a_katur As Long = 0
        Friend a_kayer As Long = 0
        Friend a_taksay As Long = 0
        Friend a_komtut As Double = 0
        Friend a_dkatur As Long = 0
        Friend a_dkayer As Long = 0
        Friend a_dtaksay As Long = 0
        Friend a_harpuan As Double = 0
        Friend a_kdvtevora As Double = 0
        Friend a_kdvtevtut As Double = 0
        Friend a_yazsay As Long = 0
        Friend a_indirtop As Double = 0
        Friend a_masraftop As Double = 0
        Friend a_kdvyuv As Double = 0
        Friend a_yer As String = ""
        Friend a_yerid As Long = 0
        Friend a_yertur As Long = 0
        Friend a_oivt As Double = 0
        Friend a_adresid As Long = 0
        Friend a_sipno As String = ""
        Friend a_did As Long = 0
        Friend a_dtut As Double = 0
        Friend a_dkur As Double = 0
        Friend a_kalisktop As Double = 0
        Friend a_sube_id As Long = 0
        Friend a_var_id As Long = 0
        Friend a_fl_id As Long = 0
        Friend a_stopajoran As Double = 0
        Friend a_stopajtutar As Double = 0
        Friend a_meraoran As Double = 0
        Friend a_meratutar As Double = 0
        Friend a_bagkuroran As Double = 0
        Friend a_bagkurtutar As Double = 0
        Friend a_topkes As Double = 0
        Friend a_oran1 As Double = 0
        Friend a_tutar1 As Double = 0
        Friend a_oran2 As Double = 0
        Friend a_tutar2 As Double = 0
        ''' <summary>
        ''' The x_ fields back Uyari_Kontrol and RiskLimit_Kontrol and have no a_ counterpart here.
        ''' </summary>
        Friend x_uyarikontrol As Integer = 0
        Friend x_risklimitkontrol As Integer = 0
        Friend a_efat As Integer = 0
        Friend a_yurtdisi As Integer = 0
        ''' <summary>
        ''' An Integer exposed through the Long property Her_Turlu_Sil. Temizle does not reset it,
        ''' so it keeps its value across that call.
        ''' </summary>
        Friend HerTurluSil As Integer = 0

#End Region

#Region "Özellikleri"

        ''' <summary>
        ''' Read-only. a_efat changes only through direct Friend assignment or through Temizle,
        ''' which sets it to 0.
        ''' </summary>
        Public ReadOnly Property Efatura() As Integer
            Get
                Return a_efat
            End Get
        End Property

        ''' <summary>
        ''' The setter narrows a Long into the Integer field. A value outside the Integer range
        ''' raises OverflowException at the assignment.
        ''' </summary>
        Public Property Her_Turlu_Sil() As Long
            Get
                Return HerTurluSil
            End Get
            Set(value As Long)
                HerTurluSil = value
            End Set
        End Property

        ''' <summary>
        ''' Backed by the Integer a_yurtdisi, with the same narrowing as Her_Turlu_Sil. Temizle
        ''' resets this field to 0.
        ''' </summary>
        Public Property Yurtdisi_Faturasimi() As Long
            Get
                Return a_yurtdisi
            End Get
            Set(value As Long)
                a_yurtdisi = value
            End Set
        End Property

        ''' <summary>
        ''' Read-only. a_gc can only be set through the Friend field, and Temizle clears it to an
        ''' empty string.
        ''' </summary>
        Public ReadOnly Property Giris_Cikis() As String
            Get
                Return a_gc
            End Get
        End Property

        Public Property Fatura_Turu() As Long
            Get
                Return a_tur
            End Get
            Set(ByVal value As Long)
                a_tur = value
            End Set
        End Property

        ''' <summary>
        ''' Read-only, so callers cannot change the header id. TAKSITLI_MI filters on a_id through
        ''' Fatura_Baslik.
        ''' </summary>
        Public ReadOnly Property Fatura_Id() As Long
            Get
                Return a_id
            End Get
        End Property

        Public Property Islem_Nosu() As String
            Get
                Return a_kod
            End Get
            Set(ByVal value As String)
                ' Mid(value, 1, 50) keeps at most the first 50 characters. A 60-character input is
                ' stored as its first 50, and shorter input is stored unchanged.
                a_kod = Mid(value, 1, 50)
            End Set
        End Property

        Public Property Belge_Nosu() As String
            Get
                Return a_bno
            End Get
            Set(ByVal value As String)
                a_bno = Mid(value, 1, 50)
            End Set
        End Property

        Public Property Irsaliye_Nosu() As String
            Get
                Return a_irsaliye
            End Get
            Set(ByVal value As String)
                a_irsaliye = Mid(value, 1, 50)
            End Set
        End Property

        Public Property Vade_Tarihi() As String
            Get
                Return a_vadetarihi
            End Get
            Set(ByVal value As String)
                ' Clipped to 10 characters. A 16-character value keeps only its first 10, so any
                ' time part after the date is dropped.
                a_vadetarihi = Mid(value, 1, 10)
            End Set
        End Property

        Public Property Irsaliye_Tarihi() As String
            Get
                Return a_irsaliyetar
            End Get
            Set(ByVal value As String)
                a_irsaliyetar = Mid(value, 1, 10)
            End Set
        End Property

        Public Property Fatura_Baglantisi() As Long
            Get
                Return a_fatbag
            End Get
            Set(ByVal value As Long)
                a_fatbag = value
            End Set
        End Property

        Public Property Aciklaması() As String
            Get
                Return a_ack
            End Get
            Set(ByVal value As String)
                ' This text field allows up to 100 characters, the widest limit on this class.
                a_ack = Mid(value, 1, 100)
            End Set
        End Property

        Public Property Tarihi() As String
            Get
                Return a_tarih
            End Get
            Set(ByVal value As String)
                a_tarih = Mid(value, 1, 10)
            End Set
        End Property

        Public Property Cari_Id() As Long
            Get
                Return a_cari_id
            End Get
            Set(ByVal value As Long)
                a_cari_id = value
            End Set
        End Property

        Public Property Depo_Id() As Long
            Get
                Return a_ambar_id
            End Get
            Set(ByVal value As Long)
                a_ambar_id = value
            End Set
        End Property

        ''' <summary>
        ''' Wraps a_oplan_id, not a second a_ambar_id. Depo_Id and Depo_Id_Ters store independent
        ''' values.
        ''' </summary>
        Public Property Depo_Id_Ters() As Long
            Get
                Return a_oplan_id
            End Get
            Set(ByVal value As Long)
                a_oplan_id = value
            End Set
        End Property

        Public Property Genel_Iskontosu() As Double
            Get
                Return a_giskonto
            End Get
            Set(ByVal value As Double)
                a_giskonto = value
            End Set
        End Property

        ''' <summary>
        ''' Only "F5" or "SF5" can come from the setter, but assembly code can write a_gisktur
        ''' directly. The getter therefore guards against an empty value.
        ''' </summary>
        Public Property Genel_Iskonto_Turu() As String
            Get
                ' Reading the property writes "F5" back into the field when it is empty, so a get
                ' can change the object's state.
                If a_gisktur = "" Then
                    a_gisktur = "F5"
                End If
                Return a_gisktur
            End Get
            Set(ByVal value As String)
                ' Only an exact "F5"/"f5" or "SF5"/"sf5" is recognised. Mixed case such as "Sf5",
                ' any other text and Nothing all fall to Case Else and are stored as "F5".
                Select Case value
                    Case "F5", "f5"
                        value = "F5"
                    Case "SF5", "sf5"
                        value = "SF5"
                    Case Else
                        value = "F5"
                End Select
                a_gisktur = value
            End Set
        End Property

        ''' <summary>
        ''' The totals from here through Genel_Toplam are read-only. Nothing shown computes them,
        ''' and they are assigned through their Friend fields.
        ''' </summary>
        Public ReadOnly Property Iskonto_Toplam_Tutari() As Double
            Get
                Return a_isktop
            End Get
        End Property

        Public ReadOnly Property Kdv_Toplam_Tutari() As Double
            Get
                Return a_kdvtop
            End Get
        End Property

        Public ReadOnly Property Ozel_Tuketim_Vergisi_Tutari() As Double
            Get
                Return a_otvtop
            End Get
        End Property

        Public ReadOnly Property Genel_Toplam() As Double
            Get
                Return a_tuttop
            End Get
        End Property

        ''' <summary>
        ''' Creation and update user, date and time are all read-only, and Temizle resets all six.
        ''' </summary>
        Public ReadOnly Property Ekleyen_User_Id() As Long
            Get
                Return a_cuser
            End Get
        End Property

        Public ReadOnly Property Eklendigi_Tarih() As String
            Get
                Return a_cdate
            End Get
        End Property

        Public ReadOnly Property Eklendigi_Saat() As String
            Get
                Return a_ctime
            End Get
        End Property

        Public ReadOnly Property Guncelleyen_User_Id() As Long
            Get
                Return a_muser
            End Get
        End Property

        Public ReadOnly Property Guncelleme_Tarih() As String
            Get
                Return a_mdate
            End Get
        End Property

        Public ReadOnly Property Guncelleme_Saat() As String
            Get
                Return a_mtime
            End Get
        End Property

        Public Property Bloke() As Long
            Get
                Return a_bloke
            End Get
            Set(ByVal value As Long)
                a_bloke = value
            End Set
        End Property

        Public ReadOnly Property Kesin() As Long
            Get
                Return a_kesin
            End Get
        End Property

        Public Property Cikti_Turu() As String
            Get
                Return a_ciktur
            End Get
            Set(ByVal value As String)
                ' Limited to 20 characters. A 25-character value keeps its first 20.
                a_ciktur = Mid(value, 1, 20)
            End Set
        End Property

        Public Property Fatura_Cari_Adi() As String
            Get
                Return a_fcari
            End Get
            Set(ByVal value As String)
                a_fcari = Mid(value, 1, 50)
            End Set
        End Property

        Public Property Fatura_Cari_AdresSat1() As String
            Get
                Return a_fadres1
            End Get
            Set(ByVal value As String)
                a_fadres1 = Mid(value, 1, 50)
            End Set
        End Property

        Public Property Fatura_Cari_AdresSat2() As String
            Get
                Return a_fadres2
            End Get
            Set(ByVal value As String)
                a_fadres2 = Mid(value, 1, 50)
            End Set
        End Property

        Public Property Fatura_Cari_VergiNo() As String
            Get
                Return a_fvno
            End Get
            Set(ByVal value As String)
                a_fvno = Mid(value, 1, 50)
            End Set
        End Property

        Public Property Fatura_Cari_VergiDairesi() As String
            Get
                Return a_fvda
            End Get
            Set(ByVal value As String)
                a_fvda = Mid(value, 1, 50)
            End Set
        End Property


        Public Property Acik_Kapali() As String
            Get
                Return a_ka
            End Get
            Set(ByVal value As String)
                ' Keeps only the first character. For example, "AK" is stored as "A", and an empty
                ' input stays empty.
                a_ka = Mid(value, 1, 1)
            End Set
        End Property

        Public Property Personel_Id() As Long
            Get
                Return a_personel
            End Get
            Set(ByVal value As Long)
                a_personel = value
            End Set
        End Property

        ''' <summary>
        ''' mf_tur and mf_id are read-only to callers and reset to 0 by Temizle.
        ''' </summary>
        Public ReadOnly Property Muhasebe_Fis_Turu() As Long
            Get
                Return mf_tur
            End Get
        End Property

        Public ReadOnly Property Muhasebe_Fis_Id() As Long
            Get
                Return mf_id
            End Get
        End Property

        Public Property Fatura_Grup_Turu() As Long
            Get
                Return a_fattur
            End Get
            Set(ByVal value As Long)
                a_fattur = value
            End Set
        End Property

        Public Property Kapama_Turu() As Long
            Get
                Return a_katur
            End Get
            Set(ByVal value As Long)
                a_katur = value
            End Set
        End Property

        Public Property Kapama_Yeri() As Long
            Get
                Return a_kayer
            End Get
            Set(ByVal value As Long)
                a_kayer = value
            End Set
        End Property

        Public Property Kapama_Taksit_Sayisi() As Long
            Get
                Return a_taksay
            End Get
            Set(ByVal value As Long)
                a_taksay = value
            End Set
        End Property

        Public Property Komisyon_Tutari() As Double
            Get
                Return a_komtut
            End Get
            Set(ByVal value As Double)
                a_komtut = value
            End Set
        End Property

        Public Property Puan_Kapama_Turu() As Long
            Get
                Return a_dkatur
            End Get
            Set(ByVal value As Long)
                a_dkatur = value
            End Set
        End Property

        Public Property Puan_Kapama_Yeri() As Long
            Get
                Return a_dkayer
            End Get
            Set(ByVal value As Long)
                a_dkayer = value
            End Set
        End Property

        Public Property Puan_Kapama_Taksit_Sayisi() As Long
            Get
                Return a_dtaksay
            End Get
            Set(ByVal value As Long)
                a_dtaksay = value
            End Set
        End Property

        Public ReadOnly Property Hareket_Puani() As Double
            Get
                Return a_harpuan
            End Get
        End Property

        ''' <summary>
        ''' The rate is settable, while the matching amount under Kdv_Tevkifat_Tuari is read-only
        ''' and filled through a_kdvtevtut.
        ''' </summary>
        Public Property Kdv_Tevkifat_Orani() As Double
            Get
                Return a_kdvtevora
            End Get
            Set(ByVal value As Double)
                a_kdvtevora = value
            End Set
        End Property

        Public ReadOnly Property Kdv_Tevkifat_Tuari() As Double
            Get
                Return a_kdvtevtut
            End Get
        End Property

        Public ReadOnly Property Yazdirma_Sayisi() As Long
            Get
                Return a_yazsay
            End Get
        End Property

        Public ReadOnly Property Indirim_Toplam_Tutari() As Double
            Get
                Return a_indirtop
            End Get
        End Property

        Public ReadOnly Property Masraf_Toplam_Tutari() As Double
            Get
                Return a_masraftop
            End Get
        End Property

        Public ReadOnly Property Kdv_Yuvarlama_Tutari() As Double
            Get
                Return a_kdvyuv
            End Get
        End Property

        ''' <summary>
        ''' Clipped to 50 characters. Islem_Yeri_Id and Islem_Yeri_Tur are stored separately and are
        ''' not derived from this text.
        ''' </summary>
        Public Property Islem_Yeri() As String
            Get
                Return a_yer
            End Get
            Set(ByVal value As String)
                a_yer = Mid(value, 1, 50)
            End Set
        End Property

        Public Property Islem_Yeri_Id() As Long
            Get
                Return a_yerid
            End Get
            Set(ByVal value As Long)
                a_yerid = value
            End Set
        End Property

        Public Property Islem_Yeri_Tur() As Long
            Get
                Return a_yertur
            End Get
            Set(ByVal value As Long)
                a_yertur = value
            End Set
        End Property

        Public Property Ozel_Iletisim_Vergi_Orani() As Double
            Get
                Return a_oivt
            End Get
            Set(ByVal value As Double)
                a_oivt = value
            End Set
        End Property

        Public Property Adres_Id() As Long
            Get
                Return a_adresid
            End Get
            Set(ByVal value As Long)
                a_adresid = value
            End Set
        End Property

        Public Property Siparis_Nosu() As String
            Get
                Return a_sipno
            End Get
            Set(ByVal value As String)
                a_sipno = Mid(value, 1, 50)
            End Set
        End Property

        Public Property Doviz_Id() As Long
            Get
                Return a_did
            End Get
            Set(ByVal value As Long)
                a_did = value
            End Set
        End Property

        ''' <summary>
        ''' The rate Doviz_Kuru is settable, while this amount is read-only. Nothing in this class
        ''' recomputes one from the other.
        ''' </summary>
        Public ReadOnly Property Doviz_Tutari() As Double
            Get
                Return a_dtut
            End Get
        End Property

        Public Property Doviz_Kuru() As Double
            Get
                Return a_dkur
            End Get
            Set(ByVal value As Double)
                a_dkur = value
            End Set
        End Property

        Public ReadOnly Property Kalem_Iskonto_Tutari() As Double
            Get
                Return a_kalisktop
            End Get
        End Property

        Public Property Sube_Id() As Long
            Get
                Return a_sube_id
            End Get
            Set(ByVal value As Long)
                a_sube_id = value
            End Set
        End Property


        Public Property Vardiya_Id() As Long
            Get
                Return a_var_id
            End Get
            Set(ByVal value As Long)
                a_var_id = value
            End Set
        End Property

        Public Property Fiyat_Listesi_Id() As Long
            Get
                Return a_fl_id
            End Get
            Set(ByVal value As Long)
                a_fl_id = value
            End Set
        End Property


        ''' <summary>
        ''' Each withholding item pairs a settable rate with a read-only amount. Changing a rate
        ''' does not recompute its amount here.
        ''' </summary>
        Public Property Kes_Stopaj_Oran() As Double
            Get
                Return a_stopajoran
            End Get
            Set(ByVal value As Double)
                a_stopajoran = value
            End Set
        End Property

        Public ReadOnly Property Kes_Stopaj_Tutari() As Double
            Get
                Return a_stopajtutar
            End Get
        End Property

        Public Property Kes_Mera_Oran() As Double
            Get
                Return a_meraoran
            End Get
            Set(ByVal value As Double)
                a_meraoran = value
            End Set
        End Property

        Public ReadOnly Property Kes_Mera_Tutari() As Double
            Get
                Return a_meratutar
            End Get
        End Property

        Public Property Kes_Bagkur_Oran() As Double
            Get
                Return a_bagkuroran
            End Get
            Set(ByVal value As Double)
                a_bagkuroran = value
            End Set
        End Property

        Public ReadOnly Property Kes_Bagkur_Tutari() As Double
            Get
                Return a_bagkurtutar
            End Get
        End Property


        ''' <summary>
        ''' Computed on every read from the three amount fields. For example, 12.5 stopaj + 3 mera +
        ''' 4.5 bagkur gives 20. A freshly cleared instance returns 0.
        ''' </summary>
        Public ReadOnly Property Kes_Kesinti_Toplami() As Double
            Get
                Return a_stopajtutar + a_meratutar + a_bagkurtutar
            End Get
        End Property

        ''' <summary>
        ''' Rate for the first GM deduction. Its amount is GM_Kes_Tutar1, which is read-only.
        ''' </summary>
        Public Property GM_Kes_Oran1() As Double
            Get
                Return a_oran1
            End Get
            Set(ByVal value As Double)
                a_oran1 = value
            End Set
        End Property

        Public ReadOnly Property GM_Kes_Tutar1() As Double
            Get
                Return a_tutar1
            End Get
        End Property


        Public Property GM_Kes_Oran2() As Double
            Get
                Return a_oran2
            End Get
            Set(ByVal value As Double)
                a_oran2 = value
            End Set
        End Property

        Public ReadOnly Property GM_Kes_Tutar2() As Double
            Get
                Return a_tutar2
            End Get
        End Property

        ''' <summary>
        ''' Computed on every read. For example, a_tutar1 = 7.25 and a_tutar2 = 2.75 give 10, and
        ''' the rates are not involved.
        ''' </summary>
        Public ReadOnly Property GM_Kes_TopTut() As Double
            Get
                Return a_tutar1 + a_tutar2
            End Get
        End Property

        ''' <summary>
        ''' Long over an Integer field, like Her_Turlu_Sil. An out-of-range value raises
        ''' OverflowException. RiskLimit_Kontrol behaves the same way.
        ''' </summary>
        Public Property Uyari_Kontrol() As Long
            Get
                Return x_uyarikontrol
            End Get
            Set(ByVal value As Long)
                x_uyarikontrol = value
            End Set
        End Property

        Public Property RiskLimit_Kontrol() As Long
            Get
                Return x_risklimitkontrol
            End Get
            Set(ByVal value As Long)
                x_risklimitkontrol = value
            End Set
        End Property


#End Region

#Region "Metodları"

        ''' <summary>
        ''' Sets the fields back to their declared starting values, including a_gisktur to "F5" and
        ''' every amount to 0, so one instance can be reused for another header. HerTurluSil is not
        ''' touched.
        ''' </summary>
        Friend Sub Temizle()
            a_yurtdisi = 0
            a_efat = 0
            a_gc = ""
            a_tur = 0
            a_id = 0
            a_kod = ""
            a_bno = ""
            a_irsaliye = ""
            a_vadetarihi = ""
            a_irsaliyetar = ""
            a_fatbag = 0
            a_ack = ""
            a_tarih = ""
            a_cari_id = 0
            a_ambar_id = 0
            a_oplan_id = 0
            a_giskonto = 0
            ' Restores the same default that the Genel_Iskonto_Turu getter falls back to, so the
            ' two stay consistent.
            a_gisktur = "F5"
            a_isktop = 0
            a_kdvtop = 0
            a_otvtop = 0
            a_tuttop = 0
            a_cuser = 0
            a_cdate = ""
            a_ctime = ""
            a_muser = 0
            a_mdate = ""
            a_mtime = ""
            a_bloke = 0
            a_kesin = 0
            a_ciktur = ""
            a_fcari = ""
            a_fadres1 = ""
            a_fadres2 = ""
            a_fvno = ""
            a_fvda = ""
            a_ka = ""
            a_personel = 0
            mf_tur = 0
            mf_id = 0
            a_fattur = 0
            a_katur = 0
            a_kayer = 0
            a_taksay = 0
            a_komtut = 0
            a_dkatur = 0
            a_dkayer = 0
            a_dtaksay = 0
            a_harpuan = 0
            a_kdvtevora = 0
            a_kdvtevtut = 0
            a_yazsay = 0
            a_indirtop = 0
            a_masraftop = 0
            a_kdvyuv = 0
            a_yer = ""
            a_yerid = 0
            a_yertur = 0
            a_oivt = 0
            a_adresid = 0
            a_sipno = ""
            a_did = 0
            a_dtut = 0
            a_dkur = 0
            a_kalisktop = 0
            a_sube_id = 0
            a_var_id = 0
            a_fl_id = 0
            a_stopajoran = 0
            a_stopajtutar = 0
            a_meraoran = 0
            a_meratutar = 0
            a_bagkuroran = 0
            a_bagkurtutar = 0
            a_topkes = 0
            a_oran1 = 0
            a_tutar1 = 0
            a_oran2 = 0
            a_tutar2 = 0
            x_uyarikontrol = 0
            x_risklimitkontrol = 0
        End Sub

#End Region

    End Class

    Partial Public Class Veri_Detay

#Region "Değişkenler"

        ''' <summary>
        ''' Friend fields holding one line's values. As with Veri_Master, assembly code can bypass
        ''' the setters' clipping by writing these fields directly.
        ''' </summary>
        Friend a_gc As String = ""
        Friend a_tur As Long = 0
        Friend a_id As Long = 0
        Friend a_sira As Long = 0
        Friend a_sirano As Long = 0
        Friend a_tarih As String = ""
        Friend a_cari_id As Long = 0
        Friend a_stok_id As Long = 0
        Friend a_ambar_id As Long = 0
        Friend a_mik As Double = 0
        Friend a_brmfiy As Double = 0
        Friend a_kdv As Double = 0
        Friend a_kdvtut As Double = 0
        Friend a_isk As Double = 0
        Friend a_isk1 As Double = 0
        Friend a_isk2 As Double = 0
        Friend a_isktut As Double = 0
        Friend a_otv As Double = 0
        Friend a_otvtut As Double = 0
        Friend a_tutar As Double = 0
        Friend a_ack As String = ""
        Friend a_durum As String = ""
        Friend a_perid As Long = 0
        Friend a_atar As String = ""
        Friend a_bloke As Long = 0
        Friend a_kesin As Long = 0
        Friend a_did As Long = 0
        Friend a_dtut As Double = 0
        Friend a_dkur As Double = 0
        Friend a_indirim As Double = 0
        Friend a_masraf As Double = 0
        Friend a_isk3 As Double = 0
        Friend a_isk4 As Double = 0
        Friend a_isk5 As Double = 0
        Friend a_masmer As Long = 0
        Friend a_masyer As Long = 0
        Friend a_fatfiyat As Double = 0
        Friend a_fateh As String = ""
        Friend a_fattur As Long = 0
        Friend a_fatid As Long = 0
        Friend a_sbrm As String = ""
        Friend a_sbrmcrp As Double = 0
        Friend a_sbrmmik As Double = 0
        Friend a_sbrmfiy As Double = 0
        Friend a_oivy As Double = 0
        Friend a_oivt As Double = 0
        Friend a_gsisko As Double = 0
        Friend a_gsiskt As Double = 0
        Friend a_refsira As Long = 0
        Friend a_sube_id As Long = 0
        ''' <summary>
        ''' The x_ fields hold the status, the order link and x_stutar. Only the status and the
        ''' three order fields are exposed through properties.
        ''' </summary>
        Friend x_statu As Long = 0
        Friend x_sip_tur As Long = 0
        Friend x_sip_id As Long = 0
        Friend x_sip_sira As Long = 0
        Friend x_stutar As Double = 0
        Friend a_asorti_mik As Long = 0
        Friend a_asorti_id As Long = 0
        Friend a_barkod As String = ""

#End Region

#Region "Özellikleri"

        ''' <summary>
        ''' The three Siparis_ properties are plain read/write wrappers with no validation, so any
        ''' Long is accepted.
        ''' </summary>
        Public Property Siparis_Turu() As Long
            Get
                Return x_sip_tur
            End Get
            Set(ByVal value As Long)
                x_sip_tur = value
            End Set
        End Property

        Public Property Siparis_Id() As Long
            Get
                Return x_sip_id
            End Get
            Set(ByVal value As Long)
                x_sip_id = value
            End Set
        End Property

        Public Property Siparis_Sira() As Long
            Get
                Return x_sip_sira
            End Get
            Set(ByVal value As Long)
                x_sip_sira = value
            End Set
        End Property


        ''' <summary>
        ''' Read-only, so the status can only change through x_statu from within the assembly.
        ''' </summary>
        Public ReadOnly Property X_SATIR_STATU() As Long
            Get
                Return x_statu
            End Get
        End Property

        ''' <summary>
        ''' The line's direction, type, id, sequence, date and account are read-only. Only
        ''' Satir_Sira_No can be set from outside.
        ''' </summary>
        Public ReadOnly Property Giris_Cikis() As String
            Get
                Return a_gc
            End Get
        End Property

        Public ReadOnly Property Fatura_Turu() As Long
            Get
                Return a_tur
            End Get
        End Property

        Public ReadOnly Property Fatura_Id() As Long
            Get
                Return a_id
            End Get
        End Property

        Public ReadOnly Property Satir_Sirasi() As Long
            Get
                Return a_sira
            End Get
        End Property

        Public Property Satir_Sira_No() As Long
            Get
                Return a_sirano
            End Get
            Set(ByVal value As Long)
                a_sirano = value
            End Set
        End Property

        Public ReadOnly Property Tarihi() As String
            Get
                Return a_tarih
            End Get
        End Property

        Public ReadOnly Property Cari_Id() As Long
            Get
                Return a_cari_id
            End Get
        End Property

        ''' <summary>
        ''' Settable. a_stok_id is the value HIZ_MALIYET reads from each line to pick the stok row
        ''' it updates.
        ''' </summary>
        Public Property Stok_Id() As Long
            Get
                Return a_stok_id
            End Get
            Set(ByVal value As Long)
                a_stok_id = value
            End Set
        End Property

        Public Property Depo_Id() As Long
            Get
                Return a_ambar_id
            End Get
            Set(ByVal value As Long)
                a_ambar_id = value
            End Set
        End Property

        Public ReadOnly Property Satir_Ana_Miktar() As Double
            Get
                Return a_mik
            End Get
        End Property

        Public ReadOnly Property Satir_Ana_Birim_Fiyati() As Double
            Get
                Return a_brmfiy
            End Get
        End Property

        Public Property Satir_Kdv_Orani() As Double
            Get
                Return a_kdv
            End Get
            Set(ByVal value As Double)
                a_kdv = value
            End Set
        End Property

        Public ReadOnly Property Satir_Kdv_Tutari() As Double
            Get
                Return a_kdvtut
            End Get
        End Property

        ''' <summary>
        ''' The ordinal in a discount property's name is one more than its field's suffix. Iskonto_1
        ''' maps to a_isk, Iskonto_2 to a_isk1, and Iskonto_3 to a_isk2.
        ''' </summary>
        Public Property Satir_Iskonto_1_Oran() As Double
            Get
                Return a_isk
            End Get
            Set(ByVal value As Double)
                a_isk = value
            End Set
        End Property

        Public Property Satir_Iskonto_2_Oran() As Double
            Get
                Return a_isk1
            End Get
            Set(ByVal value As Double)
                a_isk1 = value
            End Set
        End Property

        Public Property Satir_Iskonto_3_Oran() As Double
            Get
                Return a_isk2
            End Get
            Set(ByVal value As Double)
                a_isk2 = value
            End Set
        End Property

        Public ReadOnly Property Satir_Iskonto_Tutari() As Double
            Get
                Return a_isktut
            End Get
        End Property

        Public Property Satir_Ozel_Tuketim_Vergisi_Orani() As Double
            Get
                Return a_otv
            End Get
            Set(ByVal value As Double)
                a_otv = value
            End Set
        End Property

        Public ReadOnly Property Satir_Ozel_Tuketim_Vergisi_Tutari() As Double
            Get
                Return a_otvtut
            End Get
        End Property

        Public ReadOnly Property Satir_Tutari() As Double
            Get
                Return a_tutar
            End Get
        End Property

        Public Property Satir_Aciklamasi() As String
            Get
                Return a_ack
            End Get
            Set(ByVal value As String)
                ' The line note allows 100 characters, the same as the header's Aciklaması.
                a_ack = Mid(value, 1, 100)
            End Set
        End Property

        Public Property Satir_Durumu() As String
            Get
                Return a_durum
            End Get
            Set(ByVal value As String)
                ' Status text is clipped to 30 characters. A 35-character value keeps its first
                ' 30.
                a_durum = Mid(value, 1, 30)
            End Set
        End Property

        Public Property Satir_Personel_Id() As Long
            Get
                Return a_perid
            End Get
            Set(ByVal value As Long)
                a_perid = value
            End Set
        End Property

        Public Property Satir_Durum_Tarihi() As String
            Get
                Return a_atar
            End Get
            Set(ByVal value As String)
                ' Clipped to 10 characters, like the header's date properties.
                a_atar = Mid(value, 1, 10)
            End Set
        End Property

        Public Property Bloke() As Long
            Get
                Return a_bloke
            End Get
            Set(ByVal value As Long)
                a_bloke = value
            End Set
        End Property

        Public ReadOnly Property Kesin() As Long
            Get
                Return a_kesin
            End Get
        End Property

        Public Property Satir_Doviz_Id() As Long
            Get
                Return a_did
            End Get
            Set(ByVal value As Long)
                a_did = value
            End Set
        End Property
        Public ReadOnly Property Satir_Doviz_Tutari() As Double
            Get
                Return a_dtut
            End Get
        End Property

        Public Property Satir_Doviz_Kuru() As Double
            Get
                Return a_dkur
            End Get
            Set(ByVal value As Double)
                a_dkur = value
            End Set
        End Property

        Public ReadOnly Property Satir_Indirim_Tutari() As Double
            Get
                Return a_indirim
            End Get
        End Property

        Public ReadOnly Property Satir_Masraf_Tutar() As Double
            Get
                Return a_masraf
            End Get
        End Property

        ''' <summary>
        ''' This continues the offset: Iskonto_4 maps to a_isk3, Iskonto_5 to a_isk4, and Iskonto_6
        ''' to a_isk5.
        ''' </summary>
        Public Property Satir_Iskonto_4_Oran() As Double
            Get
                Return a_isk3
            End Get
            Set(ByVal value As Double)
                a_isk3 = value
            End Set
        End Property

        Public Property Satir_Iskonto_5_Oran() As Double
            Get
                Return a_isk4
            End Get
            Set(ByVal value As Double)
                a_isk4 = value
            End Set
        End Property

        Public Property Satir_Iskonto_6_Oran() As Double
            Get
                Return a_isk5
            End Get
            Set(ByVal value As Double)
                a_isk5 = value
            End Set
        End Property

        Public Property Masref_Merkezi() As Long
            Get
                Return a_masmer
            End Get
            Set(ByVal value As Long)
                a_masmer = value
            End Set
        End Property

        Public Property Masref_Yeri() As Long
            Get
                Return a_masyer
            End Get
            Set(ByVal value As Long)
                a_masyer = value
            End Set
        End Property

        Public Property Fatura_Fiyat() As Double
            Get
                Return a_fatfiyat
            End Get
            Set(ByVal value As Double)
                a_fatfiyat = value
            End Set
        End Property

        Public Property Fatura_Cikti() As String
            Get
                Return a_fateh
            End Get
            Set(ByVal value As String)
                ' Keeps at most 5 characters, the narrowest limit after Acik_Kapali.
                a_fateh = Mid(value, 1, 5)
            End Set
        End Property

        ''' <summary>
        ''' The linked type and id are read-only and are set only through a_fattur and a_fatid.
        ''' </summary>
        Public ReadOnly Property Bagli_Fatura_Turu() As Long
            Get
                Return a_fattur
            End Get
        End Property

        Public ReadOnly Property Bagli_Fatura_Id() As Long
            Get
                Return a_fatid
            End Get
        End Property

        ''' <summary>
        ''' The unit name is clipped to 30 characters. Its quantity and price are settable, but the
        ''' multiplier below is read-only.
        ''' </summary>
        Public Property Satir_Islem_Birimi() As String
            Get
                Return a_sbrm
            End Get
            Set(ByVal value As String)
                a_sbrm = Mid(value, 1, 30)
            End Set
        End Property

        ''' <summary>
        ''' Read-only. Nothing shown recalculates a_sbrmcrp when the unit, quantity or price
        ''' changes.
        ''' </summary>
        Public ReadOnly Property Satir_Islem_Birim_Carpani() As Double
            Get
                Return a_sbrmcrp
            End Get
        End Property

        Public Property Satir_Islem_Birim_Miktari() As Double
            Get
                Return a_sbrmmik
            End Get
            Set(ByVal value As Double)
                a_sbrmmik = value
            End Set
        End Property

        Public Property Satir_Islem_Birim_Fiyati() As Double
            Get
                Return a_sbrmfiy
            End Get
            Set(ByVal value As Double)
                a_sbrmfiy = value
            End Set
        End Property

#End Region

    End Class

End Class
