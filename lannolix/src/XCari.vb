''' <summary>
''' Stores and checks cari cards and their nakitgc rows in a SQL database. It builds SQL text and
''' passes it to the shared lannolix helpers. Cari_Kartlar holds one row of the KUL.tfrm cari table
''' and its kimlik row with a_tur 2 in private fields. Callers load it with Kayit_Bul_ID or
''' Kayit_Bul_KOD, change properties, then call Kayit_Guncelle or Kayit_Sil; or they fill a fresh
''' object and call Kayit_Ekle. XCari_Hesap_Dekontlari writes type 23 and 24 rows of the KUL.tper
''' nakitgc table and passes V07_Tutar to BG.cari_guncelle after each write that succeeds.
''' </summary>
Public Class XCari

#Region "Cari Kartlar"

    ''' <summary>
    ''' One object mirrors one cari row plus the kimlik row that shares its a_id. Each string setter
    ''' except Fotograf cuts the value to a fixed width with Mid and turns each apostrophe into an
    ''' acute accent. As a result, text from those fields carries no apostrophe into the N'...'
    ''' literals that the save methods build. Failed checks in the save and delete methods are
    ''' reported through Hatalar. When Uyar is 0 they are also passed to MKUTU or SORU.
    ''' </summary>
    Public Class Cari_Kartlar


        ''' <summary>
        ''' Holds the text of the last failed check and is read through Hatalar. Only failure
        ''' branches assign it, and nothing clears it, so after a failure followed by a success it
        ''' still shows the old text. Some exits return without touching it: the a_id = 0 exits, an
        ''' XL_Hayir answer to the repeated-a_adi question, and any failed INSERT, UPDATE or DELETE.
        ''' </summary>
        Private Hata_Txt As String = ""
        ''' <summary>
        ''' Set through Uyar. At 0, the default, each failed check is also passed to MKUTU or SORU,
        ''' and a repeated a_adi raises a question. Any other value skips every one of those calls.
        ''' That includes the question, so the save goes on, and Hatalar becomes the only report.
        ''' </summary>
        Private x_uyarikontrol As Integer = 0


        ''' <summary>
        ''' Stays 0 until Kayit_Bul_ID finds a row. Kayit_Guncelle and Kayit_Sil return False at
        ''' once while it is 0. Kayit_Ekle returns its new id without assigning it here, so a card
        ''' added through this object must be loaded before it can be updated or deleted.
        ''' </summary>
        Private a_id As Long = 0

        Private a_kod As String = ""        'Cari Hesap Kodu
        Private a_adi As String = ""        'Cari Hesap Adi
        Private a_aadi As String = ""        'Alternatif Adi
        Private a_ilgili As String = ""        'Ilgili Unvani
        Private a_unvan1 As String = ""        'Firma Unvani 1
        Private a_unvan2 As String = ""        'Firma Unvani 2
        Private a_fadres1 As String = ""        'Fatura Adres 1.Satiri
        Private a_fadres2 As String = ""        'Fatura Adres 2.Satiri
        Private a_fadres3 As String = ""        'Fatura Adres 3.Satiri
        Private a_ftel As String = ""        'Fatura Adresi Telefonu
        Private a_ffax As String = ""        'Fatura Adresi Fax
        Private a_fgsm As String = ""        'Fatura Adresi Gsm
        Private a_fsehir As String = ""        'Fatura Adresi Sehir
        Private a_femail As String = ""        'Fatura Adresi Eposta
        Private a_fweb As String = ""        'Fatura Adresi Web
        Private a_sadres1 As String = ""        'Sevk Adres 1.Satiri
        Private a_sadres2 As String = ""        'Sevk Adres 2.Satiri
        Private a_sadres3 As String = ""        'Sevk Adres 3.Satiri
        Private a_stel As String = ""        'Sevk Adresi Telefonu
        Private a_sfax As String = ""        'Sevk Adresi Fax
        Private a_sgsm As String = ""        'Sevk Adresi Gsm
        Private a_ssehir As String = ""        'Sevk Adresi Sehir
        Private a_semail As String = ""        'Sevk Adresi Eposta
        Private a_sweb As String = ""        'Sevk Adresi Web
        Private a_vn As String = ""        'Vergi Numarasi
        Private a_vd As String = ""        'Vergi Dairesi
        Private a_htur As String = ""        'Hesap Turu
        Private a_hgrp As String = ""        'Hesap Grubu
        Private a_risklim As Double = 0        'Risk Limiti
        Private a_risk As Long = 0        'Risk Asimi
        Private a_iskmeb As Double = 0        'Iskonto Tutari
        Private a_iskoran As Double = 0        'Iskonto Orani
        Private a_ack As String = ""        'Aciklama 1
        Private a_barkod As String = ""        'Barkod
        Private a_cuser As Long = 0        'Ekleyen User
        Private a_cdate As String = ""        'Ekleme Tarihi
        Private a_ctime As String = ""        'Ekleme Saati
        Private a_muser As Long = 0        'Guncelleyen User
        Private a_mdate As String = ""        'Guncelleme Tarihi
        Private a_mtime As String = ""        'Guncelleme Saati
        ''' <summary>
        ''' These three and a_bakiyetur come only from Kayit_Bul_ID and are exposed read-only.
        ''' Kayit_Ekle copies them into the new row; on a fresh object they are 0 and "".
        ''' Kayit_Guncelle's UPDATE does not list them, so the stored columns stay as they are.
        ''' Kayit_Sil refuses to delete when the loaded a_abakiye or a_bbakiye is not 0.
        ''' </summary>
        Private a_abakiye As Double = 0        'Bakiye Alacak
        Private a_bbakiye As Double = 0        'Bakiye Borc
        Private a_bakiye As Double = 0        'Bakiye Son
        ''' <summary>
        ''' Loaded without the apostrophe swap that the other text columns get, so Kayit_Ekle wraps
        ''' it in TIRNAK_TEM when building the INSERT.
        ''' </summary>
        Private a_bakiyetur As String = ""        'Bakiye Tur
        Private a_bloke As Long = 0        'Bloke
        Private a_ack2 As String = ""        'Aciklama 2
        Private a_grup1 As String = ""        'Grup 1
        Private a_grup2 As String = ""        'Grup 2
        Private a_grup3 As String = ""        'Grup 3
        Private a_issicno As String = ""        'Isyeri Sicil Nosu
        Private a_issicaltar As String = ""        'Isyer Acilis Tarihi
        Private a_hpid As Long = 0        'Muhasebe Alici 120Hesab Id
        Private a_hpidsat As Long = 0        'Muhasebe Satici 320Hesab Id
        Private a_vguna As Long = 0        'Vade Gun Opsiyonu Alis
        Private a_vguns As Long = 0        'Vade Gun Opsiyonu Satis
        ''' <summary>
        ''' Read-only to callers, yet Kayit_Ekle and Kayit_Guncelle both write it back. The column
        ''' therefore receives whatever value the object held when the card was loaded.
        ''' </summary>
        Private a_puan As Double = 0        'Kazandigi Puan
        Private a_fistel1 As String = ""        'Telefon Isyeri 1
        Private a_fistel2 As String = ""        'Telefon Isyeri 2
        Private a_fgsm2 As String = ""        'Telefon Isyeri Gsm
        Private a_perid As Long = 0        'Satici Personel Id
        ''' <summary>
        ''' a_dborc, a_dalacak, a_dborcvadetar and a_dalacakvadetar are written only by Kayit_Ekle.
        ''' Kayit_Guncelle's UPDATE does not list them. Changing Devir_Borcu, Devir_Alacagi or their
        ''' dates on a loaded card and saving it leaves the stored columns unchanged.
        ''' </summary>
        Private a_dborc As Double = 0        'Devir Borcu
        Private a_dalacak As Double = 0        'Devir Alacagi
        Private a_seviye As Long = 0        'Musteri Seviyesi
        Private a_sevnot As String = ""        'Musteri Seviye Notu
        Private a_dborcvadetar As String = ""        'Devir Borcu Tarihi
        Private a_dalacakvadetar As String = ""        'Devir Alacagi Tarihi
        Private a_ayvadeor As Long = 0        'Aylik Vade Orani
        Private a_akpas As String = ""        'Aktif Pasif
        Private a_kef1_tck As String = ""        'Kefil 1 Tcno
        Private a_kef1_adi As String = ""        'Kefil 1 Adi
        Private a_kef1_tlf As String = ""        'Kefil 1 Telefonu
        Private a_kef1_gsm As String = ""        'Kefil 1 Gsm
        Private a_kef1_adr1 As String = ""        'Kefil 1 Adres Satir1
        Private a_kef1_adr2 As String = ""        'Kefil 1 Adres Satir2
        Private a_kef1_adr3 As String = ""        'Kefil 1 Adres Satir3
        Private a_kef1_baba As String = ""        'Kefil 1 Baba Adi
        Private a_kef1_ana As String = ""        'Kefil 1 Ana Adi
        Private a_kef1_dyer As String = ""        'Kefil 1 Dogum Yeri
        Private a_kef1_dtar As String = ""        'Kefil 1 Dogum Tarihi
        Private a_kef2_tck As String = ""        'Kefil 2 Tcno
        Private a_kef2_adi As String = ""        'Kefil 2 Adi
        Private a_kef2_tlf As String = ""        'Kefil 2 Telefonu
        Private a_kef2_gsm As String = ""        'Kefil 2 Gsm
        Private a_kef2_adr1 As String = ""        'Kefil 2 Adres Satir1
        Private a_kef2_adr2 As String = ""        'Kefil 2 Adres Satir2
        Private a_kef2_adr3 As String = ""        'Kefil 2 Adres Satir3
        Private a_kef2_baba As String = ""        'Kefil 2 Baba Adi
        Private a_kef2_ana As String = ""        'Kefil 2 Ana Adi
        Private a_kef2_dyer As String = ""        'Kefil 2 Dogum Yeri
        Private a_kef2_dtar As String = ""        'Kefil 2 Dogum Tarihi
        Private a_aonk As Long = 0        'Fiyat Ondegeri Alis Kullanirmi
        Private a_aon As Long = 0        'Fiyat Ondegeri Alis
        Private a_son As Long = 0        'Fiyat Ondegeri Satis
        Private a_sonk As Long = 0        'Fiyat Ondegeri Satis Kullanirmi
        Private a_ogrup1 As String = ""        'Ozel Grup1
        Private a_ogrup2 As String = ""        'Ozel Grup2
        Private a_ogrup3 As String = ""        'Ozel Grup3
        Private a_ogrup4 As String = ""        'Ozel Grup4
        Private a_fpkod As String = ""        'Fatura Adres Posta Kodu
        Private a_fulke As Long = 0        'Fatura Adres Ulke Id
        Private a_spkod As String = ""        'Sevk Adres Posta Kodu
        Private a_sulke As Long = 0        'Sevk Adres Ulke Id
        ''' <summary>
        ''' Kept apart from the other text fields: its setter does no apostrophe swap. Kayit_Ekle
        ''' and Kayit_Guncelle apply TIRNAK_TEM to it instead, and Kayit_Bul_ID reads it back
        ''' unchanged.
        ''' </summary>
        Private a_resim As String = ""        'Fotograf
        Private a_mahid As Long = 0        'Mahalle Id
        Private a_crisklim As Double = 0        'Cek Risk Limiti
        Private a_crisk As Long = 0        'Cek Risk Durumu
        Private a_srisklim As Double = 0        'Senet Risk Limiti
        Private a_srisk As Long = 0        'Senet Risk Durumu
        Private a_subeid As Long = 0        'Sube Id


        ' a_tur=2 İçin uygun alanlar...
        Private a_tckimlik As String = ""        'Kimlik TC Kimlik Nosu
        ''' <summary>
        ''' These fields, together with a_tckimlik above, are stored in the kimlik row whose a_id
        ''' equals the card's a_id and whose a_tur is 2, not in the cari row. Kayit_Ekle and
        ''' Kayit_Guncelle write that row, Kayit_Bul_ID reads it and Kayit_Sil deletes it.
        ''' </summary>
        Private a_serino As String = ""        'Kimlik Seri Nosu
        Private a_baba As String = ""        'Kimlik Baba Adi
        Private a_ana As String = ""        'Kimlik Ana Adi
        Private a_dogyer As String = ""        'Kimlik Dogum Yeri
        Private a_dogtar As String = ""        'Kimlik Dogum Tarihi
        Private a_kangr As String = ""        'Kimlik Kan Grubu
        Private a_dini As String = ""        'Kimlik Dini
        Private a_uyruk As String = ""        'Kimlik Uyruk
        Private a_ili As String = ""        'Kimlik Ili
        Private a_ilce As String = ""        'Kimlik Ilcesi
        Private a_mahalle As String = ""        'Kimlik Mahalle
        Private a_cilt As String = ""        'Kimlik Cilt No
        Private a_aile As String = ""        'Kimlik Aile Sira No
        Private a_kutuk As String = ""        'Kimlik Kutuk No
        Private a_cuzdan As String = ""        'Kimlik Cuzdan No
        Private a_veryer As String = ""         'Kimlik Verildigi Yer
        Private a_versebeb As String = ""        'Kimlik Verilme Sebebi
        Private a_vertar As String = ""        'Kimlik Verildigi Tarih
        Private a_oncekisoy As String = ""        'Kimlik Onceki Soy Adi
        Private a_kayitno As String = ""        'Kimlik Kayit No


        ''' <summary>
        ''' Returns the a_id last loaded by Kayit_Bul_ID, or 0 before any load; a successful
        ''' Kayit_Ekle does not change it.
        ''' </summary>
        Public ReadOnly Property ID() As Long
            Get
                Return a_id
            End Get
        End Property

        ''' <summary>
        ''' Returns the text of the last failed check; stays "" until a check fails and is not
        ''' cleared afterwards.
        ''' </summary>
        Public ReadOnly Property Hatalar() As String
            Get
                Return Hata_Txt
            End Get
        End Property

        Public Property Cari_Hesap_Kodu() As String
            Get
                Return a_kod
            End Get
            Set(ByVal value As String)
                ' Mid(value, 1, 20) keeps at most the first 20 characters, and then every
                ' apostrophe becomes ´. Replace swaps one character for one, so the 20-character
                ' limit still holds afterwards. Example: a 25-character value keeps its first 20,
                ' and "AB'12" is stored as "AB´12", the same form Kayit_Bul_KOD searches for.
                a_kod = Mid(value, 1, 20).Replace("'", "´")
            End Set
        End Property

        Public Property Cari_Hesap_Adi() As String
            Get
                Return a_adi
            End Get
            Set(ByVal value As String)
                ' This is the value the repeated-a_adi check in Kayit_Ekle and Kayit_Guncelle
                ' compares exactly, after this 100-character cut and apostrophe swap. A trailing
                ' space therefore makes two names differ.
                a_adi = Mid(value, 1, 100).Replace("'", "´")
            End Set
        End Property

        Public Property Alternatif_Adi() As String
            Get
                Return a_aadi
            End Get
            Set(ByVal value As String)
                ' Unlike Cari_Hesap_Adi, this value takes part in no duplicate check. Kayit_Sil
                ' puts it first in the summary it hands to Sil_Log.
                a_aadi = Mid(value, 1, 100).Replace("'", "´")
            End Set
        End Property

        Public Property Ilgili_Unvani() As String
            Get
                Return a_ilgili
            End Get
            Set(ByVal value As String)
                a_ilgili = Mid(value, 1, 100).Replace("'", "´")
            End Set
        End Property

        Public Property Firma_Unvani_1() As String
            Get
                Return a_unvan1
            End Get
            Set(ByVal value As String)
                a_unvan1 = Mid(value, 1, 100).Replace("'", "´")
            End Set
        End Property

        Public Property Firma_Unvani_2() As String
            Get
                Return a_unvan2
            End Get
            Set(ByVal value As String)
                a_unvan2 = Mid(value, 1, 100).Replace("'", "´")
            End Set
        End Property

        Public Property Fatura_Adres_1Satiri() As String
            Get
                Return a_fadres1
            End Get
            Set(ByVal value As String)
                ' The three Fatura address lines, together with the Fatura phone, fax and Gsm
                ' fields, are copied into the summary Kayit_Sil hands to Sil_Log before deleting.
                a_fadres1 = Mid(value, 1, 100).Replace("'", "´")
            End Set
        End Property

        Public Property Fatura_Adres_2Satiri() As String
            Get
                Return a_fadres2
            End Get
            Set(ByVal value As String)
                a_fadres2 = Mid(value, 1, 100).Replace("'", "´")
            End Set
        End Property

        Public Property Fatura_Adres_3Satiri() As String
            Get
                Return a_fadres3
            End Get
            Set(ByVal value As String)
                a_fadres3 = Mid(value, 1, 100).Replace("'", "´")
            End Set
        End Property

        Public Property Fatura_Adresi_Telefonu() As String
            Get
                Return a_ftel
            End Get
            Set(ByVal value As String)
                ' All Fatura contact fields are cut to 50 characters. No format check runs on
                ' phone numbers, e-mail or web values.
                a_ftel = Mid(value, 1, 50).Replace("'", "´")
            End Set
        End Property

        Public Property Fatura_Adresi_Fax() As String
            Get
                Return a_ffax
            End Get
            Set(ByVal value As String)
                a_ffax = Mid(value, 1, 50).Replace("'", "´")
            End Set
        End Property

        Public Property Fatura_Adresi_Gsm() As String
            Get
                Return a_fgsm
            End Get
            Set(ByVal value As String)
                a_fgsm = Mid(value, 1, 50).Replace("'", "´")
            End Set
        End Property

        Public Property Fatura_Adresi_Sehir() As String
            Get
                Return a_fsehir
            End Get
            Set(ByVal value As String)
                ' On save, an empty value here is replaced by Parametre(-1, "056"). The test is
                ' for "" exactly, so a value made only of spaces is kept as it is.
                a_fsehir = Mid(value, 1, 50).Replace("'", "´")
            End Set
        End Property

        Public Property Fatura_Adresi_Eposta() As String
            Get
                Return a_femail
            End Get
            Set(ByVal value As String)
                a_femail = Mid(value, 1, 50).Replace("'", "´")
            End Set
        End Property

        Public Property Fatura_Adresi_Web() As String
            Get
                Return a_fweb
            End Get
            Set(ByVal value As String)
                a_fweb = Mid(value, 1, 50).Replace("'", "´")
            End Set
        End Property

        Public Property Sevk_Adres_1Satiri() As String
            Get
                Return a_sadres1
            End Get
            Set(ByVal value As String)
                ' The Sevk address and contact fields are saved and loaded like the Fatura ones,
                ' but Kayit_Sil does not include them in its Sil_Log summary.
                a_sadres1 = Mid(value, 1, 100).Replace("'", "´")
            End Set
        End Property

        Public Property Sevk_Adres_2Satiri() As String
            Get
                Return a_sadres2
            End Get
            Set(ByVal value As String)
                a_sadres2 = Mid(value, 1, 100).Replace("'", "´")
            End Set
        End Property

        Public Property Sevk_Adres_3Satiri() As String
            Get
                Return a_sadres3
            End Get
            Set(ByVal value As String)
                a_sadres3 = Mid(value, 1, 100).Replace("'", "´")
            End Set
        End Property

        Public Property Sevk_Adresi_Telefonu() As String
            Get
                Return a_stel
            End Get
            Set(ByVal value As String)
                a_stel = Mid(value, 1, 50).Replace("'", "´")
            End Set
        End Property

        Public Property Sevk_Adresi_Fax() As String
            Get
                Return a_sfax
            End Get
            Set(ByVal value As String)
                a_sfax = Mid(value, 1, 50).Replace("'", "´")
            End Set
        End Property

        Public Property Sevk_Adresi_Gsm() As String
            Get
                Return a_sgsm
            End Get
            Set(ByVal value As String)
                a_sgsm = Mid(value, 1, 50).Replace("'", "´")
            End Set
        End Property

        Public Property Sevk_Adresi_Sehir() As String
            Get
                Return a_ssehir
            End Get
            Set(ByVal value As String)
                ' Follows the same rule as Fatura_Adresi_Sehir: Kayit_Ekle and Kayit_Guncelle fill
                ' an empty value from Parametre(-1, "056").
                a_ssehir = Mid(value, 1, 50).Replace("'", "´")
            End Set
        End Property

        Public Property Sevk_Adresi_Eposta() As String
            Get
                Return a_semail
            End Get
            Set(ByVal value As String)
                a_semail = Mid(value, 1, 50).Replace("'", "´")
            End Set
        End Property

        Public Property Sevk_Adresi_Web() As String
            Get
                Return a_sweb
            End Get
            Set(ByVal value As String)
                a_sweb = Mid(value, 1, 50).Replace("'", "´")
            End Set
        End Property

        Public Property Vergi_Numarasi() As String
            Get
                Return a_vn
            End Get
            Set(ByVal value As String)
                ' Only cut to 30 characters and apostrophe-swapped. Unlike Kimlik_TC_Kimlik_Nosu,
                ' no format or uniqueness check runs on it. It is one of the fields copied into
                ' Kayit_Sil's summary.
                a_vn = Mid(value, 1, 30).Replace("'", "´")
            End Set
        End Property

        Public Property Vergi_Dairesi() As String
            Get
                Return a_vd
            End Get
            Set(ByVal value As String)
                a_vd = Mid(value, 1, 30).Replace("'", "´")
            End Set
        End Property

        Public Property Hesap_Turu() As String
            Get
                Return a_htur
            End Get
            Set(ByVal value As String)
                a_htur = Mid(value, 1, 100).Replace("'", "´")
            End Set
        End Property

        Public Property Hesap_Grubu() As String
            Get
                Return a_hgrp
            End Get
            Set(ByVal value As String)
                a_hgrp = Mid(value, 1, 100).Replace("'", "´")
            End Set
        End Property

        Public Property Uyar() As Integer
            Get
                Return x_uyarikontrol
            End Get
            Set(ByVal value As Integer)
                ' Any non-zero value switches off every MKUTU and SORU call in Cari_Kartlar,
                ' including the question about a repeated a_adi. The value is not range-checked.
                x_uyarikontrol = value
            End Set
        End Property

        Public Property Risk_Limiti() As Double
            Get
                Return a_risklim
            End Get
            Set(ByVal value As Double)
                ' Stored as given. Nothing in this class compares a_risklim, a_crisklim or
                ' a_srisklim against any other value.
                a_risklim = value
            End Set
        End Property

        Public Property Risk_Asimi() As Long
            Get
                Return a_risk
            End Get
            Set(ByVal value As Long)
                a_risk = value
            End Set
        End Property

        Public Property Iskonto_Tutari() As Double
            Get
                Return a_iskmeb
            End Get
            Set(ByVal value As Double)
                ' Neither discount value is range-checked. For example, an Iskonto_Orani of 150 or
                ' a negative Iskonto_Tutari is saved unchanged.
                a_iskmeb = value
            End Set
        End Property

        Public Property Iskonto_Orani() As Double
            Get
                Return a_iskoran
            End Get
            Set(ByVal value As Double)
                a_iskoran = value
            End Set
        End Property

        Public Property Aciklama_1() As String
            Get
                Return a_ack
            End Get
            Set(ByVal value As String)
                ' Both Aciklama fields allow up to 4096 characters, the widest text limit in this
                ' class apart from Fotograf.
                a_ack = Mid(value, 1, 4096).Replace("'", "´")
            End Set
        End Property

        Public Property Barkod() As String
            Get
                Return a_barkod
            End Get
            Set(ByVal value As String)
                a_barkod = Mid(value, 1, 30).Replace("'", "´")
            End Set
        End Property

        Public ReadOnly Property Ekleyen_User() As Long
            Get
                ' The six read-only audit values are filled only by Kayit_Bul_ID. Kayit_Ekle and
                ' Kayit_Guncelle write Val(KUL.KOD) and the current date and time straight into
                ' the columns. These properties therefore keep their old values after a save until
                ' the card is loaded again.
                Return a_cuser
            End Get
        End Property

        Public ReadOnly Property Ekleme_Tarihi() As String
            Get
                Return a_cdate
            End Get
        End Property

        Public ReadOnly Property Ekleme_Saati() As String
            Get
                Return a_ctime
            End Get
        End Property

        Public ReadOnly Property Guncelleyen_User() As Long
            Get
                Return a_muser
            End Get
        End Property

        Public ReadOnly Property Guncelleme_Tarihi() As String
            Get
                Return a_mdate
            End Get
        End Property

        Public ReadOnly Property Guncelleme_Saati() As String
            Get
                Return a_mtime
            End Get
        End Property

        Public ReadOnly Property Bakiye_Alacak() As Double
            Get
                Return a_abakiye
            End Get
        End Property

        Public ReadOnly Property Bakiye_Borc() As Double
            Get
                Return a_bbakiye
            End Get
        End Property

        Public ReadOnly Property Bakiye_Son() As Double
            Get
                Return a_bakiye
            End Get
        End Property

        Public ReadOnly Property Bakiye_Tur() As String
            Get
                Return a_bakiyetur
            End Get
        End Property

        Public Property Bloke() As Long
            Get
                Return a_bloke
            End Get
            Set(ByVal value As Long)
                ' Stored as given and written by both Kayit_Ekle and Kayit_Guncelle. Kayit_Bul_ID
                ' also selects an a_bloke column from kimlik but does not read it.
                a_bloke = value
            End Set
        End Property

        Public Property Aciklama_2() As String
            Get
                Return a_ack2
            End Get
            Set(ByVal value As String)
                a_ack2 = Mid(value, 1, 4096).Replace("'", "´")
            End Set
        End Property

        Public Property Grup_1() As String
            Get
                Return a_grup1
            End Get
            Set(ByVal value As String)
                ' Ten characters at most. "ABCDEFGHIJK" is stored as "ABCDEFGHIJ", so two group
                ' codes that differ only after the tenth character become equal.
                a_grup1 = Mid(value, 1, 10).Replace("'", "´")
            End Set
        End Property

        Public Property Grup_2() As String
            Get
                Return a_grup2
            End Get
            Set(ByVal value As String)
                a_grup2 = Mid(value, 1, 10).Replace("'", "´")
            End Set
        End Property

        Public Property Grup_3() As String
            Get
                Return a_grup3
            End Get
            Set(ByVal value As String)
                a_grup3 = Mid(value, 1, 10).Replace("'", "´")
            End Set
        End Property

        Public Property Isyeri_Sicil_Nosu() As String
            Get
                Return a_issicno
            End Get
            Set(ByVal value As String)
                a_issicno = Mid(value, 1, 20).Replace("'", "´")
            End Set
        End Property

        Public Property Isyer_Acilis_Tarihi() As String
            Get
                Return a_issicaltar
            End Get
            Set(ByVal value As String)
                ' Ten characters fit a date string. On save, any value that IsDate rejects, ""
                ' included, is replaced by TTAR.b() before TTAR.TR2UK is applied.
                a_issicaltar = Mid(value, 1, 10).Replace("'", "´")
            End Set
        End Property

        Public Property Muhasebe_Alici_120Hesab_ID() As Long
            Get
                Return a_hpid
            End Get
            Set(ByVal value As Long)
                ' Account ids are stored as given. No lookup here checks that a row with that id
                ' exists.
                a_hpid = value
            End Set
        End Property

        Public Property Muhasebe_Satici_320Hesab_ID() As Long
            Get
                Return a_hpidsat
            End Get
            Set(ByVal value As Long)
                a_hpidsat = value
            End Set
        End Property

        Public Property Vade_Gun_Opsiyonu_Alis() As Long
            Get
                Return a_vguna
            End Get
            Set(ByVal value As Long)
                a_vguna = value
            End Set
        End Property

        Public Property Vade_Gun_Opsiyonu_Satis() As Long
            Get
                Return a_vguns
            End Get
            Set(ByVal value As Long)
                a_vguns = value
            End Set
        End Property

        Public ReadOnly Property Kazandigi_Puan() As Double
            Get
                Return a_puan
            End Get
        End Property

        Public Property Telefon_Isyeri_1() As String
            Get
                Return a_fistel1
            End Get
            Set(ByVal value As String)
                ' Telefon_Isyeri_1, Telefon_Isyeri_2 and Telefon_Isyeri_Gsm are copied into
                ' Kayit_Sil's summary for Sil_Log.
                a_fistel1 = Mid(value, 1, 50).Replace("'", "´")
            End Set
        End Property

        Public Property Telefon_Isyeri_2() As String
            Get
                Return a_fistel2
            End Get
            Set(ByVal value As String)
                a_fistel2 = Mid(value, 1, 50).Replace("'", "´")
            End Set
        End Property

        Public Property Telefon_Isyeri_Gsm() As String
            Get
                Return a_fgsm2
            End Get
            Set(ByVal value As String)
                a_fgsm2 = Mid(value, 1, 50).Replace("'", "´")
            End Set
        End Property

        Public Property Satici_Personel_Id() As Long
            Get
                Return a_perid
            End Get
            Set(ByVal value As Long)
                a_perid = value
            End Set
        End Property

        Public Property Devir_Borcu() As Double
            Get
                Return a_dborc
            End Get
            Set(ByVal value As Double)
                ' Takes effect only through Kayit_Ekle, because Kayit_Guncelle does not send
                ' a_dborc or a_dalacak.
                a_dborc = value
            End Set
        End Property

        Public Property Devir_Alacagi() As Double
            Get
                Return a_dalacak
            End Get
            Set(ByVal value As Double)
                a_dalacak = value
            End Set
        End Property

        Public Property Musteri_Seviyesi() As Long
            Get
                Return a_seviye
            End Get
            Set(ByVal value As Long)
                a_seviye = value
            End Set
        End Property

        Public Property Musteri_Seviye_Notu() As String
            Get
                Return a_sevnot
            End Get
            Set(ByVal value As String)
                ' Up to 250 characters, wider than the other short text fields.
                a_sevnot = Mid(value, 1, 250).Replace("'", "´")
            End Set
        End Property

        Public Property Devir_Borcu_Tarihi() As String
            Get
                Return a_dborcvadetar
            End Get
            Set(ByVal value As String)
                ' Kayit_Ekle and Kayit_Guncelle both replace a non-date here with TTAR.b(). Only
                ' Kayit_Ekle sends this value to the database.
                a_dborcvadetar = Mid(value, 1, 10).Replace("'", "´")
            End Set
        End Property

        Public Property Devir_Alacagi_Tarihi() As String
            Get
                Return a_dalacakvadetar
            End Get
            Set(ByVal value As String)
                a_dalacakvadetar = Mid(value, 1, 10).Replace("'", "´")
            End Set
        End Property

        Public Property Aylik_Vade_Orani() As Long
            Get
                Return a_ayvadeor
            End Get
            Set(ByVal value As Long)
                a_ayvadeor = value
            End Set
        End Property

        Public Property Aktif_Pasif() As String
            Get
                Return a_akpas
            End Get
            Set(ByVal value As String)
                ' Ten characters. On save, anything other than lannolix.XL_Aktif or
                ' lannolix.XL_Pasif, "" included, becomes XL_Aktif.
                a_akpas = Mid(value, 1, 10).Replace("'", "´")
            End Set
        End Property

        Public Property Kefil_1_Tcno() As String
            Get
                Return a_kef1_tck
            End Get
            Set(ByVal value As String)
                ' Eleven characters are kept, as for Kimlik_TC_Kimlik_Nosu, but this value goes
                ' through neither TCKimlikDogrulama nor a duplicate search. Kefil_2_Tcno behaves
                ' the same way.
                a_kef1_tck = Mid(value, 1, 11).Replace("'", "´")
            End Set
        End Property

        Public Property Kefil_1_Adi() As String
            Get
                Return a_kef1_adi
            End Get
            Set(ByVal value As String)
                a_kef1_adi = Mid(value, 1, 30).Replace("'", "´")
            End Set
        End Property

        Public Property Kefil_1_Telefonu() As String
            Get
                Return a_kef1_tlf
            End Get
            Set(ByVal value As String)
                a_kef1_tlf = Mid(value, 1, 20).Replace("'", "´")
            End Set
        End Property

        Public Property Kefil_1_Gsm() As String
            Get
                Return a_kef1_gsm
            End Get
            Set(ByVal value As String)
                a_kef1_gsm = Mid(value, 1, 20).Replace("'", "´")
            End Set
        End Property

        Public Property Kefil_1_Adres_Satir1() As String
            Get
                Return a_kef1_adr1
            End Get
            Set(ByVal value As String)
                a_kef1_adr1 = Mid(value, 1, 50).Replace("'", "´")
            End Set
        End Property

        Public Property Kefil_1_Adres_Satir2() As String
            Get
                Return a_kef1_adr2
            End Get
            Set(ByVal value As String)
                a_kef1_adr2 = Mid(value, 1, 50).Replace("'", "´")
            End Set
        End Property

        Public Property Kefil_1_Adres_Satir3() As String
            Get
                Return a_kef1_adr3
            End Get
            Set(ByVal value As String)
                a_kef1_adr3 = Mid(value, 1, 50).Replace("'", "´")
            End Set
        End Property

        Public Property Kefil_1_Baba_Adi() As String
            Get
                Return a_kef1_baba
            End Get
            Set(ByVal value As String)
                a_kef1_baba = Mid(value, 1, 30).Replace("'", "´")
            End Set
        End Property

        Public Property Kefil_1_Ana_Adi() As String
            Get
                Return a_kef1_ana
            End Get
            Set(ByVal value As String)
                a_kef1_ana = Mid(value, 1, 30).Replace("'", "´")
            End Set
        End Property

        Public Property Kefil_1_Dogum_Yeri() As String
            Get
                Return a_kef1_dyer
            End Get
            Set(ByVal value As String)
                a_kef1_dyer = Mid(value, 1, 30).Replace("'", "´")
            End Set
        End Property

        Public Property Kefil_1_Dogum_Tarihi() As String
            Get
                Return a_kef1_dtar
            End Get
            Set(ByVal value As String)
                ' A value that IsDate rejects is replaced by TTAR.b() when the card is saved; the
                ' Kefil_2 date follows the same rule.
                a_kef1_dtar = Mid(value, 1, 10).Replace("'", "´")
            End Set
        End Property

        Public Property Kefil_2_Tcno() As String
            Get
                Return a_kef2_tck
            End Get
            Set(ByVal value As String)
                a_kef2_tck = Mid(value, 1, 11).Replace("'", "´")
            End Set
        End Property

        Public Property Kefil_2_Adi() As String
            Get
                Return a_kef2_adi
            End Get
            Set(ByVal value As String)
                a_kef2_adi = Mid(value, 1, 30).Replace("'", "´")
            End Set
        End Property

        Public Property Kefil_2_Telefonu() As String
            Get
                Return a_kef2_tlf
            End Get
            Set(ByVal value As String)
                a_kef2_tlf = Mid(value, 1, 20).Replace("'", "´")
            End Set
        End Property

        Public Property Kefil_2_Gsm() As String
            Get
                Return a_kef2_gsm
            End Get
            Set(ByVal value As String)
                a_kef2_gsm = Mid(value, 1, 20).Replace("'", "´")
            End Set
        End Property

        Public Property Kefil_2_Adres_Satir1() As String
            Get
                Return a_kef2_adr1
            End Get
            Set(ByVal value As String)
                a_kef2_adr1 = Mid(value, 1, 50).Replace("'", "´")
            End Set
        End Property

        Public Property Kefil_2_Adres_Satir2() As String
            Get
                Return a_kef2_adr2
            End Get
            Set(ByVal value As String)
                a_kef2_adr2 = Mid(value, 1, 50).Replace("'", "´")
            End Set
        End Property

        Public Property Kefil_2_Adres_Satir3() As String
            Get
                Return a_kef2_adr3
            End Get
            Set(ByVal value As String)
                a_kef2_adr3 = Mid(value, 1, 50).Replace("'", "´")
            End Set
        End Property

        Public Property Kefil_2_Baba_Adi() As String
            Get
                Return a_kef2_baba
            End Get
            Set(ByVal value As String)
                a_kef2_baba = Mid(value, 1, 30).Replace("'", "´")
            End Set
        End Property

        Public Property Kefil_2_Ana_Adi() As String
            Get
                Return a_kef2_ana
            End Get
            Set(ByVal value As String)
                a_kef2_ana = Mid(value, 1, 30).Replace("'", "´")
            End Set
        End Property

        Public Property Kefil_2_Dogum_Yeri() As String
            Get
                Return a_kef2_dyer
            End Get
            Set(ByVal value As String)
                a_kef2_dyer = Mid(value, 1, 30).Replace("'", "´")
            End Set
        End Property

        Public Property Kefil_2_Dogum_Tarihi() As String
            Get
                Return a_kef2_dtar
            End Get
            Set(ByVal value As String)
                a_kef2_dtar = Mid(value, 1, 10).Replace("'", "´")
            End Set
        End Property

        Public Property Fiyat_Ondegeri_Alis_Kullanirmi() As Long
            Get
                Return a_aonk
            End Get
            Set(ByVal value As Long)
                ' The four Fiyat_Ondegeri values are stored as given, with no check that a
                ' Kullanirmi flag and its value agree.
                a_aonk = value
            End Set
        End Property

        Public Property Fiyat_Ondegeri_Alis() As Long
            Get
                Return a_aon
            End Get
            Set(ByVal value As Long)
                a_aon = value
            End Set
        End Property

        Public Property Fiyat_Ondegeri_Satis() As Long
            Get
                Return a_son
            End Get
            Set(ByVal value As Long)
                a_son = value
            End Set
        End Property

        Public Property Fiyat_Ondegeri_Satis_Kullanirmi() As Long
            Get
                Return a_sonk
            End Get
            Set(ByVal value As Long)
                a_sonk = value
            End Set
        End Property

        Public Property Ozel_Grup1() As String
            Get
                Return a_ogrup1
            End Get
            Set(ByVal value As String)
                ' The four Ozel_Grup fields allow 50 characters each, unlike Grup_1 to Grup_3,
                ' which allow 10.
                a_ogrup1 = Mid(value, 1, 50).Replace("'", "´")
            End Set
        End Property

        Public Property Ozel_Grup2() As String
            Get
                Return a_ogrup2
            End Get
            Set(ByVal value As String)
                a_ogrup2 = Mid(value, 1, 50).Replace("'", "´")
            End Set
        End Property

        Public Property Ozel_Grup3() As String
            Get
                Return a_ogrup3
            End Get
            Set(ByVal value As String)
                a_ogrup3 = Mid(value, 1, 50).Replace("'", "´")
            End Set
        End Property

        Public Property Ozel_Grup4() As String
            Get
                Return a_ogrup4
            End Get
            Set(ByVal value As String)
                a_ogrup4 = Mid(value, 1, 50).Replace("'", "´")
            End Set
        End Property

        Public Property Fatura_Adres_Posta_Kodu() As String
            Get
                Return a_fpkod
            End Get
            Set(ByVal value As String)
                a_fpkod = Mid(value, 1, 50).Replace("'", "´")
            End Set
        End Property

        Public Property Fatura_Adres_Ulke_Id() As Long
            Get
                Return a_fulke
            End Get
            Set(ByVal value As Long)
                ' Kayit_Ekle and Kayit_Guncelle replace 0 with 217; any other value is kept.
                ' Sevk_Adres_Ulke_Id follows the same rule.
                a_fulke = value
            End Set
        End Property

        Public Property Sevk_Adres_Posta_Kodu() As String
            Get
                Return a_spkod
            End Get
            Set(ByVal value As String)
                a_spkod = Mid(value, 1, 50).Replace("'", "´")
            End Set
        End Property

        Public Property Sevk_Adres_Ulke_Id() As Long
            Get
                Return a_sulke
            End Get
            Set(ByVal value As Long)
                a_sulke = value
            End Set
        End Property

        Public Property Fotograf() As String
            Get
                Return a_resim
            End Get
            Set(ByVal value As String)
                ' Cut to 4096 characters with no apostrophe swap; TIRNAK_TEM is applied to this
                ' value when the SQL is built instead.
                a_resim = Mid(value, 1, 4096)
            End Set
        End Property

        Public Property Mahalle_Id() As Long
            Get
                Return a_mahid
            End Get
            Set(ByVal value As Long)
                a_mahid = value
            End Set
        End Property

        Public Property Cek_Risk_Limiti() As Double
            Get
                Return a_crisklim
            End Get
            Set(ByVal value As Double)
                a_crisklim = value
            End Set
        End Property

        Public Property Cek_Risk_Durumu() As Long
            Get
                Return a_crisk
            End Get
            Set(ByVal value As Long)
                a_crisk = value
            End Set
        End Property

        Public Property Senet_Risk_Limiti() As Double
            Get
                Return a_srisklim
            End Get
            Set(ByVal value As Double)
                a_srisklim = value
            End Set
        End Property

        Public Property Senet_Risk_Durumu() As Long
            Get
                Return a_srisk
            End Get
            Set(ByVal value As Long)
                a_srisk = value
            End Set
        End Property

        Public Property Sube_Id() As Long
            Get
                Return a_subeid
            End Get
            Set(ByVal value As Long)
                ' Stored as given and written to a_subeid by Kayit_Ekle and Kayit_Guncelle.
                a_subeid = value
            End Set
        End Property


        ' a_tur=2 İçin uygun alanlar...
        Public Property Kimlik_TC_Kimlik_Nosu() As String
            Get
                Return a_tckimlik
            End Get
            Set(ByVal value As String)
                ' The only identity value that is validated. On save it is trimmed. If it is then
                ' not empty, it must pass TCKimlikDogrulama and must not appear on another kimlik
                ' row with a_tur 2.
                a_tckimlik = Mid(value, 1, 11).Replace("'", "´")
            End Set
        End Property

        Public Property Kimlik_Seri_Nosu() As String
            Get
                Return a_serino
            End Get
            Set(ByVal value As String)
                a_serino = Mid(value, 1, 20).Replace("'", "´")
            End Set
        End Property

        Public Property Kimlik_Baba_Adi() As String
            Get
                Return a_baba
            End Get
            Set(ByVal value As String)
                a_baba = Mid(value, 1, 20).Replace("'", "´")
            End Set
        End Property

        Public Property Kimlik_Ana_Adi() As String
            Get
                Return a_ana
            End Get
            Set(ByVal value As String)
                a_ana = Mid(value, 1, 20).Replace("'", "´")
            End Set
        End Property

        Public Property Kimlik_Dogum_Yeri() As String
            Get
                Return a_dogyer
            End Get
            Set(ByVal value As String)
                a_dogyer = Mid(value, 1, 20).Replace("'", "´")
            End Set
        End Property

        Public Property Kimlik_Dogum_Tarihi() As String
            Get
                Return a_dogtar
            End Get
            Set(ByVal value As String)
                ' Ten characters for a date string. On save, a value that IsDate rejects becomes
                ' TTAR.b(); Kimlik_Verildigi_Tarih follows the same rule.
                a_dogtar = Mid(value, 1, 10).Replace("'", "´")
            End Set
        End Property

        Public Property Kimlik_Kan_Grubu() As String
            Get
                Return a_kangr
            End Get
            Set(ByVal value As String)
                a_kangr = Mid(value, 1, 5).Replace("'", "´")
            End Set
        End Property

        Public Property Kimlik_Dini() As String
            Get
                Return a_dini
            End Get
            Set(ByVal value As String)
                a_dini = Mid(value, 1, 10).Replace("'", "´")
            End Set
        End Property

        Public Property Kimlik_Uyruk() As String
            Get
                Return a_uyruk
            End Get
            Set(ByVal value As String)
                a_uyruk = Mid(value, 1, 10).Replace("'", "´")
            End Set
        End Property

        Public Property Kimlik_Ili() As String
            Get
                Return a_ili
            End Get
            Set(ByVal value As String)
                a_ili = Mid(value, 1, 20).Replace("'", "´")
            End Set
        End Property

        Public Property Kimlik_Ilcesi() As String
            Get
                Return a_ilce
            End Get
            Set(ByVal value As String)
                a_ilce = Mid(value, 1, 20).Replace("'", "´")
            End Set
        End Property

        Public Property Kimlik_Mahalle() As String
            Get
                Return a_mahalle
            End Get
            Set(ByVal value As String)
                a_mahalle = Mid(value, 1, 20).Replace("'", "´")
            End Set
        End Property

        Public Property Kimlik_Cilt_No() As String
            Get
                Return a_cilt
            End Get
            Set(ByVal value As String)
                a_cilt = Mid(value, 1, 10).Replace("'", "´")
            End Set
        End Property

        Public Property Kimlik_Aile_Sira_No() As String
            Get
                Return a_aile
            End Get
            Set(ByVal value As String)
                a_aile = Mid(value, 1, 10).Replace("'", "´")
            End Set
        End Property

        Public Property Kimlik_Kutuk_No() As String
            Get
                Return a_kutuk
            End Get
            Set(ByVal value As String)
                a_kutuk = Mid(value, 1, 10).Replace("'", "´")
            End Set
        End Property

        Public Property Kimlik_Cuzdan_No() As String
            Get
                Return a_cuzdan
            End Get
            Set(ByVal value As String)
                a_cuzdan = Mid(value, 1, 10).Replace("'", "´")
            End Set
        End Property

        Public Property Kimlik_Verildigi_Yer() As String
            Get
                Return a_veryer
            End Get
            Set(ByVal value As String)
                a_veryer = Mid(value, 1, 20).Replace("'", "´")
            End Set
        End Property

        Public Property Kimlik_Verilme_Sebebi() As String
            Get
                Return a_versebeb
            End Get
            Set(ByVal value As String)
                a_versebeb = Mid(value, 1, 30).Replace("'", "´")
            End Set
        End Property

        Public Property Kimlik_Verildigi_Tarih() As String
            Get
                Return a_vertar
            End Get
            Set(ByVal value As String)
                a_vertar = Mid(value, 1, 10).Replace("'", "´")
            End Set
        End Property

        Public Property Kimlik_Onceki_Soy_Adi() As String
            Get
                Return a_oncekisoy
            End Get
            Set(ByVal value As String)
                a_oncekisoy = Mid(value, 1, 20).Replace("'", "´")
            End Set
        End Property

        Public Property Kimlik_Kayit_No() As String
            Get
                Return a_kayitno
            End Get
            Set(ByVal value As String)
                a_kayitno = Mid(value, 1, 10).Replace("'", "´")
            End Set
        End Property



        ''' <summary>
        ''' Returns the new a_id, or 0 when any step stops it. The steps run in order: the tbl_user
        ''' a_cekler flag, non-empty a_kod and a_adi, a_tckimlik format and uniqueness, a unique
        ''' a_kod, and a question on a repeated a_adi. Defaults are then applied, the cari INSERT
        ''' runs, and the kimlik INSERT runs only if the first succeeded. Apart from trimming
        ''' a_tckimlik, no field changes before the checks pass. The defaults are written into the
        ''' fields themselves and stay there after the call.
        ''' </summary>
        Public Function Kayit_Ekle() As Long
            Dim BUL_MSG As String = ""
            Dim xdt As New DataTable

            ' These receive the a_kod and a_adi of the card that already holds the same
            ' a_tckimlik, for the message.
            Dim HATA As String = ""
            Dim HATA2 As String = ""
            Dim kayit_id As Long = 0

            ' The tbl_user row whose a_id is Val(KUL.KOD) must have a_cekler equal to
            ' lannolix.XL_Evet. Val reads only a leading number, so "12abc" looks up 12 and a
            ' non-numeric value looks up 0.
            If lannolix.VT_BILGI("tbl_user", "a_id", "a_cekler", Val(lannolix.KUL.KOD)) <> lannolix.XL_Evet Then
                ' Passed to MKUTU only when Uyar is 0. Hata_Txt is set either way, so callers that
                ' silence messages read Hatalar instead.
                If x_uyarikontrol = 0 Then lannolix.MKUTU("Cari kartı ekleme yetkiniz yok.", "T", "Uyarı")
                Me.Hata_Txt = "Cari kartı ekleme yetkiniz yok."
                Return 0
            End If

            ' Trim makes a value made only of spaces count as empty. The stored a_kod itself keeps
            ' any outer spaces it has.
            If Trim(a_kod) = "" Then
                If x_uyarikontrol = 0 Then lannolix.MKUTU("Cari Hesap Kodu Boş Olamaz.", "T", "Uyarı")
                Me.Hata_Txt = "Cari Hesap Kodu Boş Olamaz."
                Return 0
            End If

            If Trim(a_adi) = "" Then
                If x_uyarikontrol = 0 Then lannolix.MKUTU("Cari Hesap Adi Boş Olamaz.", "T", "Uyarı")
                Me.Hata_Txt = "Cari Hesap Adi Boş Olamaz."
                Return 0
            End If

            ' Outer spaces are removed, so " 12345678901 " is validated, compared and stored
            ' without them. The field is rewritten even if a later check stops the save.
            a_tckimlik = a_tckimlik.Replace("'", " ")
            a_tckimlik = Trim(a_tckimlik)

            ' An empty a_tckimlik skips both validation and the duplicate search, so any number of
            ' cards may be saved without one.
            If a_tckimlik <> "" Then
                If TCKimlikDogrulama(a_tckimlik) = False Then
                    If x_uyarikontrol = 0 Then lannolix.MKUTU("TC Kimlik Numarası Doğrulanamıyor" & vbCrLf & "Kayıt Eklenemedi.", "T", "Uyarı")
                    Me.Hata_Txt = "TC Kimlik Numarası Doğrulanamıyor"
                    Return 0
                End If

                BUL_MSG = ""
                ' Searches every kimlik row with a_tur 2. A new card has no row yet, so unlike
                ' Kayit_Guncelle there is no a_id to leave out.
                BUL_MSG = "SELECT a_id, a_tur, a_tckimlik"
                BUL_MSG = BUL_MSG & " FROM " & KUL.tfrm & "kimlik"
                BUL_MSG = BUL_MSG & " WHERE (a_tur = 2) AND (a_tckimlik = N'" & a_tckimlik & "')"

                xdt = SQL_TABLO_2005(B_SQL, BUL_MSG, "T", False, False, False, False)

                If xdt.Rows.Count <> 0 Then
                    ' Both INSERTs below use the same id, so the a_id of the matching kimlik row
                    ' is also the a_id of its cari row. That is why it is used to fetch that
                    ' card's a_kod and a_adi.
                    HATA = lannolix.VT_BILGI(KUL.tfrm & "cari", "a_id", "a_kod", lannolix.NULN(xdt, 0, "a_id"))
                    HATA2 = lannolix.VT_BILGI(KUL.tfrm & "cari", "a_id", "a_adi", lannolix.NULN(xdt, 0, "a_id"))
                    ' The fixed parts of the message go through Sozlukde_Bul with L_LISAN and are
                    ' joined by CR LF. The same text is stored in Hata_Txt.
                    If x_uyarikontrol = 0 Then lannolix.MKUTU(Sozlukde_Bul("TC kimlik nosu aynı olan başka bir cari hesap mevcut.", L_LISAN) & Chr(13) & Chr(10) & Sozlukde_Bul(" KOD : ", L_LISAN) & HATA & Chr(13) & Chr(10) & Sozlukde_Bul("ADI:", L_LISAN) & HATA2, "T", "Uyarı")
                    Me.Hata_Txt = Sozlukde_Bul("TC kimlik nosu aynı olan başka bir cari hesap mevcut.", L_LISAN) & Chr(13) & Chr(10) & Sozlukde_Bul(" KOD : ", L_LISAN) & HATA & Chr(13) & Chr(10) & Sozlukde_Bul("ADI:", L_LISAN) & HATA2
                    Return 0
                End If

            End If

            BUL_MSG = ""
            ' Matches a_kod exactly, as left by the setter's 20-character cut and apostrophe swap.
            ' Any existing row blocks the insert.
            BUL_MSG = "SELECT a_id, a_kod, a_adi"
            BUL_MSG = BUL_MSG & " FROM " & KUL.tfrm & "cari"
            BUL_MSG = BUL_MSG & " WHERE a_kod = N'" & a_kod & "'"

            xdt = SQL_TABLO_2005(B_SQL, BUL_MSG, "T", False, False, False, False)

            If xdt.Rows.Count <> 0 Then
                ' MKUTU shows the a_adi of the existing card, but Hata_Txt gets only the fixed
                ' sentence here, unlike the same check in Kayit_Guncelle.
                If x_uyarikontrol = 0 Then lannolix.MKUTU("Cari Hesap Kodu Aynı Olan Başka Bir Hesap var." & Chr(13) & Chr(10) & "Adi : " & lannolix.NULA(xdt, 0, "a_adi"), "T", "Uyarı")
                Me.Hata_Txt = "Cari Hesap Kodu Aynı Olan Başka Bir Hesap var."
                Return 0
            End If

            BUL_MSG = ""
            ' A repeated a_adi only warns. With Uyar at 0 the question is asked, and an XL_Hayir
            ' answer returns 0 without setting Hata_Txt. With Uyar non-zero the question is
            ' skipped and the insert goes ahead.
            BUL_MSG = "SELECT a_id, a_kod, a_adi"
            BUL_MSG = BUL_MSG & " FROM " & KUL.tfrm & "cari"
            BUL_MSG = BUL_MSG & " WHERE  (a_adi = N'" & a_adi & "')"

            xdt = SQL_TABLO_2005(B_SQL, BUL_MSG, "T", False, False, False, False)

            If xdt.Rows.Count > 0 Then
                If x_uyarikontrol = 0 Then
                    If lannolix.MKUTU("Bu isme sahip başka cari hesap kaydı mevcut." & Chr(13) & Chr(10) & "Kodu : " & lannolix.NULA(xdt, 0, "a_kod") & Chr(13) & Chr(10) & "Devam edilsin mi ?", "EH", "Uyarı") = lannolix.XL_Hayir Then Return 0
                End If
            End If

            ' Each date field that IsDate rejects, "" included, is replaced by TTAR.b().
            ' TTAR.TR2UK below therefore never receives an empty date.
            If Not IsDate(a_issicaltar) Then a_issicaltar = TTAR.b()
            If Not IsDate(a_dborcvadetar) Then a_dborcvadetar = TTAR.b()
            If Not IsDate(a_dalacakvadetar) Then a_dalacakvadetar = TTAR.b()
            If Not IsDate(a_kef1_dtar) Then a_kef1_dtar = TTAR.b()
            If Not IsDate(a_kef2_dtar) Then a_kef2_dtar = TTAR.b()
            If Not IsDate(a_dogtar) Then a_dogtar = TTAR.b()
            If Not IsDate(a_vertar) Then a_vertar = TTAR.b()

            ' a_akpas must be XL_Aktif or XL_Pasif and otherwise becomes XL_Aktif. Country ids of
            ' 0 become 217. Empty a_fsehir and a_ssehir are filled from Parametre(-1, "056").
            If a_akpas <> lannolix.XL_Aktif And a_akpas <> lannolix.XL_Pasif Then a_akpas = lannolix.XL_Aktif
            If a_fulke = 0 Then a_fulke = 217
            If a_fsehir = "" Then a_fsehir = lannolix.Parametre(-1, "056")
            If a_sulke = 0 Then a_sulke = 217
            If a_ssehir = "" Then a_ssehir = lannolix.Parametre(-1, "056")


            ' One id from TSAY.MAX_Cari(1) serves both the cari row and the kimlik row, and
            ' sharing it is what links the two rows.
            kayit_id = TSAY.MAX_Cari(1)

            BUL_MSG = ""
            ' INSERT ... SELECT matches columns by position, not by the As aliases. The column
            ' list here and the expressions below must stay in the same order, and a column added
            ' to one must go at the same place in the other.
            BUL_MSG = "INSERT INTO " & KUL.tfrm & "cari"
            BUL_MSG = BUL_MSG & " (a_id, a_kod, a_adi, a_aadi, a_ilgili, a_unvan1, a_unvan2, a_fadres1, a_fadres2, a_fadres3, a_ftel, a_ffax, a_fgsm, a_fsehir, a_femail, a_fweb, a_sadres1, a_sadres2, "
            BUL_MSG = BUL_MSG & " a_sadres3, a_stel, a_sfax, a_sgsm, a_ssehir, a_semail, a_sweb, a_vn, a_vd, a_htur, a_hgrp, a_risklim, a_risk, a_iskmeb, a_iskoran, a_ack, a_barkod, a_cuser, "
            BUL_MSG = BUL_MSG & " a_cdate, a_ctime, a_muser, a_mdate, a_mtime, a_abakiye, a_bbakiye, a_bakiye, a_bakiyetur, a_bloke, a_ack2, a_grup1, a_grup2, a_grup3, a_issicno, a_issicaltar, "
            BUL_MSG = BUL_MSG & " a_hpid, a_hpidsat, a_vguna, a_vguns, a_puan, a_fistel1, a_fistel2, a_fgsm2, a_perid, a_dborc, a_dalacak, a_seviye, a_sevnot, a_dborcvadetar, a_dalacakvadetar, "
            BUL_MSG = BUL_MSG & " a_ayvadeor, a_akpas, a_kef1_tck, a_kef1_adi, a_kef1_tlf, a_kef1_gsm, a_kef1_adr1, a_kef1_adr2, a_kef1_adr3, a_kef1_baba, a_kef1_ana, a_kef1_dyer, a_kef1_dtar, "
            BUL_MSG = BUL_MSG & " a_kef2_tck, a_kef2_adi, a_kef2_tlf, a_kef2_gsm, a_kef2_adr1, a_kef2_adr2, a_kef2_adr3, a_kef2_baba, a_kef2_ana, a_kef2_dyer, a_kef2_dtar, a_aonk, a_aon, a_son, "
            BUL_MSG = BUL_MSG & " a_sonk, a_ogrup1, a_ogrup2, a_ogrup3, a_ogrup4, a_fpkod, a_fulke, a_spkod, a_sulke, a_resim, a_mahid, a_crisklim, a_crisk, a_srisklim, a_srisk, a_subeid)"
            BUL_MSG = BUL_MSG & " SELECT     "


            ' Numbers are appended without quotes, and text goes inside N'...' literals.
            BUL_MSG = BUL_MSG & "  " & kayit_id & "  As a_id, "
            BUL_MSG = BUL_MSG & " N'" & a_kod & "' As a_kod, "
            BUL_MSG = BUL_MSG & " N'" & a_adi & "' As a_adi, "
            BUL_MSG = BUL_MSG & " N'" & a_aadi & "' As a_aadi, "
            BUL_MSG = BUL_MSG & " N'" & a_ilgili & "' As a_ilgili, "
            BUL_MSG = BUL_MSG & " N'" & a_unvan1 & "' As a_unvan1, "
            BUL_MSG = BUL_MSG & " N'" & a_unvan2 & "' As a_unvan2, "
            BUL_MSG = BUL_MSG & " N'" & a_fadres1 & "' As a_fadres1, "
            BUL_MSG = BUL_MSG & " N'" & a_fadres2 & "' As a_fadres2, "
            BUL_MSG = BUL_MSG & " N'" & a_fadres3 & "' As a_fadres3, "
            BUL_MSG = BUL_MSG & " N'" & a_ftel & "' As a_ftel, "
            BUL_MSG = BUL_MSG & " N'" & a_ffax & "' As a_ffax, "
            BUL_MSG = BUL_MSG & " N'" & a_fgsm & "' As a_fgsm, "
            BUL_MSG = BUL_MSG & " N'" & a_fsehir & "' As a_fsehir, "
            BUL_MSG = BUL_MSG & " N'" & a_femail & "' As a_femail, "
            BUL_MSG = BUL_MSG & " N'" & a_fweb & "' As a_fweb, "
            BUL_MSG = BUL_MSG & " N'" & a_sadres1 & "' As a_sadres1, "
            BUL_MSG = BUL_MSG & " N'" & a_sadres2 & "' As a_sadres2, "
            BUL_MSG = BUL_MSG & " N'" & a_sadres3 & "' As a_sadres3, "
            BUL_MSG = BUL_MSG & " N'" & a_stel & "' As a_stel, "
            BUL_MSG = BUL_MSG & " N'" & a_sfax & "' As a_sfax, "
            BUL_MSG = BUL_MSG & " N'" & a_sgsm & "' As a_sgsm, "
            BUL_MSG = BUL_MSG & " N'" & a_ssehir & "' As a_ssehir, "
            BUL_MSG = BUL_MSG & " N'" & a_semail & "' As a_semail, "
            BUL_MSG = BUL_MSG & " N'" & a_sweb & "' As a_sweb, "
            BUL_MSG = BUL_MSG & " N'" & a_vn & "' As a_vn, "
            BUL_MSG = BUL_MSG & " N'" & a_vd & "' As a_vd, "
            BUL_MSG = BUL_MSG & " N'" & a_htur & "' As a_htur, "
            BUL_MSG = BUL_MSG & " N'" & a_hgrp & "' As a_hgrp, "
            BUL_MSG = BUL_MSG & "   " & a_risklim & "  As a_risklim, "
            BUL_MSG = BUL_MSG & "   " & a_risk & "  As a_risk, "
            BUL_MSG = BUL_MSG & "   " & a_iskmeb & "  As a_iskmeb, "
            BUL_MSG = BUL_MSG & "   " & a_iskoran & "  As a_iskoran, "
            BUL_MSG = BUL_MSG & " N'" & a_ack & "' As a_ack, "
            BUL_MSG = BUL_MSG & " N'" & a_barkod & "' As a_barkod, "
            ' On a new row, creator and last modifier are both the current user, and both date
            ' pairs get the same moment.
            BUL_MSG = BUL_MSG & "   " & Val(lannolix.KUL.KOD) & "  As a_cuser, "
            BUL_MSG = BUL_MSG & " N'" & TTAR.TR2UK(TTAR.b) & "' As a_cdate, "
            ' a_ctime and a_mtime receive the converted date, a space and Now.ToShortTimeString.
            ' The kimlik row below stores the time alone.
            BUL_MSG = BUL_MSG & " N'" & TTAR.TR2UK(TTAR.b) & " " & Now.ToShortTimeString & "' As a_ctime, "
            BUL_MSG = BUL_MSG & "   " & Val(lannolix.KUL.KOD) & "  As a_muser, "
            BUL_MSG = BUL_MSG & " N'" & TTAR.TR2UK(TTAR.b) & "' As a_mdate, "
            BUL_MSG = BUL_MSG & " N'" & TTAR.TR2UK(TTAR.b) & " " & Now.ToShortTimeString & "' As a_mtime, "
            ' Values loaded earlier are copied as the object holds them; on a fresh object the
            ' numbers are 0.
            BUL_MSG = BUL_MSG & "   " & a_abakiye & "  As a_abakiye, "
            BUL_MSG = BUL_MSG & "   " & a_bbakiye & "  As a_bbakiye, "
            BUL_MSG = BUL_MSG & "   " & a_bakiye & "  As a_bakiye, "
            ' This field has no setter, so the apostrophe handling comes from TIRNAK_TEM here.
            BUL_MSG = BUL_MSG & " N'" & TIRNAK_TEM(a_bakiyetur) & "' As a_bakiyetur, "
            BUL_MSG = BUL_MSG & "   " & a_bloke & "  As a_bloke, "
            BUL_MSG = BUL_MSG & " N'" & a_ack2 & "' As a_ack2, "
            BUL_MSG = BUL_MSG & " N'" & a_grup1 & "' As a_grup1, "
            BUL_MSG = BUL_MSG & " N'" & a_grup2 & "' As a_grup2, "
            BUL_MSG = BUL_MSG & " N'" & a_grup3 & "' As a_grup3, "
            BUL_MSG = BUL_MSG & " N'" & a_issicno & "' As a_issicno, "
            BUL_MSG = BUL_MSG & " N'" & lannolix.TTAR.TR2UK(a_issicaltar) & "' As a_issicaltar, "
            BUL_MSG = BUL_MSG & "   " & a_hpid & "  As a_hpid, "
            BUL_MSG = BUL_MSG & "   " & a_hpidsat & "  As a_hpidsat, "
            BUL_MSG = BUL_MSG & "   " & a_vguna & "  As a_vguna, "
            BUL_MSG = BUL_MSG & "   " & a_vguns & "  As a_vguns, "
            BUL_MSG = BUL_MSG & "   " & a_puan & "  As a_puan, "
            BUL_MSG = BUL_MSG & " N'" & a_fistel1 & "' As a_fistel1, "
            BUL_MSG = BUL_MSG & " N'" & a_fistel2 & "' As a_fistel2, "
            BUL_MSG = BUL_MSG & " N'" & a_fgsm2 & "' As a_fgsm2, "
            BUL_MSG = BUL_MSG & "   " & a_perid & "  As a_perid, "
            BUL_MSG = BUL_MSG & "   " & a_dborc & "  As a_dborc, "
            BUL_MSG = BUL_MSG & "   " & a_dalacak & "  As a_dalacak, "
            BUL_MSG = BUL_MSG & "   " & a_seviye & "  As a_seviye, "
            BUL_MSG = BUL_MSG & " N'" & a_sevnot & "' As a_sevnot, "
            BUL_MSG = BUL_MSG & " N'" & lannolix.TTAR.TR2UK(a_dborcvadetar) & "' As a_dborcvadetar, "
            BUL_MSG = BUL_MSG & " N'" & lannolix.TTAR.TR2UK(a_dalacakvadetar) & "' As a_dalacakvadetar, "
            BUL_MSG = BUL_MSG & "   " & a_ayvadeor & "  As a_ayvadeor, "
            BUL_MSG = BUL_MSG & " N'" & a_akpas & "' As a_akpas, "
            BUL_MSG = BUL_MSG & " N'" & a_kef1_tck & "' As a_kef1_tck, "
            BUL_MSG = BUL_MSG & " N'" & a_kef1_adi & "' As a_kef1_adi, "
            BUL_MSG = BUL_MSG & " N'" & a_kef1_tlf & "' As a_kef1_tlf, "
            BUL_MSG = BUL_MSG & " N'" & a_kef1_gsm & "' As a_kef1_gsm, "
            BUL_MSG = BUL_MSG & " N'" & a_kef1_adr1 & "' As a_kef1_adr1, "
            BUL_MSG = BUL_MSG & " N'" & a_kef1_adr2 & "' As a_kef1_adr2, "
            BUL_MSG = BUL_MSG & " N'" & a_kef1_adr3 & "' As a_kef1_adr3, "
            BUL_MSG = BUL_MSG & " N'" & a_kef1_baba & "' As a_kef1_baba, "
            BUL_MSG = BUL_MSG & " N'" & a_kef1_ana & "' As a_kef1_ana, "
            BUL_MSG = BUL_MSG & " N'" & a_kef1_dyer & "' As a_kef1_dyer, "
            BUL_MSG = BUL_MSG & " N'" & lannolix.TTAR.TR2UK(a_kef1_dtar) & "' As a_kef1_dtar, "
            BUL_MSG = BUL_MSG & " N'" & a_kef2_tck & "' As a_kef2_tck, "
            BUL_MSG = BUL_MSG & " N'" & a_kef2_adi & "' As a_kef2_adi, "
            BUL_MSG = BUL_MSG & " N'" & a_kef2_tlf & "' As a_kef2_tlf, "
            BUL_MSG = BUL_MSG & " N'" & a_kef2_gsm & "' As a_kef2_gsm, "
            BUL_MSG = BUL_MSG & " N'" & a_kef2_adr1 & "' As a_kef2_adr1, "
            BUL_MSG = BUL_MSG & " N'" & a_kef2_adr2 & "' As a_kef2_adr2, "
            BUL_MSG = BUL_MSG & " N'" & a_kef2_adr3 & "' As a_kef2_adr3, "
            BUL_MSG = BUL_MSG & " N'" & a_kef2_baba & "' As a_kef2_baba, "
            BUL_MSG = BUL_MSG & " N'" & a_kef2_ana & "' As a_kef2_ana, "
            BUL_MSG = BUL_MSG & " N'" & a_kef2_dyer & "' As a_kef2_dyer, "
            BUL_MSG = BUL_MSG & " N'" & lannolix.TTAR.TR2UK(a_kef2_dtar) & "' As a_kef2_dtar, "
            BUL_MSG = BUL_MSG & "   " & a_aonk & "  As a_aonk, "
            BUL_MSG = BUL_MSG & "   " & a_aon & "  As a_aon, "
            BUL_MSG = BUL_MSG & "   " & a_son & "  As a_son, "
            BUL_MSG = BUL_MSG & "   " & a_sonk & "  As a_sonk, "
            BUL_MSG = BUL_MSG & " N'" & a_ogrup1 & "' As a_ogrup1, "
            BUL_MSG = BUL_MSG & " N'" & a_ogrup2 & "' As a_ogrup2, "
            BUL_MSG = BUL_MSG & " N'" & a_ogrup3 & "' As a_ogrup3, "
            BUL_MSG = BUL_MSG & " N'" & a_ogrup4 & "' As a_ogrup4, "
            BUL_MSG = BUL_MSG & " N'" & a_fpkod & "' As a_fpkod, "
            BUL_MSG = BUL_MSG & "   " & a_fulke & "  As a_fulke, "
            BUL_MSG = BUL_MSG & " N'" & a_spkod & "' As a_spkod, "
            BUL_MSG = BUL_MSG & "   " & a_sulke & "  As a_sulke, "
            BUL_MSG = BUL_MSG & " N'" & TIRNAK_TEM(a_resim) & "' As a_resim, "
            BUL_MSG = BUL_MSG & "   " & a_mahid & "  As a_mahid, "
            BUL_MSG = BUL_MSG & "   " & a_crisklim & "  As a_crisklim, "
            BUL_MSG = BUL_MSG & "   " & a_crisk & "  As a_crisk, "
            BUL_MSG = BUL_MSG & "   " & a_srisklim & "  As a_srisklim, "
            BUL_MSG = BUL_MSG & "   " & a_srisk & "  As a_srisk, "
            BUL_MSG = BUL_MSG & "   " & a_subeid & "  As a_subeid "


            ' SQL_KOS_2005 returns True on success. Only then is the kimlik row written and the id
            ' returned.
            If lannolix.SQL_KOS_2005(B_SQL, BUL_MSG, False) = True Then

                BUL_MSG = ""
                ' A kimlik row with a_tur 2 is written for every card added here, even when all
                ' identity fields are empty.
                BUL_MSG = "INSERT INTO " & KUL.tfrm & "kimlik (a_id, a_tur, a_tckimlik, a_serino, a_baba, a_ana, a_dogyer, a_dogtar, a_kangr, a_dini, a_uyruk, a_ili, a_ilce, a_mahalle, a_cilt, a_aile, a_kutuk, a_cuzdan, a_veryer, a_versebeb, a_vertar, a_oncekisoy, a_kayitno, a_cuser, a_cdate, a_ctime, a_muser, a_mdate, a_mtime)"
                BUL_MSG = BUL_MSG & " Select " & kayit_id & " as a_id,"
                BUL_MSG = BUL_MSG & " " & 2 & " as a_tur,"
                BUL_MSG = BUL_MSG & " N'" & a_tckimlik & "' as a_tckimlik,"
                BUL_MSG = BUL_MSG & " N'" & a_serino & "' as a_serino,"
                BUL_MSG = BUL_MSG & " N'" & a_baba & "' as a_baba,"
                BUL_MSG = BUL_MSG & " N'" & a_ana & "' as a_ana,"
                BUL_MSG = BUL_MSG & " N'" & a_dogyer & "' as a_dogyer,"
                BUL_MSG = BUL_MSG & "  N'" & lannolix.TTAR.TR2UK(a_dogtar) & "'  as a_dogtar,"
                BUL_MSG = BUL_MSG & " N'" & a_kangr & "' as a_kangr,"
                BUL_MSG = BUL_MSG & " N'" & a_dini & "' as a_dini,"
                BUL_MSG = BUL_MSG & " N'" & a_uyruk & "' as a_uyruk,"
                BUL_MSG = BUL_MSG & " N'" & a_ili & "' as a_ili,"
                BUL_MSG = BUL_MSG & " N'" & a_ilce & "' as a_ilce,"
                BUL_MSG = BUL_MSG & " N'" & a_mahalle & "' as a_mahalle,"
                BUL_MSG = BUL_MSG & " N'" & a_cilt & "' as a_cilt,"
                BUL_MSG = BUL_MSG & " N'" & a_aile & "' as a_aile,"
                BUL_MSG = BUL_MSG & " N'" & a_kutuk & "' as a_kutuk,"
                BUL_MSG = BUL_MSG & " N'" & a_cuzdan & "' as a_cuzdan,"
                BUL_MSG = BUL_MSG & " N'" & a_veryer & "' as a_veryer,"
                BUL_MSG = BUL_MSG & " N'" & a_versebeb & "' as a_versebeb,"
                BUL_MSG = BUL_MSG & " N'" & lannolix.TTAR.TR2UK(a_vertar) & "' as a_vertar,"
                BUL_MSG = BUL_MSG & " N'" & a_oncekisoy & "' as a_oncekisoy,"
                BUL_MSG = BUL_MSG & " N'" & a_kayitno & "' as a_kayitno,"
                BUL_MSG = BUL_MSG & "   " & Val(lannolix.KUL.KOD) & "  as a_cuser,"
                ' The kimlik audit dates come from DateTime.Now.ToShortDateString through
                ' TTAR.TR2UK, not from TTAR.b() as on the cari row.
                BUL_MSG = BUL_MSG & " N'" & lannolix.TTAR.TR2UK(System.DateTime.Now.ToShortDateString) & "' as a_cdate,"
                BUL_MSG = BUL_MSG & " N'" & System.DateTime.Now.ToShortTimeString & "' as a_ctime,"
                BUL_MSG = BUL_MSG & "   " & Val(lannolix.KUL.KOD) & "  as a_muser,"
                BUL_MSG = BUL_MSG & " N'" & lannolix.TTAR.TR2UK(System.DateTime.Now.ToShortDateString) & "' as a_mdate,"
                BUL_MSG = BUL_MSG & " N'" & System.DateTime.Now.ToShortTimeString & "' as a_mtime"

                ' The result of the kimlik INSERT is not used. kayit_id is returned whether or not
                ' that row was written.
                If lannolix.SQL_KOS_2005(B_SQL, BUL_MSG, False) = True Then
                End If


                ' The new id is returned but not stored in a_id, so ID still reads 0 or the id of
                ' an earlier load.
                Return kayit_id
            Else
                ' A failed cari INSERT returns 0 and leaves Hata_Txt as it was.
                Return 0
            End If

        End Function

        ''' <summary>
        ''' Finds the card by exact a_kod, then loads it through Kayit_Bul_ID, which queries again
        ''' by id. With no match it returns False and leaves the object unchanged. If several rows
        ''' shared an a_kod, the first returned row would be the one loaded.
        ''' </summary>
        Public Function Kayit_Bul_KOD(ByVal KOD As String) As Boolean

            Dim BUL_MSG As String = ""
            Dim xdt As New DataTable

            ' Applies the same swap as the Cari_Hesap_Kodu setter, so "AB'12" searches for
            ' "AB´12", the form that setter stored. No 20-character cut is done here, so a longer
            ' KOD matches nothing.
            KOD = KOD.Replace("'", "´")
            BUL_MSG = ""
            BUL_MSG = "SELECT "
            BUL_MSG = BUL_MSG & " a_id, a_kod, a_adi"
            BUL_MSG = BUL_MSG & " FROM " & KUL.tfrm & "cari"
            BUL_MSG = BUL_MSG & " WHERE a_kod = N'" & KOD & "'"

            ' Only the row count and the first row's a_id are used from this result.
            xdt = SQL_TABLO_2005(B_SQL, BUL_MSG, "T", False, False, False, False)

            If xdt.Rows.Count = 0 Then
                Return False
            Else
                Return Kayit_Bul_ID(lannolix.NULN(xdt, 0, "a_id"))
            End If

        End Function

        ''' <summary>
        ''' Loads the cari row with this id, then the kimlik row with the same id and a_tur 2. With
        ''' no cari row it returns False and changes nothing. Otherwise every field, a_id included,
        ''' is overwritten, and True is returned regardless of the kimlik query. Uyar and Hatalar
        ''' are left as they were.
        ''' </summary>
        Public Function Kayit_Bul_ID(ByVal ID As Long) As Boolean

            Dim BUL_MSG As String = ""
            Dim xdt As New DataTable
            Dim ydt As New DataTable
            BUL_MSG = ""
            BUL_MSG = "SELECT "
            BUL_MSG = BUL_MSG & " a_id, a_kod, a_adi, a_aadi, a_ilgili, a_unvan1, a_unvan2, a_fadres1, a_fadres2, a_fadres3, a_ftel, a_ffax, a_fgsm, a_fsehir, a_femail, a_fweb, a_sadres1, a_sadres2, "
            BUL_MSG = BUL_MSG & " a_sadres3, a_stel, a_sfax, a_sgsm, a_ssehir, a_semail, a_sweb, a_vn, a_vd, a_htur, a_hgrp, a_risklim, a_risk, a_iskmeb, a_iskoran, a_ack, a_barkod, a_cuser, "
            BUL_MSG = BUL_MSG & " a_cdate, a_ctime, a_muser, a_mdate, a_mtime, a_abakiye, a_bbakiye, a_bakiye, a_bakiyetur, a_bloke, a_ack2, a_grup1, a_grup2, a_grup3, a_issicno, a_issicaltar, "
            BUL_MSG = BUL_MSG & " a_hpid, a_hpidsat, a_vguna, a_vguns, a_puan, a_fistel1, a_fistel2, a_fgsm2, a_perid, a_dborc, a_dalacak, a_seviye, a_sevnot, a_dborcvadetar, a_dalacakvadetar, "
            BUL_MSG = BUL_MSG & " a_ayvadeor, a_akpas, a_kef1_tck, a_kef1_adi, a_kef1_tlf, a_kef1_gsm, a_kef1_adr1, a_kef1_adr2, a_kef1_adr3, a_kef1_baba, a_kef1_ana, a_kef1_dyer, a_kef1_dtar, "
            BUL_MSG = BUL_MSG & " a_kef2_tck, a_kef2_adi, a_kef2_tlf, a_kef2_gsm, a_kef2_adr1, a_kef2_adr2, a_kef2_adr3, a_kef2_baba, a_kef2_ana, a_kef2_dyer, a_kef2_dtar, a_aonk, a_aon, a_son, "
            BUL_MSG = BUL_MSG & " a_sonk, a_ogrup1, a_ogrup2, a_ogrup3, a_ogrup4, a_fpkod, a_fulke, a_spkod, a_sulke, a_resim, a_mahid, a_crisklim, a_crisk, a_srisklim, a_srisk, a_subeid"
            BUL_MSG = BUL_MSG & " FROM " & KUL.tfrm & "cari"
            ' ID is a Long, so it is appended as a plain number.
            BUL_MSG = BUL_MSG & " WHERE a_id = " & ID & ""

            xdt = SQL_TABLO_2005(B_SQL, BUL_MSG, "T", False, False, False, False)

            If xdt.Rows.Count = 0 Then
                Return False
            Else

                ' This is the only place a_id is assigned, which is what makes Kayit_Guncelle and
                ' Kayit_Sil usable afterwards.
                a_id = lannolix.NULN(xdt, 0, "a_id")

                ' Text read back gets the same apostrophe swap as the setters, so values written
                ' with apostrophes elsewhere enter the object in setter form. The width limits are
                ' not applied again here.
                a_kod = lannolix.NULA(xdt, 0, "a_kod").Replace("'", "´")
                a_adi = lannolix.NULA(xdt, 0, "a_adi").Replace("'", "´")
                a_aadi = lannolix.NULA(xdt, 0, "a_aadi").Replace("'", "´")
                a_ilgili = lannolix.NULA(xdt, 0, "a_ilgili").Replace("'", "´")
                a_unvan1 = lannolix.NULA(xdt, 0, "a_unvan1").Replace("'", "´")
                a_unvan2 = lannolix.NULA(xdt, 0, "a_unvan2").Replace("'", "´")
                a_fadres1 = lannolix.NULA(xdt, 0, "a_fadres1").Replace("'", "´")
                a_fadres2 = lannolix.NULA(xdt, 0, "a_fadres2").Replace("'", "´")
                a_fadres3 = lannolix.NULA(xdt, 0, "a_fadres3").Replace("'", "´")
                a_ftel = lannolix.NULA(xdt, 0, "a_ftel").Replace("'", "´")
                a_ffax = lannolix.NULA(xdt, 0, "a_ffax").Replace("'", "´")
                a_fgsm = lannolix.NULA(xdt, 0, "a_fgsm").Replace("'", "´")
                a_fsehir = lannolix.NULA(xdt, 0, "a_fsehir").Replace("'", "´")
                a_femail = lannolix.NULA(xdt, 0, "a_femail").Replace("'", "´")
                a_fweb = lannolix.NULA(xdt, 0, "a_fweb").Replace("'", "´")
                a_sadres1 = lannolix.NULA(xdt, 0, "a_sadres1").Replace("'", "´")
                a_sadres2 = lannolix.NULA(xdt, 0, "a_sadres2").Replace("'", "´")
                a_sadres3 = lannolix.NULA(xdt, 0, "a_sadres3").Replace("'", "´")
                a_stel = lannolix.NULA(xdt, 0, "a_stel").Replace("'", "´")
                a_sfax = lannolix.NULA(xdt, 0, "a_sfax").Replace("'", "´")
                a_sgsm = lannolix.NULA(xdt, 0, "a_sgsm").Replace("'", "´")
                a_ssehir = lannolix.NULA(xdt, 0, "a_ssehir").Replace("'", "´")
                a_semail = lannolix.NULA(xdt, 0, "a_semail").Replace("'", "´")
                a_sweb = lannolix.NULA(xdt, 0, "a_sweb").Replace("'", "´")
                a_vn = lannolix.NULA(xdt, 0, "a_vn").Replace("'", "´")
                a_vd = lannolix.NULA(xdt, 0, "a_vd").Replace("'", "´")
                a_htur = lannolix.NULA(xdt, 0, "a_htur").Replace("'", "´")
                a_hgrp = lannolix.NULA(xdt, 0, "a_hgrp").Replace("'", "´")
                a_risklim = lannolix.NULD(xdt, 0, "a_risklim")
                a_risk = lannolix.NULN(xdt, 0, "a_risk")
                a_iskmeb = lannolix.NULD(xdt, 0, "a_iskmeb")
                a_iskoran = lannolix.NULD(xdt, 0, "a_iskoran")
                a_ack = lannolix.NULA(xdt, 0, "a_ack").Replace("'", "´")
                a_barkod = lannolix.NULA(xdt, 0, "a_barkod").Replace("'", "´")
                a_cuser = lannolix.NULN(xdt, 0, "a_cuser")
                ' The audit columns, a_bakiyetur, the date columns and a_akpas are read as stored,
                ' without the swap.
                a_cdate = lannolix.NULA(xdt, 0, "a_cdate")
                a_ctime = lannolix.NULA(xdt, 0, "a_ctime")
                a_muser = lannolix.NULN(xdt, 0, "a_muser")
                a_mdate = lannolix.NULA(xdt, 0, "a_mdate")
                a_mtime = lannolix.NULA(xdt, 0, "a_mtime")
                a_abakiye = lannolix.NULD(xdt, 0, "a_abakiye")
                a_bbakiye = lannolix.NULD(xdt, 0, "a_bbakiye")
                a_bakiye = lannolix.NULD(xdt, 0, "a_bakiye")
                a_bakiyetur = lannolix.NULA(xdt, 0, "a_bakiyetur")
                a_bloke = lannolix.NULN(xdt, 0, "a_bloke")
                a_ack2 = lannolix.NULA(xdt, 0, "a_ack2").Replace("'", "´")
                a_grup1 = lannolix.NULA(xdt, 0, "a_grup1").Replace("'", "´")
                a_grup2 = lannolix.NULA(xdt, 0, "a_grup2").Replace("'", "´")
                a_grup3 = lannolix.NULA(xdt, 0, "a_grup3").Replace("'", "´")
                a_issicno = lannolix.NULA(xdt, 0, "a_issicno").Replace("'", "´")
                ' Date columns come back as text in the form the database returns. Kayit_Ekle and
                ' Kayit_Guncelle pass them through IsDate and TTAR.TR2UK again before writing.
                a_issicaltar = lannolix.NULA(xdt, 0, "a_issicaltar")
                a_hpid = lannolix.NULN(xdt, 0, "a_hpid")
                a_hpidsat = lannolix.NULN(xdt, 0, "a_hpidsat")
                a_vguna = lannolix.NULN(xdt, 0, "a_vguna")
                a_vguns = lannolix.NULN(xdt, 0, "a_vguns")
                a_puan = lannolix.NULD(xdt, 0, "a_puan")
                a_fistel1 = lannolix.NULA(xdt, 0, "a_fistel1").Replace("'", "´")
                a_fistel2 = lannolix.NULA(xdt, 0, "a_fistel2").Replace("'", "´")
                a_fgsm2 = lannolix.NULA(xdt, 0, "a_fgsm2").Replace("'", "´")
                a_perid = lannolix.NULN(xdt, 0, "a_perid")
                a_dborc = lannolix.NULD(xdt, 0, "a_dborc")
                a_dalacak = lannolix.NULD(xdt, 0, "a_dalacak")
                a_seviye = lannolix.NULN(xdt, 0, "a_seviye")
                a_sevnot = lannolix.NULA(xdt, 0, "a_sevnot").Replace("'", "´")
                a_dborcvadetar = lannolix.NULA(xdt, 0, "a_dborcvadetar")
                a_dalacakvadetar = lannolix.NULA(xdt, 0, "a_dalacakvadetar")
                a_ayvadeor = lannolix.NULN(xdt, 0, "a_ayvadeor")
                a_akpas = lannolix.NULA(xdt, 0, "a_akpas")
                a_kef1_tck = lannolix.NULA(xdt, 0, "a_kef1_tck").Replace("'", "´")
                a_kef1_adi = lannolix.NULA(xdt, 0, "a_kef1_adi").Replace("'", "´")
                a_kef1_tlf = lannolix.NULA(xdt, 0, "a_kef1_tlf").Replace("'", "´")
                a_kef1_gsm = lannolix.NULA(xdt, 0, "a_kef1_gsm").Replace("'", "´")
                a_kef1_adr1 = lannolix.NULA(xdt, 0, "a_kef1_adr1").Replace("'", "´")
                a_kef1_adr2 = lannolix.NULA(xdt, 0, "a_kef1_adr2").Replace("'", "´")
                a_kef1_adr3 = lannolix.NULA(xdt, 0, "a_kef1_adr3").Replace("'", "´")
                a_kef1_baba = lannolix.NULA(xdt, 0, "a_kef1_baba").Replace("'", "´")
                a_kef1_ana = lannolix.NULA(xdt, 0, "a_kef1_ana").Replace("'", "´")
                a_kef1_dyer = lannolix.NULA(xdt, 0, "a_kef1_dyer").Replace("'", "´")
                a_kef1_dtar = lannolix.NULA(xdt, 0, "a_kef1_dtar")
                a_kef2_tck = lannolix.NULA(xdt, 0, "a_kef2_tck").Replace("'", "´")
                a_kef2_adi = lannolix.NULA(xdt, 0, "a_kef2_adi").Replace("'", "´")
                a_kef2_tlf = lannolix.NULA(xdt, 0, "a_kef2_tlf").Replace("'", "´")
                a_kef2_gsm = lannolix.NULA(xdt, 0, "a_kef2_gsm").Replace("'", "´")
                a_kef2_adr1 = lannolix.NULA(xdt, 0, "a_kef2_adr1").Replace("'", "´")
                a_kef2_adr2 = lannolix.NULA(xdt, 0, "a_kef2_adr2").Replace("'", "´")
                a_kef2_adr3 = lannolix.NULA(xdt, 0, "a_kef2_adr3").Replace("'", "´")
                a_kef2_baba = lannolix.NULA(xdt, 0, "a_kef2_baba").Replace("'", "´")
                a_kef2_ana = lannolix.NULA(xdt, 0, "a_kef2_ana").Replace("'", "´")
                a_kef2_dyer = lannolix.NULA(xdt, 0, "a_kef2_dyer").Replace("'", "´")
                a_kef2_dtar = lannolix.NULA(xdt, 0, "a_kef2_dtar")
                a_aonk = lannolix.NULN(xdt, 0, "a_aonk")
                a_aon = lannolix.NULN(xdt, 0, "a_aon")
                a_son = lannolix.NULN(xdt, 0, "a_son")
                a_sonk = lannolix.NULN(xdt, 0, "a_sonk")
                a_ogrup1 = lannolix.NULA(xdt, 0, "a_ogrup1").Replace("'", "´")
                a_ogrup2 = lannolix.NULA(xdt, 0, "a_ogrup2").Replace("'", "´")
                a_ogrup3 = lannolix.NULA(xdt, 0, "a_ogrup3").Replace("'", "´")
                a_ogrup4 = lannolix.NULA(xdt, 0, "a_ogrup4").Replace("'", "´")
                a_fpkod = lannolix.NULA(xdt, 0, "a_fpkod").Replace("'", "´")
                a_fulke = lannolix.NULN(xdt, 0, "a_fulke")
                a_spkod = lannolix.NULA(xdt, 0, "a_spkod").Replace("'", "´")
                a_sulke = lannolix.NULN(xdt, 0, "a_sulke")
                a_resim = lannolix.NULA(xdt, 0, "a_resim")
                a_mahid = lannolix.NULN(xdt, 0, "a_mahid")
                a_crisklim = lannolix.NULD(xdt, 0, "a_crisklim")
                a_crisk = lannolix.NULN(xdt, 0, "a_crisk")
                a_srisklim = lannolix.NULD(xdt, 0, "a_srisklim")
                a_srisk = lannolix.NULN(xdt, 0, "a_srisk")
                a_subeid = lannolix.NULN(xdt, 0, "a_subeid")


                ' The a_bloke column is selected here but not read into any field.
                BUL_MSG = "SELECT a_id, a_tur, a_tckimlik, a_serino, a_baba, a_ana, a_dogyer, a_dogtar, a_kangr, a_dini, a_uyruk, a_ili, a_ilce, a_mahalle, a_cilt, a_aile, a_kutuk, a_cuzdan, a_veryer, "
                BUL_MSG = BUL_MSG & " a_versebeb, a_vertar, a_oncekisoy, a_kayitno, a_cuser, a_cdate, a_ctime, a_muser, a_mdate, a_mtime, a_bloke"
                BUL_MSG = BUL_MSG & " FROM " & KUL.tfrm & "kimlik"
                BUL_MSG = BUL_MSG & " WHERE     (a_id = " & ID & ") AND (a_tur = 2)"

                ydt = SQL_TABLO_2005(B_SQL, BUL_MSG, "T", False, False, False, False)
                ' Every identity field is read from the first row of ydt.
                a_tckimlik = lannolix.NULA(ydt, 0, "a_tckimlik").Replace("'", "´")
                a_serino = lannolix.NULA(ydt, 0, "a_serino").Replace("'", "´")
                a_baba = lannolix.NULA(ydt, 0, "a_baba").Replace("'", "´")
                a_ana = lannolix.NULA(ydt, 0, "a_ana").Replace("'", "´")
                a_dogyer = lannolix.NULA(ydt, 0, "a_dogyer").Replace("'", "´")
                a_dogtar = lannolix.NULA(ydt, 0, "a_dogtar")
                a_kangr = lannolix.NULA(ydt, 0, "a_kangr").Replace("'", "´")
                a_dini = lannolix.NULA(ydt, 0, "a_dini").Replace("'", "´")
                a_uyruk = lannolix.NULA(ydt, 0, "a_uyruk").Replace("'", "´")
                a_ili = lannolix.NULA(ydt, 0, "a_ili").Replace("'", "´")
                a_ilce = lannolix.NULA(ydt, 0, "a_ilce").Replace("'", "´")
                a_mahalle = lannolix.NULA(ydt, 0, "a_mahalle").Replace("'", "´")
                a_cilt = lannolix.NULA(ydt, 0, "a_cilt").Replace("'", "´")
                a_aile = lannolix.NULA(ydt, 0, "a_aile").Replace("'", "´")
                a_kutuk = lannolix.NULA(ydt, 0, "a_kutuk").Replace("'", "´")
                a_cuzdan = lannolix.NULA(ydt, 0, "a_cuzdan").Replace("'", "´")
                a_veryer = lannolix.NULA(ydt, 0, "a_veryer").Replace("'", "´")
                a_versebeb = lannolix.NULA(ydt, 0, "a_versebeb").Replace("'", "´")
                a_vertar = lannolix.NULA(ydt, 0, "a_vertar")
                a_oncekisoy = lannolix.NULA(ydt, 0, "a_oncekisoy").Replace("'", "´")
                a_kayitno = lannolix.NULA(ydt, 0, "a_kayitno").Replace("'", "´")

                ' Reached once the cari row was found, whatever the kimlik query returned.
                Return True
            End If


        End Function

        ''' <summary>
        ''' Runs the same check sequence as Kayit_Ekle, with two differences: the tbl_user column is
        ''' a_cduzelt, and each duplicate search leaves out this card's own a_id. After a successful
        ''' UPDATE of the cari row, the kimlik row is deleted and written again from the fields.
        ''' Returns False on any stop or on a failed UPDATE.
        ''' </summary>
        Public Function Kayit_Guncelle() As Boolean


            Dim BUL_MSG As String = ""
            Dim xdt As New DataTable

            Dim HATA As String = ""
            Dim HATA2 As String = ""
            Dim kayit_id As Long = 0

            ' With nothing loaded it returns False at once, with no message and no Hata_Txt.
            If a_id = 0 Then Return False

            BUL_MSG = ""
            xdt = New DataTable

            HATA = ""
            HATA2 = ""

            kayit_id = 0


            ' The tbl_user row for Val(KUL.KOD) must have a_cduzelt equal to XL_Evet.
            If lannolix.VT_BILGI("tbl_user", "a_id", "a_cduzelt", Val(lannolix.KUL.KOD)) <> lannolix.XL_Evet Then
                If x_uyarikontrol = 0 Then lannolix.MKUTU("Cari kartı düzeltme yetkiniz yok.", "T", "Uyarı")
                Me.Hata_Txt = "Cari kartı düzeltme yetkiniz yok."
                Return False
            End If

            If Trim(a_kod) = "" Then
                If x_uyarikontrol = 0 Then lannolix.MKUTU("Cari Hesap Kodu Boş Olamaz.", "T", "Uyarı")
                Me.Hata_Txt = "Cari Hesap Kodu Boş Olamaz."
                Return False
            End If

            If Trim(a_adi) = "" Then
                If x_uyarikontrol = 0 Then lannolix.MKUTU("Cari Hesap Adi Boş Olamaz.", "T", "Uyarı")
                Me.Hata_Txt = "Cari Hesap Adi Boş Olamaz."
                Return False
            End If

            ' Applies the same trim as Kayit_Ekle, before any check, so the field is rewritten
            ' even if the update stops later.
            a_tckimlik = a_tckimlik.Replace("'", " ")
            a_tckimlik = Trim(a_tckimlik)

            If a_tckimlik <> "" Then
                If TCKimlikDogrulama(a_tckimlik) = False Then
                    If x_uyarikontrol = 0 Then lannolix.MKUTU("TC Kimlik Numarası Doğrulanamıyor" + vbCrLf + "Kayıt Eklenemedi.", "T", "Uyarı")
                    ' Here Hata_Txt keeps the second line of the message as well, unlike
                    ' Kayit_Ekle.
                    Me.Hata_Txt = "TC Kimlik Numarası Doğrulanamıyor" + vbCrLf + "Kayıt Eklenemedi."
                    Return False
                End If

                BUL_MSG = ""
                BUL_MSG = "SELECT a_id, a_tur, a_tckimlik"
                BUL_MSG = BUL_MSG & " FROM " & KUL.tfrm & "kimlik"
                ' Leaving out this card's own a_id lets an unchanged a_tckimlik be saved again.
                ' Any other card holding the same value blocks the update.
                BUL_MSG = BUL_MSG & " WHERE (a_tur = 2) AND (a_tckimlik = N'" & a_tckimlik & "') AND (a_id <> " + CStr(a_id) + ")"

                xdt = SQL_TABLO_2005(B_SQL, BUL_MSG, "T", False, False, False, False)

                If xdt.Rows.Count <> 0 Then
                    HATA = lannolix.VT_BILGI(KUL.tfrm & "cari", "a_id", "a_kod", lannolix.NULN(xdt, 0, "a_id"))
                    HATA2 = lannolix.VT_BILGI(KUL.tfrm & "cari", "a_id", "a_adi", lannolix.NULN(xdt, 0, "a_id"))
                    If x_uyarikontrol = 0 Then lannolix.MKUTU(Sozlukde_Bul("TC kimlik nosu aynı olan başka bir cari hesap mevcut.", L_LISAN) & Chr(13) & Chr(10) & Sozlukde_Bul(" KOD : ", L_LISAN) & HATA & Chr(13) & Chr(10) & Sozlukde_Bul("ADI:", L_LISAN) & HATA2, "T", "Uyarı")
                    Me.Hata_Txt = Sozlukde_Bul("TC kimlik nosu aynı olan başka bir cari hesap mevcut.", L_LISAN) & Chr(13) & Chr(10) & Sozlukde_Bul(" KOD : ", L_LISAN) & HATA & Chr(13) & Chr(10) & Sozlukde_Bul("ADI:", L_LISAN) & HATA2
                    Return False
                End If

            End If


            BUL_MSG = ""
            BUL_MSG = "SELECT a_id, a_kod, a_adi"
            BUL_MSG = BUL_MSG & " FROM " & KUL.tfrm & "cari"
            ' This is the same a_kod check, but this card's row is left out. Here both the message
            ' and Hata_Txt include the other card's a_adi.
            BUL_MSG = BUL_MSG & " WHERE (a_kod = N'" & a_kod & "')  AND (a_id <> " + CStr(a_id) + ")"

            xdt = SQL_TABLO_2005(B_SQL, BUL_MSG, "T", False, False, False, False)

            If xdt.Rows.Count <> 0 Then
                If x_uyarikontrol = 0 Then lannolix.MKUTU("Cari Hesap Kodu Aynı Olan Başka Bir Hesap var." & Chr(13) & Chr(10) & "Adi : " & lannolix.NULA(xdt, 0, "a_adi"), "T", "Uyarı")
                Me.Hata_Txt = "Cari Hesap Kodu Aynı Olan Başka Bir Hesap var." & Chr(13) & Chr(10) & "Adi : " & lannolix.NULA(xdt, 0, "a_adi")
                Return False
            End If

            BUL_MSG = ""
            BUL_MSG = "SELECT a_id, a_kod, a_adi"
            BUL_MSG = BUL_MSG & " FROM " & KUL.tfrm & "cari"
            ' A repeated a_adi only warns, as in Kayit_Ekle. Leaving out this card's own row stops
            ' its unchanged a_adi from raising the question.
            BUL_MSG = BUL_MSG & " WHERE  (a_adi = N'" & a_adi & "') AND (a_id <> " + CStr(a_id) + ")"

            xdt = SQL_TABLO_2005(B_SQL, BUL_MSG, "T", False, False, False, False)

            If xdt.Rows.Count > 0 Then
                If x_uyarikontrol = 0 Then
                    If lannolix.MKUTU("Bu isme sahip başka cari hesap kaydı mevcut." & Chr(13) & Chr(10) & "Kodu : " & lannolix.NULA(xdt, 0, "a_kod") & Chr(13) & Chr(10) & "Devam edilsin mi ?", "EH", "Uyarı") = lannolix.XL_Hayir Then Return False
                End If
            End If

            ' Applies the same date handling as Kayit_Ekle. a_dborcvadetar and a_dalacakvadetar
            ' are set here too, even though the UPDATE below does not send them.
            If Not IsDate(a_issicaltar) Then a_issicaltar = TTAR.b()
            If Not IsDate(a_dborcvadetar) Then a_dborcvadetar = TTAR.b()
            If Not IsDate(a_dalacakvadetar) Then a_dalacakvadetar = TTAR.b()
            If Not IsDate(a_kef1_dtar) Then a_kef1_dtar = TTAR.b()
            If Not IsDate(a_kef2_dtar) Then a_kef2_dtar = TTAR.b()
            If Not IsDate(a_dogtar) Then a_dogtar = TTAR.b()
            If Not IsDate(a_vertar) Then a_vertar = TTAR.b()

            ' The same defaults as Kayit_Ekle: XL_Aktif for an unknown a_akpas, 217 for a zero
            ' country id, and Parametre(-1, "056") for an empty a_fsehir or a_ssehir.
            If a_akpas <> lannolix.XL_Aktif And a_akpas <> lannolix.XL_Pasif Then a_akpas = lannolix.XL_Aktif
            If a_fulke = 0 Then a_fulke = 217
            If a_fsehir = "" Then a_fsehir = lannolix.Parametre(-1, "056")
            If a_sulke = 0 Then a_sulke = 217
            If a_ssehir = "" Then a_ssehir = lannolix.Parametre(-1, "056")

            BUL_MSG = ""
            ' Columns missing from SET keep their stored values. These are a_id, a_cuser, a_cdate,
            ' a_ctime, a_abakiye, a_bbakiye, a_bakiye, a_bakiyetur, a_dborc, a_dalacak,
            ' a_dborcvadetar and a_dalacakvadetar.
            BUL_MSG = "UPDATE " & KUL.tfrm & "cari"
            BUL_MSG = BUL_MSG & " SET    "

            BUL_MSG = BUL_MSG & " a_kod = N'" & a_kod & "' , "
            BUL_MSG = BUL_MSG & " a_adi = N'" & a_adi & "' , "
            BUL_MSG = BUL_MSG & " a_aadi = N'" & a_aadi & "' , "
            BUL_MSG = BUL_MSG & " a_ilgili = N'" & a_ilgili & "' , "
            BUL_MSG = BUL_MSG & " a_unvan1 = N'" & a_unvan1 & "' , "
            BUL_MSG = BUL_MSG & " a_unvan2 = N'" & a_unvan2 & "' , "
            BUL_MSG = BUL_MSG & " a_fadres1= N'" & a_fadres1 & "' , "
            BUL_MSG = BUL_MSG & " a_fadres2= N'" & a_fadres2 & "' , "
            BUL_MSG = BUL_MSG & " a_fadres3= N'" & a_fadres3 & "' , "
            BUL_MSG = BUL_MSG & " a_ftel= N'" & a_ftel & "' , "
            BUL_MSG = BUL_MSG & " a_ffax= N'" & a_ffax & "' , "
            BUL_MSG = BUL_MSG & " a_fgsm= N'" & a_fgsm & "' , "
            BUL_MSG = BUL_MSG & " a_fsehir= N'" & a_fsehir & "' , "
            BUL_MSG = BUL_MSG & " a_femail= N'" & a_femail & "' , "
            BUL_MSG = BUL_MSG & " a_fweb= N'" & a_fweb & "' , "
            BUL_MSG = BUL_MSG & " a_sadres1= N'" & a_sadres1 & "' , "
            BUL_MSG = BUL_MSG & " a_sadres2= N'" & a_sadres2 & "' , "
            BUL_MSG = BUL_MSG & " a_sadres3= N'" & a_sadres3 & "' , "
            BUL_MSG = BUL_MSG & " a_stel= N'" & a_stel & "' , "
            BUL_MSG = BUL_MSG & " a_sfax= N'" & a_sfax & "' , "
            BUL_MSG = BUL_MSG & " a_sgsm= N'" & a_sgsm & "' , "
            BUL_MSG = BUL_MSG & " a_ssehir= N'" & a_ssehir & "' , "
            BUL_MSG = BUL_MSG & " a_semail= N'" & a_semail & "' , "
            BUL_MSG = BUL_MSG & " a_sweb= N'" & a_sweb & "' , "
            BUL_MSG = BUL_MSG & " a_vn= N'" & a_vn & "' , "
            BUL_MSG = BUL_MSG & " a_vd= N'" & a_vd & "' , "
            BUL_MSG = BUL_MSG & " a_htur= N'" & a_htur & "' , "
            BUL_MSG = BUL_MSG & " a_hgrp= N'" & a_hgrp & "' , "
            BUL_MSG = BUL_MSG & " a_risklim=   " & a_risklim & " , "
            BUL_MSG = BUL_MSG & " a_risk=   " & a_risk & " , "
            BUL_MSG = BUL_MSG & " a_iskmeb=   " & a_iskmeb & "  , "
            BUL_MSG = BUL_MSG & " a_iskoran=   " & a_iskoran & " , "
            BUL_MSG = BUL_MSG & " a_ack= N'" & a_ack & "' , "
            BUL_MSG = BUL_MSG & " a_barkod= N'" & a_barkod & "' , "
            ' Only the modifier columns are stamped. As in Kayit_Ekle, a_mtime holds the converted
            ' date, a space and the short time.
            BUL_MSG = BUL_MSG & " a_muser=   " & Val(lannolix.KUL.KOD) & "  , "
            BUL_MSG = BUL_MSG & " a_mdate= N'" & TTAR.TR2UK(TTAR.b) & "' , "
            BUL_MSG = BUL_MSG & " a_mtime= N'" & TTAR.TR2UK(TTAR.b) & " " & Now.ToShortTimeString & "' , "
            BUL_MSG = BUL_MSG & " a_bloke=   " & a_bloke & "  , "
            BUL_MSG = BUL_MSG & " a_ack2= N'" & a_ack2 & "' , "
            BUL_MSG = BUL_MSG & " a_grup1= N'" & a_grup1 & "' , "
            BUL_MSG = BUL_MSG & " a_grup2= N'" & a_grup2 & "' , "
            BUL_MSG = BUL_MSG & " a_grup3= N'" & a_grup3 & "' , "
            BUL_MSG = BUL_MSG & " a_issicno= N'" & a_issicno & "' , "
            BUL_MSG = BUL_MSG & " a_issicaltar= N'" & lannolix.TTAR.TR2UK(a_issicaltar) & "' , "
            BUL_MSG = BUL_MSG & " a_hpid=   " & a_hpid & " , "
            BUL_MSG = BUL_MSG & " a_hpidsat=   " & a_hpidsat & " , "
            BUL_MSG = BUL_MSG & " a_vguna=   " & a_vguna & "  , "
            BUL_MSG = BUL_MSG & " a_vguns=   " & a_vguns & "  , "
            BUL_MSG = BUL_MSG & " a_puan=   " & a_puan & "  , "
            BUL_MSG = BUL_MSG & " a_fistel1= N'" & a_fistel1 & "' , "
            BUL_MSG = BUL_MSG & " a_fistel2= N'" & a_fistel2 & "' , "
            BUL_MSG = BUL_MSG & " a_fgsm2= N'" & a_fgsm2 & "' , "
            BUL_MSG = BUL_MSG & " a_perid=   " & a_perid & "  , "
            BUL_MSG = BUL_MSG & " a_seviye=   " & a_seviye & "  , "
            BUL_MSG = BUL_MSG & " a_sevnot= N'" & a_sevnot & "' , "
            BUL_MSG = BUL_MSG & " a_ayvadeor=   " & a_ayvadeor & "  , "
            BUL_MSG = BUL_MSG & " a_akpas= N'" & a_akpas & "' , "
            BUL_MSG = BUL_MSG & " a_kef1_tck= N'" & a_kef1_tck & "' , "
            BUL_MSG = BUL_MSG & " a_kef1_adi= N'" & a_kef1_adi & "' , "
            BUL_MSG = BUL_MSG & " a_kef1_tlf= N'" & a_kef1_tlf & "' , "
            BUL_MSG = BUL_MSG & " a_kef1_gsm= N'" & a_kef1_gsm & "' , "
            BUL_MSG = BUL_MSG & " a_kef1_adr1= N'" & a_kef1_adr1 & "' , "
            BUL_MSG = BUL_MSG & " a_kef1_adr2= N'" & a_kef1_adr2 & "' , "
            BUL_MSG = BUL_MSG & " a_kef1_adr3= N'" & a_kef1_adr3 & "' , "
            BUL_MSG = BUL_MSG & " a_kef1_baba= N'" & a_kef1_baba & "' , "
            BUL_MSG = BUL_MSG & " a_kef1_ana= N'" & a_kef1_ana & "' , "
            BUL_MSG = BUL_MSG & " a_kef1_dyer= N'" & a_kef1_dyer & "' , "
            BUL_MSG = BUL_MSG & " a_kef1_dtar= N'" & lannolix.TTAR.TR2UK(a_kef1_dtar) & "' , "
            BUL_MSG = BUL_MSG & " a_kef2_tck= N'" & a_kef2_tck & "' , "
            BUL_MSG = BUL_MSG & " a_kef2_adi= N'" & a_kef2_adi & "' , "
            BUL_MSG = BUL_MSG & " a_kef2_tlf= N'" & a_kef2_tlf & "' , "
            BUL_MSG = BUL_MSG & " a_kef2_gsm= N'" & a_kef2_gsm & "' , "
            BUL_MSG = BUL_MSG & " a_kef2_adr1= N'" & a_kef2_adr1 & "' , "
            BUL_MSG = BUL_MSG & " a_kef2_adr2= N'" & a_kef2_adr2 & "' , "
            BUL_MSG = BUL_MSG & " a_kef2_adr3= N'" & a_kef2_adr3 & "' , "
            BUL_MSG = BUL_MSG & " a_kef2_baba= N'" & a_kef2_baba & "' , "
            BUL_MSG = BUL_MSG & " a_kef2_ana= N'" & a_kef2_ana & "' , "
            BUL_MSG = BUL_MSG & " a_kef2_dyer= N'" & a_kef2_dyer & "' , "
            BUL_MSG = BUL_MSG & " a_kef2_dtar= N'" & lannolix.TTAR.TR2UK(a_kef2_dtar) & "' , "
            BUL_MSG = BUL_MSG & " a_aonk=   " & a_aonk & "  , "
            BUL_MSG = BUL_MSG & " a_aon=   " & a_aon & "  , "
            BUL_MSG = BUL_MSG & " a_son=   " & a_son & "  , "
            BUL_MSG = BUL_MSG & " a_sonk=   " & a_sonk & "  , "
            BUL_MSG = BUL_MSG & " a_ogrup1= N'" & a_ogrup1 & "' , "
            BUL_MSG = BUL_MSG & " a_ogrup2= N'" & a_ogrup2 & "' , "
            BUL_MSG = BUL_MSG & " a_ogrup3= N'" & a_ogrup3 & "' , "
            BUL_MSG = BUL_MSG & " a_ogrup4= N'" & a_ogrup4 & "' , "
            BUL_MSG = BUL_MSG & " a_fpkod= N'" & a_fpkod & "' , "
            BUL_MSG = BUL_MSG & " a_fulke=   " & a_fulke & "  , "
            BUL_MSG = BUL_MSG & " a_spkod= N'" & a_spkod & "' , "
            BUL_MSG = BUL_MSG & " a_sulke=   " & a_sulke & "  , "
            BUL_MSG = BUL_MSG & " a_resim= N'" & TIRNAK_TEM(a_resim) & "' , "
            BUL_MSG = BUL_MSG & " a_mahid=   " & a_mahid & "  , "
            BUL_MSG = BUL_MSG & " a_crisklim=   " & a_crisklim & "  , "
            BUL_MSG = BUL_MSG & " a_crisk=   " & a_crisk & " , "
            BUL_MSG = BUL_MSG & " a_srisklim=   " & a_srisklim & " , "
            BUL_MSG = BUL_MSG & " a_srisk=   " & a_srisk & "  , "
            BUL_MSG = BUL_MSG & " a_subeid=   " & a_subeid & "  "


            ' Only a_id limits the UPDATE, so a_kod can change here like any other SET column.
            BUL_MSG = BUL_MSG & " WHERE a_id = " & a_id & ""

            ' The kimlik row is replaced only after the cari UPDATE reports success.
            If lannolix.SQL_KOS_2005(B_SQL, BUL_MSG, False) = True Then


                BUL_MSG = ""
                ' The kimlik row is deleted and inserted again rather than updated. Its a_cuser,
                ' a_cdate and a_ctime therefore become the current user and moment, and the row's
                ' first creation stamp is lost. The DELETE result is not checked, so the INSERT
                ' below runs either way.
                BUL_MSG = "DELETE "
                BUL_MSG = BUL_MSG & " FROM " & KUL.tfrm & "kimlik"
                BUL_MSG = BUL_MSG & " WHERE (a_id = " + CStr(a_id) + ") AND (a_tur = 2)"

                If lannolix.SQL_KOS_2005(B_SQL, BUL_MSG, False) = True Then
                End If

                BUL_MSG = ""
                BUL_MSG = "INSERT INTO " & KUL.tfrm & "kimlik (a_id, a_tur, a_tckimlik, a_serino, a_baba, a_ana, a_dogyer, a_dogtar, a_kangr, a_dini, a_uyruk, a_ili, a_ilce, a_mahalle, a_cilt, a_aile, a_kutuk, a_cuzdan, a_veryer, a_versebeb, a_vertar, a_oncekisoy, a_kayitno, a_cuser, a_cdate, a_ctime, a_muser, a_mdate, a_mtime)"
                ' a_id is used again rather than a new id, which keeps the kimlik row linked to
                ' its cari row.
                BUL_MSG = BUL_MSG & " Select " & a_id & " as a_id,"
                BUL_MSG = BUL_MSG & " " & 2 & " as a_tur,"
                BUL_MSG = BUL_MSG & " N'" & a_tckimlik & "' as a_tckimlik,"
                BUL_MSG = BUL_MSG & " N'" & a_serino & "' as a_serino,"
                BUL_MSG = BUL_MSG & " N'" & a_baba & "' as a_baba,"
                BUL_MSG = BUL_MSG & " N'" & a_ana & "' as a_ana,"
                BUL_MSG = BUL_MSG & " N'" & a_dogyer & "' as a_dogyer,"
                BUL_MSG = BUL_MSG & "  N'" & lannolix.TTAR.TR2UK(a_dogtar) & "'  as a_dogtar,"
                BUL_MSG = BUL_MSG & " N'" & a_kangr & "' as a_kangr,"
                BUL_MSG = BUL_MSG & " N'" & a_dini & "' as a_dini,"
                BUL_MSG = BUL_MSG & " N'" & a_uyruk & "' as a_uyruk,"
                BUL_MSG = BUL_MSG & " N'" & a_ili & "' as a_ili,"
                BUL_MSG = BUL_MSG & " N'" & a_ilce & "' as a_ilce,"
                BUL_MSG = BUL_MSG & " N'" & a_mahalle & "' as a_mahalle,"
                BUL_MSG = BUL_MSG & " N'" & a_cilt & "' as a_cilt,"
                BUL_MSG = BUL_MSG & " N'" & a_aile & "' as a_aile,"
                BUL_MSG = BUL_MSG & " N'" & a_kutuk & "' as a_kutuk,"
                BUL_MSG = BUL_MSG & " N'" & a_cuzdan & "' as a_cuzdan,"
                BUL_MSG = BUL_MSG & " N'" & a_veryer & "' as a_veryer,"
                BUL_MSG = BUL_MSG & " N'" & a_versebeb & "' as a_versebeb,"
                BUL_MSG = BUL_MSG & " N'" & lannolix.TTAR.TR2UK(a_vertar) & "' as a_vertar,"
                BUL_MSG = BUL_MSG & " N'" & a_oncekisoy & "' as a_oncekisoy,"
                BUL_MSG = BUL_MSG & " N'" & a_kayitno & "' as a_kayitno,"
                BUL_MSG = BUL_MSG & "   " & Val(lannolix.KUL.KOD) & "  as a_cuser,"
                BUL_MSG = BUL_MSG & " N'" & lannolix.TTAR.TR2UK(System.DateTime.Now.ToShortDateString) & "' as a_cdate,"
                BUL_MSG = BUL_MSG & " N'" & System.DateTime.Now.ToShortTimeString & "' as a_ctime,"
                BUL_MSG = BUL_MSG & "   " & Val(lannolix.KUL.KOD) & "  as a_muser,"
                BUL_MSG = BUL_MSG & " N'" & lannolix.TTAR.TR2UK(System.DateTime.Now.ToShortDateString) & "' as a_mdate,"
                BUL_MSG = BUL_MSG & " N'" & System.DateTime.Now.ToShortTimeString & "' as a_mtime"

                ' The INSERT result is ignored, and True is returned once the cari UPDATE has
                ' succeeded.
                If lannolix.SQL_KOS_2005(B_SQL, BUL_MSG, False) = True Then
                End If


                Return True
            Else
                Return False
            End If

        End Function

        ''' <summary>
        ''' Deletes the loaded card only after a chain of checks. The chain requires a loaded id,
        ''' the row still present, the a_csiler flag, and zero loaded a_abakiye and a_bbakiye. It
        ''' also requires no referring rows in nakitgc, sipmas, stkcmas, stkgmas, stkhmas, dokuman
        ''' or Tedarik, and, when enabled, no ETICARET_UYE_KONTROL link. It then hands a summary to
        ''' Sil_Log, deletes the cari row and, if that worked, the kimlik row. Every stop after the
        ''' first returns False with Hata_Txt set.
        ''' </summary>
        Public Function Kayit_Sil() As Boolean

            If a_id = 0 Then Return False

            Dim ydt As New DataTable
            Dim MsgTxt As String = ""

            Dim msg As String = ""
            Dim BUL_MSG As String = ""
            BUL_MSG = ""

            BUL_MSG = ""
            ' The selected columns are not read; only whether a row exists matters. The query runs
            ' fresh, so a card removed by another user after loading is caught here.
            BUL_MSG = "SELECT a_id, a_kod, a_adi, a_aadi, a_ilgili, a_fadres1, a_fadres2, a_fadres3, a_ftel, a_ffax, a_fgsm, a_vn, a_vd, a_barkod, a_fistel1, a_fistel2, a_fgsm2"
            BUL_MSG = BUL_MSG & " FROM " & KUL.tfrm & "cari"
            BUL_MSG = BUL_MSG & " WHERE(a_id = " & Me.ID & ")"

            ydt = SQL_TABLO_2005(B_SQL, BUL_MSG, "T", False, False, False, False)

            If ydt.Rows.Count = 0 Then
                ' This check and several below report through SORU, which takes the title first,
                ' whereas MKUTU takes the text first.
                If x_uyarikontrol = 0 Then lannolix.SORU("Uyarı", "Silinecek kayit bulunamadı. Başka bir kullanıcı silmiş olabilir.", "T")
                Me.Hata_Txt = "Silinecek kayit bulunamadı. Başka bir kullanıcı silmiş olabilir."
                Return False
            End If

            ' The tbl_user row for Val(KUL.KOD) must have a_csiler equal to XL_Evet. This is
            ' checked only after the row is known to exist.
            If lannolix.VT_BILGI("tbl_user", "a_id", "a_csiler", Val(lannolix.KUL.KOD)) <> lannolix.XL_Evet Then
                If x_uyarikontrol = 0 Then lannolix.MKUTU("Cari kartı silme yetkiniz yok.", "T", "Uyarı")
                Me.Hata_Txt = "Cari kartı silme yetkiniz yok."
                Return False
            End If

            ' Uses the values loaded by Kayit_Bul_ID, not a fresh read. For example, a card loaded
            ' with a_bbakiye 150 and a_abakiye 0 is refused.
            If a_bbakiye <> 0 Or a_abakiye <> 0 Then
                If x_uyarikontrol = 0 Then lannolix.MKUTU("İşlem görmüş kayıt silinemez.", "T", "Uyarı")
                Me.Hata_Txt = "İşlem görmüş kayıt silinemez."
                Return False
            End If


            BUL_MSG = ""
            ' TOP 1 is enough, because a single nakitgc row with this a_cari_id blocks the delete.
            ' These tables use the KUL.tper prefix, while the card tables use KUL.tfrm.
            BUL_MSG = "SELECT TOP 1 a_cari_id"
            BUL_MSG = BUL_MSG & " FROM " & KUL.tper & "nakitgc "
            BUL_MSG = BUL_MSG & " WHERE(a_cari_id = " & Me.ID & ")"

            ydt = SQL_TABLO_2005(B_SQL, BUL_MSG, "T", False, False, False, False)

            If ydt.Rows.Count > 0 Then
                If x_uyarikontrol = 0 Then lannolix.SORU("Uyarı", "İşlem görmüş cari kart silinemez. (Nakit G/Ç)", "T")
                Me.Hata_Txt = "İşlem görmüş cari kart silinemez. (Nakit G/Ç)"
                Return False
            End If


            BUL_MSG = ""
            ' The same existence test, run on sipmas.
            BUL_MSG = "SELECT TOP 1 a_cari_id"
            BUL_MSG = BUL_MSG & " FROM " & KUL.tper & "sipmas "
            BUL_MSG = BUL_MSG & " WHERE(a_cari_id = " & Me.ID & ")"

            ydt = SQL_TABLO_2005(B_SQL, BUL_MSG, "T", False, False, False, False)

            If ydt.Rows.Count > 0 Then
                If x_uyarikontrol = 0 Then lannolix.SORU("Uyarı", "İşlem görmüş cari kart silinemez. (Sipariş)", "T")
                Me.Hata_Txt = "İşlem görmüş cari kart silinemez. (Sipariş)"
                Return False
            End If


            BUL_MSG = ""
            ' The INNER JOIN with maxid on a_tur brings in the maxid a_adi for the message. A
            ' stkcmas row whose a_tur has no maxid row is therefore not returned and does not
            ' block the delete.
            BUL_MSG = "SELECT  TOP 1 " & KUL.tper & "stkcmas.a_tur, " & KUL.tper & "stkcmas.a_id, " & KUL.tper & "stkcmas.a_kod, " & KUL.tper & "stkcmas.a_bno, "
            BUL_MSG = BUL_MSG & " " & KUL.tper & "stkcmas.a_ack, " & KUL.tper & "stkcmas.a_tarih, " & KUL.tper & "stkcmas.a_cari_id, " & KUL.tper & "maxid.a_adi"
            BUL_MSG = BUL_MSG & " FROM " & KUL.tper & "maxid INNER JOIN"
            BUL_MSG = BUL_MSG & " " & KUL.tper & "stkcmas ON " & KUL.tper & "maxid.a_id = " & KUL.tper & "stkcmas.a_tur"
            BUL_MSG = BUL_MSG & " WHERE(" & KUL.tper & "stkcmas.a_cari_id = " & Me.ID & ")"


            ydt = SQL_TABLO_2005(B_SQL, BUL_MSG, "T", False, False, False, False)

            If ydt.Rows.Count > 0 Then

                ' The message describes the first row found, one column per CR LF line, and is
                ' stored in Hata_Txt as well.
                msg = "İşlem görmüş cari kart silinemez." & Chr(13) + Chr(10)
                msg += "Tür      : " & lannolix.NULA(ydt, 0, "a_tur") & Chr(13) + Chr(10)
                msg += "Id       : " & lannolix.NULA(ydt, 0, "a_id") & Chr(13) + Chr(10)
                msg += "Fiş Adı  : " & lannolix.NULA(ydt, 0, "a_adi") & Chr(13) + Chr(10)
                msg += "F.No     : " & lannolix.NULA(ydt, 0, "a_kod") & Chr(13) + Chr(10)
                msg += "B.No     : " & lannolix.NULA(ydt, 0, "a_bno") & Chr(13) + Chr(10)
                msg += "Tarih    : " & lannolix.NULA(ydt, 0, "a_tarih") & Chr(13) + Chr(10)
                msg += "Açıklama : " & lannolix.NULA(ydt, 0, "a_ack") & Chr(13) + Chr(10)
                If x_uyarikontrol = 0 Then lannolix.SORU("Uyarı", msg, "T")
                Me.Hata_Txt = msg
                Return False
            End If


            BUL_MSG = ""
            ' The same test and message, run on stkgmas, with the same INNER JOIN rule.
            BUL_MSG = "SELECT  TOP 1 " & KUL.tper & "stkgmas.a_tur, " & KUL.tper & "stkgmas.a_id, " & KUL.tper & "stkgmas.a_kod, " & KUL.tper & "stkgmas.a_bno, "
            BUL_MSG = BUL_MSG & " " & KUL.tper & "stkgmas.a_ack, " & KUL.tper & "stkgmas.a_tarih, " & KUL.tper & "stkgmas.a_cari_id, " & KUL.tper & "maxid.a_adi"
            BUL_MSG = BUL_MSG & " FROM " & KUL.tper & "maxid INNER JOIN"
            BUL_MSG = BUL_MSG & " " & KUL.tper & "stkgmas ON " & KUL.tper & "maxid.a_id = " & KUL.tper & "stkgmas.a_tur"
            BUL_MSG = BUL_MSG & " WHERE(" & KUL.tper & "stkgmas.a_cari_id = " & Me.ID & ")"


            ydt = SQL_TABLO_2005(B_SQL, BUL_MSG, "T", False, False, False, False)

            If ydt.Rows.Count > 0 Then

                msg = "İşlem görmüş cari kart silinemez." & Chr(13) + Chr(10)
                msg += "Tür      : " & lannolix.NULA(ydt, 0, "a_tur") & Chr(13) + Chr(10)
                msg += "Id       : " & lannolix.NULA(ydt, 0, "a_id") & Chr(13) + Chr(10)
                msg += "Fiş Adı  : " & lannolix.NULA(ydt, 0, "a_adi") & Chr(13) + Chr(10)
                msg += "F.No     : " & lannolix.NULA(ydt, 0, "a_kod") & Chr(13) + Chr(10)
                msg += "B.No     : " & lannolix.NULA(ydt, 0, "a_bno") & Chr(13) + Chr(10)
                msg += "Tarih    : " & lannolix.NULA(ydt, 0, "a_tarih") & Chr(13) + Chr(10)
                msg += "Açıklama : " & lannolix.NULA(ydt, 0, "a_ack") & Chr(13) + Chr(10)
                If x_uyarikontrol = 0 Then lannolix.SORU("Uyarı", msg, "T")
                Me.Hata_Txt = msg
                Return False
            End If


            BUL_MSG = ""
            ' The same test and message, run on stkhmas, with the same INNER JOIN rule.
            BUL_MSG = "SELECT  TOP 1 " & KUL.tper & "stkhmas.a_tur, " & KUL.tper & "stkhmas.a_id, " & KUL.tper & "stkhmas.a_kod, " & KUL.tper & "stkhmas.a_bno, "
            BUL_MSG = BUL_MSG & " " & KUL.tper & "stkhmas.a_ack, " & KUL.tper & "stkhmas.a_tarih, " & KUL.tper & "stkhmas.a_cari_id, " & KUL.tper & "maxid.a_adi"
            BUL_MSG = BUL_MSG & " FROM " & KUL.tper & "maxid INNER JOIN"
            BUL_MSG = BUL_MSG & " " & KUL.tper & "stkhmas ON " & KUL.tper & "maxid.a_id = " & KUL.tper & "stkhmas.a_tur"
            BUL_MSG = BUL_MSG & " WHERE(" & KUL.tper & "stkhmas.a_cari_id = " & Me.ID & ")"


            ydt = SQL_TABLO_2005(B_SQL, BUL_MSG, "T", False, False, False, False)

            If ydt.Rows.Count > 0 Then

                msg = "İşlem görmüş cari kart silinemez." & Chr(13) + Chr(10)
                msg += "Tür      : " & lannolix.NULA(ydt, 0, "a_tur") & Chr(13) + Chr(10)
                msg += "Id       : " & lannolix.NULA(ydt, 0, "a_id") & Chr(13) + Chr(10)
                msg += "Fiş Adı  : " & lannolix.NULA(ydt, 0, "a_adi") & Chr(13) + Chr(10)
                msg += "F.No     : " & lannolix.NULA(ydt, 0, "a_kod") & Chr(13) + Chr(10)
                msg += "B.No     : " & lannolix.NULA(ydt, 0, "a_bno") & Chr(13) + Chr(10)
                msg += "Tarih    : " & lannolix.NULA(ydt, 0, "a_tarih") & Chr(13) + Chr(10)
                msg += "Açıklama : " & lannolix.NULA(ydt, 0, "a_ack") & Chr(13) + Chr(10)
                If x_uyarikontrol = 0 Then lannolix.SORU("Uyarı", msg, "T")
                Me.Hata_Txt = msg
                Return False
            End If

            ' Counts dokuman rows with a_rtur N'C' and a_rid equal to this card's id. The LEFT
            ' OUTER JOIN only adds the group name, so rows without a group still count.
            BUL_MSG = "SELECT "
            BUL_MSG = BUL_MSG & " " & KUL.tfrm & "dokuman.a_rtur, "
            BUL_MSG = BUL_MSG & " " & KUL.tfrm & "dokuman.a_rid, "
            BUL_MSG = BUL_MSG & " " & KUL.tfrm & "dokuman.a_id, "
            BUL_MSG = BUL_MSG & " " & KUL.tfrm & "dokuman.a_gid, "
            BUL_MSG = BUL_MSG & " " & KUL.tfrm & "dokuman_grup.a_adi AS a_gadi, "
            BUL_MSG = BUL_MSG & " " & KUL.tfrm & "dokuman.a_no, "
            BUL_MSG = BUL_MSG & " " & KUL.tfrm & "dokuman.a_tarih, "
            BUL_MSG = BUL_MSG & " " & KUL.tfrm & "dokuman.a_adi, "
            BUL_MSG = BUL_MSG & " " & KUL.tfrm & "dokuman.a_ack, "
            BUL_MSG = BUL_MSG & " " & KUL.tfrm & "dokuman.a_i_dosya, "
            BUL_MSG = BUL_MSG & " " & KUL.tfrm & "dokuman.a_s_dosya"
            BUL_MSG = BUL_MSG & " FROM " & KUL.tfrm & "dokuman LEFT OUTER JOIN"
            BUL_MSG = BUL_MSG & " " & KUL.tfrm & "dokuman_grup ON " & KUL.tfrm & "dokuman.a_gid = " & KUL.tfrm & "dokuman_grup.a_id"
            BUL_MSG = BUL_MSG & " WHERE "
            BUL_MSG = BUL_MSG & " (" & KUL.tfrm & "dokuman.a_rtur = N'C') AND "
            BUL_MSG = BUL_MSG & " (" & KUL.tfrm & "dokuman.a_rid = " & CStr(Me.ID) & ")"


            ydt = SQL_TABLO_2005(B_SQL, BUL_MSG, "T", False, False, False, False)

            If ydt.Rows.Count > 0 Then
                If x_uyarikontrol = 0 Then lannolix.SORU("Uyarı", "Döküman bağlı olan bir cari hesabı silemezsiniz.", "T")
                Me.Hata_Txt = "Döküman bağlı olan bir cari hesabı silemezsiniz."
                Return False
            End If


            ' Because of the INNER JOIN, a Tedarik row counts only when its a_stokid matches a
            ' stok row.
            BUL_MSG = "SELECT "
            BUL_MSG = BUL_MSG & " " & KUL.tfrm & "Tedarik.a_cariid, "
            BUL_MSG = BUL_MSG & " " & KUL.tfrm & "Tedarik.a_stokid, "
            BUL_MSG = BUL_MSG & " " & KUL.tfrm & "stok.a_kod, "
            BUL_MSG = BUL_MSG & " " & KUL.tfrm & "stok.a_adi, "
            BUL_MSG = BUL_MSG & " " & KUL.tfrm & "stok.a_birim, "
            BUL_MSG = BUL_MSG & " " & KUL.tfrm & "stok.a_grup1, "
            BUL_MSG = BUL_MSG & " " & KUL.tfrm & "stok.a_grup2, "
            BUL_MSG = BUL_MSG & " " & KUL.tfrm & "stok.a_grup3"
            BUL_MSG = BUL_MSG & " FROM " & KUL.tfrm & "Tedarik INNER JOIN"
            BUL_MSG = BUL_MSG & " " & KUL.tfrm & "stok ON " & KUL.tfrm & "Tedarik.a_stokid = " & KUL.tfrm & "stok.a_id"
            BUL_MSG = BUL_MSG & " WHERE(" & KUL.tfrm & "Tedarik.a_cariid = " & CStr(Me.ID) & ")"

            ydt = SQL_TABLO_2005(B_SQL, BUL_MSG, "T", False, False, False, False)

            If ydt.Rows.Count > 0 Then
                If x_uyarikontrol = 0 Then lannolix.SORU("Uyarı", "Sattığı Ürünler Kaydı olan Cari Silinemez.", "T")
                Me.Hata_Txt = "Sattığı Ürünler Kaydı olan Cari Silinemez."
                Return False
            End If


            ' Runs only when Parametre(-1, "058") returns XL_Evet. ETICARET_UYE_KONTROL receives
            ' this card's id and 2, and a True result blocks the delete.
            If Parametre(-1, "058") = lannolix.XL_Evet Then
                If ETICARET_UYE_KONTROL(Me.ID, 2) Then
                    If x_uyarikontrol = 0 Then lannolix.MKUTU("E-ticaret modülünde Cari kartının Bağlantısı vardır.Lütfen Önce Bağlantıyı Kaldırınız.", "T", "Dikkat")
                    Me.Hata_Txt = "E-ticaret modülünde Cari kartının Bağlantısı vardır.Lütfen Önce Bağlantıyı Kaldırınız."
                    Return False
                End If
            End If


            ' The summary for Sil_Log is built from the loaded fields with fixed labels, one per
            ' vbCrLf line. a_kod and a_adi are passed to Sil_Log as separate arguments.
            MsgTxt = ""
            MsgTxt += "Alter. Adı : " & Me.a_aadi & vbCrLf
            MsgTxt += "İlgili     : " & Me.a_ilgili & vbCrLf
            MsgTxt += "Adres 1    : " & Me.a_fadres1 & vbCrLf
            MsgTxt += "Adres 2    : " & Me.a_fadres2 & vbCrLf
            MsgTxt += "Adres 3    : " & Me.a_fadres3 & vbCrLf
            MsgTxt += "Telefon    : " & Me.a_ftel & vbCrLf
            MsgTxt += "Fax        : " & Me.a_ffax & vbCrLf
            MsgTxt += "Gsm        : " & Me.a_fgsm & vbCrLf
            MsgTxt += "Vergi No   : " & Me.a_vn & vbCrLf
            MsgTxt += "Vergi D.   : " & Me.a_vd & vbCrLf
            MsgTxt += "Barkod     : " & Me.a_barkod & vbCrLf
            MsgTxt += "İş Tel 1   : " & Me.a_fistel1 & vbCrLf
            MsgTxt += "İş Tel 2   : " & Me.a_fistel2 & vbCrLf
            MsgTxt += "Gsm 2      : " & Me.a_fgsm2 & vbCrLf

            ' The Sil_Log entry is written before the DELETE, so it exists even if the DELETE
            ' below fails.
            lannolix.Sil_Log("Cari Kartı", "Silindi", 1, Me.ID, Me.Cari_Hesap_Kodu, "", Me.Cari_Hesap_Adi, MsgTxt)


            BUL_MSG = ""
            ' The cari row goes first, and the kimlik row is deleted only after that succeeds. The
            ' kimlik result is not checked before True is returned. The fields, a_id included,
            ' keep their values, so a second call reaches the existence check and reports the row
            ' as not found.
            BUL_MSG = "Delete From " & KUL.tfrm & "cari Where a_id = " & Me.ID & ""
            If lannolix.SQL_KOS_2005(B_SQL, BUL_MSG, False) = True Then

                BUL_MSG = ""
                BUL_MSG = "Delete From " & KUL.tfrm & "kimlik Where a_id = " & Me.ID & " and a_tur = 2"
                lannolix.SQL_KOS_2005(B_SQL, BUL_MSG, False)

                Return True
            Else
                Return False
            End If

        End Function

    End Class

#End Region

    ''' <summary>
    ''' Callers set the public fields, then call Dekont_Ekle, Dekont_Bul, Dekont_Duzelt or
    ''' Dekont_Sil with a type. Only 23 and 24 pass; any other value goes to MKUTU, and the method
    ''' returns 0 or False. Messages here always go to MKUTU, with no silencing switch and no
    ''' error-text property. After each write that succeeds, V07_Tutar is passed to BG.cari_guncelle
    ''' with a code starting "A" for type 23 or "B" for type 24.
    ''' </summary>
    Public Class XCari_Hesap_Dekontlari

        ''' <summary>
        ''' V00_tur and V00_id are set only by Dekont_Bul. Dekont_Ekle returns its id without
        ''' storing it here, and Dekont_Duzelt and Dekont_Sil take type and id as arguments instead.
        ''' </summary>
        Public V00_tur As Long = 0
        Public V00_id As Long = 0
        Public V01_Cari_Id As Long = 0

        ''' <summary>
        ''' When left empty, Dekont_Ekle fills both with "A" or "B" plus the new id, and
        ''' Dekont_Duzelt fills them with the stored a_islemno and a_belgeno.
        ''' </summary>
        Public V02_IslemNosu As String = ""
        Public V03_BelgeNosu As String = ""

        ''' <summary>
        ''' Dekont_Ekle and Dekont_Duzelt replace 0 with V01_Cari_Id, not with a stored a_ref_id.
        ''' </summary>
        Public V04_RefId As Long = 0
        ''' <summary>
        ''' Dekont_Ekle requires it to pass IsDate, and TTAR.TR2UK is applied before it is written
        ''' to a_tarih.
        ''' </summary>
        Public V05_Tarihi As String = ""
        Public V06_Aciklama As String = ""
        ''' <summary>
        ''' Dekont_Ekle rejects 0. A negative value passes and is written and handed to
        ''' BG.cari_guncelle as it is.
        ''' </summary>
        Public V07_Tutar As Double = 0
        Public V08_IslemYeri As String = ""
        Public V09_YerTur As Long = 0
        Public V10_YerId As Long = 0
        ''' <summary>
        ''' V13_Dovtut is always recomputed from V07_Tutar and V12_Dovkur before writing, so any
        ''' value the caller puts there is overwritten.
        ''' </summary>
        Public V11_Dovid As Long = 0
        Public V12_Dovkur As Double = 0
        Public V13_Dovtut As Double = 0

        ''' <summary>
        ''' These two are written unchanged to a_masmer and a_masyer. Dekont_Duzelt does not fill
        ''' them from the stored row, so unset ones are written as 0.
        ''' </summary>
        Public V14_MasMer As Long = 0
        Public V14_MasYer As Long = 0
        ''' <summary>
        ''' A value of 0 is written as SQL Null. Dekont_Duzelt always replaces this field with the
        ''' stored a_sube_id.
        ''' </summary>
        Public V15_SubeId As Long = 0
        ''' <summary>
        ''' Empty means the same as V05_Tarihi, in both Dekont_Ekle and Dekont_Duzelt.
        ''' </summary>
        Public V16_VadeTarihi As String = ""
        ''' <summary>
        ''' Written through TIRNAK_TEM. Nothing checks the value against the Belge_Tipi or
        ''' KapaliAcik constants, so any text is stored.
        ''' </summary>
        Public V17_BelgeTipi As String = ""
        Public V18_KapAc As String = ""
        Public V19_KapAcKasaId As Long = 0
        Public V20_a_kkt_mas As Long = 0

        ''' <summary>
        ''' Checks V01_Cari_Id, V08_IslemYeri, the dates and V07_Tutar, then derives V13_Dovtut and
        ''' takes an id from TSAY.MAX_FIS_CH(Tur, 1). It fills defaults, inserts one nakitgc row
        ''' and, if that succeeds, calls BG.cari_guncelle. Returns the new id, or 0 on any stop or
        ''' failed INSERT. The defaults are written into the public fields and stay visible after
        ''' the call.
        ''' </summary>
        Public Function Dekont_Ekle(ByVal Tur As Long) As Long

            Select Case Tur
                ' The empty Case lets 23 and 24 through; only the Else branch stops the call.
                Case 23, 24
                Case Else
                    lannolix.MKUTU("Hatalı İşlem Türü : " & Tur & " ", "T", "Hata")
                    Return 0
            End Select

            Dim BUL_MSG As String = ""
            Dim xdt As New DataTable
            Dim id As Long = 0
            Dim girisc As String = ""

            ' The checks below run in order and stop at the first failure, each with its own MKUTU
            ' message.
            If V01_Cari_Id = 0 Then
                lannolix.MKUTU("Cari Hesap Id 0 (Sıfır) Olamaz.", "T", "Uyarı")
                Return 0
            End If
            If V08_IslemYeri = "" Then
                lannolix.MKUTU("İşlem Yeri Boş Olamaz.", "T", "Uyarı")
                Return 0
            End If
            If Not IsDate(V05_Tarihi) Then
                lannolix.MKUTU("İşlem Tarihi Hatalı", "T", "Uyarı")
                Return 0
            End If

            ' The V16_VadeTarihi fallback runs before its own IsDate check. An empty value
            ' therefore never fails, while a set but invalid one does.
            If V16_VadeTarihi = "" Then V16_VadeTarihi = V05_Tarihi

            If Not IsDate(V16_VadeTarihi) Then
                lannolix.MKUTU("İşlem Vade Tarihi Hatalı", "T", "Uyarı")
                Return 0
            End If


            If V07_Tutar = 0 Then
                lannolix.MKUTU("Dikkat Tutar 0 Olamaz.", "T", "Uyarı")
                Return 0
            End If

            ' Example: V07_Tutar 1000 with V12_Dovkur 25 and a non-zero V11_Dovid gives V13_Dovtut
            ' 40. A V12_Dovkur of 0 is treated as 1, so 1000 stays 1000.
            If V12_Dovkur = 0 Then V12_Dovkur = 1
            V13_Dovtut = V07_Tutar / V12_Dovkur

            ' With V11_Dovid at 0, the rate is forced to 1 and V13_Dovtut equals V07_Tutar,
            ' whatever rate was set. For example, V12_Dovkur 25 is stored as 1 and V13_Dovtut as
            ' 1000.
            If V11_Dovid = 0 Then

                V12_Dovkur = 1
                V13_Dovtut = V07_Tutar

            End If


            ' The id is taken only after every check has passed. It becomes a_id and feeds the
            ' default numbers and V10_YerId.
            id = lannolix.TSAY.MAX_FIS_CH(Tur, 1)

            ' Type 23 writes a_gc "C" and uses the prefix "A"; type 24 writes "G" and uses "B".
            ' For example, type 24 with id 57 and empty numbers stores "B57" in both V02_IslemNosu
            ' and V03_BelgeNosu.
            Select Case Tur
                Case 23
                    girisc = "C"
                    If V02_IslemNosu = "" Then V02_IslemNosu = "A" & id
                    If V03_BelgeNosu = "" Then V03_BelgeNosu = "A" & id
                Case 24
                    girisc = "G"
                    If V02_IslemNosu = "" Then V02_IslemNosu = "B" & id
                    If V03_BelgeNosu = "" Then V03_BelgeNosu = "B" & id
            End Select

            ' With no V09_YerTur or V10_YerId given, the row points at itself: V09_YerTur takes
            ' Tur and V10_YerId takes the new id.
            If V09_YerTur = 0 Then V09_YerTur = Tur
            If V10_YerId = 0 Then V10_YerId = id

            If V04_RefId = 0 Then V04_RefId = V01_Cari_Id


            BUL_MSG = ""
            ' VALUES matches columns by position. The list names 30 columns and 30 values follow
            ' in the same order, so any change must be made at the same position in both.
            BUL_MSG = "INSERT INTO " & KUL.tper & "nakitgc " & _
                "( a_tur, a_id, a_gc, a_cari_id, a_islemno, a_belgeno, a_ref_id, a_tarih, a_ack, a_mebla, a_yer, a_yertur, a_yerid, " & _
                "a_did, a_dtut, a_dkur, a_masmer, a_masyer, a_sube_id, a_cuser, a_cdate, a_ctime, a_muser, a_mdate, a_mtime, " & _
                "a_vtarih, a_tip, a_cka, a_ckasa_id, a_kkt_mas )"
            BUL_MSG = BUL_MSG & " VALUES  "
            BUL_MSG = BUL_MSG & " ("
            BUL_MSG = BUL_MSG & " " & CStr(Tur) & " , "
            BUL_MSG = BUL_MSG & " " & id & " , "
            BUL_MSG = BUL_MSG & " N'" & girisc & "' , "
            BUL_MSG = BUL_MSG & " " & CStr(Me.V01_Cari_Id) & " , "
            BUL_MSG = BUL_MSG & " N'" & TIRNAK_TEM(CStr(Me.V02_IslemNosu)) & "', "
            BUL_MSG = BUL_MSG & " N'" & TIRNAK_TEM(CStr(Me.V03_BelgeNosu)) & "', "

            BUL_MSG = BUL_MSG & "  " & Me.V04_RefId & " , "

            BUL_MSG = BUL_MSG & " N'" & TTAR.TR2UK(Me.V05_Tarihi) & "' , "
            BUL_MSG = BUL_MSG & " N'" & TIRNAK_TEM(Me.V06_Aciklama) & "' , "
            BUL_MSG = BUL_MSG & " " & Me.V07_Tutar & " , "
            BUL_MSG = BUL_MSG & " N'" & TIRNAK_TEM(Me.V08_IslemYeri) & "' , "
            BUL_MSG = BUL_MSG & " " & Me.V09_YerTur & " , "
            BUL_MSG = BUL_MSG & " " & Me.V10_YerId & " , "
            BUL_MSG = BUL_MSG & " " & Me.V11_Dovid & " , "
            ' a_dtut comes before a_dkur in the column list, so V13_Dovtut is appended before
            ' V12_Dovkur.
            BUL_MSG = BUL_MSG & " " & Me.V13_Dovtut & " , "
            BUL_MSG = BUL_MSG & " " & Me.V12_Dovkur & "  , "
            BUL_MSG = BUL_MSG & " " & Me.V14_MasMer & " , "
            BUL_MSG = BUL_MSG & " " & Me.V14_MasYer & " , "
            ' A V15_SubeId of 0 becomes SQL Null rather than 0.
            If Me.V15_SubeId = 0 Then
                BUL_MSG = BUL_MSG & "  Null , "
            Else
                BUL_MSG = BUL_MSG & "  " & Me.V15_SubeId & " , "
            End If

            ' Both the creator and modifier columns get the current user and the current date and
            ' short time.
            BUL_MSG = BUL_MSG & "   " & Val(lannolix.KUL.KOD) & " , "
            BUL_MSG = BUL_MSG & " N'" & TTAR.TR2UK(System.DateTime.Now.ToShortDateString).ToString & "' , "
            BUL_MSG = BUL_MSG & " N'" & System.DateTime.Now.ToShortTimeString & "' , "
            BUL_MSG = BUL_MSG & "   " & Val(lannolix.KUL.KOD) & " , "
            BUL_MSG = BUL_MSG & " N'" & TTAR.TR2UK(System.DateTime.Now.ToShortDateString).ToString & "' , "
            BUL_MSG = BUL_MSG & " N'" & System.DateTime.Now.ToShortTimeString & "' ,"
            BUL_MSG = BUL_MSG & " N'" & TTAR.TR2UK(Me.V16_VadeTarihi).ToString & "' ,"
            BUL_MSG = BUL_MSG & " N'" & TIRNAK_TEM(Me.V17_BelgeTipi) & "' ,"
            BUL_MSG = BUL_MSG & " N'" & TIRNAK_TEM(Me.V18_KapAc) & "' ,"
            BUL_MSG = BUL_MSG & " N'" & Me.V19_KapAcKasaId & "', "
            BUL_MSG = BUL_MSG & " N'" & Me.V20_a_kkt_mas & "' "
            BUL_MSG = BUL_MSG & " )"


            ' Unlike Cari_Kartlar, this uses SQL_KOS rather than SQL_KOS_2005. BG.cari_guncelle
            ' runs only after it reports success.
            If lannolix.SQL_KOS(BUL_MSG) = True Then

                Select Case Tur

                    Case 23
                        ' Type 23 passes "A+" and type 24 passes "B+" with the full V07_Tutar.
                        ' Dekont_Duzelt and Dekont_Sil use the matching "-" codes with stored
                        ' amounts.
                        BG.cari_guncelle(Me.V01_Cari_Id, Me.V07_Tutar, "A+")
                    Case 24
                        BG.cari_guncelle(Me.V01_Cari_Id, Me.V07_Tutar, "B+")
                End Select

                Return id
            Else
                Return 0
            End If

        End Function

        ''' <summary>
        ''' Reads the nakitgc row with this type and id into every public field, V00_tur and V00_id
        ''' included. With no row it returns False, shows no message and leaves the fields as they
        ''' were. Selected columns that have no field, such as a_gc and a_bloke, are not kept.
        ''' </summary>
        Public Function Dekont_Bul(ByVal Tur As Long, ByVal Id As Long) As Boolean

            Select Case Tur
                Case 23, 24
                Case Else
                    lannolix.MKUTU("Hatalı İşlem Türü : " & Tur & " ", "T", "Hata")
                    Return False
            End Select

            Dim BUL_MSG As String = ""
            Dim xdt As New DataTable

            BUL_MSG = "SELECT a_tur, a_id, a_gc, a_kasa_id, a_cari_id, a_banka_id, a_personel_id, a_islemno, a_belgeno, a_ref_id, a_tarih, a_ack, a_mebla, a_odenen, a_yer, a_yerid, a_yertur, "
            BUL_MSG = BUL_MSG & " a_odyer, a_odid, a_cuser, a_cdate, a_ctime, a_muser, a_mdate, a_mtime, a_bloke, a_did, a_dtut, a_dkur, mf_tur, mf_id, a_vtarih, a_tip, a_cka, a_ckasa_id,"
            BUL_MSG = BUL_MSG & " a_masmer, a_masyer, a_tektal, a_taksay, a_sube_id, a_var_id, a_kkt_mas"
            BUL_MSG = BUL_MSG & " FROM " & KUL.tper & "nakitgc"
            BUL_MSG = BUL_MSG & " WHERE a_tur = " & Tur & " and a_id = " & Id & ""


            ' Uses SQL_TABLO rather than SQL_TABLO_2005; only the first row is read.
            xdt = SQL_TABLO(BUL_MSG, "T", False, False, False)

            If xdt.Rows.Count = 0 Then
                Return False
            Else
                Me.V00_tur = NULN(xdt, 0, "a_tur")
                Me.V00_id = NULN(xdt, 0, "a_id")
                Me.V01_Cari_Id = NULN(xdt, 0, "a_cari_id")
                Me.V02_IslemNosu = NULA(xdt, 0, "a_islemno")
                Me.V03_BelgeNosu = NULA(xdt, 0, "a_belgeno")
                Me.V04_RefId = NULN(xdt, 0, "a_ref_id")
                Me.V05_Tarihi = NULA(xdt, 0, "a_tarih")
                Me.V06_Aciklama = NULA(xdt, 0, "a_ack")
                Me.V07_Tutar = NULD(xdt, 0, "a_mebla")
                Me.V08_IslemYeri = NULA(xdt, 0, "a_yer")
                Me.V09_YerTur = NULN(xdt, 0, "a_yertur")
                Me.V10_YerId = NULN(xdt, 0, "a_yerid")
                Me.V11_Dovid = NULN(xdt, 0, "a_did")
                Me.V12_Dovkur = NULD(xdt, 0, "a_dkur")
                Me.V13_Dovtut = NULD(xdt, 0, "a_dtut")
                Me.V14_MasMer = NULN(xdt, 0, "a_masmer")
                Me.V14_MasYer = NULN(xdt, 0, "a_masyer")
                Me.V15_SubeId = NULN(xdt, 0, "a_sube_id")
                Me.V16_VadeTarihi = NULA(xdt, 0, "a_vtarih")
                Me.V17_BelgeTipi = NULA(xdt, 0, "a_tip")
                Me.V18_KapAc = NULA(xdt, 0, "a_cka")
                Me.V19_KapAcKasaId = NULN(xdt, 0, "a_ckasa_id")
                Me.V20_a_kkt_mas = NULN(xdt, 0, "a_kkt_mas")

                Return True
            End If

        End Function

        ''' <summary>
        ''' Reads the stored row first, and fields left at 0 or "" are filled from it. A caller can
        ''' therefore set only what changes, but cannot set a field to 0 or empty this way.
        ''' V15_SubeId always takes the stored value, while V14_MasMer and V14_MasYer are written as
        ''' the object holds them. After the UPDATE, the stored V07_Tutar is taken off the stored
        ''' cari and the new one applied to V01_Cari_Id.
        ''' </summary>
        Public Function Dekont_Duzelt(ByVal Tur As Long, ByVal Id As Long) As Boolean

            Select Case Tur
                Case 23, 24
                Case Else
                    lannolix.MKUTU("Hatalı İşlem Türü : " & Tur & " ", "T", "Hata")
                    Return False
            End Select

            Dim BUL_MSG As String = ""
            Dim xdt As New DataTable

            BUL_MSG = "SELECT a_tur, a_id, a_gc, a_kasa_id, a_cari_id, a_banka_id, a_personel_id, a_islemno, a_belgeno, a_ref_id, a_tarih, a_ack, a_mebla, a_odenen, a_yer, a_yerid, a_yertur, "
            BUL_MSG = BUL_MSG & " a_odyer, a_odid, a_cuser, a_cdate, a_ctime, a_muser, a_mdate, a_mtime, a_bloke, a_did, a_dtut, a_dkur, mf_tur, mf_id, a_vtarih, a_tip, a_cka, a_ckasa_id,"
            BUL_MSG = BUL_MSG & " a_masmer, a_masyer, a_tektal, a_taksay, a_sube_id, a_var_id, a_kkt_mas"
            BUL_MSG = BUL_MSG & " FROM " & KUL.tper & "nakitgc"
            BUL_MSG = BUL_MSG & " WHERE a_tur = " & Tur & " and a_id = " & Id & ""

            xdt = SQL_TABLO(BUL_MSG, "T", False, False, False)

            If xdt.Rows.Count = 0 Then
                lannolix.MKUTU("Düzeltilecek Dekont Kaydı Bulunamadı.", "T", "Uyarı")
                Return False
            End If

            ' Fill-in from the stored row happens field by field, so setting only V07_Tutar keeps
            ' the stored cari, dates, numbers and V06_Aciklama.
            If Me.V01_Cari_Id = 0 Then Me.V01_Cari_Id = lannolix.NULN(xdt, 0, "a_cari_id")
            If Me.V08_IslemYeri = "" Then Me.V08_IslemYeri = lannolix.NULA(xdt, 0, "a_yer")
            If Me.V09_YerTur = 0 Then Me.V09_YerTur = lannolix.NULN(xdt, 0, "a_yertur")
            If Me.V10_YerId = 0 Then Me.V10_YerId = lannolix.NULN(xdt, 0, "a_yerid")

            ' Unlike Dekont_Ekle, no IsDate check and no non-zero check on V07_Tutar runs here.
            ' The resolved values go straight into the UPDATE.
            If Me.V05_Tarihi = "" Then Me.V05_Tarihi = lannolix.NULA(xdt, 0, "a_tarih")
            If Me.V16_VadeTarihi = "" Then Me.V16_VadeTarihi = lannolix.NULA(xdt, 0, "a_vtarih")
            If Me.V16_VadeTarihi = "" Then Me.V16_VadeTarihi = Me.V05_Tarihi

            If Me.V02_IslemNosu = "" Then Me.V02_IslemNosu = lannolix.NULA(xdt, 0, "a_islemno")
            If Me.V03_BelgeNosu = "" Then Me.V03_BelgeNosu = lannolix.NULA(xdt, 0, "a_belgeno")
            If Me.V06_Aciklama = "" Then Me.V06_Aciklama = lannolix.NULA(xdt, 0, "a_ack")

            ' This overwrites any V15_SubeId the caller set, so the UPDATE below writes back the
            ' stored a_sube_id.
            Me.V15_SubeId = lannolix.NULN(xdt, 0, "a_sube_id")

            If Me.V11_Dovid = 0 Then Me.V11_Dovid = lannolix.NULN(xdt, 0, "a_did")
            ' The rate is resolved in order: the caller's value, then the stored a_dkur, then 1. A
            ' result of exactly 1 clears V11_Dovid. For example, a row stored with a_did 3 and
            ' a_dkur 1 is saved with a_did 0.
            If Me.V12_Dovkur = 0 Then Me.V12_Dovkur = lannolix.NULD(xdt, 0, "a_dkur")
            If Me.V12_Dovkur = 0 Then Me.V12_Dovkur = 1

            If Me.V12_Dovkur = 1 Then Me.V11_Dovid = 0

            If Me.V07_Tutar = 0 Then Me.V07_Tutar = lannolix.NULD(xdt, 0, "a_mebla")

            ' Recomputed after V07_Tutar is resolved. For example, 900 at rate 30 gives 30.
            Me.V13_Dovtut = Me.V07_Tutar / Me.V12_Dovkur

            If Me.V04_RefId = 0 Then Me.V04_RefId = Me.V01_Cari_Id

            ' These four follow the same rule: 0 or "" takes the stored value.
            If Me.V20_a_kkt_mas = 0 Then Me.V20_a_kkt_mas = lannolix.NULN(xdt, 0, "a_kkt_mas")
            If Me.V17_BelgeTipi = "" Then Me.V17_BelgeTipi = lannolix.NULA(xdt, 0, "a_tip")
            If Me.V18_KapAc = "" Then Me.V18_KapAc = lannolix.NULA(xdt, 0, "a_cka")
            If Me.V19_KapAcKasaId = 0 Then Me.V19_KapAcKasaId = lannolix.NULN(xdt, 0, "a_ckasa_id")

            BUL_MSG = ""
            BUL_MSG = "UPDATE " & KUL.tper & "nakitgc "
            BUL_MSG = BUL_MSG & " SET  "

            BUL_MSG = BUL_MSG & " a_cari_id = " & Me.V01_Cari_Id & " , "
            BUL_MSG = BUL_MSG & " a_islemno = N'" & TIRNAK_TEM(Me.V02_IslemNosu) & "', "
            BUL_MSG = BUL_MSG & " a_belgeno = N'" & TIRNAK_TEM(Me.V03_BelgeNosu) & "', "

            BUL_MSG = BUL_MSG & " a_ref_id  =  " & Me.V04_RefId & " , "

            BUL_MSG = BUL_MSG & " a_tarih   = N'" & TIRNAK_TEM(TTAR.TR2UK(Me.V05_Tarihi)) & "' , "
            BUL_MSG = BUL_MSG & " a_ack     = N'" & TIRNAK_TEM(Me.V06_Aciklama) & "' , "
            BUL_MSG = BUL_MSG & " a_mebla   = " & Me.V07_Tutar & " , "
            BUL_MSG = BUL_MSG & " a_yer     = '" & TIRNAK_TEM(Me.V08_IslemYeri) & "' , "
            BUL_MSG = BUL_MSG & " a_yertur  = " & Me.V09_YerTur & " , "
            BUL_MSG = BUL_MSG & " a_yerid   = " & Me.V10_YerId & " , "
            BUL_MSG = BUL_MSG & " a_did     = " & Me.V11_Dovid & " , "
            BUL_MSG = BUL_MSG & " a_dtut    = " & Me.V13_Dovtut & "  , "
            BUL_MSG = BUL_MSG & " a_dkur    = " & Me.V12_Dovkur & " , "
            BUL_MSG = BUL_MSG & " a_masmer  = " & Me.V14_MasMer & " , "
            BUL_MSG = BUL_MSG & " a_masyer  = " & Me.V14_MasYer & " , "
            BUL_MSG = BUL_MSG & " a_kkt_mas = " & Me.V20_a_kkt_mas & " , "
            If Me.V15_SubeId = 0 Then
                BUL_MSG = BUL_MSG & "  a_sube_id = Null , "
            Else
                BUL_MSG = BUL_MSG & "  a_sube_id = " & Me.V15_SubeId & " , "
            End If

            BUL_MSG = BUL_MSG & " a_muser    =  " & Val(lannolix.KUL.KOD) & " , "
            BUL_MSG = BUL_MSG & " a_mdate    = N'" & TTAR.TR2UK(System.DateTime.Now.ToShortDateString).ToString & "' , "
            BUL_MSG = BUL_MSG & " a_mtime    = N'" & System.DateTime.Now.ToShortTimeString & "' ,"
            BUL_MSG = BUL_MSG & " a_vtarih   = N'" & TIRNAK_TEM(TTAR.TR2UK(Me.V16_VadeTarihi).ToString) & "' ,"
            BUL_MSG = BUL_MSG & " a_tip      = N'" & TIRNAK_TEM(Me.V17_BelgeTipi) & "' ,"
            BUL_MSG = BUL_MSG & " a_cka      = N'" & TIRNAK_TEM(Me.V18_KapAc) & "' ,"
            BUL_MSG = BUL_MSG & " a_ckasa_id = N'" & Me.V19_KapAcKasaId & "' "

            ' Type and id come from the arguments, and the UPDATE changes neither a_tur, a_id nor
            ' a_gc.
            BUL_MSG = BUL_MSG & " WHERE a_tur = " & Tur & " and a_id = " & Id & ""

            If lannolix.SQL_KOS(BUL_MSG) = True Then

                Select Case Tur

                    Case 23
                        ' Makes two calls. First the stored a_mebla is taken off the stored
                        ' a_cari_id, then the new V07_Tutar is added to V01_Cari_Id. For type 23,
                        ' stored 500 on cari 10 and new 650 on cari 12 gives (10, 500, "A-")
                        ' followed by (12, 650, "A+").
                        BG.cari_guncelle(lannolix.NULN(xdt, 0, "a_cari_id"), lannolix.NULD(xdt, 0, "a_mebla"), "A-")
                        BG.cari_guncelle(Me.V01_Cari_Id, Me.V07_Tutar, "A+")
                    Case 24
                        BG.cari_guncelle(lannolix.NULN(xdt, 0, "a_cari_id"), lannolix.NULD(xdt, 0, "a_mebla"), "B-")
                        BG.cari_guncelle(Me.V01_Cari_Id, Me.V07_Tutar, "B+")

                End Select

                Return True
            Else
                Return False
            End If

        End Function

        ''' <summary>
        ''' Reads the row before deleting it, because its a_cari_id and a_mebla are needed
        ''' afterwards for the "A-" or "B-" call. A missing row gives a message and False. A failed
        ''' DELETE gives False with no BG.cari_guncelle call.
        ''' </summary>
        Public Function Dekont_Sil(ByVal Tur As Long, ByVal Id As Long) As Boolean

            Select Case Tur
                Case 23, 24
                Case Else
                    lannolix.MKUTU("Hatalı İşlem Türü : " & Tur & " ", "T", "Hata")
                    Return False
            End Select

            Dim xdt As New DataTable

            Dim BUL_MSG As String = ""

            BUL_MSG = "SELECT a_tur, a_id, a_gc, a_kasa_id, a_cari_id, a_banka_id, a_personel_id, a_islemno, a_belgeno, a_ref_id, a_tarih, a_ack, a_mebla, a_odenen, a_yer, a_yerid, a_yertur, "
            BUL_MSG = BUL_MSG & " a_odyer, a_odid, a_cuser, a_cdate, a_ctime, a_muser, a_mdate, a_mtime, a_bloke, a_did, a_dtut, a_dkur, mf_tur, mf_id, a_vtarih, a_tip, a_cka, a_ckasa_id,"
            BUL_MSG = BUL_MSG & " a_masmer, a_masyer, a_tektal, a_taksay, a_sube_id, a_var_id"
            BUL_MSG = BUL_MSG & " FROM " & KUL.tper & "nakitgc"
            BUL_MSG = BUL_MSG & " WHERE a_tur = " & Tur & " and a_id = " & Id & ""

            xdt = SQL_TABLO(BUL_MSG, "T", False, False, False)

            If xdt.Rows.Count = 0 Then
                lannolix.MKUTU("Silinecek Dekont Kaydı Bulunamadı.", "T", "Uyarı")
                Return False
            End If

            BUL_MSG = ""
            BUL_MSG = "DELETE "
            BUL_MSG = BUL_MSG & " FROM " & KUL.tper & "nakitgc"
            BUL_MSG = BUL_MSG & " WHERE a_tur = " & Tur & " and a_id = " & Id & ""

            ' SQL_KOS is called here with a second argument, False, unlike in Dekont_Ekle and
            ' Dekont_Duzelt.
            If lannolix.SQL_KOS(BUL_MSG, False) = True Then

                Select Case Tur

                    Case 23
                        ' The reversal uses the a_cari_id and a_mebla read before the DELETE, not
                        ' the public fields.
                        BG.cari_guncelle(lannolix.NULN(xdt, 0, "a_cari_id"), lannolix.NULD(xdt, 0, "a_mebla"), "A-")
                    Case 24
                        BG.cari_guncelle(lannolix.NULN(xdt, 0, "a_cari_id"), lannolix.NULD(xdt, 0, "a_mebla"), "B-")
                End Select

                Return True
            Else
                Return False
            End If

        End Function

        ''' <summary>
        ''' Text constants whose values contain Turkish capitals such as İ and Ç. A comparison
        ''' against V17_BelgeTipi matches only when exactly these characters are used.
        ''' </summary>
        Public Structure Belge_Tipi
            Const NAKIT As String = "NAKİT"
            Const CEK As String = "ÇEK"
            Const SENET As String = "SENET"
            Const KASA As String = "KASA"
            Const BANKA As String = "BANKA"
            Const FATURA As String = "FATURA"
            Const FAIZ As String = "FAİZ"
        End Structure

        ''' <summary>
        ''' Two text constants with Turkish letters. A value in V18_KapAc equals one of them only
        ''' when the case and the characters match exactly.
        ''' </summary>
        Public Structure KapaliAcik
            Const ACIK As String = "Açık"
            Const KAPALI As String = "Kapalı"
        End Structure

    End Class

End Class
