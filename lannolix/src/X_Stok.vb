''' <summary>
''' Holds one stock card in Friend fields that mirror the columns of the stok table. Properties
''' expose the fields, and most string setters cut the input to a fixed length and turn each
''' apostrophe into an acute accent. Kart_Bul (both overloads) and Kart_Bul_Barkod look a card up by
''' code, id or one of several barcodes, then fill the fields through Kart_Doldur, which first
''' clears them with KART_Temizle; a failed lookup leaves the card cleared. Kart_Ekle and
''' Kart_Guncelle first run Kart_Kontrol, which checks required fields, barcode clashes across the
''' stok, stoklot and stok_asortimas tables and, when a parameter is on, barcode format; they then
''' build INSERT or UPDATE text from the fields. Failures come back as text in Hata_Text rather than
''' as exceptions, and a successful insert also seeds one stokdeg row for each ambar row.
''' </summary>
Public Class X_Stok
    ''' <summary>
    ''' Row key of the loaded card; 0 means no card is loaded. Kart_Ekle sets it from
    ''' TSAY.MAX_Stok(1) and Kart_Doldur copies it from the row. The duplicate checks in
    ''' Kart_Kontrol and Kart_Guncelle exclude this id, so a card never clashes with its own stored
    ''' values.
    ''' </summary>
    Friend a_id As Long = 0
    ''' <summary>
    ''' Stock code. It must be non-empty for a save. It is the first key Kart_Bul(ByRef) tries, and
    ''' it is the value both duplicate-code queries compare against.
    ''' </summary>
    Friend a_kod As String = ""
    Friend a_adi As String = ""
    Friend a_aadi As String = ""
    Friend a_birim As String = ""
    Friend a_tur As String = ""
    Friend a_ekod As String = ""
    Friend a_eadi As String = ""
    Friend a_okod As String = ""
    ''' <summary>
    ''' Main barcode. When it is non-blank, Kart_Kontrol requires it to differ from both unit
    ''' barcodes and to match no other stok row, no stoklot lot name and no stok_asortimas barcode.
    ''' </summary>
    Friend a_barkod As String = ""
    ''' <summary>
    ''' First and second alternate units. Each has a multiplier, a barcode, a price, a currency id
    ''' and a barcode type further down. The lookups search each unit barcode after the main
    ''' barcode.
    ''' </summary>
    Friend a_1birim As String = ""
    Friend a_1brmcar As Double = 0
    Friend a_2birim As String = ""
    Friend a_2brmcar As Double = 0
    Friend a_alkdvor As Double = 0
    Friend a_sakdvor As Double = 0
    Friend a_aisk As Double = 0
    Friend a_sisk As Double = 0
    Friend a_acik As String = ""
    ''' <summary>
    ''' Entered, issued and remaining quantities. The lookup SELECTs fetch them, but Kart_Doldur
    ''' does not copy them. Kart_Ekle inserts a literal 0 for all three, and Kart_Guncelle leaves
    ''' them out of its SET list, so the class never writes a value assigned through their
    ''' properties.
    ''' </summary>
    Friend a_giren As Double = 0
    Friend a_cikan As Double = 0
    Friend a_kalan As Double = 0
    Friend a_afiyat As Double = 0
    Friend a_sfiyat As Double = 0
    Friend a_flkul As String = ""
    Friend a_afliste As Long = 0
    Friend a_sfliste As Long = 0
    ''' <summary>
    ''' Creator and modifier users with their date and time strings. On save the class writes the
    ''' current KUL.KOD and the current date instead of these fields. Kart_Doldur loads only the
    ''' modifier user, date and time back.
    ''' </summary>
    Friend a_cuser As Long = 0
    Friend a_cdate As String = ""
    Friend a_ctime As String = ""
    Friend a_muser As Long = 0
    Friend a_mdate As String = ""
    Friend a_mtime As String = ""
    Friend a_bloke As Long = 0
    Friend a_grup1 As String = ""
    Friend a_grup2 As String = ""
    Friend a_grup3 As String = ""
    Friend a_aon As Long = 0
    Friend a_son As Long = 0
    Friend a_afkurid As Long = 0
    Friend a_sfkurid As Long = 0
    Friend a_fcarp As Long = 0
    Friend a_yazar As Long = 0
    Friend a_yayinevi As Long = 0
    Friend a_malim As String = ""
    Friend a_muretim_giris As String = ""
    Friend a_malim_iade As String = ""
    Friend a_mdiger_giris As String = ""
    Friend a_malim_indirim As String = ""
    Friend a_msatis As String = ""
    Friend a_msarf As String = ""
    Friend a_mfire As String = ""
    Friend a_msatis_iade As String = ""
    Friend a_msatis_indirim As String = ""
    Friend a_mdiger_cikis As String = ""
    Friend a_otvid As Long = 0
    Friend a_kresim As String = ""
    Friend a_bresim As String = ""
    Friend a_ofiyat1 As Double = 0
    Friend a_ofiyat2 As Double = 0
    Friend a_ofiyat3 As Double = 0
    Friend a_ofiyat4 As Double = 0
    Friend a_ofiyat5 As Double = 0
    Friend a_ofiyat6 As Double = 0
    Friend a_ofkurid1 As Long = 0
    Friend a_ofkurid2 As Long = 0
    Friend a_ofkurid3 As Long = 0
    Friend a_ofkurid4 As Long = 0
    Friend a_ofkurid5 As Long = 0
    Friend a_ofkurid6 As Long = 0
    Friend a_puan As Double = 0
    Friend a_tplu As String = ""
    Friend a_ykasa As String = ""
    Friend a_bartip As String = ""
    Friend a_marka As String = ""
    Friend a_model As String = ""
    Friend a_raf As String = ""
    Friend a_grup4 As String = ""
    Friend a_grup5 As String = ""
    Friend a_grup6 As String = ""
    Friend a_intpfiyat As Double = 0
    Friend a_intvfiyat As Double = 0
    Friend a_akpas As String = ""
    Friend a_pesfkurid As Long = 0
    Friend a_vadfkurid As Long = 0
    ''' <summary>
    ''' Three cost figures, each with a date string. Kart_Ekle always inserts 0 and Null for them.
    ''' Kart_Guncelle always writes each cost, but writes its date only when the date string is
    ''' non-blank, after passing it through TTAR.TR2UK.
    ''' </summary>
    Friend a_mailkgilkc As Double = 0
    Friend a_mailkgilkctar As String = ""
    Friend a_masongilkc As Double = 0
    Friend a_masongilkctar As String = ""
    Friend a_mayuragort As Double = 0
    Friend a_mayuragorttar As String = ""
    Friend a_1brmbar As String = ""
    Friend a_1brmfiy As Double = 0
    Friend a_1brmkurid As Long = 0
    Friend a_2brmbar As String = ""
    Friend a_2brmfiy As Double = 0
    Friend a_2brmkurid As Long = 0
    Friend a_oivy As Double = 0
    ''' <summary>
    ''' Follows the same pattern as the three costs above: inserted as 0 with a Null date, and its
    ''' date is updated only when non-blank.
    ''' </summary>
    Friend a_mauretim As Double = 0
    Friend a_mauretimtar As String = ""
    Friend a_xen As Double = 0
    Friend a_xboy As Double = 0
    Friend a_xyuk As Double = 0
    Friend a_xagir As Double = 0
    Friend a_xrenk As Long = 0
    Friend a_xursur As Long = 0
    Friend a_resim As String = ""
    Friend a_selo As Long = 0
    Friend a_kdvdh As String = ""
    Friend a_opsgun As Long = 0
    Friend a_boyid As Long = 0
    Friend a_kulrenk As Long = 0
    Friend a_kulbeden As Long = 0
    Friend a_kulkavala As Long = 0
    Friend a_renkid As Long = 0
    Friend a_renk As Long = 0
    Friend a_bedenid As Long = 0
    Friend a_beden As String = ""
    Friend a_kavalaid As Long = 0
    Friend a_kavala As String = ""
    Friend a_renkadi As String = ""
    Friend a_refstokid As Long = 0
    ''' <summary>
    ''' Defaults to "S" both here and in KART_Temizle, so a cleared card still carries "S" into an
    ''' insert unless the caller changes it.
    ''' </summary>
    Friend a_reftip As String = "S"
    Friend a_subeid As Long = 0
    Friend a_bilgi1 As String = ""
    Friend a_bilgi2 As String = ""
    Friend a_bilgi3 As String = ""
    Friend a_bilgi4 As String = ""
    Friend a_bilgi5 As String = ""
    Friend a_bilgi6 As String = ""
    Friend a_bilgi7 As String = ""
    Friend a_bilgi8 As String = ""
    Friend a_bilgi9 As String = ""
    Friend a_bilgi10 As String = ""
    Friend a_ofiyisk1 As Double = 0
    Friend a_ofiyisk2 As Double = 0
    Friend a_ofiyisk3 As Double = 0
    Friend a_ofiyisk4 As Double = 0
    Friend a_ofiyisk5 As Double = 0
    Friend a_ofiyisk6 As Double = 0
    Friend a_1brmbartip As String = ""
    Friend a_2brmbartip As String = ""
    Friend a_bilgi11 As String = ""
    Friend a_bilgi12 As String = ""
    Friend a_bilgi13 As String = ""
    Friend a_bilgi14 As String = ""
    Friend a_bilgi15 As String = ""
    Friend a_bilgi16 As String = ""
    Friend a_bilgi17 As String = ""
    Friend a_bilgi18 As String = ""
    Friend a_bilgi19 As String = ""
    Friend a_bilgi20 As String = ""
    Friend a_mafiyatfarki As String = ""
    Friend a_msfiyatfarki As String = ""
    Friend a_intpfisk As Double = 0
    Friend a_intvfisk As Double = 0
    ''' <summary>
    ''' No property exposes this field. Kart_Bul(ByRef) sets it to the matching stok_asortimas row
    ''' id when the lookup succeeds through an assortment barcode. KART_Temizle resets it to 0.
    ''' </summary>
    Friend a_asorti_id As Integer = 0
    ''' <summary>
    ''' Quantity decoded from a scale barcode by Kart_Bul(ByRef). Kart_Doldur saves it before
    ''' KART_Temizle and restores it afterwards, so the decoded quantity survives loading the
    ''' matched card. It is reset to 0 at the start of each search that goes past the stock code.
    ''' </summary>
    Friend a_barkodmiktar As Integer = 0
    ''' <summary>
    ''' Kart_Doldur sets this to "E" whenever the column is empty, so a card freshly read from the
    ''' database never holds a blank value here.
    ''' </summary>
    Friend a_ykfiydeg As String = ""

    ''' <summary>
    ''' Last column in every INSERT, UPDATE and SELECT list of this class. Appending a column after
    ''' it means adjusting the separating commas in each of those statements.
    ''' </summary>
    Friend a_dipfiyat As Double = 0
    ''' <summary>
    ''' Read-only, so only Kart_Ekle, Kart_Doldur and KART_Temizle change a_id. A caller cannot
    ''' point the UPDATE in Kart_Guncelle at another row through this property.
    ''' </summary>
    Public ReadOnly Property Stok_ID As Long
        Get
            Return a_id
        End Get
    End Property

    Public Property Fiyat_Degisimi As String
        Get
            Return a_ykfiydeg
        End Get
        Set(ByVal Value As String)
            ' Unlike most string setters here, this one stores the value as given, with no length
            ' cap and no apostrophe substitution.
            a_ykfiydeg = Value
        End Set
    End Property

    Public Property Stok_Kodu As String
        Get
            Return a_kod
        End Get
        Set(ByVal Value As String)
            ' Keeps at most the first 30 characters, then replaces each apostrophe with an acute
            ' accent. The swap is one character for one, so the 30-character limit still holds.
            ' Example: a 35-character input keeps characters 1 to 30. The result later sits
            ' between N' and ' in the SQL text built by Kart_Kontrol, Kart_Ekle and Kart_Guncelle.
            a_kod = Mid(Value, 1, 30).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_Adi As String
        Get
            Return a_adi
        End Get
        Set(ByVal Value As String)
            ' Capped at 255 characters. Kart_Kontrol rejects the card while this is empty.
            a_adi = Mid(Value, 1, 255).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_AlternatifAdi As String
        Get
            Return a_aadi
        End Get
        Set(ByVal Value As String)
            ' Capped at 255 characters like the name, but it is optional and no check reads it.
            a_aadi = Mid(Value, 1, 255).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_Birim As String
        Get
            Return a_birim
        End Get
        Set(ByVal Value As String)
            ' Main unit, capped at 10 characters. An empty unit is the fourth required-field
            ' failure Kart_Kontrol reports.
            a_birim = Mid(Value, 1, 10).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_Tur As String
        Get
            Return a_tur
        End Get
        Set(ByVal Value As String)
            ' Capped at 20 characters. An empty type stops Kart_Kontrol right after the name
            ' check.
            a_tur = Mid(Value, 1, 20).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_EticaretKodu As String
        Get
            Return a_ekod
        End Get
        Set(ByVal Value As String)
            ' Capped at 30 characters and written as given by both save methods; no search or
            ' check uses it.
            a_ekod = Mid(Value, 1, 30).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_EticaretAdi As String
        Get
            Return a_eadi
        End Get
        Set(ByVal Value As String)
            ' Capped at 100 characters.
            a_eadi = Mid(Value, 1, 100).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_OzelKod As String
        Get
            Return a_okod
        End Get
        Set(ByVal Value As String)
            ' Capped at 50 characters.
            a_okod = Mid(Value, 1, 50).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_Barkod As String
        Get
            Return a_barkod
        End Get
        Set(ByVal Value As String)
            ' Capped at 30 characters. This value feeds the barcode clash checks in Kart_Kontrol
            ' and is the first barcode tried by both barcode lookups.
            a_barkod = Mid(Value, 1, 30).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_1Birim As String
        Get
            Return a_1birim
        End Get
        Set(ByVal Value As String)
            ' Capped at 10 characters, the same as the main unit.
            a_1birim = Mid(Value, 1, 10).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_DipFiyat As Double
        Get
            Return a_dipfiyat
        End Get
        Set(ByVal Value As Double)
            ' Stored as given. It is the final column of each save statement.
            a_dipfiyat = Value
        End Set
    End Property

    Public Property Stok_1BirimCarpan As Double
        Get
            Return a_1brmcar
        End Get
        Set(ByVal Value As Double)
            ' Stored as given, with no range check, so 0 or a negative multiplier reaches the
            ' database unchanged.
            a_1brmcar = Value
        End Set
    End Property

    Public Property Stok_2Birim As String
        Get
            Return a_2birim
        End Get
        Set(ByVal Value As String)
            ' The second unit allows 50 characters, while the main unit and the first unit allow
            ' only 10.
            a_2birim = Mid(Value, 1, 50).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_2BirimCarpan As Double
        Get
            Return a_2brmcar
        End Get
        Set(ByVal Value As Double)
            a_2brmcar = Value
        End Set
    End Property

    ''' <summary>
    ''' Purchase and sale tax rates and discount rates below are stored as given, without range
    ''' checks. They reach the SQL text by plain string concatenation of the Double.
    ''' </summary>
    Public Property Stok_AlKdvOran As Double
        Get
            Return a_alkdvor
        End Get
        Set(ByVal Value As Double)
            a_alkdvor = Value
        End Set
    End Property

    Public Property Stok_SatKdvOran As Double
        Get
            Return a_sakdvor
        End Get
        Set(ByVal Value As Double)
            a_sakdvor = Value
        End Set
    End Property

    Public Property Stok_AlIskOran As Double
        Get
            Return a_aisk
        End Get
        Set(ByVal Value As Double)
            a_aisk = Value
        End Set
    End Property

    Public Property Stok_SatIskOran As Double
        Get
            Return a_sisk
        End Get
        Set(ByVal Value As Double)
            a_sisk = Value
        End Set
    End Property

    Public Property Stok_Aciklama As String
        Get
            Return a_acik
        End Get
        Set(ByVal Value As String)
            ' No length cap, only the apostrophe swap. Assigning Nothing raises a
            ' NullReferenceException, because Replace is called on the value itself.
            a_acik = Value.Replace("'", "´")
        End Set
    End Property

    Public Property Stok_GirenMiktar As Double
        Get
            Return a_giren
        End Get
        Set(ByVal Value As Double)
            a_giren = Value
        End Set
    End Property

    Public Property Stok_CikanMiktar As Double
        Get
            Return a_cikan
        End Get
        Set(ByVal Value As Double)
            a_cikan = Value
        End Set
    End Property

    Public Property Stok_KalanMiktar As Double
        Get
            Return a_kalan
        End Get
        Set(ByVal Value As Double)
            a_kalan = Value
        End Set
    End Property

    Public Property Stok_AlFiyat As Double
        Get
            Return a_afiyat
        End Get
        Set(ByVal Value As Double)
            a_afiyat = Value
        End Set
    End Property

    Public Property Stok_SatFiyat As Double
        Get
            Return a_sfiyat
        End Get
        Set(ByVal Value As Double)
            a_sfiyat = Value
        End Set
    End Property

    Public Property Stok_FiyatListKontrol As String
        Get
            Return a_flkul
        End Get
        Set(ByVal Value As String)
            ' Keeps only the first character. Example: "AB" becomes "A".
            a_flkul = Mid(Value, 1, 1).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_AlFiyatListID As Long
        Get
            Return a_afliste
        End Get
        Set(ByVal Value As Long)
            a_afliste = Value
        End Set
    End Property

    Public Property Stok_SatFiyatListID As Long
        Get
            Return a_sfliste
        End Get
        Set(ByVal Value As Long)
            a_sfliste = Value
        End Set
    End Property

    Public Property Stok_Cuser As Long
        Get
            Return a_cuser
        End Get
        Set(ByVal Value As Long)
            a_cuser = Value
        End Set
    End Property

    Public Property Stok_Cdate As String
        Get
            Return a_cdate
        End Get
        Set(ByVal Value As String)
            ' Capped at 10 characters. The save methods build their own date text from the current
            ' date rather than using this field.
            a_cdate = Mid(Value, 1, 10).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_Ctime As String
        Get
            Return a_ctime
        End Get
        Set(ByVal Value As String)
            ' Capped at 10 characters. Kart_Ekle writes the creation time column itself, as a date
            ' followed by the short time.
            a_ctime = Mid(Value, 1, 10).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_Muser As Long
        Get
            Return a_muser
        End Get
        Set(ByVal Value As Long)
            a_muser = Value
        End Set
    End Property

    Public Property Stok_Mdate As String
        Get
            Return a_mdate
        End Get
        Set(ByVal Value As String)
            a_mdate = Mid(Value, 1, 10).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_Mtime As String
        Get
            Return a_mtime
        End Get
        Set(ByVal Value As String)
            a_mtime = Mid(Value, 1, 10).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_Bloke As Long
        Get
            Return a_bloke
        End Get
        Set(ByVal Value As Long)
            a_bloke = Value
        End Set
    End Property

    Public Property Stok_Grup1 As String
        Get
            Return a_grup1
        End Get
        Set(ByVal Value As String)
            ' Each of the six group fields is capped at 100 characters. Groups 4 to 6 are declared
            ' apart from 1 to 3, but all six are saved and loaded the same way.
            a_grup1 = Mid(Value, 1, 100).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_Grup2 As String
        Get
            Return a_grup2
        End Get
        Set(ByVal Value As String)
            a_grup2 = Mid(Value, 1, 100).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_Grup3 As String
        Get
            Return a_grup3
        End Get
        Set(ByVal Value As String)
            a_grup3 = Mid(Value, 1, 100).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_AlisOndegerID As Long
        Get
            Return a_aon
        End Get
        Set(ByVal Value As Long)
            ' The default ids and currency ids below are plain numbers with no lookup here; the
            ' save methods write them as given.
            a_aon = Value
        End Set
    End Property

    Public Property Stok_SatisOnDegerID As Long
        Get
            Return a_son
        End Get
        Set(ByVal Value As Long)
            a_son = Value
        End Set
    End Property

    Public Property Stok_AlisKurID As Long
        Get
            Return a_afkurid
        End Get
        Set(ByVal Value As Long)
            a_afkurid = Value
        End Set
    End Property

    Public Property Stok_SatisKurID As Long
        Get
            Return a_sfkurid
        End Get
        Set(ByVal Value As Long)
            a_sfkurid = Value
        End Set
    End Property

    Public Property Stok_FiyatCarpan As Long
        Get
            Return a_fcarp
        End Get
        Set(ByVal Value As Long)
            a_fcarp = Value
        End Set
    End Property

    Public Property Stok_YazarID As Long
        Get
            Return a_yazar
        End Get
        Set(ByVal Value As Long)
            a_yazar = Value
        End Set
    End Property

    Public Property Stok_YayinEviID As Long
        Get
            Return a_yayinevi
        End Get
        Set(ByVal Value As Long)
            a_yayinevi = Value
        End Set
    End Property

    Public Property Stok_AlimlarHsp As String
        Get
            Return a_malim
        End Get
        Set(ByVal Value As String)
            ' Each account field in this block is capped at 30 characters and written as given by
            ' both save methods.
            a_malim = Mid(Value, 1, 30).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_UretimHsp As String
        Get
            Return a_muretim_giris
        End Get
        Set(ByVal Value As String)
            a_muretim_giris = Mid(Value, 1, 30).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_AlimIadeHsp As String
        Get
            Return a_malim_iade
        End Get
        Set(ByVal Value As String)
            a_malim_iade = Mid(Value, 1, 30).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_DigerGirisHsp As String
        Get
            Return a_mdiger_giris
        End Get
        Set(ByVal Value As String)
            a_mdiger_giris = Mid(Value, 1, 30).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_AlimIndirimHsp As String
        Get
            Return a_malim_indirim
        End Get
        Set(ByVal Value As String)
            a_malim_indirim = Mid(Value, 1, 30).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_SatisHsp As String
        Get
            Return a_msatis
        End Get
        Set(ByVal Value As String)
            a_msatis = Mid(Value, 1, 30).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_SarfHsp As String
        Get
            Return a_msarf
        End Get
        Set(ByVal Value As String)
            a_msarf = Mid(Value, 1, 30).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_FireHsp As String
        Get
            Return a_mfire
        End Get
        Set(ByVal Value As String)
            a_mfire = Mid(Value, 1, 30).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_SatisIadeHsp As String
        Get
            Return a_msatis_iade
        End Get
        Set(ByVal Value As String)
            a_msatis_iade = Mid(Value, 1, 30).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_SatisIndHsp As String
        Get
            Return a_msatis_indirim
        End Get
        Set(ByVal Value As String)
            a_msatis_indirim = Mid(Value, 1, 30).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_DigerCikisHsp As String
        Get
            Return a_mdiger_cikis
        End Get
        Set(ByVal Value As String)
            a_mdiger_cikis = Mid(Value, 1, 30).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_OtvID As Long
        Get
            Return a_otvid
        End Get
        Set(ByVal Value As Long)
            a_otvid = Value
        End Set
    End Property

    Public Property Stok_EticaretKResim As String
        Get
            Return a_kresim
        End Get
        Set(ByVal Value As String)
            ' The two image paths allow 250 characters, while Stok_Resim further down allows only
            ' 10.
            a_kresim = Mid(Value, 1, 250).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_EticaretBResim As String
        Get
            Return a_bresim
        End Get
        Set(ByVal Value As String)
            a_bresim = Mid(Value, 1, 250).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_OzelFiyat1 As Double
        Get
            Return a_ofiyat1
        End Get
        Set(ByVal Value As Double)
            ' The six special prices, their currency ids and their discounts are plain numbers.
            ' The stoklot lookup path re-reads the prices and discounts but not the currency ids.
            a_ofiyat1 = Value
        End Set
    End Property

    Public Property Stok_OzelFiyat2 As Double
        Get
            Return a_ofiyat2
        End Get
        Set(ByVal Value As Double)
            a_ofiyat2 = Value
        End Set
    End Property

    Public Property Stok_OzelFiyat3 As Double
        Get
            Return a_ofiyat3
        End Get
        Set(ByVal Value As Double)
            a_ofiyat3 = Value
        End Set
    End Property

    Public Property Stok_OzelFiyat4 As Double
        Get
            Return a_ofiyat4
        End Get
        Set(ByVal Value As Double)
            a_ofiyat4 = Value
        End Set
    End Property

    Public Property Stok_OzelFiyat5 As Double
        Get
            Return a_ofiyat5
        End Get
        Set(ByVal Value As Double)
            a_ofiyat5 = Value
        End Set
    End Property

    Public Property Stok_OzelFiyat6 As Double
        Get
            Return a_ofiyat6
        End Get
        Set(ByVal Value As Double)
            a_ofiyat6 = Value
        End Set
    End Property
    Public Property Stok_OzelFiyatKur1 As Long
        Get
            Return a_ofkurid1
        End Get
        Set(ByVal Value As Long)
            a_ofkurid1 = Value
        End Set
    End Property

    Public Property Stok_OzelFiyatKur2 As Long
        Get
            Return a_ofkurid2
        End Get
        Set(ByVal Value As Long)
            a_ofkurid2 = Value
        End Set
    End Property

    Public Property Stok_OzelFiyatKur3 As Long
        Get
            Return a_ofkurid3
        End Get
        Set(ByVal Value As Long)
            a_ofkurid3 = Value
        End Set
    End Property

    Public Property Stok_OzelFiyatKur4 As Long
        Get
            Return a_ofkurid4
        End Get
        Set(ByVal Value As Long)
            a_ofkurid4 = Value
        End Set
    End Property

    Public Property Stok_OzelFiyatKur5 As Long
        Get
            Return a_ofkurid5
        End Get
        Set(ByVal Value As Long)
            a_ofkurid5 = Value
        End Set
    End Property

    Public Property Stok_OzelFiyatKur6 As Long
        Get
            Return a_ofkurid6
        End Get
        Set(ByVal Value As Long)
            a_ofkurid6 = Value
        End Set
    End Property

    Public Property Stok_Puani As Double
        Get
            Return a_puan
        End Get
        Set(ByVal Value As Double)
            a_puan = Value
        End Set
    End Property

    Public Property Stok_PluKodu As String
        Get
            Return a_tplu
        End Get
        Set(ByVal Value As String)
            ' Capped at 20 characters, the same width as the register section code and the shelf
            ' location.
            a_tplu = Mid(Value, 1, 20).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_YazarKasaKisimKodu As String
        Get
            Return a_ykasa
        End Get
        Set(ByVal Value As String)
            a_ykasa = Mid(Value, 1, 20).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_BarkodTuru As String
        Get
            Return a_bartip
        End Get
        Set(ByVal Value As String)
            ' Capped at 20 characters. When parameter 084 is on, barkodKontrol validates the main
            ' barcode against this type. Only the exact names "PLU", "TERAZİ", "INT2of5", "EAN14",
            ' "EAN13" and "EAN8" trigger any rule.
            a_bartip = Mid(Value, 1, 20).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_Marka As String
        Get
            Return a_marka
        End Get
        Set(ByVal Value As String)
            ' Brand and model each allow 100 characters.
            a_marka = Mid(Value, 1, 100).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_Model As String
        Get
            Return a_model
        End Get
        Set(ByVal Value As String)
            a_model = Mid(Value, 1, 100).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_RafYeri As String
        Get
            Return a_raf
        End Get
        Set(ByVal Value As String)
            a_raf = Mid(Value, 1, 20).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_Grup4 As String
        Get
            Return a_grup4
        End Get
        Set(ByVal Value As String)
            a_grup4 = Mid(Value, 1, 100).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_Grup5 As String
        Get
            Return a_grup5
        End Get
        Set(ByVal Value As String)
            a_grup5 = Mid(Value, 1, 100).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_Grup6 As String
        Get
            Return a_grup6
        End Get
        Set(ByVal Value As String)
            a_grup6 = Mid(Value, 1, 100).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_IntPesinFiyat As Double
        Get
            Return a_intpfiyat
        End Get
        Set(ByVal Value As Double)
            a_intpfiyat = Value
        End Set
    End Property

    Public Property Stok_IntVadeFiyat As Double
        Get
            Return a_intvfiyat
        End Get
        Set(ByVal Value As Double)
            a_intvfiyat = Value
        End Set
    End Property

    Public Property Stok_Akpas As String
        Get
            Return a_akpas
        End Get
        Set(ByVal Value As String)
            ' Keeps only the first 10 characters.
            a_akpas = Mid(Value, 1, 10).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_IntPesinFiyatKur As Long
        Get
            Return a_pesfkurid
        End Get
        Set(ByVal Value As Long)
            a_pesfkurid = Value
        End Set
    End Property

    Public Property Stok_IntVadeFiyatKur As Long
        Get
            Return a_vadfkurid
        End Get
        Set(ByVal Value As Long)
            a_vadfkurid = Value
        End Set
    End Property

    Public Property Stok_IlkGirenIlkCikar As Double
        Get
            Return a_mailkgilkc
        End Get
        Set(ByVal Value As Double)
            a_mailkgilkc = Value
        End Set
    End Property

    Public Property Stok_IlkGirenIlkCikarTarih As String
        Get
            Return a_mailkgilkctar
        End Get
        Set(ByVal Value As String)
            ' Capped at 10 characters. Kart_Guncelle passes a non-blank value through TTAR.TR2UK
            ' and writes it; a blank value leaves the stored date unchanged.
            a_mailkgilkctar = Mid(Value, 1, 10).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_SonGirenIlkCikar As Double
        Get
            Return a_masongilkc
        End Get
        Set(ByVal Value As Double)
            a_masongilkc = Value
        End Set
    End Property

    Public Property Stok_SonGirenIlkCikarTarih As String
        Get
            Return a_masongilkctar
        End Get
        Set(ByVal Value As String)
            ' Same rule as the first cost date: written by Kart_Guncelle only when non-blank.
            a_masongilkctar = Mid(Value, 1, 10).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_OrtalamaMaliyet As Double
        Get
            Return a_mayuragort
        End Get
        Set(ByVal Value As Double)
            a_mayuragort = Value
        End Set
    End Property

    Public Property Stok_OrtalamaMaliyetTarih As String
        Get
            Return a_mayuragorttar
        End Get
        Set(ByVal Value As String)
            ' Same rule as the other cost dates: written by Kart_Guncelle only when non-blank.
            a_mayuragorttar = Mid(Value, 1, 10).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_1BirimBarkod As String
        Get
            Return a_1brmbar
        End Get
        Set(ByVal Value As String)
            ' Capped at 30 characters. Kart_Kontrol checks it against other cards' first unit
            ' barcodes, stoklot lot names and assortment barcodes.
            a_1brmbar = Mid(Value, 1, 30).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_1BirimFiyat As Double
        Get
            Return a_1brmfiy
        End Get
        Set(ByVal Value As Double)
            a_1brmfiy = Value
        End Set
    End Property

    ''' <summary>
    ''' The property name has a dotted capital İ after F, so callers must use this exact spelling.
    ''' The setter stores the value as given.
    ''' </summary>
    Public Property Stok_1BirimFİyatKurID As Long
        Get
            Return a_1brmkurid
        End Get
        Set(ByVal Value As Long)
            a_1brmkurid = Value
        End Set
    End Property

    Public Property Stok_2BirimBarkod As String
        Get
            Return a_2brmbar
        End Get
        Set(ByVal Value As String)
            ' Capped at 30 characters and checked the same way as the first unit barcode, but
            ' against other cards' second unit barcodes.
            a_2brmbar = Mid(Value, 1, 30).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_2BirimFiyat As Double
        Get
            Return a_2brmfiy
        End Get
        Set(ByVal Value As Double)
            a_2brmfiy = Value
        End Set
    End Property

    Public Property Stok_2BirimFİyatKurID As Long
        Get
            Return a_2brmkurid
        End Get
        Set(ByVal Value As Long)
            a_2brmkurid = Value
        End Set
    End Property

    Public Property Stok_OzelIndirimVergisi As Double
        Get
            Return a_oivy
        End Get
        Set(ByVal Value As Double)
            a_oivy = Value
        End Set
    End Property

    Public Property Stok_UretimMaliyeti As Double
        Get
            Return a_mauretim
        End Get
        Set(ByVal Value As Double)
            a_mauretim = Value
        End Set
    End Property

    Public Property Stok_UretimMaliyetTarihi As String
        Get
            Return a_mauretimtar
        End Get
        Set(ByVal Value As String)
            ' Written by Kart_Guncelle only when non-blank, after conversion through TTAR.TR2UK.
            a_mauretimtar = Mid(Value, 1, 10).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_En As Double
        Get
            Return a_xen
        End Get
        Set(ByVal Value As Double)
            a_xen = Value
        End Set
    End Property

    Public Property Stok_Boy As Double
        Get
            Return a_xboy
        End Get
        Set(ByVal Value As Double)
            a_xboy = Value
        End Set
    End Property

    Public Property Stok_Yukseklik As Double
        Get
            Return a_xyuk
        End Get
        Set(ByVal Value As Double)
            a_xyuk = Value
        End Set
    End Property

    Public Property Stok_Agirlik As Double
        Get
            Return a_xagir
        End Get
        Set(ByVal Value As Double)
            a_xagir = Value
        End Set
    End Property

    Public Property Stok_Renk As Long
        Get
            Return a_xrenk
        End Get
        Set(ByVal Value As Long)
            a_xrenk = Value
        End Set
    End Property

    Public Property Stok_UretimSuresi As Long
        Get
            Return a_xursur
        End Get
        Set(ByVal Value As Long)
            a_xursur = Value
        End Set
    End Property

    Public Property Stok_Resim As String
        Get
            Return a_resim
        End Get
        Set(ByVal Value As String)
            ' Capped at 10 characters, far shorter than the 250 allowed for the two image paths
            ' above.
            a_resim = Mid(Value, 1, 10).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_SerilolKullanimi As Long
        Get
            Return a_selo
        End Get
        Set(ByVal Value As Long)
            a_selo = Value
        End Set
    End Property

    Public Property Stok_KdvDH As String
        Get
            Return a_kdvdh
        End Get
        Set(ByVal Value As String)
            ' Keeps only the first character.
            a_kdvdh = Mid(Value, 1, 1).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_OpsiyonGun As Long
        Get
            Return a_opsgun
        End Get
        Set(ByVal Value As Long)
            a_opsgun = Value
        End Set
    End Property

    Public Property Stok_BoyID As Long
        Get
            Return a_boyid
        End Get
        Set(ByVal Value As Long)
            a_boyid = Value
        End Set
    End Property

    Public Property Stok_RenkKullanimi As Long
        Get
            Return a_kulrenk
        End Get
        Set(ByVal Value As Long)
            a_kulrenk = Value
        End Set
    End Property

    Public Property Stok_BedenKullanimi As Long
        Get
            Return a_kulbeden
        End Get
        Set(ByVal Value As Long)
            a_kulbeden = Value
        End Set
    End Property

    Public Property Stok_KavalaKullanimi As Long
        Get
            Return a_kulkavala
        End Get
        Set(ByVal Value As Long)
            a_kulkavala = Value
        End Set
    End Property

    Public Property Stok_RenkID As Long
        Get
            Return a_renkid
        End Get
        Set(ByVal Value As Long)
            a_renkid = Value
        End Set
    End Property

    Public Property Stok_RenkKodu As Long
        Get
            Return a_renk
        End Get
        Set(ByVal Value As Long)
            a_renk = Value
        End Set
    End Property

    Public Property Stok_BedenID As Long
        Get
            Return a_bedenid
        End Get
        Set(ByVal Value As Long)
            a_bedenid = Value
        End Set
    End Property

    Public Property Stok_BedenMetni As String
        Get
            Return a_beden
        End Get
        Set(ByVal Value As String)
            ' Capped at 10 characters, like the text field that follows the next id.
            a_beden = Mid(Value, 1, 10).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_KavalaID As Long
        Get
            Return a_kavalaid
        End Get
        Set(ByVal Value As Long)
            a_kavalaid = Value
        End Set
    End Property

    Public Property Stok_KavalaMetni As String
        Get
            Return a_kavala
        End Get
        Set(ByVal Value As String)
            a_kavala = Mid(Value, 1, 10).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_RenkAdi As String
        Get
            Return a_renkadi
        End Get
        Set(ByVal Value As String)
            ' Capped at 50 characters.
            a_renkadi = Mid(Value, 1, 50).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_ReferansStokID As Long
        Get
            Return a_refstokid
        End Get
        Set(ByVal Value As Long)
            a_refstokid = Value
        End Set
    End Property

    Public Property Stok_ReferansTipi As String
        Get
            Return a_reftip
        End Get
        Set(ByVal Value As String)
            ' Keeps only the first character. Its default "S" is restored by KART_Temizle.
            a_reftip = Mid(Value, 1, 1).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_SubeID As Long
        Get
            Return a_subeid
        End Get
        Set(ByVal Value As Long)
            a_subeid = Value
        End Set
    End Property

    Public Property Stok_Bilgi1 As String
        Get
            Return a_bilgi1
        End Get
        Set(ByVal Value As String)
            ' Each of the twenty Bilgi fields is capped at 500 characters.
            a_bilgi1 = Mid(Value, 1, 500).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_Bilgi2 As String
        Get
            Return a_bilgi2
        End Get
        Set(ByVal Value As String)
            a_bilgi2 = Mid(Value, 1, 500).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_Bilgi3 As String
        Get
            Return a_bilgi3
        End Get
        Set(ByVal Value As String)
            a_bilgi3 = Mid(Value, 1, 500).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_Bilgi4 As String
        Get
            Return a_bilgi4
        End Get
        Set(ByVal Value As String)
            a_bilgi4 = Mid(Value, 1, 500).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_Bilgi5 As String
        Get
            Return a_bilgi5
        End Get
        Set(ByVal Value As String)
            a_bilgi5 = Mid(Value, 1, 500).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_Bilgi6 As String
        Get
            Return a_bilgi6
        End Get
        Set(ByVal Value As String)
            a_bilgi6 = Mid(Value, 1, 500).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_Bilgi7 As String
        Get
            Return a_bilgi7
        End Get
        Set(ByVal Value As String)
            a_bilgi7 = Mid(Value, 1, 500).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_Bilgi8 As String
        Get
            Return a_bilgi8
        End Get
        Set(ByVal Value As String)
            a_bilgi8 = Mid(Value, 1, 500).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_Bilgi9 As String
        Get
            Return a_bilgi9
        End Get
        Set(ByVal Value As String)
            a_bilgi9 = Mid(Value, 1, 500).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_Bilgi10 As String
        Get
            Return a_bilgi10
        End Get
        Set(ByVal Value As String)
            a_bilgi10 = Mid(Value, 1, 500).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_OzelFiyatIsk1 As Double
        Get
            Return a_ofiyisk1
        End Get
        Set(ByVal Value As Double)
            a_ofiyisk1 = Value
        End Set
    End Property

    Public Property Stok_OzelFiyatIsk2 As Double
        Get
            Return a_ofiyisk2
        End Get
        Set(ByVal Value As Double)
            a_ofiyisk2 = Value
        End Set
    End Property

    Public Property Stok_OzelFiyatIsk3 As Double
        Get
            Return a_ofiyisk3
        End Get
        Set(ByVal Value As Double)
            a_ofiyisk3 = Value
        End Set
    End Property

    Public Property Stok_OzelFiyatIsk4 As Double
        Get
            Return a_ofiyisk4
        End Get
        Set(ByVal Value As Double)
            a_ofiyisk4 = Value
        End Set
    End Property

    Public Property Stok_OzelFiyatIsk5 As Double
        Get
            Return a_ofiyisk5
        End Get
        Set(ByVal Value As Double)
            a_ofiyisk5 = Value
        End Set
    End Property

    Public Property Stok_OzelFiyatIsk6 As Double
        Get
            Return a_ofiyisk6
        End Get
        Set(ByVal Value As Double)
            a_ofiyisk6 = Value
        End Set
    End Property

    Public Property Stok_1BirimBarkodTip As String
        Get
            Return a_1brmbartip
        End Get
        Set(ByVal Value As String)
            ' Capped at 20 characters. barkodKontrol validates the first unit barcode against this
            ' type, using the same type names as the main barcode type.
            a_1brmbartip = Mid(Value, 1, 20).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_2BirimBarkodTip As String
        Get
            Return a_2brmbartip
        End Get
        Set(ByVal Value As String)
            ' Pairs with the second unit barcode in the format checks of Kart_Kontrol.
            a_2brmbartip = Mid(Value, 1, 20).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_Bilgi11 As String
        Get
            Return a_bilgi11
        End Get
        Set(ByVal Value As String)
            ' Bilgi11 to Bilgi20 keep the same 500-character cap. In the INSERT column list they
            ' come after the two unit barcode types, not right after Bilgi10.
            a_bilgi11 = Mid(Value, 1, 500).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_Bilgi12 As String
        Get
            Return a_bilgi12
        End Get
        Set(ByVal Value As String)
            a_bilgi12 = Mid(Value, 1, 500).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_Bilgi13 As String
        Get
            Return a_bilgi13
        End Get
        Set(ByVal Value As String)
            a_bilgi13 = Mid(Value, 1, 500).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_Bilgi14 As String
        Get
            Return a_bilgi14
        End Get
        Set(ByVal Value As String)
            a_bilgi14 = Mid(Value, 1, 500).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_Bilgi15 As String
        Get
            Return a_bilgi15
        End Get
        Set(ByVal Value As String)
            a_bilgi15 = Mid(Value, 1, 500).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_Bilgi16 As String
        Get
            Return a_bilgi16
        End Get
        Set(ByVal Value As String)
            a_bilgi16 = Mid(Value, 1, 500).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_Bilgi17 As String
        Get
            Return a_bilgi17
        End Get
        Set(ByVal Value As String)
            a_bilgi17 = Mid(Value, 1, 500).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_Bilgi18 As String
        Get
            Return a_bilgi18
        End Get
        Set(ByVal Value As String)
            a_bilgi18 = Mid(Value, 1, 500).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_Bilgi19 As String
        Get
            Return a_bilgi19
        End Get
        Set(ByVal Value As String)
            a_bilgi19 = Mid(Value, 1, 500).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_Bilgi20 As String
        Get
            Return a_bilgi20
        End Get
        Set(ByVal Value As String)
            a_bilgi20 = Mid(Value, 1, 500).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_AlinanFiyatFarkiHsp As String
        Get
            Return a_mafiyatfarki
        End Get
        Set(ByVal Value As String)
            ' Capped at 30 characters, like the other account fields.
            a_mafiyatfarki = Mid(Value, 1, 30).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_VerilenFiyatFarkiHsp As String
        Get
            Return a_msfiyatfarki
        End Get
        Set(ByVal Value As String)
            a_msfiyatfarki = Mid(Value, 1, 30).Replace("'", "´")
        End Set
    End Property

    Public Property Stok_EticaretPIsk As Double
        Get
            Return a_intpfisk
        End Get
        Set(ByVal Value As Double)
            a_intpfisk = Value
        End Set
    End Property

    Public Property Stok_EticaretVIsk As Double
        Get
            Return a_intvfisk
        End Get
        Set(ByVal Value As Double)
            a_intvfisk = Value
        End Set
    End Property

    ''' <summary>
    ''' Result text of the last Kart_Ekle or Kart_Guncelle. It is empty when that call passed
    ''' validation and wrote the row, and holds a message otherwise. KART_Temizle does not reset it,
    ''' so callers should read it straight after a save.
    ''' </summary>
    Public Hata_Text As String = ""

    ''' <summary>
    ''' Returns an empty string when the card may be saved, or the message for the first failed
    ''' rule. Checks run in a fixed order: required fields, barcode collisions within the card, each
    ''' barcode against the database, then optional format checks. Only reads are issued, so a
    ''' failure leaves the database unchanged.
    ''' </summary>
    Private Function Kart_Kontrol() As String
        Dim KONTROL As String = ""
        Dim DT As New DataTable
        Dim SQL As String

        ' Required fields are tested in the order code, name, type, unit, and only the first
        ' missing one is reported.
        If a_kod = "" Then
            KONTROL = "Kod hanesini boş bırakamazssınız."
            Return KONTROL
        ElseIf a_adi = "" Then
            KONTROL = "İsim hanesini boş bırakamazssınız."
            Return KONTROL
        ElseIf a_tur = "" Then
            KONTROL = "Stok türü boş bırakamazssınız."
            Return KONTROL
        ElseIf a_birim = "" Then
            KONTROL = "Stok Ana Birimi Boş Olamaz."
            Return KONTROL
        ElseIf Not String.IsNullOrEmpty(Trim$(a_barkod)) AndAlso Trim$(a_barkod) = a_1brmbar Then
            KONTROL = "Barkod ile 1.Birim Barkodu Aynı Olamaz!"
            Return KONTROL
        ElseIf Not String.IsNullOrEmpty(Trim$(a_barkod)) AndAlso Trim$(a_barkod) = a_2brmbar Then
            KONTROL = "Barkod ile 2.Birim Barkodu Aynı Olamaz!"
            Return KONTROL
        ElseIf Not String.IsNullOrEmpty(Trim$(a_barkod)) AndAlso a_1brmbar = a_2brmbar Then
            If a_1brmbar <> "" AndAlso a_2brmbar <> "" AndAlso a_1brmbar = a_2brmbar Then
                KONTROL = "1.Birim Barkod ile 2.Birim Barkodu Aynı Olamaz!"
                Return KONTROL
            End If
        End If

        ' Each non-blank barcode is checked against three sources in the same order: other stok
        ' rows with the own id excluded, stoklot lot names joined to their stok row, and
        ' stok_asortimas barcodes. The last two queries do not filter by a_id, so any match there
        ' blocks the value.
        If Trim$(a_barkod) <> "" Then
            SQL = ""
            SQL = "Select a_barkod, a_kod"
            ' KUL.tfrm is prefixed to every table name in this class, so each query targets the
            ' same set of prefixed tables.
            SQL = SQL & " FROM " & KUL.tfrm & "stok"
            SQL = SQL & " WHERE (a_barkod = N'" & a_barkod & "') and a_id <> " & a_id & ""
            DT = SQL_TABLO(SQL, "T")
            If DT.Rows.Count <> 0 Then
                ' Looks up the fixed parts of the message through Sozlukde_Bul with L_LISAN and
                ' places the clashing card's code between them.
                KONTROL = Sozlukde_Bul("Bu Barkod Numarası ", L_LISAN) & NULA(DT, 0, "a_kod") & Sozlukde_Bul(" Nolu Stokta Kullanılıyor!!!Lütfen Başka Bir Barkod Veriniz!!!", L_LISAN)
                Return KONTROL
            End If

            SQL = ""
            SQL = "SELECT " & KUL.tfrm & "stoklot.a_sid, " & KUL.tfrm & "stoklot.a_lotadi, " & KUL.tfrm & "stok.a_kod, " & KUL.tfrm & "stok.a_adi"
            SQL = SQL & " FROM " & KUL.tfrm & "stoklot INNER JOIN"
            SQL = SQL & " " & KUL.tfrm & "stok ON " & KUL.tfrm & "stoklot.a_sid = " & KUL.tfrm & "stok.a_id"
            SQL = SQL & " WHERE (" & KUL.tfrm & "stoklot.a_lotadi = N'" & a_barkod & "')"
            DT = SQL_TABLO(SQL, "T")
            If DT.Rows.Count <> 0 Then
                ' Builds this message directly, without Sozlukde_Bul, showing the code and name of
                ' the stock that owns the matching lot.
                KONTROL = "Kodu : " & NULA(DT, 0, "a_kod") & vbCrLf & "Adi  : " & NULA(DT, 0, "a_adi") & vbCrLf & "olan bir stok bu Ek barkodu kullanıyor."
                Return KONTROL
            End If

            SQL = "SELECT a_id, a_kod, a_adi, a_barkod"
            SQL = SQL & " FROM " & KUL.tfrm & "stok_asortimas"
            SQL = SQL & " WHERE (a_barkod = N'" & a_barkod & "')"
            DT = SQL_TABLO(SQL, "T")
            If DT.Rows.Count <> 0 Then
                KONTROL = "Asorti barkod çakışması Asorti : " & NULA(DT, 0, "a_adi")
                Return KONTROL
            End If
        End If

        ' Runs the same three checks for the first unit barcode. Its stok query compares only
        ' against other rows' a_1brmbar, not against their main or second barcodes.
        If Trim$(a_1brmbar) <> "" Then
            SQL = ""
            SQL = "Select a_1brmbar, a_kod"
            SQL = SQL & " FROM " & KUL.tfrm & "stok"
            SQL = SQL & " WHERE (a_1brmbar = N'" & a_1brmbar & "') and a_id <> " & a_id & ""
            DT = SQL_TABLO(SQL, "T")
            If DT.Rows.Count <> 0 Then
                KONTROL = Sozlukde_Bul("Bu Barkod Numarası ", L_LISAN) & NULA(DT, 0, "a_kod") & Sozlukde_Bul(" Nolu Stokta Kullanılıyor!!!Lütfen Başka Bir Barkod Veriniz!!!", L_LISAN)
                Return KONTROL
            End If

            SQL = ""
            SQL = "SELECT " & KUL.tfrm & "stoklot.a_sid, " & KUL.tfrm & "stoklot.a_lotadi, " & KUL.tfrm & "stok.a_kod, " & KUL.tfrm & "stok.a_adi"
            SQL = SQL & " FROM " & KUL.tfrm & "stoklot INNER JOIN"
            SQL = SQL & " " & KUL.tfrm & "stok ON " & KUL.tfrm & "stoklot.a_sid = " & KUL.tfrm & "stok.a_id"
            SQL = SQL & " WHERE (" & KUL.tfrm & "stoklot.a_lotadi = N'" & a_1brmbar & "')"
            DT = SQL_TABLO(SQL, "T")
            If DT.Rows.Count <> 0 Then
                KONTROL = "Kodu : " & NULA(DT, 0, "a_kod") & vbCrLf & "Adi  : " & NULA(DT, 0, "a_adi") & vbCrLf & "olan bir stok bu Ek barkodu kullanıyor."
                Return KONTROL
            End If

            SQL = "SELECT a_id, a_kod, a_adi, a_barkod"
            SQL = SQL & " FROM " & KUL.tfrm & "stok_asortimas"
            SQL = SQL & " WHERE (a_barkod = N'" & a_1brmbar & "')"
            DT = SQL_TABLO(SQL, "T")
            If DT.Rows.Count <> 0 Then
                KONTROL = "Asorti barkod çakışması Asorti : " & NULA(DT, 0, "a_adi")
                Return KONTROL
            End If
        End If

        ' Runs the same three checks for the second unit barcode, again comparing only against
        ' other rows' a_2brmbar in the stok table.
        If Trim$(a_2brmbar) <> "" Then
            SQL = ""
            SQL = "Select a_2brmbar, a_kod"
            SQL = SQL & " FROM " & KUL.tfrm & "stok"
            SQL = SQL & " WHERE (a_2brmbar = N'" & a_2brmbar & "') and a_id <> " & a_id & ""
            DT = SQL_TABLO(SQL, "T")
            If DT.Rows.Count <> 0 Then
                KONTROL = Sozlukde_Bul("Bu Barkod Numarası ", L_LISAN) & NULA(DT, 0, "a_kod") & Sozlukde_Bul(" Nolu Stokta Kullanılıyor!!!Lütfen Başka Bir Barkod Veriniz!!!", L_LISAN)
                Return KONTROL
            End If

            SQL = ""
            SQL = "SELECT " & KUL.tfrm & "stoklot.a_sid, " & KUL.tfrm & "stoklot.a_lotadi, " & KUL.tfrm & "stok.a_kod, " & KUL.tfrm & "stok.a_adi"
            SQL = SQL & " FROM " & KUL.tfrm & "stoklot INNER JOIN"
            SQL = SQL & " " & KUL.tfrm & "stok ON " & KUL.tfrm & "stoklot.a_sid = " & KUL.tfrm & "stok.a_id"
            SQL = SQL & " WHERE (" & KUL.tfrm & "stoklot.a_lotadi = N'" & a_2brmbar & "')"
            DT = SQL_TABLO(SQL, "T")
            If DT.Rows.Count <> 0 Then
                KONTROL = "Kodu : " & NULA(DT, 0, "a_kod") & vbCrLf & "Adi  : " & NULA(DT, 0, "a_adi") & vbCrLf & "olan bir stok bu Ek barkodu kullanıyor."
                Return KONTROL
            End If

            SQL = "SELECT a_id, a_kod, a_adi, a_barkod"
            SQL = SQL & " FROM " & KUL.tfrm & "stok_asortimas"
            SQL = SQL & " WHERE (a_barkod = N'" & a_2brmbar & "')"
            DT = SQL_TABLO(SQL, "T")
            If DT.Rows.Count <> 0 Then
                KONTROL = "Asorti barkod çakışması Asorti : " & NULA(DT, 0, "a_adi")
                Return KONTROL
            End If
        End If

        ' Format checks run only when parameter 084 evaluates to 1. barkodKontrol returns the text
        ' "True" for a valid barcode, so each result is compared with CStr(True), and the first
        ' other result is returned as the error.
        If Val(Parametre(-1, "084")) = 1 Then
            ' Empty barcodes are checked too. With type "EAN13", an empty string fails the length
            ' test, while an empty type passes.
            KONTROL = barkodKontrol(a_barkod, a_bartip)
            If KONTROL <> CStr(True) Then Return KONTROL
            KONTROL = barkodKontrol(a_1brmbar, a_1brmbartip)
            If KONTROL <> CStr(True) Then Return KONTROL
            KONTROL = barkodKontrol(a_2brmbar, a_2brmbartip)
            If KONTROL <> CStr(True) Then Return KONTROL
            ' Reset so that success returns the empty string callers test for; otherwise the last
            ' "True" would be returned and read as an error.
            KONTROL = ""
        End If
        ' When the format parameter is off and nothing failed, KONTROL still holds the empty
        ' string from its declaration.
        Return (KONTROL)
    End Function

    ''' <summary>
    ''' Checks txtbox against the rules of the barcode type named in CB. It returns a message for
    ''' the first failed rule, or "True" when the barcode passes. Types match exactly, so an empty
    ''' or unknown type, or a name in different case, passes without any check.
    ''' </summary>
    Public Function barkodKontrol(ByVal txtbox As String, ByVal CB As String) As String
        If CB = "PLU" Then
            ' Length is tested before the numeric test, so "12a" reports the length message first.
            If Len(txtbox) <> 4 Then Return "PLU için Barkod 4 basamaklı olmalıdır."
            If Not IsNumeric(txtbox) Then Return "PLU için Barkod nümerik olmalıdır."
        End If
        If CB = "TERAZİ" Then
            ' Uses And rather than AndAlso, which gives the same result here: any length other
            ' than 5 or 6 fails.
            If Len(txtbox) <> 5 And Len(txtbox) <> 6 Then Return "TERAZİ için Barkod 5 veya 6 basamaklı olmalıdır."
            If Not IsNumeric(txtbox) Then Return "TERAZİ için Barkod nümerik olmalıdır."
        End If
        If CB = "INT2of5" Then
            ' Any length is accepted for this type, as long as IsNumeric accepts the text.
            If Not IsNumeric(txtbox) Then Return "Barkod nümerik olmalıdır."
        End If
        If CB = "EAN14" Then
            If Len(txtbox) <> 14 Then Return "Barkod 14 basamaklı olmalıdır."
            If Not IsNumeric(txtbox) Then Return "Barkod nümerik olmalıdır."
        End If
        If CB = "EAN13" Then
            If Len(txtbox) <> 13 Then Return "Barkod 13 basamaklı olmalıdır."
            If Not IsNumeric(txtbox) Then Return "Barkod nümerik olmalıdır."
            ' Recomputes the check digit from the first 12 digits and compares it with digit 13.
            ' Example: 123456789012 gives 8, so 1234567890128 passes and 1234567890125 fails.
            If ean13_ean8_Kontrol("EAN13", txtbox) <> Mid(txtbox, 13, 1) Then Return "EAN13 formatında bir barkod olamalıdır."
        End If
        If CB = "EAN8" Then
            If Len(txtbox) <> 8 Then Return "Barkod 8 basamaklı olmalıdır."
            If Not IsNumeric(txtbox) Then Return "Barkod nümerik olmalıdır."
            ' Recomputes the check digit from the first 7 digits and compares it with digit 8.
            ' Example: 1234567 gives 0, so 12345670 passes.
            If ean13_ean8_Kontrol("EAN8", txtbox) <> Mid(txtbox, 8, 1) Then Return "EAN8 formatında bir barkod olamalıdır."
        End If
        ' Returning True from a String function yields the text "True", which Kart_Kontrol
        ' compares against.
        Return True 'Barkod doğru formatta
    End Function

    ''' <summary>
    ''' Computes the modulo-10 check digit over the first 7 digits (EAN8) or the first 12 digits
    ''' (EAN13). barkodKontrol calls it only after the length and numeric tests pass, so every Mid
    ''' call here reads one digit. An unknown TIP returns 0.
    ''' </summary>
    Private Function ean13_ean8_Kontrol(ByVal TIP As String, ByVal barkod As String) As Byte
        Dim K As Byte = 0
        Dim bark13 As String = ""
        Dim toplam As Long = 0
        Dim sayac As Integer = 0

        ean13_ean8_Kontrol = 0
        bark13 = barkod
        Select Case TIP
            Case "EAN8"
                toplam = 0
                For sayac = 1 To 7
                    ' EAN8 counts positions from the left, weighting odd positions by 3 and even
                    ' positions by 1.
                    If sayac Mod 2 = 0 Then  ' Çift sayılar
                        toplam = CLng(toplam + CDbl(Mid(bark13, sayac, 1)) * 1)  'Çarpan 1
                    Else                     'Tek sayılar
                        toplam = CLng(toplam + CDbl(Mid(bark13, sayac, 1)) * 3)  'çarpan 3
                    End If
                Next
                ' Drops the last digit of toplam, adds one and multiplies by 10, which gives the
                ' next multiple of ten above toplam, then subtracts toplam. Example: toplam 60
                ' gives "6", then 70 − 60 = 10, which the next line maps to 0. For toplam 7 the
                ' prefix is empty, Val gives 0, and 10 − 7 = 3.
                K = ((Val(Mid(toplam.ToString, 1, toplam.ToString.Length - 1)) + 1) * 10) - (toplam)
                If K = 10 Then K = 0
            Case "EAN13"
                toplam = 0
                For sayac = 1 To 12
                    ' EAN13 reverses the weights: even positions by 3, odd positions by 1. For
                    ' 123456789012, the odd digits sum to 26 and the even digits to 22, times 3
                    ' gives 66; the total is 92 and the check digit is 100 − 92 = 8.
                    If sayac Mod 2 = 0 Then  ' çift sayılar
                        toplam = CLng(toplam + CDbl(Mid(bark13, sayac, 1)) * 3)  'çarpan 3
                    Else                     ' tek saılar
                        toplam = CLng(toplam + CDbl(Mid(bark13, sayac, 1)) * 1)  'çarpan 1
                    End If
                Next
                ' Same next-multiple-of-ten rule as EAN8, with 10 mapped to 0 on the next line.
                K = ((Val(Mid(toplam.ToString, 1, toplam.ToString.Length - 1)) + 1) * 10) - (toplam)
                If K = 10 Then K = 0
        End Select
        Return (K)
    End Function

    ''' <summary>
    ''' Inserts the fields as a new stok row and returns the new id. It returns 0, with Hata_Text
    ''' set, when validation, the duplicate-code check or the insert fails. a_id is overwritten with
    ''' the id from TSAY.MAX_Stok(1) before the insert, so the caller does not clear it first.
    ''' </summary>
    Public Function Kart_Ekle() As Integer
        Dim SQL As String
        Dim DT As New DataTable
        ' Validation runs before any database write; a non-empty message ends the call with 0.
        Hata_Text = Kart_Kontrol()
        If Hata_Text <> "" Then Return (0)

        SQL = ""
        SQL = "SELECT a_id, a_kod, a_adi, a_barkod"
        SQL = SQL & " FROM " & KUL.tfrm & "stok"
        ' Exact match on the code. No id exclusion is needed because the card is not yet stored.
        SQL = SQL & " WHERE a_kod = N'" & a_kod & "'"
        DT = SQL_TABLO(SQL, "T")
        ' A duplicate code returns before an id is taken from TSAY.MAX_Stok.
        If DT.Rows.Count <> 0 Then Hata_Text = "Kod Tekrarı" : Return (0)
        a_id = TSAY.MAX_Stok(1)
        ' The column list and the VALUES lines below must keep the same order and count. Each
        ' value line fills the column at the same position.
        SQL = "INSERT INTO " & KUL.tfrm & "stok"
        SQL = SQL & " (a_id, a_kod, a_adi, a_aadi, a_birim, a_tur, a_ekod, a_eadi, a_okod, a_barkod, "
        SQL = SQL & " a_1birim, a_1brmcar, a_2birim, a_2brmcar, a_alkdvor, a_sakdvor, a_aisk, a_sisk,a_acik, a_giren, "
        SQL = SQL & " a_cikan, a_kalan, a_afiyat, a_sfiyat, a_flkul, a_afliste, a_sfliste, a_cuser, a_cdate, a_ctime, "
        SQL = SQL & " a_muser, a_mdate, a_mtime, a_bloke, a_grup1, a_grup2,a_grup3, a_aon, a_son, a_afkurid, "
        SQL = SQL & " a_sfkurid, a_fcarp, a_yazar, a_yayinevi, a_malim, a_muretim_giris, a_malim_iade, a_mdiger_giris, a_malim_indirim, a_msatis, "
        SQL = SQL & " a_msarf, a_mfire, a_msatis_iade, a_msatis_indirim, a_mdiger_cikis, a_otvid, a_kresim, a_bresim, a_ofiyat1, a_ofiyat2,"
        SQL = SQL & " a_ofiyat3, a_ofiyat4, a_ofiyat5, a_ofiyat6, a_ofkurid1, a_ofkurid2, a_ofkurid3, a_ofkurid4, a_ofkurid5, a_ofkurid6,"
        SQL = SQL & " a_puan, a_tplu, a_ykasa, a_bartip, a_marka, a_model, a_raf, a_grup4, a_grup5, a_grup6, "
        SQL = SQL & " a_intpfiyat, a_intvfiyat, a_akpas, a_pesfkurid, a_vadfkurid, a_mailkgilkc, a_mailkgilkctar, a_masongilkc, a_masongilkctar, a_mayuragort, "
        SQL = SQL & " a_mayuragorttar, a_1brmbar, a_1brmfiy, a_1brmkurid, a_2brmbar, a_2brmfiy, a_2brmkurid, a_oivy, a_mauretim, a_mauretimtar,"
        SQL = SQL & " a_xen, a_xboy, a_xyuk, a_xagir, a_xrenk, a_xursur, a_resim, a_selo, a_kdvdh, a_opsgun, "
        SQL = SQL & " a_boyid, a_kulrenk, a_kulbeden, a_kulkavala, a_renkid, a_renk, a_bedenid, a_beden, a_kavalaid, a_kavala, " & " "
        SQL = SQL & " a_renkadi, a_refstokid,a_reftip, a_subeid, a_bilgi1, a_bilgi2, a_bilgi3, a_bilgi4, a_bilgi5, a_bilgi6, "
        SQL = SQL & " a_bilgi7, a_bilgi8, a_bilgi9, a_bilgi10, a_ofiyisk1, a_ofiyisk2, a_ofiyisk3, a_ofiyisk4,a_ofiyisk5, a_ofiyisk6, "
        SQL = SQL & " a_1brmbartip, a_2brmbartip, a_bilgi11, a_bilgi12, a_bilgi13, a_bilgi14, a_bilgi15, a_bilgi16, a_bilgi17, a_bilgi18, " & " "
        SQL = SQL & " a_bilgi19, a_bilgi20,a_mafiyatfarki, a_msfiyatfarki, a_intpfisk, a_intvfisk, a_ykfiydeg,a_dipfiyat)"
        SQL = SQL & " VALUES ("
        SQL = SQL & "   " & a_id & " ,"
        SQL = SQL & " N'" & a_kod & "' ,"
        SQL = SQL & " N'" & a_adi & "' ,"
        SQL = SQL & " N'" & a_aadi & "' ,"
        SQL = SQL & " N'" & a_birim & "' ,"
        SQL = SQL & " N'" & a_tur & "' ,"
        SQL = SQL & " N'" & a_ekod & "' ,"
        SQL = SQL & " N'" & a_eadi & "' ,"
        SQL = SQL & " N'" & a_okod & "' ,"
        SQL = SQL & " N'" & a_barkod & "' ,"
        SQL = SQL & " N'" & a_1birim & "' ,"
        SQL = SQL & "   " & a_1brmcar & " ,"
        SQL = SQL & " N'" & a_2birim & "' ,"
        SQL = SQL & "   " & a_2brmcar & " ,"
        SQL = SQL & "   " & a_alkdvor & " ,"
        SQL = SQL & "   " & a_sakdvor & " ,"
        SQL = SQL & "   " & a_aisk & " ,"
        SQL = SQL & "   " & a_sisk & " ,"
        SQL = SQL & " N'" & a_acik & "' ,"
        ' Entered, issued and remaining quantities start at 0, whatever the fields hold.
        SQL = SQL & "   " & 0 & " ,"
        SQL = SQL & "   " & 0 & " ,"
        SQL = SQL & "   " & 0 & " ,"
        SQL = SQL & "   " & a_afiyat & " ,"
        SQL = SQL & "   " & a_sfiyat & " ,"
        SQL = SQL & " N'" & a_flkul & "' ,"
        SQL = SQL & " " & a_afliste & " ,"
        SQL = SQL & " " & a_sfliste & " ,"
        ' Creator and modifier are both the current user from KUL.KOD. Val turns a non-numeric
        ' code into 0.
        SQL = SQL & "   " & CDbl(Val(KUL.KOD)) & " ,"
        SQL = SQL & " N'" & TTAR.TR2UK(TTAR.TAR) & "' ,"
        ' The creation time column receives the date followed by the short time, not the time
        ' alone. The modifier time below is built the same way.
        SQL = SQL & " N'" & TTAR.TR2UK(TTAR.TAR) & " " & Now.ToShortTimeString() & "' ,"
        SQL = SQL & "   " & CDbl(Val(KUL.KOD)) & " ,"
        SQL = SQL & " N'" & TTAR.TR2UK(TTAR.TAR) & "' ,"
        SQL = SQL & " N'" & TTAR.TR2UK(TTAR.TAR) & " " & Now.ToShortTimeString() & "' ,"
        SQL = SQL & "   " & a_bloke & " ,"
        SQL = SQL & " N'" & a_grup1 & "' ,"
        SQL = SQL & " N'" & a_grup2 & "' ,"
        SQL = SQL & " N'" & a_grup3 & "' ,"
        SQL = SQL & "   " & a_aon & " ,"
        SQL = SQL & "   " & a_son & " ,"
        SQL = SQL & "   " & a_afkurid & " ,"
        SQL = SQL & "   " & a_sfkurid & " ,"
        SQL = SQL & "   " & a_fcarp & " ,"
        SQL = SQL & "   " & a_yazar & " ,"
        SQL = SQL & "   " & a_yayinevi & " ,"
        SQL = SQL & " N'" & a_malim & "' ,"
        SQL = SQL & " N'" & a_muretim_giris & "' ,"
        SQL = SQL & " N'" & a_malim_iade & "' ,"
        SQL = SQL & " N'" & a_mdiger_giris & "' ,"
        SQL = SQL & " N'" & a_malim_indirim & "' ,"
        SQL = SQL & " N'" & a_msatis & "' ,"
        SQL = SQL & " N'" & a_msarf & "' ,"
        SQL = SQL & " N'" & a_mfire & "' ,"
        SQL = SQL & " N'" & a_msatis_iade & "' ,"
        SQL = SQL & " N'" & a_msatis_indirim & "' ,"
        SQL = SQL & " N'" & a_mdiger_cikis & "' ,"
        SQL = SQL & "   " & a_otvid & " ,"
        SQL = SQL & " N'" & a_kresim & "' ,"
        SQL = SQL & " N'" & a_bresim & "' ,"
        SQL = SQL & "   " & a_ofiyat1 & " ,"
        SQL = SQL & "   " & a_ofiyat2 & " ,"
        SQL = SQL & "   " & a_ofiyat3 & " ,"
        SQL = SQL & "   " & a_ofiyat4 & " ,"
        SQL = SQL & "   " & a_ofiyat5 & " ,"
        SQL = SQL & "   " & a_ofiyat6 & " ,"
        SQL = SQL & "   " & a_ofkurid1 & " ,"
        SQL = SQL & "   " & a_ofkurid2 & " ,"
        SQL = SQL & "   " & a_ofkurid3 & " ,"
        SQL = SQL & "   " & a_ofkurid4 & " ,"
        SQL = SQL & "   " & a_ofkurid5 & " ,"
        SQL = SQL & "   " & a_ofkurid6 & " ,"
        SQL = SQL & "   " & a_puan & " ,"
        SQL = SQL & " N'" & a_tplu & "' ,"
        SQL = SQL & " N'" & a_ykasa & "' ,"
        SQL = SQL & " N'" & a_bartip & "' ,"
        SQL = SQL & " N'" & a_marka & "' ,"
        SQL = SQL & " N'" & a_model & "' ,"
        SQL = SQL & " N'" & a_raf & "' ,"
        SQL = SQL & " N'" & a_grup4 & "' ,"
        SQL = SQL & " N'" & a_grup5 & "' ,"
        SQL = SQL & " N'" & a_grup6 & "' ,"
        SQL = SQL & "   " & a_intpfiyat & " ,"
        SQL = SQL & "   " & a_intvfiyat & " ,"
        SQL = SQL & " N'" & a_akpas & "' ,"
        SQL = SQL & "   " & a_pesfkurid & " ,"
        SQL = SQL & "   " & a_vadfkurid & " ,"
        ' The three cost figures start at 0 with Null dates, regardless of the cost fields and
        ' their date strings.
        SQL = SQL & "  " & 0 & " ,"
        SQL = SQL & "  Null , "
        SQL = SQL & "  " & 0 & " ,"
        SQL = SQL & "  Null , "
        SQL = SQL & "  " & 0 & " ,"
        SQL = SQL & "  Null , "
        SQL = SQL & " N'" & a_1brmbar & "' ,"
        SQL = SQL & "   " & a_1brmfiy & " ,"
        SQL = SQL & "   " & a_1brmkurid & " ,"
        SQL = SQL & " N'" & a_2brmbar & "' ,"
        SQL = SQL & "   " & a_2brmfiy & " ,"
        SQL = SQL & "   " & a_2brmkurid & " ,"
        SQL = SQL & "   " & a_oivy & " ,"
        ' The production cost also starts at 0 with a Null date.
        SQL = SQL & "  " & 0 & " ,"
        SQL = SQL & "  Null , "
        SQL = SQL & "   " & a_xen & " ,"
        SQL = SQL & "   " & a_xboy & " ,"
        SQL = SQL & "   " & a_xyuk & " ,"
        SQL = SQL & "   " & a_xagir & " ,"
        SQL = SQL & "   " & a_xrenk & " ,"
        SQL = SQL & "   " & a_xursur & " ,"
        SQL = SQL & " N'" & a_resim & "' ,"
        SQL = SQL & "   " & a_selo & " ,"
        SQL = SQL & " N'" & a_kdvdh & "' ,"
        SQL = SQL & "   " & a_opsgun & " ,"
        SQL = SQL & "   " & a_boyid & " ,"
        SQL = SQL & "   " & a_kulrenk & " ,"
        SQL = SQL & "   " & a_kulbeden & " ,"
        SQL = SQL & "   " & a_kulkavala & " ,"
        SQL = SQL & "   " & a_renkid & " ,"
        SQL = SQL & "   " & a_renk & " ,"
        SQL = SQL & "   " & a_bedenid & " ,"
        SQL = SQL & " N'" & a_beden & "' ,"
        SQL = SQL & " " & a_kavalaid & " ,"
        SQL = SQL & " N'" & a_kavala & "' ,"
        SQL = SQL & " N'" & a_renkadi & "' ,"
        SQL = SQL & "   " & a_refstokid & " ,"
        SQL = SQL & " N'" & a_reftip & "' ,"
        SQL = SQL & "   " & a_subeid & " ,"
        SQL = SQL & " N'" & a_bilgi1 & "' ,"
        SQL = SQL & " N'" & a_bilgi2 & "' ,"
        SQL = SQL & " N'" & a_bilgi3 & "' ,"
        SQL = SQL & " N'" & a_bilgi4 & "' ,"
        SQL = SQL & " N'" & a_bilgi5 & "' ,"
        SQL = SQL & " N'" & a_bilgi6 & "' ,"
        SQL = SQL & " N'" & a_bilgi7 & "' ,"
        SQL = SQL & " N'" & a_bilgi8 & "' ,"
        SQL = SQL & " N'" & a_bilgi9 & "' ,"
        SQL = SQL & " N'" & a_bilgi10 & "' ,"
        SQL = SQL & "   " & a_ofiyisk1 & " ,"
        SQL = SQL & "   " & a_ofiyisk2 & " ,"
        SQL = SQL & "   " & a_ofiyisk3 & " ,"
        SQL = SQL & "   " & a_ofiyisk4 & " ,"
        SQL = SQL & "   " & a_ofiyisk5 & " ,"
        SQL = SQL & "   " & a_ofiyisk6 & " ,"
        SQL = SQL & " N'" & a_1brmbartip & "' ,"
        SQL = SQL & " N'" & a_2brmbartip & "' ,"
        SQL = SQL & " N'" & a_bilgi11 & "' ,"
        SQL = SQL & " N'" & a_bilgi12 & "' ,"
        SQL = SQL & " N'" & a_bilgi13 & "' ,"
        SQL = SQL & " N'" & a_bilgi14 & "' ,"
        SQL = SQL & " N'" & a_bilgi15 & "' ,"
        SQL = SQL & " N'" & a_bilgi16 & "' ,"
        SQL = SQL & " N'" & a_bilgi17 & "' ,"
        SQL = SQL & " N'" & a_bilgi18 & "' ,"
        SQL = SQL & " N'" & a_bilgi19 & "' ,"
        SQL = SQL & " N'" & a_bilgi20 & "' ,"
        SQL = SQL & " N'" & a_mafiyatfarki & "' ,"
        SQL = SQL & " N'" & a_msfiyatfarki & "' ,"
        SQL = SQL & "   " & a_intpfisk & " ,"
        SQL = SQL & "   " & a_intvfisk & " ,"
        SQL = SQL & " N'" & a_ykfiydeg & "' ,"
        ' The last value has no trailing comma, so the closing parenthesis follows directly.
        SQL = SQL & " " & a_dipfiyat & ""
        SQL = SQL & " )"
        ' SQL_KOS is called with True. The stokdeg rows are seeded and the id returned only when
        ' it reports success.
        If SQL_KOS(SQL, True) = True Then
            ' Seeded after the stok row exists, so each stokdeg row refers to the id just
            ' inserted.
            stok_ambar(a_id)
            Return (a_id)
        End If
        ' Reached only when the insert fails; the card fields keep their values, including the new
        ' a_id.
        Hata_Text = "Kayıt Eklenemedi"
        Return (0)
    End Function

    ''' <summary>
    ''' Creates one stokdeg row for stock stk in each ambar row. Each row gets minimum 0, maximum 1,
    ''' zero quantities, importance 'A', the current user as creator and modifier, and the current
    ''' date and time. With no ambar rows, nothing is inserted.
    ''' </summary>
    Private Sub stok_ambar(ByVal stk As Long)
        Dim SQL As String = ""
        Dim Ambar As Long = 0
        Dim DT As New DataTable
        SQL = ""
        SQL = "SELECT a_id, a_kod, a_adi"
        SQL = SQL & " FROM " & KUL.tfrm & "ambar "
        DT = SQL_TABLO(SQL, "T")
        Dim sayac As Integer = 0
        For sayac = 0 To DT.Rows.Count - 1
            ' Each ambar row's a_id becomes the warehouse key of one new stokdeg row.
            Ambar = NULN(DT, sayac, "a_id")
            SQL = "INSERT INTO " & KUL.tfrm & "stokdeg"
            SQL = SQL & " (a_ambid, a_id, a_minstok, a_maxstok, a_giren, a_cikan, a_kalan, a_onem, a_cuser, a_cdate, a_ctime, a_muser, a_mdate, a_mtime, a_bloke)"
            SQL = SQL & " VALUES ("
            SQL = SQL & " " & Ambar & ", "
            SQL = SQL & " " & stk & ", "
            SQL = SQL & " " & 0 & ", "
            SQL = SQL & " " & 1 & ", "
            SQL = SQL & " " & 0 & ", "
            SQL = SQL & " " & 0 & ", "
            SQL = SQL & " " & 0 & ", "
            ' This is the only string literal in the statement written without the N prefix.
            SQL = SQL & " '" & "A" & "', "
            SQL = SQL & " " & CDbl(Val(KUL.KOD)) & ", "
            ' The date comes from DateTime.Now.ToShortDateString, whose format follows the current
            ' thread culture, and is passed through TTAR.TR2UK. The time column holds only the
            ' short time, unlike the stok insert.
            SQL = SQL & " N'" & TTAR.TR2UK(DateTime.Now.ToShortDateString().ToString) & "', "
            SQL = SQL & " N'" & DateTime.Now.ToShortTimeString() & "', "
            SQL = SQL & " " & CDbl(Val(KUL.KOD)) & ", "
            SQL = SQL & " N'" & TTAR.TR2UK(DateTime.Now.ToShortDateString().ToString) & "', "
            SQL = SQL & " N'" & DateTime.Now.ToShortTimeString() & "', "
            ' a_bloke is fixed at 0 for every new warehouse row.
            SQL = SQL & " " & 0 & ")"
            SQL_KOS(SQL)
        Next
    End Sub

    ''' <summary>
    ''' Resets every field to its declared initial value, including a_reftip back to "S" and the two
    ''' fields without properties. Hata_Text is not touched. Kart_Doldur calls this first, so fields
    ''' it does not copy, such as the quantities and creator fields, end up at these defaults rather
    ''' than keeping the previous card's values.
    ''' </summary>
    Public Sub KART_Temizle()
        a_id = 0
        a_kod = ""
        a_adi = ""
        a_aadi = ""
        a_birim = ""
        a_tur = ""
        a_ekod = ""
        a_eadi = ""
        a_okod = ""
        a_barkod = ""
        a_1birim = ""
        a_1brmcar = 0
        a_2birim = ""
        a_2brmcar = 0
        a_alkdvor = 0
        a_sakdvor = 0
        a_aisk = 0
        a_sisk = 0
        a_acik = ""
        a_giren = 0
        a_cikan = 0
        a_kalan = 0
        a_afiyat = 0
        a_sfiyat = 0
        a_flkul = ""
        a_afliste = 0
        a_sfliste = 0
        a_cuser = 0
        a_cdate = ""
        a_ctime = ""
        a_muser = 0
        a_mdate = ""
        a_mtime = ""
        a_bloke = 0
        a_grup1 = ""
        a_grup2 = ""
        a_grup3 = ""
        a_aon = 0
        a_son = 0
        a_afkurid = 0
        a_sfkurid = 0
        a_fcarp = 0
        a_yazar = 0
        a_yayinevi = 0
        a_malim = ""
        a_muretim_giris = ""
        a_malim_iade = ""
        a_mdiger_giris = ""
        a_malim_indirim = ""
        a_msatis = ""
        a_msarf = ""
        a_mfire = ""
        a_msatis_iade = ""
        a_msatis_indirim = ""
        a_mdiger_cikis = ""
        a_otvid = 0
        a_kresim = ""
        a_bresim = ""
        a_ofiyat1 = 0
        a_ofiyat2 = 0
        a_ofiyat3 = 0
        a_ofiyat4 = 0
        a_ofiyat5 = 0
        a_ofiyat6 = 0
        a_ofkurid1 = 0
        a_ofkurid2 = 0
        a_ofkurid3 = 0
        a_ofkurid4 = 0
        a_ofkurid5 = 0
        a_ofkurid6 = 0
        a_puan = 0
        a_tplu = ""
        a_ykasa = ""
        a_bartip = ""
        a_marka = ""
        a_model = ""
        a_raf = ""
        a_grup4 = ""
        a_grup5 = ""
        a_grup6 = ""
        a_intpfiyat = 0
        a_intvfiyat = 0
        a_akpas = ""
        a_pesfkurid = 0
        a_vadfkurid = 0
        a_mailkgilkc = 0
        a_mailkgilkctar = ""
        a_masongilkc = 0
        a_masongilkctar = ""
        a_mayuragort = 0
        a_mayuragorttar = ""
        a_1brmbar = ""
        a_1brmfiy = 0
        a_1brmkurid = 0
        a_2brmbar = ""
        a_2brmfiy = 0
        a_2brmkurid = 0
        a_oivy = 0
        a_mauretim = 0
        a_mauretimtar = ""
        a_xen = 0
        a_xboy = 0
        a_xyuk = 0
        a_xagir = 0
        a_xrenk = 0
        a_xursur = 0
        a_resim = ""
        a_selo = 0
        a_kdvdh = ""
        a_opsgun = 0
        a_boyid = 0
        a_kulrenk = 0
        a_kulbeden = 0
        a_kulkavala = 0
        a_renkid = 0
        a_renk = 0
        a_bedenid = 0
        a_beden = ""
        a_kavalaid = 0
        a_kavala = ""
        a_renkadi = ""
        a_refstokid = 0
        ' Restores the same "S" default as the declaration, not an empty string.
        a_reftip = "S"
        a_subeid = 0
        a_bilgi1 = ""
        a_bilgi2 = ""
        a_bilgi3 = ""
        a_bilgi4 = ""
        a_bilgi5 = ""
        a_bilgi6 = ""
        a_bilgi7 = ""
        a_bilgi8 = ""
        a_bilgi9 = ""
        a_bilgi10 = ""
        a_ofiyisk1 = 0
        a_ofiyisk2 = 0
        a_ofiyisk3 = 0
        a_ofiyisk4 = 0
        a_ofiyisk5 = 0
        a_ofiyisk6 = 0
        a_1brmbartip = ""
        a_2brmbartip = ""
        a_bilgi11 = ""
        a_bilgi12 = ""
        a_bilgi13 = ""
        a_bilgi14 = ""
        a_bilgi15 = ""
        a_bilgi16 = ""
        a_bilgi17 = ""
        a_bilgi18 = ""
        a_bilgi19 = ""
        a_bilgi20 = ""
        a_mafiyatfarki = ""
        a_msfiyatfarki = ""
        a_intpfisk = 0
        a_intvfisk = 0
        ' Cleared here, which is why the assortment lookup sets a_asorti_id only after Kart_Doldur
        ' returns.
        a_asorti_id = 0
        a_barkodmiktar = 0
        a_ykfiydeg = ""

        a_dipfiyat = 0
    End Sub

    ''' <summary>
    ''' Writes the fields back to the stok row with id a_id. Each failure sets Hata_Text and exits
    ''' without writing. The id, the quantities and the creator fields are not part of the SET list.
    ''' </summary>
    Public Sub Kart_Guncelle()
        Dim SQL As String
        Dim DT As New DataTable

        ' The user's a_sduzelt value in tbl_user, found by the numeric KUL.KOD, must equal
        ' XL_Evet; otherwise the update is refused before any other check.
        If VT_BILGI("tbl_user", "a_id", "a_sduzelt", CDbl(Val(KUL.KOD))) <> XL_Evet Then Hata_Text = "Stok kartı düzelme yetkiniz yok." : Exit Sub
        ' A card that was never loaded or saved has a_id 0, so there is no row to update.
        If a_id = 0 Then Hata_Text = "Güncellenecek Stok bulunamadı." : Exit Sub
        Hata_Text = Kart_Kontrol()
        If Hata_Text <> "" Then Exit Sub

        SQL = ""
        SQL = "SELECT a_id, a_kod"
        SQL = SQL & " FROM " & KUL.tfrm & "stok"
        ' Excludes the card's own id, so keeping the code unchanged is not a clash, but taking
        ' another card's code is.
        SQL = SQL & " WHERE a_id <> " & a_id & " AND a_kod = N'" & a_kod & "'"
        DT = SQL_TABLO(SQL, "T")
        If DT.Rows.Count <> 0 Then Hata_Text = "Kod tekrarı " : Exit Sub

        SQL = ""
        SQL = "UPDATE " & KUL.tfrm & "stok"
        SQL = SQL & "  SET "
        SQL = SQL & " a_kod            = N'" & a_kod & "' ,"
        SQL = SQL & " a_adi            = N'" & a_adi & "' ,"
        SQL = SQL & " a_aadi           = N'" & a_aadi & "' ,"
        SQL = SQL & " a_birim          = N'" & a_birim & "' ,"
        SQL = SQL & " a_tur            = N'" & a_tur & "' ,"
        SQL = SQL & " a_ekod           = N'" & a_ekod & "' ,"
        SQL = SQL & " a_eadi           = N'" & a_eadi & "' ,"
        SQL = SQL & " a_okod           = N'" & a_okod & "' ,"
        SQL = SQL & " a_barkod         = N'" & a_barkod & "' ,"
        SQL = SQL & " a_1birim         = N'" & a_1birim & "' ,"
        SQL = SQL & " a_1brmcar        = " & a_1brmcar & " ,"
        SQL = SQL & " a_2birim         = N'" & a_2birim & "' ,"
        SQL = SQL & " a_2brmcar        = " & a_2brmcar & " ,"
        SQL = SQL & " a_alkdvor        = " & a_alkdvor & " ,"
        SQL = SQL & " a_sakdvor        = " & a_sakdvor & " ,"
        SQL = SQL & " a_aisk           = " & a_aisk & " ,"
        SQL = SQL & " a_sisk           = " & a_sisk & " ,"
        SQL = SQL & " a_acik           = N'" & a_acik & "' ,"
        SQL = SQL & " a_afiyat         = " & a_afiyat & " ,"
        SQL = SQL & " a_sfiyat         = " & a_sfiyat & " ,"
        SQL = SQL & " a_flkul          = N'" & a_flkul & "' ,"
        SQL = SQL & " a_afliste        = " & a_afliste & " ,"
        SQL = SQL & " a_sfliste        = " & a_sfliste & " ,"
        SQL = SQL & " a_muser          = " & CDbl(Val(KUL.KOD)) & " ,"
        ' The modifier date comes from TTAR.b() through TTAR.TR2UK. The time column repeats that
        ' date and appends the short time.
        SQL = SQL & " a_mdate          = N'" & TTAR.TR2UK(TTAR.b()) & "' ,"
        SQL = SQL & " a_mtime          = N'" & TTAR.TR2UK(TTAR.b()) & " " & Now.ToShortTimeString() & "' ,"
        SQL = SQL & " a_bloke          = " & a_bloke & " ,"
        SQL = SQL & " a_grup1          = N'" & a_grup1 & "' ,"
        SQL = SQL & " a_grup2          = N'" & a_grup2 & "' ,"
        SQL = SQL & " a_grup3          = N'" & a_grup3 & "' ,"
        SQL = SQL & " a_grup4          = N'" & a_grup4 & "' ,"
        SQL = SQL & " a_grup5          = N'" & a_grup5 & "' ,"
        SQL = SQL & " a_grup6          = N'" & a_grup6 & "' ,"
        SQL = SQL & " a_aon            = " & a_aon & " ,"
        SQL = SQL & " a_son            = " & a_son & " ,"
        SQL = SQL & " a_afkurid        = " & a_afkurid & " ,"
        SQL = SQL & " a_sfkurid        = " & a_sfkurid & " ,"
        SQL = SQL & " a_fcarp          = " & a_fcarp & " ,"
        SQL = SQL & " a_yazar          = " & a_yazar & " ,"
        SQL = SQL & " a_yayinevi       = " & a_yayinevi & " ,"
        SQL = SQL & " a_malim          = N'" & a_malim & "' ,"
        SQL = SQL & " a_muretim_giris  = N'" & a_muretim_giris & "' ,"
        SQL = SQL & " a_malim_iade     = N'" & a_malim_iade & "' ,"
        SQL = SQL & " a_mdiger_giris   = N'" & a_mdiger_giris & "' ,"
        SQL = SQL & " a_malim_indirim  = N'" & a_malim_indirim & "' ,"
        SQL = SQL & " a_msatis         = N'" & a_msatis & "' ,"
        SQL = SQL & " a_msarf          = N'" & a_msarf & "' ,"
        SQL = SQL & " a_mfire          = N'" & a_mfire & "' ,"
        SQL = SQL & " a_msatis_iade    = N'" & a_msatis_iade & "' ,"
        SQL = SQL & " a_msatis_indirim = N'" & a_msatis_indirim & "' ,"
        SQL = SQL & " a_mdiger_cikis   = N'" & a_mdiger_cikis & "' ,"
        SQL = SQL & " a_otvid          = " & a_otvid & " ,"
        SQL = SQL & " a_kresim         = N'" & a_kresim & "' ,"
        SQL = SQL & " a_bresim         = N'" & a_bresim & "' ,"
        SQL = SQL & " a_ofiyat1        = " & a_ofiyat1 & " ,"
        SQL = SQL & " a_ofiyat2        = " & a_ofiyat2 & " ,"
        SQL = SQL & " a_ofiyat3        = " & a_ofiyat3 & " ,"
        SQL = SQL & " a_ofiyat4        = " & a_ofiyat4 & " ,"
        SQL = SQL & " a_ofiyat5        = " & a_ofiyat5 & " ,"
        SQL = SQL & " a_ofiyat6        = " & a_ofiyat6 & " ,"
        SQL = SQL & " a_ofkurid1       = " & a_ofkurid1 & " ,"
        SQL = SQL & " a_ofkurid2       = " & a_ofkurid2 & " ,"
        SQL = SQL & " a_ofkurid3       = " & a_ofkurid3 & " ,"
        SQL = SQL & " a_ofkurid4       = " & a_ofkurid4 & " ,"
        SQL = SQL & " a_ofkurid5       = " & a_ofkurid5 & " ,"
        SQL = SQL & " a_ofkurid6       = " & a_ofkurid6 & " ,"
        SQL = SQL & " a_ofiyisk1       = " & a_ofiyisk1 & " ,"
        SQL = SQL & " a_ofiyisk2       = " & a_ofiyisk2 & " ,"
        SQL = SQL & " a_ofiyisk3       = " & a_ofiyisk3 & " ,"
        SQL = SQL & " a_ofiyisk4       = " & a_ofiyisk4 & " ,"
        SQL = SQL & " a_ofiyisk5       = " & a_ofiyisk5 & " ,"
        SQL = SQL & " a_ofiyisk6       = " & a_ofiyisk6 & " ,"
        SQL = SQL & " a_puan           = " & a_puan & " ,"
        SQL = SQL & " a_tplu           = N'" & a_tplu & "' ,"
        SQL = SQL & " a_ykasa          = N'" & a_ykasa & "' ,"
        SQL = SQL & " a_bartip         = N'" & a_bartip & "' ,"
        SQL = SQL & " a_marka          = N'" & a_marka & "' ,"
        SQL = SQL & " a_model          = N'" & a_model & "' ,"
        SQL = SQL & " a_raf            = N'" & a_raf & "' ,"
        SQL = SQL & " a_intpfiyat      = " & a_intpfiyat & " ,"
        SQL = SQL & " a_intvfiyat      = " & a_intvfiyat & " ,"
        SQL = SQL & " a_akpas          = N'" & a_akpas & "' ,"
        SQL = SQL & " a_pesfkurid      = " & a_pesfkurid & " ,"
        SQL = SQL & " a_vadfkurid      = " & a_vadfkurid & " ,"

        SQL = SQL & " a_mailkgilkc     = " & a_mailkgilkc & " ,"
        ' Each cost date is added only when non-blank, so a blank date leaves the stored one
        ' unchanged while the cost itself is always written. Every optional clause carries its own
        ' trailing comma and is followed by unconditional clauses, so the SET list stays valid
        ' whichever dates are skipped.
        If Trim(a_mailkgilkctar) <> "" Then SQL = SQL & " a_mailkgilkctar  = N'" & TTAR.TR2UK(a_mailkgilkctar) & "' ,"
        SQL = SQL & " a_masongilkc     = " & a_masongilkc & " ,"
        If Trim(a_masongilkctar) <> "" Then SQL = SQL & " a_masongilkctar  = N'" & TTAR.TR2UK(a_masongilkctar) & "' ,"
        SQL = SQL & " a_mayuragort     = " & a_mayuragort & " ,"
        If Trim(a_mayuragorttar) <> "" Then SQL = SQL & " a_mayuragorttar  = N'" & TTAR.TR2UK(a_mayuragorttar) & "' ,"
        SQL = SQL & " a_mauretim       = " & a_mauretim & " ,"
        If Trim(a_mauretimtar) <> "" Then SQL = SQL & " a_mauretimtar    = N'" & TTAR.TR2UK(a_mauretimtar) & "' ,"
        SQL = SQL & " a_1brmbar        = N'" & a_1brmbar & "' ,"
        SQL = SQL & " a_1brmfiy        = " & a_1brmfiy & " ,"
        SQL = SQL & " a_1brmkurid      = " & a_1brmkurid & " ,"
        SQL = SQL & " a_2brmbar        = N'" & a_2brmbar & "' ,"
        SQL = SQL & " a_2brmfiy        = " & a_2brmfiy & " ,"
        SQL = SQL & " a_2brmkurid      = " & a_2brmkurid & " ,"
        SQL = SQL & " a_oivy           = " & a_oivy & " ,"
        SQL = SQL & " a_xen            = " & a_xen & " ,"
        SQL = SQL & " a_xboy           = " & a_xboy & " ,"
        SQL = SQL & " a_xyuk           = " & a_xyuk & " ,"
        SQL = SQL & " a_xagir          = " & a_xagir & " ,"
        SQL = SQL & " a_xrenk          = " & a_xrenk & " ,"
        SQL = SQL & " a_xursur         = " & a_xursur & " ,"
        SQL = SQL & " a_resim          = N'" & a_resim & "' ,"
        SQL = SQL & " a_selo           = " & a_selo & " ,"
        SQL = SQL & " a_kdvdh          = N'" & a_kdvdh & "' ,"
        SQL = SQL & " a_opsgun         = " & a_opsgun & " ,"
        SQL = SQL & " a_boyid          = " & a_boyid & " ,"
        SQL = SQL & " a_kulrenk        = " & a_kulrenk & " ,"
        SQL = SQL & " a_kulbeden       = " & a_kulbeden & " ,"
        SQL = SQL & " a_kulkavala      = " & a_kulkavala & " ,"
        SQL = SQL & " a_renkid         = " & a_renkid & " ,"
        SQL = SQL & " a_renk           = " & a_renk & " ,"
        SQL = SQL & " a_bedenid        = " & a_bedenid & " ,"
        SQL = SQL & " a_beden          = N'" & a_beden & "' ,"
        SQL = SQL & " a_kavalaid       = " & a_kavalaid & " ,"
        SQL = SQL & " a_kavala         = N'" & a_kavala & "' ,"
        SQL = SQL & " a_refstokid      = " & a_refstokid & " ,"
        SQL = SQL & " a_reftip         = N'" & a_reftip & "' ,"
        SQL = SQL & " a_renkadi        = N'" & a_renkadi & "' ,"
        SQL = SQL & " a_subeid         = " & a_subeid & " ,"
        SQL = SQL & " a_1brmbartip     = N'" & a_1brmbartip & "' ,"
        SQL = SQL & " a_2brmbartip     = N'" & a_2brmbartip & "' ,"
        SQL = SQL & " a_bilgi1         = N'" & a_bilgi1 & "' ,"
        SQL = SQL & " a_bilgi2         = N'" & a_bilgi2 & "' ,"
        SQL = SQL & " a_bilgi3         = N'" & a_bilgi3 & "' ,"
        SQL = SQL & " a_bilgi4         = N'" & a_bilgi4 & "' ,"
        SQL = SQL & " a_bilgi5         = N'" & a_bilgi5 & "' ,"
        SQL = SQL & " a_bilgi6         = N'" & a_bilgi6 & "' ,"
        SQL = SQL & " a_bilgi7         = N'" & a_bilgi7 & "' ,"
        SQL = SQL & " a_bilgi8         = N'" & a_bilgi8 & "' ,"
        SQL = SQL & " a_bilgi9         = N'" & a_bilgi9 & "' ,"
        SQL = SQL & " a_bilgi10        = N'" & a_bilgi10 & "' ,"
        SQL = SQL & " a_bilgi11        = N'" & a_bilgi11 & "' ,"
        SQL = SQL & " a_bilgi12        = N'" & a_bilgi12 & "' ,"
        SQL = SQL & " a_bilgi13        = N'" & a_bilgi13 & "' ,"
        SQL = SQL & " a_bilgi14        = N'" & a_bilgi14 & "' ,"
        SQL = SQL & " a_bilgi15        = N'" & a_bilgi15 & "' ,"
        SQL = SQL & " a_bilgi16        = N'" & a_bilgi16 & "' ,"
        SQL = SQL & " a_bilgi17        = N'" & a_bilgi17 & "' ,"
        SQL = SQL & " a_bilgi18        = N'" & a_bilgi18 & "' ,"
        SQL = SQL & " a_bilgi19        = N'" & a_bilgi19 & "' ,"
        SQL = SQL & " a_bilgi20        = N'" & a_bilgi20 & "' ,"
        SQL = SQL & " a_mafiyatfarki   = N'" & a_mafiyatfarki & "' ,"
        SQL = SQL & " a_msfiyatfarki   = N'" & a_msfiyatfarki & "' ,"
        SQL = SQL & " a_intpfisk       = " & a_intpfisk & " ,"
        SQL = SQL & " a_intvfisk       = " & a_intvfisk & "  ,"
        SQL = SQL & " a_ykfiydeg       = N'" & a_ykfiydeg & "' ,"
        ' The final SET entry has no comma, so the WHERE clause follows directly.
        SQL = SQL & " a_dipfiyat       = " & a_dipfiyat & "  "
        SQL = SQL & " WHERE a_id = " & a_id & ""
        ' On success, Hata_Text keeps the empty string returned by Kart_Kontrol.
        If SQL_KOS(SQL, True) = False Then Hata_Text = "Kayıt Güncellenemedi"
    End Sub

    ''' <summary>
    ''' Copies row 0 of DT into the fields by column name; the callers in this class check
    ''' Rows.Count before calling. Fields for columns it does not read stay at the KART_Temizle
    ''' defaults.
    ''' </summary>
    Public Sub Kart_Doldur(ByVal DT As DataTable, ByVal Nerede As String)
        Dim Ejvalue As Double = 0

        ' Saves the scale-barcode quantity so the clearing call below does not lose it;
        ' Kart_Bul(ByRef) decodes it before loading the card.
        Ejvalue = a_barkodmiktar
        KART_Temizle()
        a_barkodmiktar = Ejvalue
        a_id = NULN(DT, 0, "a_id")
        a_kod = NULA(DT, 0, "a_kod")
        a_adi = NULA(DT, 0, "a_adi")
        a_aadi = NULA(DT, 0, "a_aadi")
        a_birim = NULA(DT, 0, "a_birim")
        a_tur = NULA(DT, 0, "a_tur")
        a_ekod = NULA(DT, 0, "a_ekod")
        a_eadi = NULA(DT, 0, "a_eadi")
        a_okod = NULA(DT, 0, "a_okod")
        a_barkod = NULA(DT, 0, "a_barkod")
        a_1birim = NULA(DT, 0, "a_1birim")
        a_1brmcar = NULD(DT, 0, "a_1brmcar")
        a_2birim = NULA(DT, 0, "a_2birim")
        a_2brmcar = NULD(DT, 0, "a_2brmcar")
        a_alkdvor = NULD(DT, 0, "a_alkdvor")
        a_sakdvor = NULD(DT, 0, "a_sakdvor")
        a_aisk = NULD(DT, 0, "a_aisk")
        a_sisk = NULD(DT, 0, "a_sisk")
        a_acik = NULA(DT, 0, "a_acik")
        a_afiyat = NULD(DT, 0, "a_afiyat")
        a_sfiyat = NULD(DT, 0, "a_sfiyat")
        a_flkul = NULA(DT, 0, "a_flkul")
        a_afliste = NULN(DT, 0, "a_afliste")
        a_sfliste = NULN(DT, 0, "a_sfliste")
        a_muser = NULN(DT, 0, "a_muser")
        a_mdate = NULA(DT, 0, "a_mdate")
        a_mtime = NULA(DT, 0, "a_mtime")
        a_bloke = NULN(DT, 0, "a_bloke")
        a_grup1 = NULA(DT, 0, "a_grup1")
        a_grup2 = NULA(DT, 0, "a_grup2")
        a_grup3 = NULA(DT, 0, "a_grup3")
        a_aon = NULN(DT, 0, "a_aon")
        a_son = NULN(DT, 0, "a_son")
        a_afkurid = NULN(DT, 0, "a_afkurid")
        a_sfkurid = NULN(DT, 0, "a_sfkurid")
        a_fcarp = NULN(DT, 0, "a_fcarp")
        a_yazar = NULN(DT, 0, "a_yazar")
        a_yayinevi = NULD(DT, 0, "a_yayinevi")
        a_malim = NULA(DT, 0, "a_malim")
        a_muretim_giris = NULA(DT, 0, "a_muretim_giris")
        a_malim_iade = NULA(DT, 0, "a_malim_iade")
        a_mdiger_giris = NULA(DT, 0, "a_mdiger_giris")
        a_malim_indirim = NULA(DT, 0, "a_malim_indirim")
        a_msatis = NULA(DT, 0, "a_msatis")
        a_msarf = NULA(DT, 0, "a_msarf")
        a_mfire = NULA(DT, 0, "a_mfire")
        a_msatis_iade = NULA(DT, 0, "a_msatis_iade")
        a_msatis_indirim = NULA(DT, 0, "a_msatis_indirim")
        a_mdiger_cikis = NULA(DT, 0, "a_mdiger_cikis ")
        a_otvid = NULN(DT, 0, "a_otvid")
        a_kresim = NULA(DT, 0, "a_kresim")
        a_bresim = NULA(DT, 0, "a_bresim")
        a_ofiyat1 = NULD(DT, 0, "a_ofiyat1")
        a_ofiyat2 = NULD(DT, 0, "a_ofiyat2")
        a_ofiyat3 = NULD(DT, 0, "a_ofiyat3")
        a_ofiyat4 = NULD(DT, 0, "a_ofiyat4")
        a_ofiyat5 = NULD(DT, 0, "a_ofiyat5")
        a_ofiyat6 = NULD(DT, 0, "a_ofiyat6")
        a_ofkurid1 = NULN(DT, 0, "a_ofkurid1")
        a_ofkurid2 = NULN(DT, 0, "a_ofkurid2")
        a_ofkurid3 = NULN(DT, 0, "a_ofkurid3")
        a_ofkurid4 = NULN(DT, 0, "a_ofkurid4")
        a_ofkurid5 = NULN(DT, 0, "a_ofkurid5")
        a_ofkurid6 = NULN(DT, 0, "a_ofkurid6")
        a_puan = NULD(DT, 0, "a_puan")
        a_tplu = NULA(DT, 0, "a_tplu")
        a_ykasa = NULA(DT, 0, "a_ykasa")
        a_bartip = NULA(DT, 0, "a_bartip")
        a_marka = NULA(DT, 0, "a_marka")
        a_model = NULA(DT, 0, "a_model")
        a_raf = NULA(DT, 0, "a_raf")
        a_grup4 = NULA(DT, 0, "a_grup4")
        a_grup5 = NULA(DT, 0, "a_grup5")
        a_grup6 = NULA(DT, 0, "a_grup6")
        a_intpfiyat = NULD(DT, 0, "a_intpfiyat")
        a_intvfiyat = NULD(DT, 0, "a_intvfiyat")
        a_akpas = NULA(DT, 0, "a_akpas")
        a_pesfkurid = NULN(DT, 0, "a_pesfkurid")
        a_vadfkurid = NULN(DT, 0, "a_vadfkurid")
        a_mailkgilkc = NULD(DT, 0, "a_mailkgilkc")
        a_mailkgilkctar = NULA(DT, 0, "a_mailkgilkctar")
        a_masongilkc = NULD(DT, 0, "a_masongilkc")
        a_masongilkctar = NULA(DT, 0, "a_masongilkctar")
        a_mayuragort = NULD(DT, 0, "a_mayuragort")
        a_mayuragorttar = NULA(DT, 0, "a_mayuragorttar")
        a_1brmbar = NULA(DT, 0, "a_1brmbar")
        a_1brmfiy = NULD(DT, 0, "a_1brmfiy")
        a_1brmkurid = NULN(DT, 0, "a_1brmkurid")
        a_2brmbar = NULA(DT, 0, "a_2brmbar")
        a_2brmfiy = NULD(DT, 0, "a_2brmfiy")
        a_2brmkurid = NULN(DT, 0, "a_2brmkurid")
        a_oivy = NULD(DT, 0, "a_oivy")
        a_mauretim = NULD(DT, 0, "a_mauretim")
        a_mauretimtar = NULA(DT, 0, "a_mauretimtar")
        a_xen = NULD(DT, 0, "a_xen")
        a_xboy = NULD(DT, 0, "a_xboy")
        a_xyuk = NULD(DT, 0, "a_xyuk")
        a_xagir = NULD(DT, 0, "a_xagir")
        a_xrenk = NULN(DT, 0, "a_xrenk")
        a_xursur = NULN(DT, 0, "a_xursur")
        a_resim = NULA(DT, 0, "a_resim")
        a_selo = NULD(DT, 0, "a_selo")
        a_kdvdh = NULA(DT, 0, "a_kdvdh")
        a_opsgun = NULN(DT, 0, "a_opsgun")
        a_boyid = NULN(DT, 0, "a_boyid")
        a_kulrenk = NULN(DT, 0, "a_kulrenk")
        a_kulbeden = NULN(DT, 0, "a_kulbeden")
        a_kulkavala = NULN(DT, 0, "a_kulkavala")
        a_renkid = NULN(DT, 0, "a_renkid")
        a_renk = NULN(DT, 0, "a_renk")
        a_bedenid = NULN(DT, 0, "a_bedenid")
        a_beden = NULA(DT, 0, "a_beden")
        a_kavalaid = NULN(DT, 0, "a_kavalaid")
        a_kavala = NULA(DT, 0, "a_kavala")
        a_renkadi = NULA(DT, 0, "a_renkadi")
        a_refstokid = NULN(DT, 0, "a_refstokid")
        a_reftip = NULA(DT, 0, "a_reftip ")
        a_subeid = NULN(DT, 0, "a_subeid")
        a_bilgi1 = NULA(DT, 0, "a_bilgi1")
        a_bilgi2 = NULA(DT, 0, "a_bilgi2")
        a_bilgi3 = NULA(DT, 0, "a_bilgi3")
        a_bilgi4 = NULA(DT, 0, "a_bilgi4")
        a_bilgi5 = NULA(DT, 0, "a_bilgi5")
        a_bilgi6 = NULA(DT, 0, "a_bilgi6")
        a_bilgi7 = NULA(DT, 0, "a_bilgi7")
        a_bilgi8 = NULA(DT, 0, "a_bilgi8")
        a_bilgi9 = NULA(DT, 0, "a_bilgi9")
        a_bilgi10 = NULA(DT, 0, "a_bilgi10")
        a_mafiyatfarki = NULA(DT, 0, "a_mafiyatfarki")
        a_msfiyatfarki = NULA(DT, 0, "a_msfiyatfarki")
        a_1brmbartip = NULA(DT, 0, "a_1brmbartip")
        a_2brmbartip = NULA(DT, 0, "a_2brmbartip")
        a_bilgi11 = NULA(DT, 0, "a_bilgi11")
        a_bilgi12 = NULA(DT, 0, "a_bilgi12")
        a_bilgi13 = NULA(DT, 0, "a_bilgi13")
        a_bilgi14 = NULA(DT, 0, "a_bilgi14")
        a_bilgi15 = NULA(DT, 0, "a_bilgi15")
        a_bilgi16 = NULA(DT, 0, "a_bilgi16")
        a_bilgi17 = NULA(DT, 0, "a_bilgi17")
        a_bilgi18 = NULA(DT, 0, "a_bilgi18")
        a_bilgi19 = NULA(DT, 0, "a_bilgi19")
        a_bilgi20 = NULA(DT, 0, "a_bilgi20")
        a_ofiyisk1 = NULD(DT, 0, "a_ofiyisk1")
        a_ofiyisk2 = NULD(DT, 0, "a_ofiyisk2")
        a_ofiyisk3 = NULD(DT, 0, "a_ofiyisk3")
        a_ofiyisk4 = NULD(DT, 0, "a_ofiyisk4")
        a_ofiyisk5 = NULD(DT, 0, "a_ofiyisk5")
        a_ofiyisk6 = NULD(DT, 0, "a_ofiyisk6")
        a_intpfisk = NULD(DT, 0, "a_intpfisk")
        a_intvfisk = NULD(DT, 0, "a_intvfisk")
        a_dipfiyat = NULD(DT, 0, "a_dipfiyat")
        ' An empty value becomes "E", so a card loaded from a row with no value here carries "E"
        ' into a later Kart_Guncelle.
        If NULA(DT, 0, "a_ykfiydeg") = "" Then
            a_ykfiydeg = "E"
        Else
            a_ykfiydeg = NULA(DT, 0, "a_ykfiydeg")
        End If


    End Sub

    ''' <summary>
    ''' Finds a card from a typed or scanned string and loads it, trying in order: stock code; then,
    ''' after any scale-barcode decoding, main barcode, first unit barcode, second unit barcode,
    ''' stoklot lot name and stok_asortimas barcode. It returns True at the first hit. kod is ByRef
    ''' and may come back changed, as noted at each step.
    ''' </summary>
    Public Function Kart_Bul(ByRef kod As String) As Boolean
        Dim SQL As String = ""
        Dim Sonuc As String
        Dim DT, ekDT As New DataTable
        Dim ekbrmkod, ekbrmtur, ekbrmbas, ekbrmmik As String
        ekbrmkod = ""
        ekbrmbas = ""
        ekbrmmik = ""
        ekbrmtur = ""
        Sonuc = ""
        Dim ExpressionKart_Bul_SQL As String = "SELECT a_id, a_kod, a_adi, a_aadi, a_birim, a_tur, a_ekod, a_eadi, a_okod, a_barkod, "
        ExpressionKart_Bul_SQL &= " a_1birim, a_1brmcar, a_2birim, a_2brmcar, a_alkdvor, a_sakdvor, a_aisk, a_sisk,a_acik, a_giren, a_cikan,  "
        ExpressionKart_Bul_SQL &= " a_kalan, a_afiyat, a_sfiyat, a_flkul, a_afliste, a_sfliste, a_cuser, a_cdate, a_ctime, a_muser, "
        ExpressionKart_Bul_SQL &= " a_mdate, a_mtime, a_bloke, a_grup1, a_grup2, a_grup3, a_aon, a_son, a_afkurid, a_sfkurid, "
        ExpressionKart_Bul_SQL &= " a_fcarp, a_yazar, a_yayinevi, a_malim, a_muretim_giris, a_malim_iade, a_mdiger_giris, a_malim_indirim, a_msatis, "
        ExpressionKart_Bul_SQL &= " a_msarf, a_mfire, a_msatis_iade, a_msatis_indirim, a_mdiger_cikis, a_otvid, a_kresim, a_bresim, a_ofiyat1,"
        ExpressionKart_Bul_SQL &= " a_ofiyat2, a_ofiyat3, a_ofiyat4, a_ofiyat5, a_ofiyat6, "
        ExpressionKart_Bul_SQL &= " a_ofkurid1, a_ofkurid2, a_ofkurid3, a_ofkurid4, a_ofkurid5, a_ofkurid6, a_puan, a_tplu, a_ykasa, a_bartip, "
        ExpressionKart_Bul_SQL &= " a_marka, a_model, a_raf, a_grup4, a_grup5, a_grup6, "
        ExpressionKart_Bul_SQL &= " a_intpfiyat, a_intvfiyat, a_akpas, a_pesfkurid, a_vadfkurid, a_mailkgilkc, a_mailkgilkctar, "
        ExpressionKart_Bul_SQL &= " a_masongilkc, a_masongilkctar, a_mayuragort, a_mayuragorttar, a_1brmbar, "
        ExpressionKart_Bul_SQL &= " a_1brmfiy, a_1brmkurid, a_2brmbar, a_2brmfiy, a_2brmkurid, a_oivy, a_mauretim, a_mauretimtar, "
        ExpressionKart_Bul_SQL &= " a_xen, a_xboy, a_xyuk, a_xagir, a_xrenk, a_xursur, a_resim, "
        ExpressionKart_Bul_SQL &= " a_selo, a_kdvdh, a_opsgun, a_boyid, a_kulrenk, a_kulbeden, a_kulkavala, a_renkid, a_renk, "
        ExpressionKart_Bul_SQL &= " a_bedenid, a_beden, a_kavalaid, a_kavala, a_renkadi, a_refstokid, "
        ExpressionKart_Bul_SQL &= " a_reftip, a_subeid, a_bilgi1, a_bilgi2, a_bilgi3, a_bilgi4, a_bilgi5, a_bilgi6, "

        ExpressionKart_Bul_SQL &= " a_bilgi7, a_bilgi8, a_bilgi9, a_bilgi10, a_ofiyisk1, a_ofiyisk2, a_ofiyisk3, a_ofiyisk4, "
        ExpressionKart_Bul_SQL &= " a_ofiyisk5, a_ofiyisk6, a_1brmbartip, a_2brmbartip, a_bilgi11, a_bilgi12, a_bilgi13, "
        ExpressionKart_Bul_SQL &= " a_bilgi14, a_bilgi15, a_bilgi16, a_bilgi17, a_bilgi18, a_bilgi19, a_bilgi20, "
        ExpressionKart_Bul_SQL &= " a_mafiyatfarki, a_msfiyatfarki, a_intpfisk, a_intvfisk, a_ykfiydeg,a_dipfiyat"

        ' An empty kod clears the card and returns False without querying.
        If kod = "" Then KART_Temizle() : Return (False)
        SQL = ""
        SQL = ExpressionKart_Bul_SQL
        SQL = SQL & " FROM " & KUL.tfrm & "stok "
        ' Here apostrophes are doubled to stay inside the SQL literal, unlike the property
        ' setters, which turn them into an accent.
        SQL = SQL & " WHERE a_kod = N'" & Replace(kod, "'", "''") & "'"
        DT = SQL_TABLO(B_SQL, SQL, "VERI")
        If DT.Rows.Count <> 0 Then
            Kart_Doldur(DT, "a_kod")
            Return (True)
        Else
            ' Reset so a quantity from an earlier scan does not carry over when this string is not
            ' a scale barcode.
            a_barkodmiktar = 0
            Sonuc = kod
            ' The first two characters select one of the scale layouts, 25 to 29.
            ekbrmkod = Mid(Sonuc, 1, 2)
            ekbrmbas = ""
            ekbrmmik = ""
            Select Case ekbrmkod
                Case "25"
                    ' For each prefix from 25 to 29, a non-empty TERAZI_nn setting gives the start
                    ' and length of the code part (BBAS, BMIK), the start and length of the
                    ' quantity part (MBAS, MMIK), and a kind (GRAD). An empty setting leaves the
                    ' string undecoded.
                    If TERAZI_25 <> "" Then ekbrmbas = Mid(Sonuc, TERAZI_25_BBAS, TERAZI_25_BMIK) : ekbrmmik = Mid(Sonuc, TERAZI_25_MBAS, TERAZI_25_MMIK) : ekbrmtur = TERAZI_25_GRAD
                Case "26"
                    If TERAZI_26 <> "" Then ekbrmbas = Mid(Sonuc, TERAZI_26_BBAS, TERAZI_26_BMIK) : ekbrmmik = Mid(Sonuc, TERAZI_26_MBAS, TERAZI_26_MMIK) : ekbrmtur = TERAZI_26_GRAD
                Case "27"
                    If TERAZI_27 <> "" Then ekbrmbas = Mid(Sonuc, TERAZI_27_BBAS, TERAZI_27_BMIK) : ekbrmmik = Mid(Sonuc, TERAZI_27_MBAS, TERAZI_27_MMIK) : ekbrmtur = TERAZI_27_GRAD
                Case "28"
                    If TERAZI_28 <> "" Then ekbrmbas = Mid(Sonuc, TERAZI_28_BBAS, TERAZI_28_BMIK) : ekbrmmik = Mid(Sonuc, TERAZI_28_MBAS, TERAZI_28_MMIK) : ekbrmtur = TERAZI_28_GRAD
                Case "29"
                    If TERAZI_29 <> "" Then ekbrmbas = Mid(Sonuc, TERAZI_29_BBAS, TERAZI_29_BMIK) : ekbrmmik = Mid(Sonuc, TERAZI_29_MBAS, TERAZI_29_MMIK) : ekbrmtur = TERAZI_29_GRAD
            End Select
            ' Only when both parts are non-empty does the code part replace kod, for both the
            ' searches below and the caller. Example: quantity text "01250" sets a_barkodmiktar to
            ' 1.25 for kind "GR" and to 1250 for "AD". Any other kind leaves it at 0.
            If ekbrmbas <> "" And ekbrmmik <> "" Then
                Sonuc = ekbrmbas
                kod = ekbrmbas
                If ekbrmtur = "GR" Then a_barkodmiktar = Val(Trim(ekbrmmik)) / 1000
                If ekbrmtur = "AD" Then a_barkodmiktar = Val(Trim(ekbrmmik))
            End If
            SQL = ""
            SQL = ExpressionKart_Bul_SQL
            SQL = SQL & " FROM " & KUL.tfrm & "stok "
            SQL = SQL & " WHERE a_barkod = N'" & Replace(kod, "'", "''") & "'"
            DT = SQL_TABLO(B_SQL, SQL, "VERI")
            If DT.Rows.Count <> 0 Then
                ' Hands the found stock code back to the caller in place of the scanned barcode.
                kod = NULA(DT, 0, "a_kod")
                Kart_Doldur(DT, "a_barkod")
                Return (True)
            Else
                SQL = ""
                SQL = ExpressionKart_Bul_SQL
                SQL = SQL & " FROM " & KUL.tfrm & "stok "
                SQL = SQL & " WHERE a_1brmbar = N'" & Replace(kod, "'", "''") & "'"

                DT = SQL_TABLO(B_SQL, SQL, "VERI")
                If DT.Rows.Count <> 0 Then
                    ' kod is not rewritten on a unit-barcode hit, so the caller keeps the scanned
                    ' or decoded string.
                    Kart_Doldur(DT, "a_1brmbar")
                    Return (True)
                Else
                    SQL = ""
                    SQL = ExpressionKart_Bul_SQL
                    SQL = SQL & " FROM " & KUL.tfrm & "stok "
                    SQL = SQL & " WHERE a_2brmbar = N'" & Replace(kod, "'", "''") & "'"
                    DT = SQL_TABLO(B_SQL, SQL, "VERI")
                    If DT.Rows.Count <> 0 Then
                        Kart_Doldur(DT, "a_2brmbar")
                        Return (True)
                    Else
                        SQL = ""
                        ' TOP 1 means that if several stok rows share the lot name, only the first
                        ' row returned is used.
                        SQL = "SELECT TOP 1 " & KUL.tfrm & "stok.a_kod, " & KUL.tfrm & "stok.a_barkod, " & KUL.tfrm & "stoklot.a_lotadi"
                        SQL = SQL & " , " & KUL.tfrm & "stoklot.a_birim"
                        SQL = SQL & " , " & KUL.tfrm & "stoklot.a_bcarp"
                        SQL = SQL & " , " & KUL.tfrm & "stoklot.a_fiyat"
                        SQL = SQL & " FROM " & KUL.tfrm & "stok INNER JOIN"
                        SQL = SQL & " " & KUL.tfrm & "stoklot ON " & KUL.tfrm & "stok.a_id = " & KUL.tfrm & "stoklot.a_sid"
                        SQL = SQL & " WHERE (" & KUL.tfrm & "stoklot.a_lotadi = N'" & Replace(kod, "'", "''") & "')"
                        ekDT = SQL_TABLO(SQL, "T")
                        If ekDT.Rows.Count <> 0 Then
                            ' This second query selects a smaller column set by the owning stock's
                            ' code. It adds the lot's multiplier, name, unit and price as a_EK_
                            ' columns, plus a currency id of 0.
                            SQL = "SELECT a_id, a_kod, a_adi, a_birim, a_1birim, a_1brmcar, a_1brmbar, a_1brmfiy , a_1brmkurid, a_2birim, a_2brmcar, a_2brmbar, a_2brmfiy , a_2brmkurid , a_afiyat, a_sfiyat, a_kalan, a_alkdvor, a_sakdvor, a_aisk, a_sisk,a_barkod, a_son, a_aon, a_tur, a_otvid, a_flkul, a_afliste, a_sfliste, a_yazar, a_yayinevi, a_oivy, a_selo, a_kdvdh, a_afkurid, a_sfkurid, a_ofiyat1, a_ofiyat2, a_ofiyat3, a_ofiyat4, a_ofiyat5, a_ofiyat6"
                            SQL &= " , a_kulrenk, a_kulbeden, a_kulkavala, a_renkid, a_renk, a_bedenid, a_beden, a_kavalaid, a_kavala, a_refstokid, a_reftip"
                            SQL &= " , a_grup1, a_grup2, a_grup3, a_grup4, a_grup5, a_grup6 "
                            SQL &= " , a_ofiyisk1, a_ofiyisk2, a_ofiyisk3, a_ofiyisk4, a_ofiyisk5, a_ofiyisk6"
                            SQL = SQL & ", " & NULD(ekDT, 0, "a_bcarp") & " As a_EK_brmcar"
                            SQL = SQL & ", '" & Replace(NULA(ekDT, 0, "a_lotadi"), "'", "''") & "' As a_EK_brmbar"
                            SQL = SQL & ", '" & Replace(NULA(ekDT, 0, "a_birim"), "'", "''") & "' As a_EK_birim"
                            SQL = SQL & ", " & NULD(ekDT, 0, "a_fiyat") & " As a_EK_brmfiy"
                            SQL &= ", 0 As a_EK_brmkurid"
                            SQL = SQL & " FROM " & KUL.tfrm & "stok "
                            SQL = SQL & " WHERE a_kod = N'" & Replace(NULA(ekDT, 0, "a_kod"), "'", "''") & "'"
                            DT = SQL_TABLO(B_SQL, SQL, "VERI")
                            If DT.Rows.Count <> 0 Then
                                kod = NULA(DT, 0, "a_kod")
                                Kart_Doldur(DT, "a_lotadi")
                                Return (True)
                            End If
                        End If
                        ' Also reached when a lot matches but the follow-up query by stock code
                        ' returns no row.
                        SQL = "SELECT a_id, a_kod, a_adi, a_barkod, a_stok_id"
                        SQL = SQL & " FROM " & KUL.tfrm & "stok_asortimas"
                        SQL = SQL & " WHERE (a_barkod = N'" & Replace(kod, "'", "''") & "')"
                        ekDT = SQL_TABLO(SQL, "T")
                        If ekDT.Rows.Count <> 0 Then
                            SQL = ""
                            SQL = ExpressionKart_Bul_SQL
                            SQL = SQL & " FROM " & KUL.tfrm & "stok "
                            ' The stok row is found through the assortment's a_stok_id, not
                            ' through any barcode column of stok.
                            SQL = SQL & " WHERE a_id = " & NULN(ekDT, 0, "a_stok_id") & " "
                            DT = SQL_TABLO(B_SQL, SQL, "VERI")
                            If DT.Rows.Count <> 0 Then
                                kod = NULA(DT, 0, "a_kod")
                                Kart_Doldur(DT, "a_asorti")
                                ' Set after Kart_Doldur, because its KART_Temizle call resets
                                ' a_asorti_id to 0.
                                a_asorti_id = NULN(ekDT, 0, "a_id")
                                Return (True)
                            End If
                        End If
                        ' Every search missed, so the card is cleared before returning False.
                        KART_Temizle()
                        Return (False)
                    End If
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Loads the card whose a_id equals s_id. A miss clears the fields and returns False, so a
    ''' failed lookup never leaves the previous card loaded.
    ''' </summary>
    Public Function Kart_Bul(ByVal s_id As Long) As Boolean
        Dim SQL As String = ""
        Dim DT As New DataTable
        Dim ExpressionKart_Bul_SQL As String = "SELECT a_id, a_kod, a_adi, a_aadi, a_birim, a_tur, a_ekod, a_eadi, a_okod, a_barkod, "
        ExpressionKart_Bul_SQL &= " a_1birim, a_1brmcar, a_2birim, a_2brmcar, a_alkdvor, a_sakdvor, a_aisk, a_sisk,a_acik, a_giren, a_cikan,  "
        ExpressionKart_Bul_SQL &= " a_kalan, a_afiyat, a_sfiyat, a_flkul, a_afliste, a_sfliste, a_cuser, a_cdate, a_ctime, a_muser, "
        ExpressionKart_Bul_SQL &= " a_mdate, a_mtime, a_bloke, a_grup1, a_grup2, a_grup3, a_aon, a_son, a_afkurid, a_sfkurid, "
        ExpressionKart_Bul_SQL &= " a_fcarp, a_yazar, a_yayinevi, a_malim, a_muretim_giris, a_malim_iade, a_mdiger_giris, a_malim_indirim, a_msatis, "
        ExpressionKart_Bul_SQL &= " a_msarf, a_mfire, a_msatis_iade, a_msatis_indirim, a_mdiger_cikis, a_otvid, a_kresim, a_bresim, a_ofiyat1,"
        ExpressionKart_Bul_SQL &= " a_ofiyat2, a_ofiyat3, a_ofiyat4, a_ofiyat5, a_ofiyat6, "
        ExpressionKart_Bul_SQL &= " a_ofkurid1, a_ofkurid2, a_ofkurid3, a_ofkurid4, a_ofkurid5, a_ofkurid6, a_puan, a_tplu, a_ykasa, a_bartip, "
        ExpressionKart_Bul_SQL &= " a_marka, a_model, a_raf, a_grup4, a_grup5, a_grup6, "
        ExpressionKart_Bul_SQL &= " a_intpfiyat, a_intvfiyat, a_akpas, a_pesfkurid, a_vadfkurid, a_mailkgilkc, a_mailkgilkctar, "
        ExpressionKart_Bul_SQL &= " a_masongilkc, a_masongilkctar, a_mayuragort, a_mayuragorttar, a_1brmbar, "
        ExpressionKart_Bul_SQL &= " a_1brmfiy, a_1brmkurid, a_2brmbar, a_2brmfiy, a_2brmkurid, a_oivy, a_mauretim, a_mauretimtar, "
        ExpressionKart_Bul_SQL &= " a_xen, a_xboy, a_xyuk, a_xagir, a_xrenk, a_xursur, a_resim, "
        ExpressionKart_Bul_SQL &= " a_selo, a_kdvdh, a_opsgun, a_boyid, a_kulrenk, a_kulbeden, a_kulkavala, a_renkid, a_renk, "
        ExpressionKart_Bul_SQL &= " a_bedenid, a_beden, a_kavalaid, a_kavala, a_renkadi, a_refstokid, "
        ExpressionKart_Bul_SQL &= " a_reftip, a_subeid, a_bilgi1, a_bilgi2, a_bilgi3, a_bilgi4, a_bilgi5, a_bilgi6, "
        ExpressionKart_Bul_SQL &= " a_bilgi7, a_bilgi8, a_bilgi9, a_bilgi10, a_ofiyisk1, a_ofiyisk2, a_ofiyisk3, a_ofiyisk4, "
        ExpressionKart_Bul_SQL &= " a_ofiyisk5, a_ofiyisk6, a_1brmbartip, a_2brmbartip, a_bilgi11, a_bilgi12, a_bilgi13, "
        ExpressionKart_Bul_SQL &= " a_bilgi14, a_bilgi15, a_bilgi16, a_bilgi17, a_bilgi18, a_bilgi19, a_bilgi20, "
        ExpressionKart_Bul_SQL &= " a_mafiyatfarki, a_msfiyatfarki, a_intpfisk, a_intvfisk, a_ykfiydeg,a_dipfiyat"

        SQL = ""
        SQL = ExpressionKart_Bul_SQL
        SQL = SQL & " FROM " & KUL.tfrm & "stok "
        SQL = SQL & " WHERE a_id = " & s_id & ""
        DT = SQL_TABLO(B_SQL, SQL, "VERI")
        If DT.Rows.Count <> 0 Then
            Kart_Doldur(DT, "a_id")
            Return (True)
        Else
            KART_Temizle()
            Return (False)
        End If
    End Function

    ''' <summary>
    ''' Looks a card up without scale decoding or the assortment table. Tur 1 tries the main
    ''' barcode, first unit barcode, second unit barcode and stoklot lot name in that order; Tur 2
    ''' matches the stock code only. Any other Tur, or a miss, clears the fields and returns False.
    ''' Bkod is ByVal, so the caller's string is never changed.
    ''' </summary>
    Public Function Kart_Bul_Barkod(ByVal Bkod As String, ByVal Tur As Byte) As Boolean
        Dim SQL As String = ""
        Dim DT As New DataTable
        Dim ExpressionKart_Bul_SQL As String = "SELECT a_id, a_kod, a_adi, a_aadi, a_birim, a_tur, a_ekod, a_eadi, a_okod, a_barkod, "
        ExpressionKart_Bul_SQL &= " a_1birim, a_1brmcar, a_2birim, a_2brmcar, a_alkdvor, a_sakdvor, a_aisk, a_sisk,a_acik, a_giren, a_cikan,  "
        ExpressionKart_Bul_SQL &= " a_kalan, a_afiyat, a_sfiyat, a_flkul, a_afliste, a_sfliste, a_cuser, a_cdate, a_ctime, a_muser, "
        ExpressionKart_Bul_SQL &= " a_mdate, a_mtime, a_bloke, a_grup1, a_grup2, a_grup3, a_aon, a_son, a_afkurid, a_sfkurid, "
        ExpressionKart_Bul_SQL &= " a_fcarp, a_yazar, a_yayinevi, a_malim, a_muretim_giris, a_malim_iade, a_mdiger_giris, a_malim_indirim, a_msatis, "
        ExpressionKart_Bul_SQL &= " a_msarf, a_mfire, a_msatis_iade, a_msatis_indirim, a_mdiger_cikis, a_otvid, a_kresim, a_bresim, a_ofiyat1,"
        ExpressionKart_Bul_SQL &= " a_ofiyat2, a_ofiyat3, a_ofiyat4, a_ofiyat5, a_ofiyat6, "
        ExpressionKart_Bul_SQL &= " a_ofkurid1, a_ofkurid2, a_ofkurid3, a_ofkurid4, a_ofkurid5, a_ofkurid6, a_puan, a_tplu, a_ykasa, a_bartip, "
        ExpressionKart_Bul_SQL &= " a_marka, a_model, a_raf, a_grup4, a_grup5, a_grup6, "
        ExpressionKart_Bul_SQL &= " a_intpfiyat, a_intvfiyat, a_akpas, a_pesfkurid, a_vadfkurid, a_mailkgilkc, a_mailkgilkctar, "
        ExpressionKart_Bul_SQL &= " a_masongilkc, a_masongilkctar, a_mayuragort, a_mayuragorttar, a_1brmbar, "
        ExpressionKart_Bul_SQL &= " a_1brmfiy, a_1brmkurid, a_2brmbar, a_2brmfiy, a_2brmkurid, a_oivy, a_mauretim, a_mauretimtar, "
        ExpressionKart_Bul_SQL &= " a_xen, a_xboy, a_xyuk, a_xagir, a_xrenk, a_xursur, a_resim, "
        ExpressionKart_Bul_SQL &= " a_selo, a_kdvdh, a_opsgun, a_boyid, a_kulrenk, a_kulbeden, a_kulkavala, a_renkid, a_renk, "
        ExpressionKart_Bul_SQL &= " a_bedenid, a_beden, a_kavalaid, a_kavala, a_renkadi, a_refstokid, "
        ExpressionKart_Bul_SQL &= " a_reftip, a_subeid, a_bilgi1, a_bilgi2, a_bilgi3, a_bilgi4, a_bilgi5, a_bilgi6, "

        ExpressionKart_Bul_SQL &= " a_bilgi7, a_bilgi8, a_bilgi9, a_bilgi10, a_ofiyisk1, a_ofiyisk2, a_ofiyisk3, a_ofiyisk4, "
        ExpressionKart_Bul_SQL &= " a_ofiyisk5, a_ofiyisk6, a_1brmbartip, a_2brmbartip, a_bilgi11, a_bilgi12, a_bilgi13, "
        ExpressionKart_Bul_SQL &= " a_bilgi14, a_bilgi15, a_bilgi16, a_bilgi17, a_bilgi18, a_bilgi19, a_bilgi20, "
        ExpressionKart_Bul_SQL &= " a_mafiyatfarki, a_msfiyatfarki, a_intpfisk, a_intvfisk, a_ykfiydeg,a_dipfiyat"

        If Tur = 1 Then
            SQL = ""
            SQL = ExpressionKart_Bul_SQL
            SQL = SQL & " FROM " & KUL.tfrm & "stok "
            SQL = SQL & " WHERE a_barkod = N'" & Replace(Bkod, "'", "''") & "'"
            DT = SQL_TABLO(B_SQL, SQL, "VERI")
            If DT.Rows.Count <> 0 Then
                Kart_Doldur(DT, "a_barkod")
                Return (True)
            Else
                SQL = ""
                SQL = ExpressionKart_Bul_SQL
                SQL = SQL & " FROM " & KUL.tfrm & "stok "
                SQL = SQL & " WHERE a_1brmbar = N'" & Replace(Bkod, "'", "''") & "'"
                DT = SQL_TABLO(B_SQL, SQL, "VERI")
                If DT.Rows.Count <> 0 Then
                    Kart_Doldur(DT, "a_1brmbar")
                    Return (True)
                Else
                    SQL = ""
                    SQL = ExpressionKart_Bul_SQL
                    SQL = SQL & " FROM " & KUL.tfrm & "stok "
                    SQL = SQL & " WHERE a_2brmbar = N'" & Replace(Bkod, "'", "''") & "'"
                    DT = SQL_TABLO(B_SQL, SQL, "VERI")
                    If DT.Rows.Count <> 0 Then
                        Kart_Doldur(DT, "a_2brmbar")
                        Return (True)
                    Else
                        SQL = ""
                        SQL = "SELECT TOP 1 " & KUL.tfrm & "stok.a_kod, " & KUL.tfrm & "stok.a_barkod, " & KUL.tfrm & "stoklot.a_lotadi"
                        SQL = SQL & " , " & KUL.tfrm & "stoklot.a_birim"
                        SQL = SQL & " , " & KUL.tfrm & "stoklot.a_bcarp"
                        SQL = SQL & " , " & KUL.tfrm & "stoklot.a_fiyat"
                        SQL = SQL & " FROM " & KUL.tfrm & "stok INNER JOIN"
                        SQL = SQL & " " & KUL.tfrm & "stoklot ON " & KUL.tfrm & "stok.a_id = " & KUL.tfrm & "stoklot.a_sid"
                        SQL = SQL & " WHERE (" & KUL.tfrm & "stoklot.a_lotadi = N'" & Replace(Bkod, "'", "''") & "')"
                        ' DT is reused: the lot row's values are read into the follow-up query's
                        ' text before DT is replaced by that query's result.
                        DT = SQL_TABLO(SQL, "T")
                        If DT.Rows.Count <> 0 Then
                            SQL = "SELECT a_id, a_kod, a_adi, a_birim, a_1birim, a_1brmcar, a_1brmbar, a_1brmfiy , a_1brmkurid, a_2birim, a_2brmcar, a_2brmbar, a_2brmfiy , a_2brmkurid , a_afiyat, a_sfiyat, a_kalan, a_alkdvor, a_sakdvor, a_aisk, a_sisk,a_barkod, a_son, a_aon, a_tur, a_otvid, a_flkul, a_afliste, a_sfliste, a_yazar, a_yayinevi, a_oivy, a_selo, a_kdvdh, a_afkurid, a_sfkurid, a_ofiyat1, a_ofiyat2, a_ofiyat3, a_ofiyat4, a_ofiyat5, a_ofiyat6"
                            SQL &= " , a_kulrenk, a_kulbeden, a_kulkavala, a_renkid, a_renk, a_bedenid, a_beden, a_kavalaid, a_kavala, a_refstokid, a_reftip"
                            SQL &= " , a_grup1, a_grup2, a_grup3, a_grup4, a_grup5, a_grup6 "
                            SQL &= " , a_ofiyisk1, a_ofiyisk2, a_ofiyisk3, a_ofiyisk4, a_ofiyisk5, a_ofiyisk6"
                            SQL = SQL & ", " & NULD(DT, 0, "a_bcarp") & " As a_EK_brmcar"
                            SQL = SQL & ", '" & Replace(NULA(DT, 0, "a_lotadi"), "'", "''") & "' As a_EK_brmbar"
                            SQL = SQL & ", '" & Replace(NULA(DT, 0, "a_birim"), "'", "''") & "' As a_EK_birim"
                            SQL = SQL & ", " & NULD(DT, 0, "a_fiyat") & " As a_EK_brmfiy"
                            SQL &= ", 0 As a_EK_brmkurid"
                            SQL = SQL & " FROM " & KUL.tfrm & "stok "
                            SQL = SQL & " WHERE a_kod = N'" & Replace(NULA(DT, 0, "a_kod"), "'", "''") & "'"
                            DT = SQL_TABLO(B_SQL, SQL, "VERI")
                            If DT.Rows.Count <> 0 Then
                                Kart_Doldur(DT, "a_lotadi")
                                Return (True)
                            End If
                        End If
                    End If
                End If
            End If
        End If
        ' Also reached after a Tur 1 miss, where this test is false and control falls through to
        ' the clear below.
        If Tur = 2 Then
            SQL = ""
            SQL = ExpressionKart_Bul_SQL
            SQL = SQL & " FROM " & KUL.tfrm & "stok "
            SQL = SQL & " WHERE a_kod = N'" & Replace(Bkod, "'", "''") & "'"
            DT = SQL_TABLO(B_SQL, SQL, "VERI")
            If DT.Rows.Count <> 0 Then
                Kart_Doldur(DT, "a_kod")
                Return (True)
            End If
        End If
        KART_Temizle()
        Return (False)
    End Function

End Class
