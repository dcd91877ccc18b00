Imports System.Data.SqlClient
''' <summary>
''' Holds one price lookup. The Fil_ fields are its inputs and the RET_ fields its results, and each
''' is also reachable through a property. X_Fiyat_Getir resets the results first, so one instance
''' can serve several lookups as long as the inputs are set each time.
''' </summary>
Public Class X_Fiyat_Bilgi

    ''' <summary>
    ''' RET_Fiyat is the price in local currency after Fiyat_Vergi; 0 means no source gave a price.
    ''' </summary>
    Public RET_Fiyat As Double = 0.0
    ''' <summary>
    ''' Discount percentages. Only the stored-procedure step fills all six; the other steps fill at
    ''' most RET_Isk1.
    ''' </summary>
    Public RET_Isk1 As Double = 0.0
    ''' <summary>
    ''' In Devre_Disi_X_Fiyat_Getir, RET_Isk1 to RET_Isk6 are filled from a_isk to a_isk5 of the
    ''' matching protocol row, and every other source there sets all six to 0.
    ''' </summary>
    Public RET_Isk2 As Double = 0.0
    ''' <summary>
    ''' Only a protocol row ever puts a nonzero value into RET_Isk2 to RET_Isk6. Route steps 1 to 3
    ''' subtract RET_Isk1 alone when they work out RET_Fiyat_Isk, and step 6 chains all six.
    ''' </summary>
    Public RET_Isk3 As Double = 0.0
    Public RET_Isk4 As Double = 0.0
    Public RET_Isk5 As Double = 0.0
    Public RET_Isk6 As Double = 0.0
    ''' <summary>
    ''' RET_Yer_Ad names the source, such as "PROTOKOL", "FLISTE", "SK_FLISTE", "CARI" or "STOK".
    ''' What RET_Yer_Id holds depends on the source: a protocol id, list id, customer id or item id.
    ''' </summary>
    Public RET_Yer_Ad As String = ""
    ''' <summary>
    ''' For "Son Satış Net Fiyat" this holds the item id S00_id, and for "Bu Cariden Son NET Alış
    ''' Fiyatı" it holds cr.ID. In the purchase STOK fallback of Devre_Disi_X_Fiyat_Getir it holds
    ''' the S13_aon policy code rather than an id.
    ''' </summary>
    Public RET_Yer_Id As Long = 0
    ''' <summary>
    ''' The price after discounts, in local currency.
    ''' </summary>
    Public RET_Fiyat_Isk As Double = 0.0
    ''' <summary>
    ''' RET_DovizID and RET_DovizKur describe the currency of RET_DovizFiyat. The rate is declared
    ''' as 0 but X_Fiyat_Getir resets it to 1.
    ''' </summary>
    Public RET_DovizID As Integer = 0
    ''' <summary>
    ''' Whenever X_Fiyat_Getir stores a found price, this field equals RET_Fiyat divided by
    ''' RET_DovizKur, so the two always change together. Devre_Disi_X_Fiyat_Getir never writes it.
    ''' </summary>
    Public RET_DovizFiyat As Double = 0.0
    ''' <summary>
    ''' After X_Fiyat_Getir returns, the rate is never 0. The reset sets it to 1, and every branch
    ''' that fetches a rate swaps a 0 result for 1 before dividing.
    ''' </summary>
    Public RET_DovizKur As Double = 0.0


    ''' <summary>
    ''' Fil_AL_SAT must be "SAT" or "AL". Any other value leaves both the sale and purchase branches
    ''' unrun.
    ''' </summary>
    Public Fil_AL_SAT As String
    ''' <summary>
    ''' Types 12, 13, 20, 69, 88, 94 and 95 bypass the route in X_Fiyat_Getir.
    ''' </summary>
    Public Fil_Tur As Long
    ''' <summary>
    ''' A nonzero value ties the lookup to that list.
    ''' </summary>
    Public Fil_F_List_Id As Long
    ''' <summary>
    ''' Fil_Cari_Id wins over Fil_Cari_Kod when both are set.
    ''' </summary>
    Public Fil_Cari_Id As Long
    ''' <summary>
    ''' A code left as Nothing compares equal to "" under VB string comparison, so an unset code
    ''' loads no customer, just like an empty one.
    ''' </summary>
    Public Fil_Cari_Kod As String
    ''' <summary>
    ''' A value of 0 drops the branch filter in the protocol queries, but it must match a_subeid = 0
    ''' in the list queries.
    ''' </summary>
    Public Fil_Sube_Id As Long
    ''' <summary>
    ''' The date is kept as text and passed unchanged to TTAR.TR2UK and FIYAT_BUL.
    ''' </summary>
    Public Fil_Isl_Tarih As String
    ''' <summary>
    ''' A value of 0 means the level comes from KUL.PRM_SFiyon.
    ''' </summary>
    Public Fil_Kul_Kod As Integer
    ''' <summary>
    ''' Most paths read Fil_STB.SKART, so it must be set before a lookup.
    ''' </summary>
    Public Fil_STB As bririrex.STOK_BILGI

    ''' <summary>
    ''' The value is stored exactly as given, with no trimming, so text such as " SAT" with a
    ''' leading space matches neither the sales nor the purchase branch.
    ''' </summary>
    Public Property Filtre_Alis_Satis() As String
        Get
            Return Fil_AL_SAT
        End Get
        Set(ByVal value As String)
            Fil_AL_SAT = value
        End Set
    End Property
    ''' <summary>1 Fatura </summary>
    ''' <value>value </value>
    ''' <returns>Deger</returns>
    Public Property Filtre_Islem_Turu() As Long
        Get
            Return Fil_Tur
        End Get
        Set(ByVal value As Long)
            ' Besides picking the fixed-source document types, Fil_Tur is passed to every
            ' Fiyat_Vergi call, so it also shapes prices found through the protocols, lists and
            ' route.
            Fil_Tur = value
        End Set
    End Property
    ''' <value>Id </value>
    ''' <returns>Deger</returns>
    Public Property Filtre_Filat_ListeId() As Long
        Get
            Return Fil_F_List_Id
        End Get
        Set(ByVal value As Long)
            ' X_Fiyat_Getir resets only the RET_ fields and never the inputs, so a list id left
            ' from a previous lookup still ties the next lookup to that list until it is set back
            ' to 0.
            Fil_F_List_Id = value
        End Set
    End Property
    ''' <value>Id </value>
    ''' <returns>Deger</returns>
    Public Property Filtre_CariId() As Long
        Get
            Return Fil_Cari_Id
        End Get
        Set(ByVal value As Long)
            ' The id is also spliced directly into the route step 4 list query as a number, so it
            ' matters there even when the customer was loaded by code.
            Fil_Cari_Id = value
        End Set
    End Property
    ''' <value>Kod </value>
    ''' <returns>Deger</returns>
    Public Property Filtre_CariKod() As String
        Get
            Return Fil_Cari_Kod
        End Get
        Set(ByVal value As String)
            ' The code is used only to load the customer through Kayit_Bul_KOD and is never placed
            ' into SQL text in this class.
            Fil_Cari_Kod = value
        End Set
    End Property
    ''' <value>Id </value>
    ''' <returns>Deger</returns>
    Public Property Filtre_SubeId() As Long
        Get
            Return Fil_Sube_Id
        End Get
        Set(ByVal value As Long)
            ' The branch id is sent as @Sube_ID to each of the twenty stored procedures and is
            ' concatenated into the protocol and list queries as a number.
            Fil_Sube_Id = value
        End Set
    End Property
    ''' <value>Tarih </value>
    ''' <returns>Deger</returns>
    Public Property Filtre_Tarih() As String
        Get
            Return Fil_Isl_Tarih
        End Get
        Set(ByVal value As String)
            ' Every date filter and every FIYAT_BUL call takes this same text, so one value sets
            ' the day for protocols, lists and policy prices alike.
            Fil_Isl_Tarih = value
        End Set
    End Property
    ''' <returns>Deger</returns>
    Public Property Filtre_Kullanici() As Long
        Get
            ' Route step 3 splices this user code into a tbl_user query to read the user's price
            ' level.
            Return Fil_Kul_Kod
        End Get
        Set(ByVal value As Long)
            ' Fil_Kul_Kod is an Integer, so setting a Long outside the Integer range throws
            ' OverflowException.
            Fil_Kul_Kod = value
        End Set
    End Property
    ''' <value>Stok Bilgi Operasyondur</value>
    ''' <returns>Deger</returns>
    Public Property Filtre_StokBilgi() As bririrex.STOK_BILGI
        Get
            Return Fil_STB
        End Get
        Set(ByVal value As bririrex.STOK_BILGI)
            ' Several steps read item data from ST_KART or bririrex.ST_KART instead of this
            ' object: the list queries, the unit prices of route step 2 and the stored-procedure
            ' parameters. Setting this property alone therefore does not decide every value used
            ' for the item.
            Fil_STB = value
        End Set
    End Property
    ''' <returns>Deger</returns>
    Public ReadOnly Property Deger_Fiyat() As Double
        Get
            Return RET_Fiyat
        End Get
    End Property
    ''' <returns>Deger</returns>
    Public ReadOnly Property Deger_Fiyat_Isk() As Double
        Get
            ' Route step 5 does not write RET_Fiyat_Isk, so after a step-5 price this returns the
            ' reset value 0, or whatever an earlier step of the same route left.
            Return RET_Fiyat_Isk
        End Get
    End Property
    ''' <returns>Deger</returns>
    Public ReadOnly Property Deger_IskYuz1() As Double
        Get
            ' RET_Isk1 comes from the customer, the stock card, an F30_ofiyisk slot or a protocol
            ' row, depending on the step, so its meaning follows Deger_YerAdi.
            Return RET_Isk1
        End Get
    End Property
    ''' <returns>Deger</returns>
    Public ReadOnly Property Deger_IskYuz2() As Double
        Get
            Return RET_Isk2
        End Get
    End Property
    ''' <returns>Deger</returns>
    Public ReadOnly Property Deger_IskYuz3() As Double
        Get
            Return RET_Isk3
        End Get
    End Property
    ''' <returns>Deger</returns>
    Public ReadOnly Property Deger_IskYuz4() As Double
        Get
            Return RET_Isk4
        End Get
    End Property
    ''' <returns>Deger</returns>
    Public ReadOnly Property Deger_IskYuz5() As Double
        Get
            Return RET_Isk5
        End Get
    End Property
    ''' <returns>Deger</returns>
    Public ReadOnly Property Deger_IskYuz6() As Double
        Get
            Return RET_Isk6
        End Get
    End Property
    ''' <returns>Deger</returns>
    Public ReadOnly Property Deger_YerAdi() As String
        Get
            ' Callers must compare against the exact texts set in this class, which include
            ' Turkish characters and spaces, such as "Son Satış Net Fiyat".
            Return RET_Yer_Ad
        End Get
    End Property
    ''' <returns>Deger</returns>
    Public ReadOnly Property Deger_YerId() As Long
        Get
            ' Read this together with Deger_YerAdi, because the same number can be a protocol id,
            ' list id, customer id or item id, or a policy code.
            Return RET_Yer_Id
        End Get
    End Property


    ''' <summary>
    ''' Protocol-first lookup over stokfiypro. Seven queries run from the most specific match to the
    ''' least, and the first one with a row wins: item and customer; item and customer attributes;
    ''' customer and item groups; item groups and customer attributes; all items for customer
    ''' attributes; all customers for item groups; then all customers and all items. Only when none
    ''' of them matches are the given list, the fixed document types, the stock card's list, the
    ''' customer default and the stock card tried.
    ''' </summary>
    Public Sub Devre_Disi_X_Fiyat_Getir()
        ' This method writes only the price, the six discounts, RET_Yer_Ad and RET_Yer_Id. Nothing
        ' resets the results here, so RET_Fiyat_Isk and the currency fields keep whatever they
        ' held before.
        Dim SORGU As String = ""
        ' Holds the branch list rows used only by the sales level-0 fallback and the purchase list
        ' fallback near the end.
        Dim dt_FLISTE_M As New DataTable
        ' Receives the customer row that is read again near the end for its a_sonk or a_aonk flag.
        Dim dt As New DataTable
        ' Carries each price from its source through Fiyat_Vergi into RET_Fiyat. It starts at 0
        ' and is overwritten on every path that stores a price.
        Dim CARI_FIY As Double = 0
        ' Receives the row of the explicitly given list Fil_F_List_Id, on either side.
        Dim dt_FLISTE_D As New DataTable
        ' Loaded once below and then read by every query for its id, groups, type, special groups,
        ' level and account code.
        Dim cr As New XCari.Cari_Kartlar
        ' Shared by all fourteen protocol queries. Each query replaces the table, so only the
        ' latest result is tested.
        Dim dt_FIYROTA As New DataTable

        ' The id wins over the code. When both are empty, the cr values used below are whatever
        ' the Cari_Kartlar constructor left.
        If Not Fil_Cari_Id = 0 Then
            ' Kayit_Bul_ID loads the customer into cr, and the later queries read cr.ID rather
            ' than Fil_Cari_Id.
            cr.Kayit_Bul_ID(Fil_Cari_Id)
        ElseIf Not Fil_Cari_Kod = "" Then
            cr.Kayit_Bul_KOD(Fil_Cari_Kod)
        End If

        ' Sales and purchases are separate If blocks. A Fil_AL_SAT other than "SAT" or "AL" writes
        ' nothing.
        If Fil_AL_SAT = "SAT" Then

            ' Every protocol query selects the same long column list, though the code afterwards
            ' reads only a_id, a_fiyat, a_fiypol and a_isk to a_isk5 from it.
            SORGU = "SELECT mas.a_id, mas.a_btarih, mas.a_starih, mas.a_tur, mas.a_cari_id, mas.a_stok_id, mas.a_fiypol, "
            SORGU += " mas.a_fiyat, mas.a_tumcari, mas.a_tumstok,"
            SORGU += " mas.a_seviye, mas.a_isk, mas.a_isk1, mas.a_isk2, mas.a_isk3, mas.a_isk4, mas.a_isk5, "
            SORGU += " mas.a_grup1, mas.a_grup2, mas.a_grup3, mas.a_grup4, mas.a_grup5, mas.a_grup6,"
            SORGU += " mas.a_cgrup, mas.a_cturu, mas.a_ogrup1, mas.a_ogrup2, mas.a_ogrup3, mas.a_ogrup4, sube.a_sube_id"
            SORGU += " FROM "
            ' KUL.tfrm is glued directly in front of each table name with no separator added here,
            ' so it must already carry whatever the table names need before them.
            SORGU += " " & KUL.tfrm & "stokfiypro AS mas INNER JOIN"
            SORGU += " " & KUL.tfrm & "stokfiyprosube AS sube ON mas.a_id = sube.a_pro_id"
            SORGU += " WHERE "
            ' The type text must match a_tur exactly, Turkish letters included. The N prefix makes
            ' it a Unicode literal so those letters survive.
            SORGU += "     (mas.a_tur = N'Satış')"
            ' The branch filter is added only when a branch is given; with 0, protocols of any
            ' branch match. The join yields one row per linked branch, so one protocol can appear
            ' more than once. Only row 0 is taken, and with no ORDER BY the server decides which
            ' row that is.
            If Not Fil_Sube_Id = 0 Then
                ' The branch id is spliced in as a bare number, and a protocol matches only when
                ' stokfiyprosube links it to this branch.
                SORGU += " AND (sube.a_sube_id = " & Fil_Sube_Id & ") "
            End If
            ' Both ends of the validity window are inclusive.
            SORGU += " AND (mas.a_btarih <= N'" & TTAR.TR2UK(Fil_Isl_Tarih) & "') "
            ' Both bounds get the same day text with no time part, unlike the list queries further
            ' down, which add 00:00:00 and 23:59:00 to it.
            SORGU += " AND (mas.a_starih >= N'" & TTAR.TR2UK(Fil_Isl_Tarih) & "') "
            ' With both flags at 0, the row must name this item and this customer.
            SORGU += " AND (mas.a_tumcari = 0)"
            SORGU += " AND (mas.a_tumstok = 0)"
            ' Val turns S00_id into a number before it is spliced in. Text that does not start
            ' with digits gives 0 and matches only protocols stored with item id 0.
            SORGU += " AND (mas.a_stok_id = " & Val(Fil_STB.SKART.S00_id) & ") "
            ' cr.ID is used here, so a customer found by its code matches as well.
            SORGU += " AND (mas.a_cari_id = " & cr.ID & ") "
            dt_FIYROTA = bririrex.SQL_TABLO(SORGU, "T", False, False, False)


            If Not dt_FIYROTA.Rows.Count = 0 Then
                ' A nonzero a_fiyat counts as True, so a fixed price wins. A zero a_fiyat falls
                ' back to the policy code in a_fiypol.
                If bririrex.NULD(dt_FIYROTA, 0, "a_fiyat") Then
                    CARI_FIY = bririrex.NULD(dt_FIYROTA, 0, "a_fiyat")
                Else
                    ' FIYAT_BUL receives the a_fiypol code as NULN returns it. Every FIYAT_BUL
                    ' call in this class passes the same trailing arguments: True, 0, "TL" and 0.
                    CARI_FIY = bririrex.FIYAT_BUL(bririrex.NULN(dt_FIYROTA, 0, "a_fiypol"), Fil_STB.SKART.S01_kod, cr.Cari_Hesap_Kodu, Fil_Isl_Tarih, True, 0, "TL", 0)
                End If


                ' Fiyat_Vergi is applied to every price found, whatever its source, just before it
                ' is stored.
                CARI_FIY = bririrex.Fiyat_Vergi(Fil_Tur, CARI_FIY, Fil_STB)

                RET_Fiyat = CARI_FIY
                ' Column a_isk fills RET_Isk1, and a_isk1 to a_isk5 fill RET_Isk2 to RET_Isk6, so
                ' the names are offset by one.
                RET_Isk1 = bririrex.NULD(dt_FIYROTA, 0, "a_isk")
                RET_Isk2 = bririrex.NULD(dt_FIYROTA, 0, "a_isk1")
                RET_Isk3 = bririrex.NULD(dt_FIYROTA, 0, "a_isk2")
                RET_Isk4 = bririrex.NULD(dt_FIYROTA, 0, "a_isk3")
                RET_Isk5 = bririrex.NULD(dt_FIYROTA, 0, "a_isk4")
                RET_Isk6 = bririrex.NULD(dt_FIYROTA, 0, "a_isk5")
                ' The text PROTOKOL is written by all fourteen protocol matches, sales and
                ' purchase alike. Only RET_Yer_Id tells them apart.
                RET_Yer_Ad = "PROTOKOL"
                ' RET_Yer_Id holds the protocol's a_id, the same value that stokfiyprosube joins
                ' on as a_pro_id.
                RET_Yer_Id = bririrex.NULN(dt_FIYROTA, 0, "a_id")
            Else
                ' Second try: the same item, but the customer is matched by account group, account
                ' type, the four special groups and customer level instead of by id. Every
                ' attribute must be equal, empty values included.
                SORGU = "SELECT mas.a_id, mas.a_btarih, mas.a_starih, mas.a_tur, mas.a_cari_id, mas.a_stok_id, mas.a_fiypol, "
                SORGU += " mas.a_fiyat, mas.a_tumcari, mas.a_tumstok,"
                SORGU += " mas.a_seviye, mas.a_isk, mas.a_isk1, mas.a_isk2, mas.a_isk3, mas.a_isk4, mas.a_isk5, "
                SORGU += " mas.a_grup1, mas.a_grup2, mas.a_grup3, mas.a_grup4, mas.a_grup5, mas.a_grup6,"
                SORGU += " mas.a_cgrup, mas.a_cturu, mas.a_ogrup1, mas.a_ogrup2, mas.a_ogrup3, mas.a_ogrup4, sube.a_sube_id"
                SORGU += " FROM "
                SORGU += " " & KUL.tfrm & "stokfiypro AS mas INNER JOIN"
                SORGU += " " & KUL.tfrm & "stokfiyprosube AS sube ON mas.a_id = sube.a_pro_id"
                SORGU += " WHERE "
                SORGU += "     (mas.a_tur = N'Satış')"
                If Not Fil_Sube_Id = 0 Then
                    SORGU += " AND (sube.a_sube_id = " & Fil_Sube_Id & ") "
                End If
                SORGU += " AND (mas.a_btarih <= N'" & TTAR.TR2UK(Fil_Isl_Tarih) & "') "
                SORGU += " AND (mas.a_starih >= N'" & TTAR.TR2UK(Fil_Isl_Tarih) & "') "
                SORGU += " AND (mas.a_tumcari = 0)"
                SORGU += " AND (mas.a_tumstok = 0)"
                SORGU += " AND (mas.a_stok_id = " & Val(Fil_STB.SKART.S00_id) & ") "
                ' SQL_Metin doubles apostrophes so that each value stays inside its N'...'
                ' literal.
                SORGU += " AND (mas.a_cgrup = N'" & SQL_Metin(cr.Hesap_Grubu) & "') "
                SORGU += " AND (mas.a_cturu = N'" & SQL_Metin(cr.Hesap_Turu) & "') "
                SORGU += " AND (mas.a_ogrup1 = N'" & SQL_Metin(cr.Ozel_Grup1) & "') "
                SORGU += " AND (mas.a_ogrup2 = N'" & SQL_Metin(cr.Ozel_Grup2) & "') "
                SORGU += " AND (mas.a_ogrup3 = N'" & SQL_Metin(cr.Ozel_Grup3) & "') "
                SORGU += " AND (mas.a_ogrup4 = N'" & SQL_Metin(cr.Ozel_Grup4) & "') "
                ' The level is spliced in without quotes, so it has to render as a number in the
                ' query text.
                SORGU += " AND (mas.a_seviye = " & cr.Musteri_Seviyesi & ") "
                dt_FIYROTA = bririrex.SQL_TABLO(SORGU, "T", False, False, False)

                If Not dt_FIYROTA.Rows.Count = 0 Then
                    If bririrex.NULD(dt_FIYROTA, 0, "a_fiyat") Then
                        CARI_FIY = bririrex.NULD(dt_FIYROTA, 0, "a_fiyat")
                    Else
                        CARI_FIY = bririrex.FIYAT_BUL(bririrex.NULN(dt_FIYROTA, 0, "a_fiypol"), Fil_STB.SKART.S01_kod, cr.Cari_Hesap_Kodu, Fil_Isl_Tarih, True, 0, "TL", 0)
                    End If


                    CARI_FIY = bririrex.Fiyat_Vergi(Fil_Tur, CARI_FIY, Fil_STB)

                    RET_Fiyat = CARI_FIY
                    RET_Isk1 = bririrex.NULD(dt_FIYROTA, 0, "a_isk")
                    RET_Isk2 = bririrex.NULD(dt_FIYROTA, 0, "a_isk1")
                    RET_Isk3 = bririrex.NULD(dt_FIYROTA, 0, "a_isk2")
                    RET_Isk4 = bririrex.NULD(dt_FIYROTA, 0, "a_isk3")
                    RET_Isk5 = bririrex.NULD(dt_FIYROTA, 0, "a_isk4")
                    RET_Isk6 = bririrex.NULD(dt_FIYROTA, 0, "a_isk5")
                    RET_Yer_Ad = "PROTOKOL"
                    RET_Yer_Id = bririrex.NULN(dt_FIYROTA, 0, "a_id")
                Else
                    ' Third try: this customer, with the item matched through all six of its stock
                    ' groups instead of its id.
                    SORGU = "SELECT mas.a_id, mas.a_btarih, mas.a_starih, mas.a_tur, mas.a_cari_id, mas.a_stok_id, mas.a_fiypol, "
                    SORGU += " mas.a_fiyat, mas.a_tumcari, mas.a_tumstok,"
                    SORGU += " mas.a_seviye, mas.a_isk, mas.a_isk1, mas.a_isk2, mas.a_isk3, mas.a_isk4, mas.a_isk5, "
                    SORGU += " mas.a_grup1, mas.a_grup2, mas.a_grup3, mas.a_grup4, mas.a_grup5, mas.a_grup6,"
                    SORGU += " mas.a_cgrup, mas.a_cturu, mas.a_ogrup1, mas.a_ogrup2, mas.a_ogrup3, mas.a_ogrup4, sube.a_sube_id"
                    SORGU += " FROM "
                    SORGU += " " & KUL.tfrm & "stokfiypro AS mas INNER JOIN"
                    SORGU += " " & KUL.tfrm & "stokfiyprosube AS sube ON mas.a_id = sube.a_pro_id"
                    SORGU += " WHERE "
                    SORGU += "     (mas.a_tur = N'Satış')"
                    If Not Fil_Sube_Id = 0 Then
                        SORGU += " AND (sube.a_sube_id = " & Fil_Sube_Id & ") "
                    End If
                    SORGU += " AND (mas.a_btarih <= N'" & TTAR.TR2UK(Fil_Isl_Tarih) & "') "
                    SORGU += " AND (mas.a_starih >= N'" & TTAR.TR2UK(Fil_Isl_Tarih) & "') "
                    SORGU += " AND (mas.a_tumcari = 0)"
                    SORGU += " AND (mas.a_tumstok = 0)"
                    ' Unlike the second try, the customer is matched here by cr.ID, so none of its
                    ' group, type or level attributes play a part.
                    SORGU += " AND (mas.a_cari_id = " & cr.ID & ") "
                    ' An empty group on the stock card is sent as N'' and then matches only
                    ' protocols whose group is also empty.
                    SORGU += " AND (mas.a_grup1 = N'" & SQL_Metin(Fil_STB.SKART.S49_a_grup1) & "') "
                    SORGU += " AND (mas.a_grup2 = N'" & SQL_Metin(Fil_STB.SKART.S50_a_grup2) & "') "
                    SORGU += " AND (mas.a_grup3 = N'" & SQL_Metin(Fil_STB.SKART.S51_a_grup3) & "') "
                    SORGU += " AND (mas.a_grup4 = N'" & SQL_Metin(Fil_STB.SKART.S52_a_grup4) & "') "
                    SORGU += " AND (mas.a_grup5 = N'" & SQL_Metin(Fil_STB.SKART.S53_a_grup5) & "') "
                    SORGU += " AND (mas.a_grup6 = N'" & SQL_Metin(Fil_STB.SKART.S54_a_grup6) & "') "
                    dt_FIYROTA = bririrex.SQL_TABLO(SORGU, "T", False, False, False)

                    If Not dt_FIYROTA.Rows.Count = 0 Then
                        If bririrex.NULD(dt_FIYROTA, 0, "a_fiyat") Then
                            CARI_FIY = bririrex.NULD(dt_FIYROTA, 0, "a_fiyat")
                        Else
                            CARI_FIY = bririrex.FIYAT_BUL(bririrex.NULN(dt_FIYROTA, 0, "a_fiypol"), Fil_STB.SKART.S01_kod, cr.Cari_Hesap_Kodu, Fil_Isl_Tarih, True, 0, "TL", 0)
                        End If

                        CARI_FIY = bririrex.Fiyat_Vergi(Fil_Tur, CARI_FIY, Fil_STB)

                        RET_Fiyat = CARI_FIY
                        RET_Isk1 = bririrex.NULD(dt_FIYROTA, 0, "a_isk")
                        RET_Isk2 = bririrex.NULD(dt_FIYROTA, 0, "a_isk1")
                        RET_Isk3 = bririrex.NULD(dt_FIYROTA, 0, "a_isk2")
                        RET_Isk4 = bririrex.NULD(dt_FIYROTA, 0, "a_isk3")
                        RET_Isk5 = bririrex.NULD(dt_FIYROTA, 0, "a_isk4")
                        RET_Isk6 = bririrex.NULD(dt_FIYROTA, 0, "a_isk5")
                        RET_Yer_Ad = "PROTOKOL"
                        RET_Yer_Id = bririrex.NULN(dt_FIYROTA, 0, "a_id")
                    Else
                        ' Fourth try: both sides are matched by attributes, the item's six groups
                        ' and the customer's group, type, special groups and level.
                        SORGU = "SELECT mas.a_id, mas.a_btarih, mas.a_starih, mas.a_tur, mas.a_cari_id, mas.a_stok_id, mas.a_fiypol, "
                        SORGU += " mas.a_fiyat, mas.a_tumcari, mas.a_tumstok,"
                        SORGU += " mas.a_seviye, mas.a_isk, mas.a_isk1, mas.a_isk2, mas.a_isk3, mas.a_isk4, mas.a_isk5, "
                        SORGU += " mas.a_grup1, mas.a_grup2, mas.a_grup3, mas.a_grup4, mas.a_grup5, mas.a_grup6,"
                        SORGU += " mas.a_cgrup, mas.a_cturu, mas.a_ogrup1, mas.a_ogrup2, mas.a_ogrup3, mas.a_ogrup4, sube.a_sube_id"
                        SORGU += " FROM "
                        SORGU += " " & KUL.tfrm & "stokfiypro AS mas INNER JOIN"
                        SORGU += " " & KUL.tfrm & "stokfiyprosube AS sube ON mas.a_id = sube.a_pro_id"
                        SORGU += " WHERE "
                        SORGU += "     (mas.a_tur = N'Satış')"
                        If Not Fil_Sube_Id = 0 Then
                            SORGU += " AND (sube.a_sube_id = " & Fil_Sube_Id & ") "
                        End If
                        SORGU += " AND (mas.a_btarih <= N'" & TTAR.TR2UK(Fil_Isl_Tarih) & "') "
                        SORGU += " AND (mas.a_starih >= N'" & TTAR.TR2UK(Fil_Isl_Tarih) & "') "
                        SORGU += " AND (mas.a_tumcari = 0)"
                        SORGU += " AND (mas.a_tumstok = 0)"
                        SORGU += " AND (mas.a_grup1 = N'" & SQL_Metin(Fil_STB.SKART.S49_a_grup1) & "') "
                        SORGU += " AND (mas.a_grup2 = N'" & SQL_Metin(Fil_STB.SKART.S50_a_grup2) & "') "
                        SORGU += " AND (mas.a_grup3 = N'" & SQL_Metin(Fil_STB.SKART.S51_a_grup3) & "') "
                        SORGU += " AND (mas.a_grup4 = N'" & SQL_Metin(Fil_STB.SKART.S52_a_grup4) & "') "
                        SORGU += " AND (mas.a_grup5 = N'" & SQL_Metin(Fil_STB.SKART.S53_a_grup5) & "') "
                        SORGU += " AND (mas.a_grup6 = N'" & SQL_Metin(Fil_STB.SKART.S54_a_grup6) & "') "
                        SORGU += " AND (mas.a_cgrup = N'" & SQL_Metin(cr.Hesap_Grubu) & "') "
                        SORGU += " AND (mas.a_cturu = N'" & SQL_Metin(cr.Hesap_Turu) & "') "
                        SORGU += " AND (mas.a_ogrup1 = N'" & SQL_Metin(cr.Ozel_Grup1) & "') "
                        SORGU += " AND (mas.a_ogrup2 = N'" & SQL_Metin(cr.Ozel_Grup2) & "') "
                        SORGU += " AND (mas.a_ogrup3 = N'" & SQL_Metin(cr.Ozel_Grup3) & "') "
                        SORGU += " AND (mas.a_ogrup4 = N'" & SQL_Metin(cr.Ozel_Grup4) & "') "
                        SORGU += " AND (mas.a_seviye = " & cr.Musteri_Seviyesi & ") "
                        dt_FIYROTA = bririrex.SQL_TABLO(SORGU, "T", False, False, False)

                        If Not dt_FIYROTA.Rows.Count = 0 Then
                            If bririrex.NULD(dt_FIYROTA, 0, "a_fiyat") Then
                                CARI_FIY = bririrex.NULD(dt_FIYROTA, 0, "a_fiyat")
                            Else
                                CARI_FIY = bririrex.FIYAT_BUL(bririrex.NULN(dt_FIYROTA, 0, "a_fiypol"), Fil_STB.SKART.S01_kod, cr.Cari_Hesap_Kodu, Fil_Isl_Tarih, True, 0, "TL", 0)
                            End If

                            CARI_FIY = bririrex.Fiyat_Vergi(Fil_Tur, CARI_FIY, Fil_STB)

                            RET_Fiyat = CARI_FIY
                            RET_Isk1 = bririrex.NULD(dt_FIYROTA, 0, "a_isk")
                            RET_Isk2 = bririrex.NULD(dt_FIYROTA, 0, "a_isk1")
                            RET_Isk3 = bririrex.NULD(dt_FIYROTA, 0, "a_isk2")
                            RET_Isk4 = bririrex.NULD(dt_FIYROTA, 0, "a_isk3")
                            RET_Isk5 = bririrex.NULD(dt_FIYROTA, 0, "a_isk4")
                            RET_Isk6 = bririrex.NULD(dt_FIYROTA, 0, "a_isk5")
                            RET_Yer_Ad = "PROTOKOL"
                            RET_Yer_Id = bririrex.NULN(dt_FIYROTA, 0, "a_id")
                        Else

                            ' Fifth try: protocols for all items (a_tumstok = 1), matched by
                            ' customer attributes only.
                            SORGU = "SELECT mas.a_id, mas.a_btarih, mas.a_starih, mas.a_tur, mas.a_cari_id, mas.a_stok_id, mas.a_fiypol, "
                            SORGU += " mas.a_fiyat, mas.a_tumcari, mas.a_tumstok,"
                            SORGU += " mas.a_seviye, mas.a_isk, mas.a_isk1, mas.a_isk2, mas.a_isk3, mas.a_isk4, mas.a_isk5, "
                            SORGU += " mas.a_grup1, mas.a_grup2, mas.a_grup3, mas.a_grup4, mas.a_grup5, mas.a_grup6,"
                            SORGU += " mas.a_cgrup, mas.a_cturu, mas.a_ogrup1, mas.a_ogrup2, mas.a_ogrup3, mas.a_ogrup4, sube.a_sube_id"
                            SORGU += " FROM "
                            SORGU += " " & KUL.tfrm & "stokfiypro AS mas INNER JOIN"
                            SORGU += " " & KUL.tfrm & "stokfiyprosube AS sube ON mas.a_id = sube.a_pro_id"
                            SORGU += " WHERE "
                            SORGU += "     (mas.a_tur = N'Satış')"
                            If Not Fil_Sube_Id = 0 Then
                                SORGU += " AND (sube.a_sube_id = " & Fil_Sube_Id & ") "
                            End If
                            SORGU += " AND (mas.a_btarih <= N'" & TTAR.TR2UK(Fil_Isl_Tarih) & "') "
                            SORGU += " AND (mas.a_starih >= N'" & TTAR.TR2UK(Fil_Isl_Tarih) & "') "
                            SORGU += " AND (mas.a_tumcari = 0)"
                            ' With a_tumstok = 1, neither a_stok_id nor the item groups are
                            ' compared, so one such protocol covers every item for the matching
                            ' customers.
                            SORGU += " AND (mas.a_tumstok = 1)"
                            SORGU += " AND (mas.a_cgrup = N'" & SQL_Metin(cr.Hesap_Grubu) & "') "
                            SORGU += " AND (mas.a_cturu = N'" & SQL_Metin(cr.Hesap_Turu) & "') "
                            SORGU += " AND (mas.a_ogrup1 = N'" & SQL_Metin(cr.Ozel_Grup1) & "') "
                            SORGU += " AND (mas.a_ogrup2 = N'" & SQL_Metin(cr.Ozel_Grup2) & "') "
                            SORGU += " AND (mas.a_ogrup3 = N'" & SQL_Metin(cr.Ozel_Grup3) & "') "
                            SORGU += " AND (mas.a_ogrup4 = N'" & SQL_Metin(cr.Ozel_Grup4) & "') "
                            SORGU += " AND (mas.a_seviye = " & cr.Musteri_Seviyesi & ") "
                            dt_FIYROTA = bririrex.SQL_TABLO(SORGU, "T", False, False, False)

                            If Not dt_FIYROTA.Rows.Count = 0 Then

                                ' For all-item protocols a_fiyat is not read; the price always
                                ' comes from the policy in a_fiypol.
                                CARI_FIY = bririrex.FIYAT_BUL(bririrex.NULN(dt_FIYROTA, 0, "a_fiypol"), Fil_STB.SKART.S01_kod, cr.Cari_Hesap_Kodu, Fil_Isl_Tarih, True, 0, "TL", 0)

                                CARI_FIY = bririrex.Fiyat_Vergi(Fil_Tur, CARI_FIY, Fil_STB)

                                RET_Fiyat = CARI_FIY
                                RET_Isk1 = bririrex.NULD(dt_FIYROTA, 0, "a_isk")
                                RET_Isk2 = bririrex.NULD(dt_FIYROTA, 0, "a_isk1")
                                RET_Isk3 = bririrex.NULD(dt_FIYROTA, 0, "a_isk2")
                                RET_Isk4 = bririrex.NULD(dt_FIYROTA, 0, "a_isk3")
                                RET_Isk5 = bririrex.NULD(dt_FIYROTA, 0, "a_isk4")
                                RET_Isk6 = bririrex.NULD(dt_FIYROTA, 0, "a_isk5")
                                RET_Yer_Ad = "PROTOKOL"
                                RET_Yer_Id = bririrex.NULN(dt_FIYROTA, 0, "a_id")
                            Else

                                ' Sixth try: protocols for all customers (a_tumcari = 1), matched
                                ' by the item's six groups.
                                SORGU = "SELECT mas.a_id, mas.a_btarih, mas.a_starih, mas.a_tur, mas.a_cari_id, mas.a_stok_id, mas.a_fiypol, "
                                SORGU += " mas.a_fiyat, mas.a_tumcari, mas.a_tumstok,"
                                SORGU += " mas.a_seviye, mas.a_isk, mas.a_isk1, mas.a_isk2, mas.a_isk3, mas.a_isk4, mas.a_isk5, "
                                SORGU += " mas.a_grup1, mas.a_grup2, mas.a_grup3, mas.a_grup4, mas.a_grup5, mas.a_grup6,"
                                SORGU += " mas.a_cgrup, mas.a_cturu, mas.a_ogrup1, mas.a_ogrup2, mas.a_ogrup3, mas.a_ogrup4, sube.a_sube_id"
                                SORGU += " FROM "
                                SORGU += " " & KUL.tfrm & "stokfiypro AS mas INNER JOIN"
                                SORGU += " " & KUL.tfrm & "stokfiyprosube AS sube ON mas.a_id = sube.a_pro_id"
                                SORGU += " WHERE "
                                SORGU += "     (mas.a_tur = N'Satış')"
                                If Not Fil_Sube_Id = 0 Then
                                    SORGU += " AND (sube.a_sube_id = " & Fil_Sube_Id & ") "
                                End If
                                SORGU += " AND (mas.a_btarih <= N'" & TTAR.TR2UK(Fil_Isl_Tarih) & "') "
                                SORGU += " AND (mas.a_starih >= N'" & TTAR.TR2UK(Fil_Isl_Tarih) & "') "
                                SORGU += " AND (mas.a_tumcari = 1)"
                                SORGU += " AND (mas.a_tumstok = 0)"
                                SORGU += " AND (mas.a_grup1 = N'" & SQL_Metin(Fil_STB.SKART.S49_a_grup1) & "') "
                                SORGU += " AND (mas.a_grup2 = N'" & SQL_Metin(Fil_STB.SKART.S50_a_grup2) & "') "
                                SORGU += " AND (mas.a_grup3 = N'" & SQL_Metin(Fil_STB.SKART.S51_a_grup3) & "') "
                                SORGU += " AND (mas.a_grup4 = N'" & SQL_Metin(Fil_STB.SKART.S52_a_grup4) & "') "
                                SORGU += " AND (mas.a_grup5 = N'" & SQL_Metin(Fil_STB.SKART.S53_a_grup5) & "') "
                                SORGU += " AND (mas.a_grup6 = N'" & SQL_Metin(Fil_STB.SKART.S54_a_grup6) & "') "
                                dt_FIYROTA = bririrex.SQL_TABLO(SORGU, "T", False, False, False)
                                If Not dt_FIYROTA.Rows.Count = 0 Then

                                    If bririrex.NULD(dt_FIYROTA, 0, "a_fiyat") Then
                                        CARI_FIY = bririrex.NULD(dt_FIYROTA, 0, "a_fiyat")
                                    Else
                                        CARI_FIY = bririrex.FIYAT_BUL(bririrex.NULN(dt_FIYROTA, 0, "a_fiypol"), Fil_STB.SKART.S01_kod, cr.Cari_Hesap_Kodu, Fil_Isl_Tarih, True, 0, "TL", 0)
                                    End If

                                    CARI_FIY = bririrex.Fiyat_Vergi(Fil_Tur, CARI_FIY, Fil_STB)

                                    RET_Fiyat = CARI_FIY
                                    RET_Isk1 = bririrex.NULD(dt_FIYROTA, 0, "a_isk")
                                    RET_Isk2 = bririrex.NULD(dt_FIYROTA, 0, "a_isk1")
                                    RET_Isk3 = bririrex.NULD(dt_FIYROTA, 0, "a_isk2")
                                    RET_Isk4 = bririrex.NULD(dt_FIYROTA, 0, "a_isk3")
                                    RET_Isk5 = bririrex.NULD(dt_FIYROTA, 0, "a_isk4")
                                    RET_Isk6 = bririrex.NULD(dt_FIYROTA, 0, "a_isk5")
                                    RET_Yer_Ad = "PROTOKOL"
                                    RET_Yer_Id = bririrex.NULN(dt_FIYROTA, 0, "a_id")
                                Else
                                    ' Last try: protocols for all customers and all items. Any
                                    ' protocol of this type that is valid on the date, in the
                                    ' branch when one is given, matches.
                                    SORGU = "SELECT mas.a_id, mas.a_btarih, mas.a_starih, mas.a_tur, mas.a_cari_id, mas.a_stok_id, mas.a_fiypol, "
                                    SORGU += " mas.a_fiyat, mas.a_tumcari, mas.a_tumstok,"
                                    SORGU += " mas.a_seviye, mas.a_isk, mas.a_isk1, mas.a_isk2, mas.a_isk3, mas.a_isk4, mas.a_isk5, "
                                    SORGU += " mas.a_grup1, mas.a_grup2, mas.a_grup3, mas.a_grup4, mas.a_grup5, mas.a_grup6,"
                                    SORGU += " mas.a_cgrup, mas.a_cturu, mas.a_ogrup1, mas.a_ogrup2, mas.a_ogrup3, mas.a_ogrup4, sube.a_sube_id"
                                    SORGU += " FROM "
                                    SORGU += " " & KUL.tfrm & "stokfiypro AS mas INNER JOIN"
                                    SORGU += " " & KUL.tfrm & "stokfiyprosube AS sube ON mas.a_id = sube.a_pro_id"
                                    SORGU += " WHERE "
                                    SORGU += "     (mas.a_tur = N'Satış')"
                                    If Not Fil_Sube_Id = 0 Then
                                        SORGU += " AND (sube.a_sube_id = " & Fil_Sube_Id & ") "
                                    End If
                                    SORGU += " AND (mas.a_btarih <= N'" & TTAR.TR2UK(Fil_Isl_Tarih) & "') "
                                    SORGU += " AND (mas.a_starih >= N'" & TTAR.TR2UK(Fil_Isl_Tarih) & "') "
                                    SORGU += " AND (mas.a_tumcari = 1)"
                                    SORGU += " AND (mas.a_tumstok = 1)"
                                    dt_FIYROTA = bririrex.SQL_TABLO(SORGU, "T", False, False, False)
                                    If Not dt_FIYROTA.Rows.Count = 0 Then

                                        ' As with the other all-item protocol, a_fiyat is not read
                                        ' here.
                                        CARI_FIY = bririrex.FIYAT_BUL(bririrex.NULN(dt_FIYROTA, 0, "a_fiypol"), Fil_STB.SKART.S01_kod, cr.Cari_Hesap_Kodu, Fil_Isl_Tarih, True, 0, "TL", 0)
                                        CARI_FIY = bririrex.Fiyat_Vergi(Fil_Tur, CARI_FIY, Fil_STB)
                                        RET_Fiyat = CARI_FIY
                                        RET_Isk1 = bririrex.NULD(dt_FIYROTA, 0, "a_isk")
                                        RET_Isk2 = bririrex.NULD(dt_FIYROTA, 0, "a_isk1")
                                        RET_Isk3 = bririrex.NULD(dt_FIYROTA, 0, "a_isk2")
                                        RET_Isk4 = bririrex.NULD(dt_FIYROTA, 0, "a_isk3")
                                        RET_Isk5 = bririrex.NULD(dt_FIYROTA, 0, "a_isk4")
                                        RET_Isk6 = bririrex.NULD(dt_FIYROTA, 0, "a_isk5")
                                        RET_Yer_Ad = "PROTOKOL"
                                        RET_Yer_Id = bririrex.NULN(dt_FIYROTA, 0, "a_id")


                                    Else

                                        ' A given price list is tried before the fixed document
                                        ' types, and a hit ends the method at once.
                                        If Not Fil_F_List_Id = 0 Then
                                            SORGU = ""
                                            ' a_afiyat is selected as well, but on the sales side
                                            ' only a_sfiyat and a_fid are read from this row.
                                            SORGU = "SELECT  a_fid, a_sid, a_afiyat, a_sfiyat"
                                            SORGU += " FROM " & KUL.tfrm & "flisted"
                                            ' This lookup has no date, a_aktif or branch filter.
                                            SORGU += " WHERE (a_fid = " & Fil_F_List_Id & ") AND (a_sid = " & Val(Fil_STB.SKART.S00_id) & ")"
                                            dt_FLISTE_D = bririrex.SQL_TABLO(SORGU, "T", False, False, False)

                                            If Not dt_FLISTE_D.Rows.Count = 0 Then
                                                ' A list price of 0 is accepted here and stored as
                                                ' it stands, unlike the branch-list fallback further
                                                ' down, which treats 0 as missing.
                                                CARI_FIY = bririrex.NULD(dt_FLISTE_D, 0, "a_sfiyat")


                                                CARI_FIY = bririrex.Fiyat_Vergi(Fil_Tur, CARI_FIY, Fil_STB)

                                                RET_Fiyat = CARI_FIY
                                                RET_Isk1 = 0.0
                                                RET_Isk2 = 0.0
                                                RET_Isk3 = 0.0
                                                RET_Isk4 = 0.0
                                                RET_Isk5 = 0.0
                                                RET_Isk6 = 0.0
                                                RET_Yer_Ad = "FLISTE"
                                                RET_Yer_Id = bririrex.NULN(dt_FLISTE_D, 0, "a_fid")
                                                Exit Sub

                                            End If

                                            ' Control reaches SONRAKI both when no list is given
                                            ' and when the item is not on the list.
                                            GoTo SONRAKI
                                        End If
SONRAKI:
                                        ' The fixed document types are handled only after every
                                        ' protocol and the given list have failed. Other types go
                                        ' on to the stock card's list.
                                        Select Case Fil_Tur
                                            ' Types 13, 95 and 88 take policy "12" as it stands,
                                            ' while types 12 and 94 below also add the S08_sakdvor
                                            ' percentage.
                                            Case 13, 95, 88
                                                CARI_FIY = bririrex.FIYAT_BUL("12", Fil_STB.SKART.S01_kod, cr.Cari_Hesap_Kodu, Fil_Isl_Tarih, True, 0, "TL", 0)
                                                CARI_FIY = bririrex.Fiyat_Vergi(Fil_Tur, CARI_FIY, Fil_STB)
                                                RET_Fiyat = CARI_FIY
                                                RET_Isk1 = 0
                                                RET_Isk2 = 0
                                                RET_Isk3 = 0
                                                RET_Isk4 = 0
                                                RET_Isk5 = 0
                                                RET_Isk6 = 0
                                                RET_Yer_Ad = "Son Satış Net Fiyat"
                                                RET_Yer_Id = Fil_STB.SKART.S00_id
                                                ' This Exit Sub keeps the stock-card list and the
                                                ' customer fallbacks after the Select from
                                                ' overwriting the fixed-type price.
                                                Exit Sub

                                            Case 12, 94
                                                CARI_FIY = bririrex.FIYAT_BUL("12", Fil_STB.SKART.S01_kod, cr.Cari_Hesap_Kodu, Fil_Isl_Tarih, True, 0, "TL", 0)
                                                ' Adds S08_sakdvor percent before Fiyat_Vergi runs,
                                                ' as in X_Fiyat_Getir.
                                                CARI_FIY = CARI_FIY + (CARI_FIY / 100 * Fil_STB.SKART.S08_sakdvor)
                                                CARI_FIY = bririrex.Fiyat_Vergi(Fil_Tur, CARI_FIY, Fil_STB)
                                                RET_Fiyat = CARI_FIY
                                                RET_Isk1 = 0
                                                RET_Isk2 = 0
                                                RET_Isk3 = 0
                                                RET_Isk4 = 0
                                                RET_Isk5 = 0
                                                RET_Isk6 = 0
                                                RET_Yer_Ad = "Son Satış Net Fiyat"
                                                RET_Yer_Id = Fil_STB.SKART.S00_id
                                                Exit Sub
                                        End Select

                                        ' An item with S16_fliste = "E" is priced from its own
                                        ' sales list S18_sfliste, with no discount.
                                        If Fil_STB.SKART.S16_fliste = "E" Then

                                            ' The sales side passes "S" to FIYAT_BUL_Liste where
                                            ' the purchase side passes "A". Val turns both the
                                            ' list code and the item id into numbers first.
                                            CARI_FIY = bririrex.FIYAT_BUL_Liste(Val(Fil_STB.SKART.S18_sfliste), Val(Fil_STB.SKART.S00_id), "S")

                                            CARI_FIY = bririrex.Fiyat_Vergi(Fil_Tur, CARI_FIY, Fil_STB)

                                            RET_Fiyat = CARI_FIY
                                            RET_Isk1 = 0.0
                                            RET_Isk2 = 0.0
                                            RET_Isk3 = 0.0
                                            RET_Isk4 = 0.0
                                            RET_Isk5 = 0.0
                                            RET_Isk6 = 0.0
                                            RET_Yer_Ad = "SK_FLISTE"
                                            ' RET_Yer_Id holds the stock card's sales list number
                                            ' here, whereas the purchase counterpart stores the
                                            ' item id.
                                            RET_Yer_Id = Val(Fil_STB.SKART.S18_sfliste)


                                        Else
                                            ' The customer row is read again to get its a_sonk
                                            ' flag and a_son policy.
                                            SORGU = ""
                                            ' a_aonk and a_aon are selected too, but this sales
                                            ' branch reads only a_sonk, a_son and a_id.
                                            SORGU = "SELECT a_id, a_kod, a_aonk, a_aon, a_sonk, a_son"
                                            SORGU += " FROM " & KUL.tfrm & "cari"
                                            ' With no customer loaded, cr.ID is whatever the
                                            ' constructor left. If no row comes back, the a_sonk
                                            ' test sees whatever NULN returns for an empty table.
                                            SORGU += " WHERE a_id = " & cr.ID & ""
                                            dt = bririrex.SQL_TABLO(SORGU, "T", False, False, False)

                                            ' A flag of 1 makes the customer's a_son policy win
                                            ' over the level setting below.
                                            If bririrex.NULN(dt, 0, "a_sonk") = 1 Then

                                                CARI_FIY = bririrex.FIYAT_BUL(bririrex.NULN(dt, 0, "a_son"), Fil_STB.SKART.S01_kod, cr.Cari_Hesap_Kodu, Fil_Isl_Tarih, True, 0, "TL", 0)

                                                CARI_FIY = bririrex.Fiyat_Vergi(Fil_Tur, CARI_FIY, Fil_STB)

                                                RET_Fiyat = CARI_FIY
                                                RET_Isk1 = 0.0
                                                RET_Isk2 = 0.0
                                                RET_Isk3 = 0.0
                                                RET_Isk4 = 0.0
                                                RET_Isk5 = 0.0
                                                RET_Isk6 = 0.0
                                                RET_Yer_Ad = "CARI"
                                                RET_Yer_Id = bririrex.NULN(dt, 0, "a_id")

                                            Else
                                                ' A KUL.PRM_SFiyon of 0 means the branch's active
                                                ' list valid on the date is tried first, then the
                                                ' S12_son policy. A nonzero value is used as policy
                                                ' PRM_SFiyon - 1.
                                                If KUL.PRM_SFiyon = 0 Then
                                                    SORGU = "SELECT DET.a_fid, DET.a_sid, DET.a_afiyat, DET.a_sfiyat, MAS.a_subeid"
                                                    SORGU += " FROM "
                                                    SORGU += " " & KUL.tfrm & "flisted AS DET INNER JOIN"
                                                    SORGU += " " & KUL.tfrm & "flistem AS MAS ON DET.a_fid = MAS.a_id"
                                                    ' The item id comes from ST_KART, not from Fil_STB.
                                                    ' A Fil_Sube_Id of 0 only matches lists with
                                                    ' a_subeid 0.
                                                    SORGU += " WHERE (DET.a_sid = " & Val(ST_KART.SKART.S00_id) & ") AND (MAS.a_subeid = " & Fil_Sube_Id & ")"
                                                    SORGU += " AND (MAS.a_aktif = N'E')"
                                                    ' The list must cover the whole document day, from
                                                    ' 00:00:00 to 23:59:00.
                                                    SORGU += " AND (MAS.a_btarih <= N'" & TTAR.TR2UK(Fil_Isl_Tarih) & " 00:00:00') "
                                                    SORGU += " AND (MAS.a_starih >= N'" & TTAR.TR2UK(Fil_Isl_Tarih) & " 23:59:00') "
                                                    dt_FLISTE_M = bririrex.SQL_TABLO(SORGU, "T", False, False, False)

                                                    ' A list price of 0 counts as missing, and the stock
                                                    ' card policy is used instead.
                                                    If Not dt_FLISTE_M.Rows.Count = 0 And Not bririrex.NULD(dt_FLISTE_M, 0, "a_sfiyat") = 0 Then

                                                        ' Only row 0 is read. Several active lists of the
                                                        ' branch can match, and with no ORDER BY the server
                                                        ' picks which one comes first.
                                                        CARI_FIY = bririrex.NULD(dt_FLISTE_M, 0, "a_sfiyat")

                                                        CARI_FIY = bririrex.Fiyat_Vergi(Fil_Tur, CARI_FIY, Fil_STB)

                                                        RET_Fiyat = CARI_FIY
                                                        RET_Isk1 = 0.0
                                                        RET_Isk2 = 0.0
                                                        RET_Isk3 = 0.0
                                                        RET_Isk4 = 0.0
                                                        RET_Isk5 = 0.0
                                                        RET_Isk6 = 0.0
                                                        RET_Yer_Ad = "FLISTE"
                                                        RET_Yer_Id = bririrex.NULN(dt_FLISTE_M, 0, "a_fid")

                                                    Else
                                                        ' The stock card's S12_son value is the policy code
                                                        ' here, and the result is tagged STOK with the item
                                                        ' id.
                                                        CARI_FIY = bririrex.FIYAT_BUL(Fil_STB.SKART.S12_son, Fil_STB.SKART.S01_kod, cr.Cari_Hesap_Kodu, Fil_Isl_Tarih, True, 0, "TL", 0)

                                                        CARI_FIY = bririrex.Fiyat_Vergi(Fil_Tur, CARI_FIY, Fil_STB)

                                                        RET_Fiyat = CARI_FIY
                                                        RET_Isk1 = 0.0
                                                        RET_Isk2 = 0.0
                                                        RET_Isk3 = 0.0
                                                        RET_Isk4 = 0.0
                                                        RET_Isk5 = 0.0
                                                        RET_Isk6 = 0.0
                                                        RET_Yer_Ad = "STOK"
                                                        RET_Yer_Id = Fil_STB.SKART.S00_id

                                                    End If


                                                Else

                                                    ' Str puts a leading space before a non-negative
                                                    ' number, so FIYAT_BUL receives text such as " 2".
                                                    CARI_FIY = bririrex.FIYAT_BUL(Str(KUL.PRM_SFiyon - 1), Fil_STB.SKART.S01_kod, cr.Cari_Hesap_Kodu, Fil_Isl_Tarih, True, 0, "TL", 0)

                                                    CARI_FIY = bririrex.Fiyat_Vergi(Fil_Tur, CARI_FIY, Fil_STB)

                                                    RET_Fiyat = CARI_FIY
                                                    RET_Isk1 = 0.0
                                                    RET_Isk2 = 0.0
                                                    RET_Isk3 = 0.0
                                                    RET_Isk4 = 0.0
                                                    RET_Isk5 = 0.0
                                                    RET_Isk6 = 0.0
                                                    RET_Yer_Ad = "STOK"
                                                    RET_Yer_Id = Fil_STB.SKART.S00_id
                                                End If
                                            End If
                                        End If

                                    End If

                                End If
                            End If

                        End If
                    End If
                End If
            End If
        End If

        ' The purchase side mirrors the sales side, using a_afiyat, S17_afliste, a_aonk and a_aon,
        ' and S13_aon. Only document type 20 has a fixed source here.
        If Fil_AL_SAT = "AL" Then

            SORGU = "SELECT mas.a_id, mas.a_btarih, mas.a_starih, mas.a_tur, mas.a_cari_id, mas.a_stok_id, mas.a_fiypol, "
            SORGU += " mas.a_fiyat, mas.a_tumcari, mas.a_tumstok,"
            SORGU += " mas.a_seviye, mas.a_isk, mas.a_isk1, mas.a_isk2, mas.a_isk3, mas.a_isk4, mas.a_isk5, "
            SORGU += " mas.a_grup1, mas.a_grup2, mas.a_grup3, mas.a_grup4, mas.a_grup5, mas.a_grup6,"
            SORGU += " mas.a_cgrup, mas.a_cturu, mas.a_ogrup1, mas.a_ogrup2, mas.a_ogrup3, mas.a_ogrup4, sube.a_sube_id"
            SORGU += " FROM "
            SORGU += " " & KUL.tfrm & "stokfiypro AS mas INNER JOIN"
            SORGU += " " & KUL.tfrm & "stokfiyprosube AS sube ON mas.a_id = sube.a_pro_id"
            SORGU += " WHERE "
            ' The seven purchase queries differ from the sales ones only in this type text. Their
            ' conditions and their order are the same.
            SORGU += "     (mas.a_tur = N'Alış')"
            If Not Fil_Sube_Id = 0 Then
                SORGU += " AND (sube.a_sube_id = " & Fil_Sube_Id & ") "
            End If
            SORGU += " AND (mas.a_btarih <= N'" & TTAR.TR2UK(Fil_Isl_Tarih) & "') "
            SORGU += " AND (mas.a_starih >= N'" & TTAR.TR2UK(Fil_Isl_Tarih) & "') "
            SORGU += " AND (mas.a_tumcari = 0)"
            SORGU += " AND (mas.a_tumstok = 0)"
            SORGU += " AND (mas.a_stok_id = " & Val(Fil_STB.SKART.S00_id) & ") "
            SORGU += " AND (mas.a_cari_id = " & cr.ID & ") "
            dt_FIYROTA = bririrex.SQL_TABLO(SORGU, "T", False, False, False)

            If Not dt_FIYROTA.Rows.Count = 0 Then
                If bririrex.NULD(dt_FIYROTA, 0, "a_fiyat") Then
                    CARI_FIY = bririrex.NULD(dt_FIYROTA, 0, "a_fiyat")
                Else
                    CARI_FIY = bririrex.FIYAT_BUL(bririrex.NULN(dt_FIYROTA, 0, "a_fiypol"), Fil_STB.SKART.S01_kod, cr.Cari_Hesap_Kodu, Fil_Isl_Tarih, True, 0, "TL", 0)
                End If

                CARI_FIY = bririrex.Fiyat_Vergi(Fil_Tur, CARI_FIY, Fil_STB)

                RET_Fiyat = CARI_FIY
                RET_Isk1 = bririrex.NULD(dt_FIYROTA, 0, "a_isk")
                RET_Isk2 = bririrex.NULD(dt_FIYROTA, 0, "a_isk1")
                RET_Isk3 = bririrex.NULD(dt_FIYROTA, 0, "a_isk2")
                RET_Isk4 = bririrex.NULD(dt_FIYROTA, 0, "a_isk3")
                RET_Isk5 = bririrex.NULD(dt_FIYROTA, 0, "a_isk4")
                RET_Isk6 = bririrex.NULD(dt_FIYROTA, 0, "a_isk5")
                RET_Yer_Ad = "PROTOKOL"
                RET_Yer_Id = bririrex.NULN(dt_FIYROTA, 0, "a_id")
            Else
                ' Purchase try two, as on the sales side: the item is matched by id, and the
                ' customer by group, type, special groups and level.
                SORGU = "SELECT mas.a_id, mas.a_btarih, mas.a_starih, mas.a_tur, mas.a_cari_id, mas.a_stok_id, mas.a_fiypol, "
                SORGU += " mas.a_fiyat, mas.a_tumcari, mas.a_tumstok,"
                SORGU += " mas.a_seviye, mas.a_isk, mas.a_isk1, mas.a_isk2, mas.a_isk3, mas.a_isk4, mas.a_isk5, "
                SORGU += " mas.a_grup1, mas.a_grup2, mas.a_grup3, mas.a_grup4, mas.a_grup5, mas.a_grup6,"
                SORGU += " mas.a_cgrup, mas.a_cturu, mas.a_ogrup1, mas.a_ogrup2, mas.a_ogrup3, mas.a_ogrup4, sube.a_sube_id"
                SORGU += " FROM "
                SORGU += " " & KUL.tfrm & "stokfiypro AS mas INNER JOIN"
                SORGU += " " & KUL.tfrm & "stokfiyprosube AS sube ON mas.a_id = sube.a_pro_id"
                SORGU += " WHERE "
                SORGU += "     (mas.a_tur = N'Alış')"
                If Not Fil_Sube_Id = 0 Then
                    SORGU += " AND (sube.a_sube_id = " & Fil_Sube_Id & ") "
                End If
                SORGU += " AND (mas.a_btarih <= N'" & TTAR.TR2UK(Fil_Isl_Tarih) & "') "
                SORGU += " AND (mas.a_starih >= N'" & TTAR.TR2UK(Fil_Isl_Tarih) & "') "
                SORGU += " AND (mas.a_tumcari = 0)"
                SORGU += " AND (mas.a_tumstok = 0)"
                SORGU += " AND (mas.a_stok_id = " & Val(Fil_STB.SKART.S00_id) & ") "
                SORGU += " AND (mas.a_cgrup = N'" & SQL_Metin(cr.Hesap_Grubu) & "') "
                SORGU += " AND (mas.a_cturu = N'" & SQL_Metin(cr.Hesap_Turu) & "') "
                SORGU += " AND (mas.a_ogrup1 = N'" & SQL_Metin(cr.Ozel_Grup1) & "') "
                SORGU += " AND (mas.a_ogrup2 = N'" & SQL_Metin(cr.Ozel_Grup2) & "') "
                SORGU += " AND (mas.a_ogrup3 = N'" & SQL_Metin(cr.Ozel_Grup3) & "') "
                SORGU += " AND (mas.a_ogrup4 = N'" & SQL_Metin(cr.Ozel_Grup4) & "') "
                SORGU += " AND (mas.a_seviye = " & cr.Musteri_Seviyesi & ") "
                dt_FIYROTA = bririrex.SQL_TABLO(SORGU, "T", False, False, False)

                If Not dt_FIYROTA.Rows.Count = 0 Then
                    If bririrex.NULD(dt_FIYROTA, 0, "a_fiyat") Then
                        CARI_FIY = bririrex.NULD(dt_FIYROTA, 0, "a_fiyat")
                    Else
                        CARI_FIY = bririrex.FIYAT_BUL(bririrex.NULN(dt_FIYROTA, 0, "a_fiypol"), Fil_STB.SKART.S01_kod, cr.Cari_Hesap_Kodu, Fil_Isl_Tarih, True, 0, "TL", 0)
                    End If

                    CARI_FIY = bririrex.Fiyat_Vergi(Fil_Tur, CARI_FIY, Fil_STB)

                    RET_Fiyat = CARI_FIY
                    RET_Isk1 = bririrex.NULD(dt_FIYROTA, 0, "a_isk")
                    RET_Isk2 = bririrex.NULD(dt_FIYROTA, 0, "a_isk1")
                    RET_Isk3 = bririrex.NULD(dt_FIYROTA, 0, "a_isk2")
                    RET_Isk4 = bririrex.NULD(dt_FIYROTA, 0, "a_isk3")
                    RET_Isk5 = bririrex.NULD(dt_FIYROTA, 0, "a_isk4")
                    RET_Isk6 = bririrex.NULD(dt_FIYROTA, 0, "a_isk5")
                    RET_Yer_Ad = "PROTOKOL"
                    RET_Yer_Id = bririrex.NULN(dt_FIYROTA, 0, "a_id")
                Else
                    ' Purchase try three: the customer is matched by cr.ID, and the item by its
                    ' six stock groups.
                    SORGU = "SELECT mas.a_id, mas.a_btarih, mas.a_starih, mas.a_tur, mas.a_cari_id, mas.a_stok_id, mas.a_fiypol, "
                    SORGU += " mas.a_fiyat, mas.a_tumcari, mas.a_tumstok,"
                    SORGU += " mas.a_seviye, mas.a_isk, mas.a_isk1, mas.a_isk2, mas.a_isk3, mas.a_isk4, mas.a_isk5, "
                    SORGU += " mas.a_grup1, mas.a_grup2, mas.a_grup3, mas.a_grup4, mas.a_grup5, mas.a_grup6,"
                    SORGU += " mas.a_cgrup, mas.a_cturu, mas.a_ogrup1, mas.a_ogrup2, mas.a_ogrup3, mas.a_ogrup4, sube.a_sube_id"
                    SORGU += " FROM "
                    SORGU += " " & KUL.tfrm & "stokfiypro AS mas INNER JOIN"
                    SORGU += " " & KUL.tfrm & "stokfiyprosube AS sube ON mas.a_id = sube.a_pro_id"
                    SORGU += " WHERE "
                    SORGU += "     (mas.a_tur = N'Alış')"
                    If Not Fil_Sube_Id = 0 Then
                        SORGU += " AND (sube.a_sube_id = " & Fil_Sube_Id & ") "
                    End If
                    SORGU += " AND (mas.a_btarih <= N'" & TTAR.TR2UK(Fil_Isl_Tarih) & "') "
                    SORGU += " AND (mas.a_starih >= N'" & TTAR.TR2UK(Fil_Isl_Tarih) & "') "
                    SORGU += " AND (mas.a_tumcari = 0)"
                    SORGU += " AND (mas.a_tumstok = 0)"
                    SORGU += " AND (mas.a_cari_id = " & cr.ID & ") "
                    SORGU += " AND (mas.a_grup1 = N'" & SQL_Metin(Fil_STB.SKART.S49_a_grup1) & "') "
                    SORGU += " AND (mas.a_grup2 = N'" & SQL_Metin(Fil_STB.SKART.S50_a_grup2) & "') "
                    SORGU += " AND (mas.a_grup3 = N'" & SQL_Metin(Fil_STB.SKART.S51_a_grup3) & "') "
                    SORGU += " AND (mas.a_grup4 = N'" & SQL_Metin(Fil_STB.SKART.S52_a_grup4) & "') "
                    SORGU += " AND (mas.a_grup5 = N'" & SQL_Metin(Fil_STB.SKART.S53_a_grup5) & "') "
                    SORGU += " AND (mas.a_grup6 = N'" & SQL_Metin(Fil_STB.SKART.S54_a_grup6) & "') "
                    dt_FIYROTA = bririrex.SQL_TABLO(SORGU, "T", False, False, False)

                    If Not dt_FIYROTA.Rows.Count = 0 Then
                        If bririrex.NULD(dt_FIYROTA, 0, "a_fiyat") Then
                            CARI_FIY = bririrex.NULD(dt_FIYROTA, 0, "a_fiyat")
                        Else
                            CARI_FIY = bririrex.FIYAT_BUL(bririrex.NULN(dt_FIYROTA, 0, "a_fiypol"), Fil_STB.SKART.S01_kod, cr.Cari_Hesap_Kodu, Fil_Isl_Tarih, True, 0, "TL", 0)
                        End If

                        CARI_FIY = bririrex.Fiyat_Vergi(Fil_Tur, CARI_FIY, Fil_STB)

                        RET_Fiyat = CARI_FIY
                        RET_Isk1 = bririrex.NULD(dt_FIYROTA, 0, "a_isk")
                        RET_Isk2 = bririrex.NULD(dt_FIYROTA, 0, "a_isk1")
                        RET_Isk3 = bririrex.NULD(dt_FIYROTA, 0, "a_isk2")
                        RET_Isk4 = bririrex.NULD(dt_FIYROTA, 0, "a_isk3")
                        RET_Isk5 = bririrex.NULD(dt_FIYROTA, 0, "a_isk4")
                        RET_Isk6 = bririrex.NULD(dt_FIYROTA, 0, "a_isk5")
                        RET_Yer_Ad = "PROTOKOL"
                        RET_Yer_Id = bririrex.NULN(dt_FIYROTA, 0, "a_id")
                    Else
                        ' Purchase try four: both sides are matched by attributes, the item's six
                        ' groups and the customer's group, type, special groups and level.
                        SORGU = "SELECT mas.a_id, mas.a_btarih, mas.a_starih, mas.a_tur, mas.a_cari_id, mas.a_stok_id, mas.a_fiypol, "
                        SORGU += " mas.a_fiyat, mas.a_tumcari, mas.a_tumstok,"
                        SORGU += " mas.a_seviye, mas.a_isk, mas.a_isk1, mas.a_isk2, mas.a_isk3, mas.a_isk4, mas.a_isk5, "
                        SORGU += " mas.a_grup1, mas.a_grup2, mas.a_grup3, mas.a_grup4, mas.a_grup5, mas.a_grup6,"
                        SORGU += " mas.a_cgrup, mas.a_cturu, mas.a_ogrup1, mas.a_ogrup2, mas.a_ogrup3, mas.a_ogrup4, sube.a_sube_id"
                        SORGU += " FROM "
                        SORGU += " " & KUL.tfrm & "stokfiypro AS mas INNER JOIN"
                        SORGU += " " & KUL.tfrm & "stokfiyprosube AS sube ON mas.a_id = sube.a_pro_id"
                        SORGU += " WHERE "
                        SORGU += "     (mas.a_tur = N'Alış')"
                        If Not Fil_Sube_Id = 0 Then
                            SORGU += " AND (sube.a_sube_id = " & Fil_Sube_Id & ") "
                        End If
                        SORGU += " AND (mas.a_btarih <= N'" & TTAR.TR2UK(Fil_Isl_Tarih) & "') "
                        SORGU += " AND (mas.a_starih >= N'" & TTAR.TR2UK(Fil_Isl_Tarih) & "') "
                        SORGU += " AND (mas.a_tumcari = 0)"
                        SORGU += " AND (mas.a_tumstok = 0)"
                        SORGU += " AND (mas.a_grup1 = N'" & SQL_Metin(Fil_STB.SKART.S49_a_grup1) & "') "
                        SORGU += " AND (mas.a_grup2 = N'" & SQL_Metin(Fil_STB.SKART.S50_a_grup2) & "') "
                        SORGU += " AND (mas.a_grup3 = N'" & SQL_Metin(Fil_STB.SKART.S51_a_grup3) & "') "
                        SORGU += " AND (mas.a_grup4 = N'" & SQL_Metin(Fil_STB.SKART.S52_a_grup4) & "') "
                        SORGU += " AND (mas.a_grup5 = N'" & SQL_Metin(Fil_STB.SKART.S53_a_grup5) & "') "
                        SORGU += " AND (mas.a_grup6 = N'" & SQL_Metin(Fil_STB.SKART.S54_a_grup6) & "') "
                        SORGU += " AND (mas.a_cgrup = N'" & SQL_Metin(cr.Hesap_Grubu) & "') "
                        SORGU += " AND (mas.a_cturu = N'" & SQL_Metin(cr.Hesap_Turu) & "') "
                        SORGU += " AND (mas.a_ogrup1 = N'" & SQL_Metin(cr.Ozel_Grup1) & "') "
                        SORGU += " AND (mas.a_ogrup2 = N'" & SQL_Metin(cr.Ozel_Grup2) & "') "
                        SORGU += " AND (mas.a_ogrup3 = N'" & SQL_Metin(cr.Ozel_Grup3) & "') "
                        SORGU += " AND (mas.a_ogrup4 = N'" & SQL_Metin(cr.Ozel_Grup4) & "') "
                        SORGU += " AND (mas.a_seviye = " & cr.Musteri_Seviyesi & ") "
                        dt_FIYROTA = bririrex.SQL_TABLO(SORGU, "T", False, False, False)

                        If Not dt_FIYROTA.Rows.Count = 0 Then
                            If bririrex.NULD(dt_FIYROTA, 0, "a_fiyat") Then
                                CARI_FIY = bririrex.NULD(dt_FIYROTA, 0, "a_fiyat")
                            Else
                                CARI_FIY = bririrex.FIYAT_BUL(bririrex.NULN(dt_FIYROTA, 0, "a_fiypol"), Fil_STB.SKART.S01_kod, cr.Cari_Hesap_Kodu, Fil_Isl_Tarih, True, 0, "TL", 0)
                            End If

                            CARI_FIY = bririrex.Fiyat_Vergi(Fil_Tur, CARI_FIY, Fil_STB)

                            RET_Fiyat = CARI_FIY
                            RET_Isk1 = bririrex.NULD(dt_FIYROTA, 0, "a_isk")
                            RET_Isk2 = bririrex.NULD(dt_FIYROTA, 0, "a_isk1")
                            RET_Isk3 = bririrex.NULD(dt_FIYROTA, 0, "a_isk2")
                            RET_Isk4 = bririrex.NULD(dt_FIYROTA, 0, "a_isk3")
                            RET_Isk5 = bririrex.NULD(dt_FIYROTA, 0, "a_isk4")
                            RET_Isk6 = bririrex.NULD(dt_FIYROTA, 0, "a_isk5")
                            RET_Yer_Ad = "PROTOKOL"
                            RET_Yer_Id = bririrex.NULN(dt_FIYROTA, 0, "a_id")
                        Else
                            ' Purchase try five: protocols for all items, matched by customer
                            ' attributes. As on the sales side, a_fiyat is not read for these.
                            SORGU = "SELECT mas.a_id, mas.a_btarih, mas.a_starih, mas.a_tur, mas.a_cari_id, mas.a_stok_id, mas.a_fiypol, "
                            SORGU += " mas.a_fiyat, mas.a_tumcari, mas.a_tumstok,"
                            SORGU += " mas.a_seviye, mas.a_isk, mas.a_isk1, mas.a_isk2, mas.a_isk3, mas.a_isk4, mas.a_isk5, "
                            SORGU += " mas.a_grup1, mas.a_grup2, mas.a_grup3, mas.a_grup4, mas.a_grup5, mas.a_grup6,"
                            SORGU += " mas.a_cgrup, mas.a_cturu, mas.a_ogrup1, mas.a_ogrup2, mas.a_ogrup3, mas.a_ogrup4, sube.a_sube_id"
                            SORGU += " FROM "
                            SORGU += " " & KUL.tfrm & "stokfiypro AS mas INNER JOIN"
                            SORGU += " " & KUL.tfrm & "stokfiyprosube AS sube ON mas.a_id = sube.a_pro_id"
                            SORGU += " WHERE "
                            SORGU += "     (mas.a_tur = N'Alış')"
                            If Not Fil_Sube_Id = 0 Then
                                SORGU += " AND (sube.a_sube_id = " & Fil_Sube_Id & ") "
                            End If
                            SORGU += " AND (mas.a_btarih <= N'" & TTAR.TR2UK(Fil_Isl_Tarih) & "') "
                            SORGU += " AND (mas.a_starih >= N'" & TTAR.TR2UK(Fil_Isl_Tarih) & "') "
                            SORGU += " AND (mas.a_tumcari = 0)"
                            SORGU += " AND (mas.a_tumstok = 1)"
                            SORGU += " AND (mas.a_cgrup = N'" & SQL_Metin(cr.Hesap_Grubu) & "') "
                            SORGU += " AND (mas.a_cturu = N'" & SQL_Metin(cr.Hesap_Turu) & "') "
                            SORGU += " AND (mas.a_ogrup1 = N'" & SQL_Metin(cr.Ozel_Grup1) & "') "
                            SORGU += " AND (mas.a_ogrup2 = N'" & SQL_Metin(cr.Ozel_Grup2) & "') "
                            SORGU += " AND (mas.a_ogrup3 = N'" & SQL_Metin(cr.Ozel_Grup3) & "') "
                            SORGU += " AND (mas.a_ogrup4 = N'" & SQL_Metin(cr.Ozel_Grup4) & "') "
                            SORGU += " AND (mas.a_seviye = " & cr.Musteri_Seviyesi & ") "
                            dt_FIYROTA = bririrex.SQL_TABLO(SORGU, "T", False, False, False)

                            If Not dt_FIYROTA.Rows.Count = 0 Then

                                CARI_FIY = bririrex.FIYAT_BUL(bririrex.NULN(dt_FIYROTA, 0, "a_fiypol"), Fil_STB.SKART.S01_kod, cr.Cari_Hesap_Kodu, Fil_Isl_Tarih, True, 0, "TL", 0)

                                CARI_FIY = bririrex.Fiyat_Vergi(Fil_Tur, CARI_FIY, Fil_STB)

                                RET_Fiyat = CARI_FIY
                                RET_Isk1 = bririrex.NULD(dt_FIYROTA, 0, "a_isk")
                                RET_Isk2 = bririrex.NULD(dt_FIYROTA, 0, "a_isk1")
                                RET_Isk3 = bririrex.NULD(dt_FIYROTA, 0, "a_isk2")
                                RET_Isk4 = bririrex.NULD(dt_FIYROTA, 0, "a_isk3")
                                RET_Isk5 = bririrex.NULD(dt_FIYROTA, 0, "a_isk4")
                                RET_Isk6 = bririrex.NULD(dt_FIYROTA, 0, "a_isk5")
                                RET_Yer_Ad = "PROTOKOL"
                                RET_Yer_Id = bririrex.NULN(dt_FIYROTA, 0, "a_id")
                            Else
                                ' Purchase try six: protocols for all customers, matched by the
                                ' item's six stock groups.
                                SORGU = "SELECT mas.a_id, mas.a_btarih, mas.a_starih, mas.a_tur, mas.a_cari_id, mas.a_stok_id, mas.a_fiypol, "
                                SORGU += " mas.a_fiyat, mas.a_tumcari, mas.a_tumstok,"
                                SORGU += " mas.a_seviye, mas.a_isk, mas.a_isk1, mas.a_isk2, mas.a_isk3, mas.a_isk4, mas.a_isk5, "
                                SORGU += " mas.a_grup1, mas.a_grup2, mas.a_grup3, mas.a_grup4, mas.a_grup5, mas.a_grup6,"
                                SORGU += " mas.a_cgrup, mas.a_cturu, mas.a_ogrup1, mas.a_ogrup2, mas.a_ogrup3, mas.a_ogrup4, sube.a_sube_id"
                                SORGU += " FROM "
                                SORGU += " " & KUL.tfrm & "stokfiypro AS mas INNER JOIN"
                                SORGU += " " & KUL.tfrm & "stokfiyprosube AS sube ON mas.a_id = sube.a_pro_id"
                                SORGU += " WHERE "
                                SORGU += "     (mas.a_tur = N'Alış')"
                                If Not Fil_Sube_Id = 0 Then
                                    SORGU += " AND (sube.a_sube_id = " & Fil_Sube_Id & ") "
                                End If
                                SORGU += " AND (mas.a_btarih <= N'" & TTAR.TR2UK(Fil_Isl_Tarih) & "') "
                                SORGU += " AND (mas.a_starih >= N'" & TTAR.TR2UK(Fil_Isl_Tarih) & "') "
                                SORGU += " AND (mas.a_tumcari = 1)"
                                SORGU += " AND (mas.a_tumstok = 0)"
                                SORGU += " AND (mas.a_grup1 = N'" & SQL_Metin(Fil_STB.SKART.S49_a_grup1) & "') "
                                SORGU += " AND (mas.a_grup2 = N'" & SQL_Metin(Fil_STB.SKART.S50_a_grup2) & "') "
                                SORGU += " AND (mas.a_grup3 = N'" & SQL_Metin(Fil_STB.SKART.S51_a_grup3) & "') "
                                SORGU += " AND (mas.a_grup4 = N'" & SQL_Metin(Fil_STB.SKART.S52_a_grup4) & "') "
                                SORGU += " AND (mas.a_grup5 = N'" & SQL_Metin(Fil_STB.SKART.S53_a_grup5) & "') "
                                SORGU += " AND (mas.a_grup6 = N'" & SQL_Metin(Fil_STB.SKART.S54_a_grup6) & "') "
                                dt_FIYROTA = bririrex.SQL_TABLO(SORGU, "T", False, False, False)
                                If Not dt_FIYROTA.Rows.Count = 0 Then

                                    If bririrex.NULD(dt_FIYROTA, 0, "a_fiyat") Then
                                        CARI_FIY = bririrex.NULD(dt_FIYROTA, 0, "a_fiyat")
                                    Else
                                        CARI_FIY = bririrex.FIYAT_BUL(bririrex.NULN(dt_FIYROTA, 0, "a_fiypol"), Fil_STB.SKART.S01_kod, cr.Cari_Hesap_Kodu, Fil_Isl_Tarih, True, 0, "TL", 0)
                                    End If

                                    CARI_FIY = bririrex.Fiyat_Vergi(Fil_Tur, CARI_FIY, Fil_STB)

                                    RET_Fiyat = CARI_FIY
                                    RET_Isk1 = bririrex.NULD(dt_FIYROTA, 0, "a_isk")
                                    RET_Isk2 = bririrex.NULD(dt_FIYROTA, 0, "a_isk1")
                                    RET_Isk3 = bririrex.NULD(dt_FIYROTA, 0, "a_isk2")
                                    RET_Isk4 = bririrex.NULD(dt_FIYROTA, 0, "a_isk3")
                                    RET_Isk5 = bririrex.NULD(dt_FIYROTA, 0, "a_isk4")
                                    RET_Isk6 = bririrex.NULD(dt_FIYROTA, 0, "a_isk5")
                                    RET_Yer_Ad = "PROTOKOL"
                                    RET_Yer_Id = bririrex.NULN(dt_FIYROTA, 0, "a_id")
                                Else
                                    ' Purchase try seven: any purchase protocol for all customers
                                    ' and all items that is valid on the date, in the branch when
                                    ' one is given.
                                    SORGU = "SELECT mas.a_id, mas.a_btarih, mas.a_starih, mas.a_tur, mas.a_cari_id, mas.a_stok_id, mas.a_fiypol, "
                                    SORGU += " mas.a_fiyat, mas.a_tumcari, mas.a_tumstok,"
                                    SORGU += " mas.a_seviye, mas.a_isk, mas.a_isk1, mas.a_isk2, mas.a_isk3, mas.a_isk4, mas.a_isk5, "
                                    SORGU += " mas.a_grup1, mas.a_grup2, mas.a_grup3, mas.a_grup4, mas.a_grup5, mas.a_grup6,"
                                    SORGU += " mas.a_cgrup, mas.a_cturu, mas.a_ogrup1, mas.a_ogrup2, mas.a_ogrup3, mas.a_ogrup4, sube.a_sube_id"
                                    SORGU += " FROM "
                                    SORGU += " " & KUL.tfrm & "stokfiypro AS mas INNER JOIN"
                                    SORGU += " " & KUL.tfrm & "stokfiyprosube AS sube ON mas.a_id = sube.a_pro_id"
                                    SORGU += " WHERE "
                                    SORGU += "     (mas.a_tur = N'Alış')"
                                    If Not Fil_Sube_Id = 0 Then
                                        SORGU += " AND (sube.a_sube_id = " & Fil_Sube_Id & ") "
                                    End If
                                    SORGU += " AND (mas.a_btarih <= N'" & TTAR.TR2UK(Fil_Isl_Tarih) & "') "
                                    SORGU += " AND (mas.a_starih >= N'" & TTAR.TR2UK(Fil_Isl_Tarih) & "') "
                                    SORGU += " AND (mas.a_tumcari = 1)"
                                    SORGU += " AND (mas.a_tumstok = 1)"
                                    dt_FIYROTA = bririrex.SQL_TABLO(SORGU, "T", False, False, False)
                                    If Not dt_FIYROTA.Rows.Count = 0 Then

                                        CARI_FIY = bririrex.FIYAT_BUL(bririrex.NULN(dt_FIYROTA, 0, "a_fiypol"), Fil_STB.SKART.S01_kod, cr.Cari_Hesap_Kodu, Fil_Isl_Tarih, True, 0, "TL", 0)
                                        CARI_FIY = bririrex.Fiyat_Vergi(Fil_Tur, CARI_FIY, Fil_STB)
                                        RET_Fiyat = CARI_FIY
                                        RET_Isk1 = bririrex.NULD(dt_FIYROTA, 0, "a_isk")
                                        RET_Isk2 = bririrex.NULD(dt_FIYROTA, 0, "a_isk1")
                                        RET_Isk3 = bririrex.NULD(dt_FIYROTA, 0, "a_isk2")
                                        RET_Isk4 = bririrex.NULD(dt_FIYROTA, 0, "a_isk3")
                                        RET_Isk5 = bririrex.NULD(dt_FIYROTA, 0, "a_isk4")
                                        RET_Isk6 = bririrex.NULD(dt_FIYROTA, 0, "a_isk5")
                                        RET_Yer_Ad = "PROTOKOL"
                                        RET_Yer_Id = bririrex.NULN(dt_FIYROTA, 0, "a_id")


                                    Else

                                        ' The given list is tried only after all seven purchase
                                        ' protocol queries have failed, and a hit ends the method
                                        ' at once.
                                        If Not Fil_F_List_Id = 0 Then
                                            SORGU = ""
                                            SORGU = "SELECT  a_fid, a_sid, a_afiyat, a_sfiyat"
                                            SORGU += " FROM " & KUL.tfrm & "flisted"
                                            SORGU += " WHERE (a_fid = " & Fil_F_List_Id & ") AND (a_sid = " & Val(Fil_STB.SKART.S00_id) & ")"
                                            dt_FLISTE_D = bririrex.SQL_TABLO(SORGU, "T", False, False, False)

                                            If Not dt_FLISTE_D.Rows.Count = 0 Then
                                                ' Purchases read a_afiyat from the same list row.
                                                CARI_FIY = bririrex.NULD(dt_FLISTE_D, 0, "a_afiyat")


                                                CARI_FIY = bririrex.Fiyat_Vergi(Fil_Tur, CARI_FIY, Fil_STB)

                                                RET_Fiyat = CARI_FIY
                                                RET_Isk1 = 0.0
                                                RET_Isk2 = 0.0
                                                RET_Isk3 = 0.0
                                                RET_Isk4 = 0.0
                                                RET_Isk5 = 0.0
                                                RET_Isk6 = 0.0
                                                RET_Yer_Ad = "FLISTE"
                                                RET_Yer_Id = bririrex.NULN(dt_FLISTE_D, 0, "a_fid")
                                                Exit Sub

                                            End If

                                            GoTo SONRAKI_ALIS
                                        End If
' Only type 20 has a fixed source on the purchase side, so types 12, 13, 69, 88, 94 and 95 go on
' to the stock-card and customer fallbacks. There is no Exit Sub here; the Else alone keeps the
' other sources from running for type 20.
SONRAKI_ALIS:

                                        ' Type 20 uses policy "13" and stores the customer id in
                                        ' RET_Yer_Id.
                                        If Fil_Tur = 20 Then

                                            CARI_FIY = bririrex.FIYAT_BUL("13", Fil_STB.SKART.S01_kod, cr.Cari_Hesap_Kodu, Fil_Isl_Tarih, True, 0, "TL", 0)


                                            CARI_FIY = bririrex.Fiyat_Vergi(Fil_Tur, CARI_FIY, Fil_STB)

                                            RET_Fiyat = CARI_FIY
                                            RET_Isk1 = 0.0
                                            RET_Isk2 = 0.0
                                            RET_Isk3 = 0.0
                                            RET_Isk4 = 0.0
                                            RET_Isk5 = 0.0
                                            RET_Isk6 = 0.0
                                            RET_Yer_Ad = "Bu Cariden Son NET Alış Fiyatı"
                                            RET_Yer_Id = cr.ID

                                        Else

                                            If Fil_STB.SKART.S16_fliste = "E" Then

                                                ' The purchase list is S17_afliste, priced with "A".
                                                CARI_FIY = bririrex.FIYAT_BUL_Liste(Val(Fil_STB.SKART.S17_afliste), Val(Fil_STB.SKART.S00_id), "A")

                                                CARI_FIY = bririrex.Fiyat_Vergi(Fil_Tur, CARI_FIY, Fil_STB)

                                                RET_Fiyat = CARI_FIY
                                                RET_Isk1 = 0.0
                                                RET_Isk2 = 0.0
                                                RET_Isk3 = 0.0
                                                RET_Isk4 = 0.0
                                                RET_Isk5 = 0.0
                                                RET_Isk6 = 0.0
                                                RET_Yer_Ad = "SK_FLISTE"
                                                ' RET_Yer_Id gets the item id here, whereas the
                                                ' sales counterpart stores S18_sfliste and route
                                                ' step 5 stores S17_afliste.
                                                RET_Yer_Id = Val(Fil_STB.SKART.S00_id)

                                            Else
                                                SORGU = ""
                                                SORGU = "SELECT a_id, a_kod, a_aonk, a_aon, a_sonk, a_son"
                                                SORGU += " FROM " & KUL.tfrm & "cari"
                                                SORGU += " WHERE a_id = " & cr.ID & ""
                                                dt = bririrex.SQL_TABLO(SORGU, "T", False, False, False)


                                                ' When a_aonk is 1, the customer's purchase policy
                                                ' a_aon wins.
                                                If bririrex.NULN(dt, 0, "a_aonk") = 1 Then

                                                    CARI_FIY = bririrex.FIYAT_BUL(bririrex.NULN(dt, 0, "a_aon"), Fil_STB.SKART.S01_kod, cr.Cari_Hesap_Kodu, Fil_Isl_Tarih, True, 0, "TL", 0)

                                                    CARI_FIY = bririrex.Fiyat_Vergi(Fil_Tur, CARI_FIY, Fil_STB)

                                                    RET_Fiyat = CARI_FIY
                                                    RET_Isk1 = 0.0
                                                    RET_Isk2 = 0.0
                                                    RET_Isk3 = 0.0
                                                    RET_Isk4 = 0.0
                                                    RET_Isk5 = 0.0
                                                    RET_Isk6 = 0.0
                                                    RET_Yer_Ad = "CARI"
                                                    RET_Yer_Id = bririrex.NULN(dt, 0, "a_id")

                                                Else
                                                    ' The purchase side has no PRM_SFiyon check, so the
                                                    ' branch's active list is always tried before the
                                                    ' stock card.
                                                    SORGU = "SELECT DET.a_fid, DET.a_sid, DET.a_afiyat, DET.a_sfiyat, MAS.a_subeid"
                                                    SORGU += " FROM "
                                                    SORGU += " " & KUL.tfrm & "flisted AS DET INNER JOIN"
                                                    SORGU += " " & KUL.tfrm & "flistem AS MAS ON DET.a_fid = MAS.a_id"
                                                    ' The item id is read from ST_KART again, while the
                                                    ' rest of this branch reads the item from Fil_STB.
                                                    SORGU += " WHERE (DET.a_sid = " & Val(ST_KART.SKART.S00_id) & ") AND (MAS.a_subeid = " & Fil_Sube_Id & ")"
                                                    SORGU += " AND (MAS.a_aktif = N'E')"
                                                    SORGU += " AND (MAS.a_btarih <= N'" & TTAR.TR2UK(Fil_Isl_Tarih) & " 00:00:00') "
                                                    SORGU += " AND (MAS.a_starih >= N'" & TTAR.TR2UK(Fil_Isl_Tarih) & " 23:59:00') "
                                                    dt_FLISTE_M = bririrex.SQL_TABLO(SORGU, "T", False, False, False)

                                                    ' A list price of 0 counts as missing, and S13_aon
                                                    ' is used instead.
                                                    If Not dt_FLISTE_M.Rows.Count = 0 And Not bririrex.NULD(dt_FLISTE_M, 0, "a_afiyat") = 0 Then

                                                        CARI_FIY = bririrex.NULD(dt_FLISTE_M, 0, "a_afiyat")

                                                        CARI_FIY = bririrex.Fiyat_Vergi(Fil_Tur, CARI_FIY, Fil_STB)

                                                        RET_Fiyat = CARI_FIY
                                                        RET_Isk1 = 0.0
                                                        RET_Isk2 = 0.0
                                                        RET_Isk3 = 0.0
                                                        RET_Isk4 = 0.0
                                                        RET_Isk5 = 0.0
                                                        RET_Isk6 = 0.0
                                                        RET_Yer_Ad = "FLISTE"
                                                        RET_Yer_Id = bririrex.NULN(dt_FLISTE_M, 0, "a_fid")


                                                    Else
                                                        ' S13_aon is the stock card's purchase policy code,
                                                        ' passed to FIYAT_BUL where the sales side passes
                                                        ' S12_son.
                                                        CARI_FIY = bririrex.FIYAT_BUL(Fil_STB.SKART.S13_aon, Fil_STB.SKART.S01_kod, cr.Cari_Hesap_Kodu, Fil_Isl_Tarih, True, 0, "TL", 0)


                                                        CARI_FIY = bririrex.Fiyat_Vergi(Fil_Tur, CARI_FIY, Fil_STB)

                                                        RET_Fiyat = CARI_FIY
                                                        RET_Isk1 = 0.0
                                                        RET_Isk2 = 0.0
                                                        RET_Isk3 = 0.0
                                                        RET_Isk4 = 0.0
                                                        RET_Isk5 = 0.0
                                                        RET_Isk6 = 0.0
                                                        RET_Yer_Ad = "STOK"
                                                        ' RET_Yer_Id receives the S13_aon policy code here,
                                                        ' not the item id that the sales STOK branches
                                                        ' store.
                                                        RET_Yer_Id = Fil_STB.SKART.S13_aon

                                                    End If

                                                End If

                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If

                    End If
                End If
            End If


        End If


        Exit Sub


    End Sub

    ''' <summary>
    ''' Document types 12, 13, 20, 69, 88, 94 and 95 get a fixed policy price. For any other type, a
    ''' nonzero Fil_F_List_Id decides alone. Otherwise the steps listed in fiyatrota run in a_sira
    ''' order until one leaves a nonzero RET_Fiyat or a step with a_statu 1 ends the search.
    ''' Fil_STB, Fil_Tur, Fil_AL_SAT, Fil_Isl_Tarih and the customer inputs must be set before the
    ''' call.
    ''' </summary>
    Public Sub X_Fiyat_Getir()
        Dim SORGU As String = ""
        Dim dt_FLISTE_M As New DataTable
        Dim CARI_FIY As Double = 0
        ' Holds the given list's row, then route step 4's list row, then the protocol table
        ' returned to step 6.
        Dim dt_FLISTE_D As New DataTable
        ' Holds only the tbl_user row that route step 3 reads for the user's level.
        Dim dt As New DataTable
        ' The route is read on every call, so a change to fiyatrota takes effect on the next
        ' lookup.
        Dim dt_FIYTML As New DataTable
        Dim cr As New XCari.Cari_Kartlar

        ' All results are reset before each lookup, so one instance can be reused. A price that
        ' stays 0 is how a caller sees that no source matched.
        RET_Fiyat = 0.0
        RET_Isk1 = 0.0
        RET_Isk2 = 0.0
        RET_Isk3 = 0.0
        RET_Isk4 = 0.0
        RET_Isk5 = 0.0
        RET_Isk6 = 0.0
        RET_Yer_Ad = ""
        RET_Yer_Id = 0
        RET_Fiyat_Isk = 0.0
        RET_DovizID = 0
        ' The rate starts at 1, not 0. A caller that divides by RET_DovizKur then gets the price
        ' unchanged when no step sets a currency.
        RET_DovizKur = 1.0
        RET_DovizFiyat = 0.0


        ' The id wins over the code. When both are empty, no record is loaded, and every cr value
        ' used below is whatever the Cari_Kartlar constructor left.
        If Not Fil_Cari_Id = 0 Then
            cr.Kayit_Bul_ID(Fil_Cari_Id)
        ElseIf Not Fil_Cari_Kod = "" Then
            cr.Kayit_Bul_KOD(Fil_Cari_Kod)
        End If

        ' These document types take a fixed source and bypass Fil_AL_SAT, Fil_F_List_Id and the
        ' route.
        Select Case Fil_Tur
            Case 13, 95, 88
                ' FIYAT_BUL receives the policy code as text: "12" for types 13, 95, 88, 12 and
                ' 94, and "13" for types 20 and 69.
                CARI_FIY = bririrex.FIYAT_BUL("12", Fil_STB.SKART.S01_kod, cr.Cari_Hesap_Kodu, Fil_Isl_Tarih, True, 0, "TL", 0)
                CARI_FIY = bririrex.Fiyat_Vergi(Fil_Tur, CARI_FIY, Fil_STB)

                RET_Fiyat = CARI_FIY
                ' No discount applies here, so the discounted price and the currency price both
                ' equal the price, in local currency at rate 1.
                RET_Fiyat_Isk = CARI_FIY
                RET_DovizFiyat = CARI_FIY
                RET_DovizKur = 1
                RET_Isk1 = 0
                RET_Isk2 = 0
                RET_Isk3 = 0
                RET_Isk4 = 0
                RET_Isk5 = 0
                RET_Isk6 = 0
                RET_Yer_Ad = "Son Satış Net Fiyat"
                RET_Yer_Id = Fil_STB.SKART.S00_id
                ' A currency id of 0 paired with rate 1 marks local currency, the same pair the
                ' reset at the top sets.
                RET_DovizID = 0

            Case 12, 94
                CARI_FIY = bririrex.FIYAT_BUL("12", Fil_STB.SKART.S01_kod, cr.Cari_Hesap_Kodu, Fil_Isl_Tarih, True, 0, "TL", 0)
                ' Adds S08_sakdvor percent before Fiyat_Vergi runs. For example, 100 and 18 give
                ' 100 + 100 / 100 * 18 = 118.
                CARI_FIY = CARI_FIY + (CARI_FIY / 100 * Fil_STB.SKART.S08_sakdvor)
                CARI_FIY = bririrex.Fiyat_Vergi(Fil_Tur, CARI_FIY, Fil_STB)

                RET_Fiyat = CARI_FIY
                RET_Fiyat_Isk = CARI_FIY
                RET_DovizFiyat = CARI_FIY
                RET_DovizKur = 1
                RET_Isk1 = 0
                RET_Isk2 = 0
                RET_Isk3 = 0
                RET_Isk4 = 0
                RET_Isk5 = 0
                RET_Isk6 = 0
                RET_Yer_Ad = "Son Satış Net Fiyat"
                RET_Yer_Id = Fil_STB.SKART.S00_id
                RET_DovizID = 0

            Case 20, 69
                CARI_FIY = bririrex.FIYAT_BUL("13", Fil_STB.SKART.S01_kod, cr.Cari_Hesap_Kodu, Fil_Isl_Tarih, True, 0, "TL", 0)
                CARI_FIY = bririrex.Fiyat_Vergi(Fil_Tur, CARI_FIY, Fil_STB)
                RET_Fiyat = CARI_FIY
                RET_Fiyat_Isk = CARI_FIY
                RET_DovizFiyat = CARI_FIY
                RET_DovizKur = 1
                RET_Isk1 = 0.0
                RET_Isk2 = 0.0
                RET_Isk3 = 0.0
                RET_Isk4 = 0.0
                RET_Isk5 = 0.0
                RET_Isk6 = 0.0
                RET_Yer_Ad = "Bu Cariden Son NET Alış Fiyatı"
                ' RET_Yer_Id here is the customer id, not the item id as in the two cases above.
                RET_Yer_Id = cr.ID
                ' After any fixed case, control leaves the Select and reaches the final Exit Sub,
                ' so the route never runs for these types.
                RET_DovizID = 0


            ' Any other type, including 0, goes to the given list or to the fiyatrota route.
            Case Else

                ' A nonzero Fil_F_List_Id ties the price to that list, and the route below is
                ' never consulted. This holds even when the item is not on the list or its price
                ' there is 0.
                If Not Fil_F_List_Id = 0 Then
                    ' a_sdoviz and a_adoviz are selected here because this path converts the list
                    ' price by the currency stored on the list row.
                    SORGU = "SELECT DET.a_fid, DET.a_sid, DET.a_afiyat, DET.a_sfiyat, DET.a_sdoviz, DET.a_adoviz, MAS.a_subeid"
                    SORGU += " FROM "
                    SORGU += " " & KUL.tfrm & "flisted AS DET INNER JOIN"
                    SORGU += " " & KUL.tfrm & "flistem AS MAS ON DET.a_fid = MAS.a_id"
                    ' The item id is read from ST_KART, not from Fil_STB. The query has no branch,
                    ' date or a_aktif filter, so the given list is used whatever its validity
                    ' window.
                    SORGU += " WHERE (DET.a_sid = " & Val(ST_KART.SKART.S00_id) & ")"
                    SORGU += " AND (a_fid = " & Fil_F_List_Id & ")"
                    dt_FLISTE_D = bririrex.SQL_TABLO(SORGU, "T", False, False, False)

                    ' Both side blocks read the same list row, so one row can yield a sales price
                    ' but no purchase price, or the reverse, when one of its prices is 0.
                    If Fil_AL_SAT = "SAT" Then
                        ' And evaluates both sides, so NULD also runs when the table has no rows.
                        ' A list price of 0 is treated the same as a missing row.
                        If Not dt_FLISTE_D.Rows.Count = 0 And Not bririrex.NULD(dt_FLISTE_D, 0, "a_sfiyat") = 0 Then

                            ' The list price is in the row's currency a_sdoviz. It is turned into
                            ' local money with that currency's rate for bririrex.TTAR.b; for
                            ' example, 10 at a rate of 30 gives 300. A rate of 0 makes the price 0
                            ' here, because the reset to 1 below only guards the later division.
                            CARI_FIY = bririrex.NULD(dt_FLISTE_D, 0, "a_sfiyat") * bririrex.doviz_kuru(bririrex.NULN(dt_FLISTE_D, 0, "a_sdoviz"), bririrex.TTAR.b)
                            CARI_FIY = bririrex.Fiyat_Vergi(Fil_Tur, CARI_FIY, Fil_STB)
                            RET_Fiyat = CARI_FIY
                            RET_Fiyat_Isk = CARI_FIY
                            RET_DovizKur = bririrex.doviz_kuru(bririrex.NULN(dt_FLISTE_D, 0, "a_sdoviz"), bririrex.TTAR.b)
                            If RET_DovizKur = 0 Then
                                RET_DovizKur = 1
                            End If

                            ' RET_DovizFiyat is worked back from the local price after
                            ' Fiyat_Vergi, so it is the adjusted price in the list currency. For
                            ' example, 300 / 30 = 10 when Fiyat_Vergi changes nothing.
                            RET_DovizFiyat = CARI_FIY / RET_DovizKur

                            RET_Isk1 = 0.0
                            RET_Isk2 = 0.0
                            RET_Isk3 = 0.0
                            RET_Isk4 = 0.0
                            RET_Isk5 = 0.0
                            RET_Isk6 = 0.0
                            RET_Yer_Ad = "FLISTE"
                            RET_Yer_Id = bririrex.NULN(dt_FLISTE_D, 0, "a_fid")
                            ' RET_DovizID keeps the list row's currency even when its rate came
                            ' back 0 and was replaced by 1.
                            RET_DovizID = bririrex.NULN(dt_FLISTE_D, 0, "a_sdoviz")
                        End If
                    End If


                    ' A Fil_AL_SAT other than "SAT" or "AL" runs neither block, so the method
                    ' returns the reset values with price 0.
                    If Fil_AL_SAT = "AL" Then
                        If Not dt_FLISTE_D.Rows.Count = 0 And Not bririrex.NULD(dt_FLISTE_D, 0, "a_afiyat") = 0 Then

                            ' Purchases use a_afiyat with its own currency a_adoviz, so the two
                            ' prices of one list row can be in different currencies.
                            CARI_FIY = bririrex.NULD(dt_FLISTE_D, 0, "a_afiyat") * bririrex.doviz_kuru(bririrex.NULN(dt_FLISTE_D, 0, "a_adoviz"), bririrex.TTAR.b)
                            CARI_FIY = bririrex.Fiyat_Vergi(Fil_Tur, CARI_FIY, Fil_STB)
                            RET_Fiyat = CARI_FIY
                            RET_Fiyat_Isk = CARI_FIY
                            RET_DovizKur = bririrex.doviz_kuru(bririrex.NULN(dt_FLISTE_D, 0, "a_adoviz"), bririrex.TTAR.b)
                            If RET_DovizKur = 0 Then
                                RET_DovizKur = 1
                            End If
                            RET_DovizFiyat = CARI_FIY / RET_DovizKur

                            RET_Isk1 = 0.0
                            RET_Isk2 = 0.0
                            RET_Isk3 = 0.0
                            RET_Isk4 = 0.0
                            RET_Isk5 = 0.0
                            RET_Isk6 = 0.0
                            RET_Yer_Ad = "FLISTE"
                            RET_Yer_Id = bririrex.NULN(dt_FLISTE_D, 0, "a_fid")
                            RET_DovizID = bririrex.NULN(dt_FLISTE_D, 0, "a_adoviz")
                        End If
                    End If

                    ' The route is skipped whether or not the list produced a price.
                    Exit Sub

                End If
                SORGU = ""
                ' The loop reads only a_id, to choose the step, and a_statu, to decide whether to
                ' stop.
                SORGU = "SELECT     a_id, a_adi, a_statu, a_sira"
                SORGU += " FROM  " & KUL.tfrm & "fiyatrota"
                ' Rows with the same a_sira come back in whatever order the server chooses, which
                ' then sets their running order.
                SORGU += " ORDER BY a_sira"
                dt_FIYTML = bririrex.SQL_TABLO(SORGU, "T", False, False, False)

                ' The route is read from fiyatrota ordered by a_sira, one row per step. An empty
                ' table runs no step, and the lookup returns the reset values: price 0 and rate 1.
                For i = 0 To dt_FIYTML.Rows.Count - 1

                    ' Only ids 1 to 6 run any code. A row with another id does nothing, but its
                    ' a_statu is still checked below.
                    Select Case bririrex.NULN(dt_FIYTML, i, "a_id")
                        ' Step 1 does nothing for a customer whose flag for the current side is
                        ' not 1. With no customer loaded, the outcome depends on the flag values
                        ' the constructor left.
                        Case 1

                            If Fil_AL_SAT = "AL" Then
                                ' Step 1 uses the customer's default purchase policy only when its
                                ' flag is 1. Otherwise RET_Fiyat stays as it was and the route
                                ' moves on.
                                If cr.Fiyat_Ondegeri_Alis_Kullanirmi = 1 Then

                                    ' The customer's policy code picks the price inside FIYAT_BUL,
                                    ' and it also picks the discount source and currency in the
                                    ' Select below.
                                    CARI_FIY = bririrex.FIYAT_BUL(cr.Fiyat_Ondegeri_Alis, Fil_STB.SKART.S01_kod, cr.Cari_Hesap_Kodu, Fil_Isl_Tarih, True, 0, "TL", 0)
                                    CARI_FIY = bririrex.Fiyat_Vergi(Fil_Tur, CARI_FIY, Fil_STB)
                                    RET_Fiyat = CARI_FIY
                                    RET_Isk1 = 0
                                    RET_Isk2 = 0
                                    RET_Isk3 = 0
                                    RET_Isk4 = 0
                                    RET_Isk5 = 0
                                    RET_Isk6 = 0
                                    RET_Yer_Ad = "CARI"
                                    RET_Yer_Id = cr.ID

                                    ' Keep this Select in line with the ones in steps 2, 3 and 6,
                                    ' so that each policy code maps to the same discount source
                                    ' and currency everywhere.
                                    Select Case cr.Fiyat_Ondegeri_Alis

                                        ' For policies 0, 8, 1 and 9, the discount is the
                                        ' customer's own Iskonto_Orani.
                                        Case 0, 8
                                            RET_Isk1 = cr.Iskonto_Orani
                                            ' Codes 0 and 8 take the item's S06_01_sfdovid
                                            ' currency, while codes 1 and 9 take S05_01_afdovid.
                                            RET_DovizID = Fil_STB.SKART.S06_01_sfdovid
                                            ' doviz_kuru gets the currency id and bririrex.TTAR.b.
                                            ' A result of 0 is replaced by 1 after the Select,
                                            ' before the division.
                                            RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.S06_01_sfdovid, bririrex.TTAR.b)

                                        Case 1, 9
                                            RET_Isk1 = cr.Iskonto_Orani
                                            RET_DovizID = Fil_STB.SKART.S05_01_afdovid
                                            RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.S05_01_afdovid, bririrex.TTAR.b)

                                        ' Codes 16 to 21 select slots 1 to 6 of the item's
                                        ' F30_ofiyisk discounts and F31_ofkurid currencies.
                                        Case 16
                                            RET_Isk1 = Fil_STB.SKART.F30_ofiyisk1
                                            RET_DovizID = Fil_STB.SKART.F31_ofkurid1
                                            RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.F31_ofkurid1, bririrex.TTAR.b)

                                        Case 17
                                            RET_Isk1 = Fil_STB.SKART.F30_ofiyisk2
                                            RET_DovizID = Fil_STB.SKART.F31_ofkurid2
                                            RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.F31_ofkurid2, bririrex.TTAR.b)

                                        Case 18
                                            RET_Isk1 = Fil_STB.SKART.F30_ofiyisk3
                                            RET_DovizID = Fil_STB.SKART.F31_ofkurid3
                                            RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.F31_ofkurid3, bririrex.TTAR.b)

                                        Case 19
                                            RET_Isk1 = Fil_STB.SKART.F30_ofiyisk4
                                            RET_DovizID = Fil_STB.SKART.F31_ofkurid4
                                            RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.F31_ofkurid4, bririrex.TTAR.b)

                                        Case 20
                                            RET_Isk1 = Fil_STB.SKART.F30_ofiyisk5
                                            RET_DovizID = Fil_STB.SKART.F31_ofkurid5
                                            RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.F31_ofkurid5, bririrex.TTAR.b)

                                        Case 21
                                            RET_Isk1 = Fil_STB.SKART.F30_ofiyisk6
                                            RET_DovizID = Fil_STB.SKART.F31_ofkurid6
                                            RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.F31_ofkurid6, bririrex.TTAR.b)


                                        ' Codes 28 to 32 carry no discount and use the
                                        ' S06_01_sfdovid currency.
                                        Case 28, 29, 30, 31, 32
                                            RET_Isk1 = 0
                                            RET_DovizID = Fil_STB.SKART.S06_01_sfdovid
                                            RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.S06_01_sfdovid, bririrex.TTAR.b)

                                        ' Any other code is priced in local currency at rate 1 but
                                        ' still gets the customer discount.
                                        Case Else

                                            RET_Isk1 = cr.Iskonto_Orani
                                            RET_DovizKur = 1
                                            RET_DovizID = 0

                                    End Select

                                    ' Only RET_Isk1 is applied here, since RET_Isk2 to RET_Isk6
                                    ' are 0 in this step. For example, 200 with 10 gives 200 - 200
                                    ' * 10 / 100 = 180.
                                    RET_Fiyat_Isk = CARI_FIY - (CARI_FIY * RET_Isk1 / 100)

                                    ' A rate of 0 would make the Double division below give
                                    ' Infinity rather than throw, so 1 is used in its place.
                                    If RET_DovizKur = 0 Then
                                        RET_DovizKur = 1
                                    End If
                                    ' CARI_FIY is already in local currency at this point.
                                    ' Dividing it by the rate gives the price in the chosen
                                    ' currency; for example, 300 / 30 = 10.
                                    RET_DovizFiyat = CARI_FIY / RET_DovizKur
                                End If
                            End If


                            ' Fil_AL_SAT can equal only one of the two texts, so at most one of
                            ' these side blocks runs in step 1.
                            If Fil_AL_SAT = "SAT" Then

                                ' Same rules as the purchase block above, but read from
                                ' Fiyat_Ondegeri_Satis and its flag.
                                If cr.Fiyat_Ondegeri_Satis_Kullanirmi = 1 Then
                                    CARI_FIY = bririrex.FIYAT_BUL(cr.Fiyat_Ondegeri_Satis, Fil_STB.SKART.S01_kod, cr.Cari_Hesap_Kodu, Fil_Isl_Tarih, True, 0, "TL", 0)
                                    CARI_FIY = bririrex.Fiyat_Vergi(Fil_Tur, CARI_FIY, Fil_STB)
                                    RET_Fiyat = CARI_FIY
                                    RET_Isk1 = 0
                                    RET_Isk2 = 0
                                    RET_Isk3 = 0
                                    RET_Isk4 = 0
                                    RET_Isk5 = 0
                                    RET_Isk6 = 0
                                    RET_Yer_Ad = "CARI"
                                    RET_Yer_Id = cr.ID

                                    Select Case cr.Fiyat_Ondegeri_Satis

                                        Case 0, 8
                                            RET_Isk1 = cr.Iskonto_Orani
                                            RET_DovizID = Fil_STB.SKART.S06_01_sfdovid
                                            RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.S06_01_sfdovid, bririrex.TTAR.b)

                                        Case 1, 9
                                            RET_Isk1 = cr.Iskonto_Orani
                                            RET_DovizID = Fil_STB.SKART.S05_01_afdovid
                                            RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.S05_01_afdovid, bririrex.TTAR.b)

                                        Case 16
                                            RET_Isk1 = Fil_STB.SKART.F30_ofiyisk1
                                            RET_DovizID = Fil_STB.SKART.F31_ofkurid1
                                            RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.F31_ofkurid1, bririrex.TTAR.b)

                                        Case 17
                                            RET_Isk1 = Fil_STB.SKART.F30_ofiyisk2
                                            RET_DovizID = Fil_STB.SKART.F31_ofkurid2
                                            RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.F31_ofkurid2, bririrex.TTAR.b)

                                        Case 18
                                            RET_Isk1 = Fil_STB.SKART.F30_ofiyisk3
                                            RET_DovizID = Fil_STB.SKART.F31_ofkurid3
                                            RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.F31_ofkurid3, bririrex.TTAR.b)

                                        Case 19
                                            RET_Isk1 = Fil_STB.SKART.F30_ofiyisk4
                                            RET_DovizID = Fil_STB.SKART.F31_ofkurid4
                                            RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.F31_ofkurid4, bririrex.TTAR.b)

                                        Case 20
                                            RET_Isk1 = Fil_STB.SKART.F30_ofiyisk5
                                            RET_DovizID = Fil_STB.SKART.F31_ofkurid5
                                            RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.F31_ofkurid5, bririrex.TTAR.b)

                                        Case 21
                                            RET_Isk1 = Fil_STB.SKART.F30_ofiyisk6
                                            RET_DovizID = Fil_STB.SKART.F31_ofkurid6
                                            RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.F31_ofkurid6, bririrex.TTAR.b)


                                        Case 28, 29, 30, 31, 32
                                            RET_Isk1 = 0
                                            RET_DovizID = Fil_STB.SKART.S06_01_sfdovid
                                            RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.S06_01_sfdovid, bririrex.TTAR.b)

                                        Case Else
                                            RET_Isk1 = cr.Iskonto_Orani
                                            RET_DovizKur = 1
                                            RET_DovizID = 0

                                    End Select

                                    RET_Fiyat_Isk = CARI_FIY - (CARI_FIY * RET_Isk1 / 100)
                                    If RET_DovizKur = 0 Then
                                        RET_DovizKur = 1
                                    End If
                                    RET_DovizFiyat = CARI_FIY / RET_DovizKur
                                End If
                            End If


                            ' Exit Select leaves only the Select. The found-price and a_statu
                            ' checks after it still run.
                            Exit Select


                        Case 2

                            ' Sfiy holds the S99_Nerede_Buldun text for whichever side runs.
                            Dim Sfiy As String

                            If Fil_AL_SAT = "SAT" Then
                                ' S99_Nerede_Buldun holds one of "a_1brmbar", "a_2brmbar" or
                                ' "a_lotadi", and it selects which unit price below is used; any
                                ' other value uses the policy in S12_son. The prices are read from
                                ' bririrex.ST_KART, while the currency ids come from Fil_STB.
                                Sfiy = bririrex.ST_KART.SKART.S99_Nerede_Buldun
                                ' The comparison is exact, so the stored text must equal one of
                                ' the three names with no extra spaces or different letter case.
                                If Sfiy = "a_1brmbar" Then
                                    ' A unit price of 0 counts as unset and falls back to the
                                    ' S12_son policy in local currency.
                                    If Not bririrex.ST_KART.SKART.S27_a_1brmfiy = 0 Then
                                        RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.S28_a_1brmkurid, bririrex.TTAR.b)
                                        If RET_DovizKur = 0 Then
                                            RET_DovizKur = 1
                                        End If
                                        ' Converts the unit price to local money and divides it by
                                        ' S98_Carpan. For example, 10 at a rate of 30 with
                                        ' S98_Carpan 12 gives 10 * 30 / 12 = 25. An S98_Carpan of
                                        ' 0 gives an infinite price, because Double division does
                                        ' not throw.
                                        CARI_FIY = bririrex.ST_KART.SKART.S27_a_1brmfiy * RET_DovizKur / bririrex.ST_KART.SKART.S98_Carpan
                                        RET_DovizID = Fil_STB.SKART.S28_a_1brmkurid
                                    Else
                                        ' The S12_son fallback is taken as local money, so the
                                        ' currency id becomes 0 and the rate 1.
                                        CARI_FIY = bririrex.FIYAT_BUL(Fil_STB.SKART.S12_son, Fil_STB.SKART.S01_kod, cr.Cari_Hesap_Kodu, Fil_Isl_Tarih, True, 0, "TL", 0)
                                        RET_DovizID = 0
                                        RET_DovizKur = 1
                                    End If
                                ElseIf Sfiy = "a_2brmbar" Then
                                    ' The second unit price has its own currency id,
                                    ' S33_a_2brmkurid, used for its conversion rate.
                                    If Not bririrex.ST_KART.SKART.S32_a_2brmfiy = 0 Then

                                        RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.S33_a_2brmkurid, bririrex.TTAR.b)
                                        If RET_DovizKur = 0 Then
                                            RET_DovizKur = 1
                                        End If
                                        CARI_FIY = bririrex.ST_KART.SKART.S32_a_2brmfiy * RET_DovizKur / bririrex.ST_KART.SKART.S98_Carpan
                                        RET_DovizID = Fil_STB.SKART.S33_a_2brmkurid
                                    Else
                                        CARI_FIY = bririrex.FIYAT_BUL(Fil_STB.SKART.S12_son, Fil_STB.SKART.S01_kod, cr.Cari_Hesap_Kodu, Fil_Isl_Tarih, True, 0, "TL", 0)
                                        RET_DovizID = 0
                                        RET_DovizKur = 1
                                    End If
                                ElseIf Sfiy = "a_lotadi" Then
                                    If Not bririrex.ST_KART.SKART.S47_a_EK_brmfiy = 0 Then
                                        ' This price is taken as local money, with no rate
                                        ' applied, before the S98_Carpan division.
                                        CARI_FIY = bririrex.ST_KART.SKART.S47_a_EK_brmfiy / bririrex.ST_KART.SKART.S98_Carpan
                                        RET_DovizID = 0
                                        RET_DovizKur = 1
                                    Else
                                        CARI_FIY = bririrex.FIYAT_BUL(Fil_STB.SKART.S12_son, Fil_STB.SKART.S01_kod, cr.Cari_Hesap_Kodu, Fil_Isl_Tarih, True, 0, "TL", 0)
                                        RET_DovizID = 0
                                        RET_DovizKur = 1
                                    End If
                                Else
                                    ' Any other S99_Nerede_Buldun text, an empty one included,
                                    ' prices the item through the S12_son policy.
                                    CARI_FIY = bririrex.FIYAT_BUL(Fil_STB.SKART.S12_son, Fil_STB.SKART.S01_kod, cr.Cari_Hesap_Kodu, Fil_Isl_Tarih, True, 0, "TL", 0)
                                    RET_DovizID = 0
                                    RET_DovizKur = 1
                                End If
                            End If


                            If Fil_AL_SAT = "AL" Then
                                Sfiy = bririrex.ST_KART.SKART.S99_Nerede_Buldun
                                If Sfiy = "a_1brmbar" Then
                                    If Not bririrex.ST_KART.SKART.S27_a_1brmfiy = 0 Then
                                        RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.S28_a_1brmkurid, bririrex.TTAR.b)
                                        If RET_DovizKur = 0 Then
                                            RET_DovizKur = 1
                                        End If
                                        CARI_FIY = bririrex.ST_KART.SKART.S27_a_1brmfiy * RET_DovizKur / bririrex.ST_KART.SKART.S98_Carpan
                                        RET_DovizID = Fil_STB.SKART.S28_a_1brmkurid
                                    Else
                                        ' Purchases fall back to the S13_aon policy where sales
                                        ' use S12_son.
                                        CARI_FIY = bririrex.FIYAT_BUL(Fil_STB.SKART.S13_aon, Fil_STB.SKART.S01_kod, cr.Cari_Hesap_Kodu, Fil_Isl_Tarih, True, 0, "TL", 0)
                                        RET_DovizID = 0
                                        RET_DovizKur = 1
                                    End If
                                ElseIf Sfiy = "a_2brmbar" Then
                                    If Not bririrex.ST_KART.SKART.S32_a_2brmfiy = 0 Then

                                        RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.S33_a_2brmkurid, bririrex.TTAR.b)
                                        If RET_DovizKur = 0 Then
                                            RET_DovizKur = 1
                                        End If
                                        CARI_FIY = bririrex.ST_KART.SKART.S32_a_2brmfiy * RET_DovizKur / bririrex.ST_KART.SKART.S98_Carpan
                                        RET_DovizID = Fil_STB.SKART.S33_a_2brmkurid
                                    Else
                                        CARI_FIY = bririrex.FIYAT_BUL(Fil_STB.SKART.S13_aon, Fil_STB.SKART.S01_kod, cr.Cari_Hesap_Kodu, Fil_Isl_Tarih, True, 0, "TL", 0)
                                        RET_DovizID = 0
                                        RET_DovizKur = 1
                                    End If
                                ElseIf Sfiy = "a_lotadi" Then
                                    If Not bririrex.ST_KART.SKART.S47_a_EK_brmfiy = 0 Then
                                        CARI_FIY = bririrex.ST_KART.SKART.S47_a_EK_brmfiy / bririrex.ST_KART.SKART.S98_Carpan
                                        RET_DovizID = 0
                                        RET_DovizKur = 1
                                    Else
                                        CARI_FIY = bririrex.FIYAT_BUL(Fil_STB.SKART.S13_aon, Fil_STB.SKART.S01_kod, cr.Cari_Hesap_Kodu, Fil_Isl_Tarih, True, 0, "TL", 0)
                                        RET_DovizID = 0
                                        RET_DovizKur = 1
                                    End If
                                Else
                                    CARI_FIY = bririrex.FIYAT_BUL(Fil_STB.SKART.S13_aon, Fil_STB.SKART.S01_kod, cr.Cari_Hesap_Kodu, Fil_Isl_Tarih, True, 0, "TL", 0)
                                    RET_DovizID = 0
                                    RET_DovizKur = 1
                                End If
                            End If

                            ' Fiyat_Vergi runs after the currency conversion and the S98_Carpan
                            ' division.
                            CARI_FIY = bririrex.Fiyat_Vergi(Fil_Tur, CARI_FIY, Fil_STB)
                            ' Unlike steps 1 and 5, step 2 has no guard around these writes, so it
                            ' always replaces RET_Fiyat and sets RET_Yer_Ad to STOK.
                            RET_Fiyat = CARI_FIY
                            RET_Isk1 = 0
                            RET_Isk2 = 0
                            RET_Isk3 = 0
                            RET_Isk4 = 0
                            RET_Isk5 = 0
                            RET_Isk6 = 0
                            RET_Yer_Ad = "STOK"
                            RET_Yer_Id = Fil_STB.SKART.S00_id


                            ' Every branch of this Select assigns RET_DovizID and RET_DovizKur.
                            ' The currency picked in the unit-barcode branches above is therefore
                            ' replaced by the one tied to S12_son, and only CARI_FIY carries over
                            ' from those branches.
                            If Fil_AL_SAT = "SAT" Then
                                Select Case Fil_STB.SKART.S12_son

                                    Case 0, 8
                                        ' Sales take S10_sisk as the discount for policies 0, 1,
                                        ' 8, 9 and any code not listed.
                                        RET_Isk1 = Fil_STB.SKART.S10_sisk
                                        RET_DovizID = Fil_STB.SKART.S06_01_sfdovid
                                        RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.S06_01_sfdovid, bririrex.TTAR.b)

                                    Case 1, 9
                                        RET_Isk1 = Fil_STB.SKART.S10_sisk
                                        RET_DovizID = Fil_STB.SKART.S05_01_afdovid
                                        RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.S05_01_afdovid, bririrex.TTAR.b)

                                    Case 16
                                        RET_Isk1 = Fil_STB.SKART.F30_ofiyisk1
                                        RET_DovizID = Fil_STB.SKART.F31_ofkurid1
                                        RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.F31_ofkurid1, bririrex.TTAR.b)

                                    Case 17
                                        RET_Isk1 = Fil_STB.SKART.F30_ofiyisk2
                                        RET_DovizID = Fil_STB.SKART.F31_ofkurid2
                                        RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.F31_ofkurid2, bririrex.TTAR.b)

                                    Case 18
                                        RET_Isk1 = Fil_STB.SKART.F30_ofiyisk3
                                        RET_DovizID = Fil_STB.SKART.F31_ofkurid3
                                        RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.F31_ofkurid3, bririrex.TTAR.b)

                                    Case 19
                                        RET_Isk1 = Fil_STB.SKART.F30_ofiyisk4
                                        RET_DovizID = Fil_STB.SKART.F31_ofkurid4
                                        RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.F31_ofkurid4, bririrex.TTAR.b)

                                    Case 20
                                        RET_Isk1 = Fil_STB.SKART.F30_ofiyisk5
                                        RET_DovizID = Fil_STB.SKART.F31_ofkurid5
                                        RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.F31_ofkurid5, bririrex.TTAR.b)

                                    Case 21
                                        RET_Isk1 = Fil_STB.SKART.F30_ofiyisk6
                                        RET_DovizID = Fil_STB.SKART.F31_ofkurid6
                                        RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.F31_ofkurid6, bririrex.TTAR.b)

                                    Case 28, 29, 30, 31, 32
                                        RET_Isk1 = 0
                                        RET_DovizID = Fil_STB.SKART.S06_01_sfdovid
                                        RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.S06_01_sfdovid, bririrex.TTAR.b)

                                    Case Else
                                        RET_Isk1 = Fil_STB.SKART.S10_sisk
                                        RET_DovizID = 0
                                        RET_DovizKur = 1


                                End Select
                            End If

                            ' The purchase side works the same way. The currency tied to S13_aon
                            ' replaces the one set in the barcode branches, and S09_aisk takes the
                            ' place that S10_sisk has for sales.
                            If Fil_AL_SAT = "AL" Then
                                Select Case Fil_STB.SKART.S13_aon

                                    Case 0, 8
                                        ' Purchases take S09_aisk as the discount for policies 0,
                                        ' 1, 8, 9 and any code not listed.
                                        RET_Isk1 = Fil_STB.SKART.S09_aisk
                                        RET_DovizID = Fil_STB.SKART.S06_01_sfdovid
                                        RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.S06_01_sfdovid, bririrex.TTAR.b)


                                    Case 1, 9
                                        RET_Isk1 = Fil_STB.SKART.S09_aisk
                                        RET_DovizID = Fil_STB.SKART.S05_01_afdovid
                                        RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.S05_01_afdovid, bririrex.TTAR.b)


                                    Case 16
                                        RET_Isk1 = Fil_STB.SKART.F30_ofiyisk1
                                        RET_DovizID = Fil_STB.SKART.F31_ofkurid1
                                        RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.F31_ofkurid1, bririrex.TTAR.b)

                                    Case 17
                                        RET_Isk1 = Fil_STB.SKART.F30_ofiyisk2
                                        RET_DovizID = Fil_STB.SKART.F31_ofkurid2
                                        RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.F31_ofkurid2, bririrex.TTAR.b)

                                    Case 18
                                        RET_Isk1 = Fil_STB.SKART.F30_ofiyisk3
                                        RET_DovizID = Fil_STB.SKART.F31_ofkurid3
                                        RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.F31_ofkurid3, bririrex.TTAR.b)

                                    Case 19
                                        RET_Isk1 = Fil_STB.SKART.F30_ofiyisk4
                                        RET_DovizID = Fil_STB.SKART.F31_ofkurid4
                                        RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.F31_ofkurid4, bririrex.TTAR.b)

                                    Case 20
                                        RET_Isk1 = Fil_STB.SKART.F30_ofiyisk5
                                        RET_DovizID = Fil_STB.SKART.F31_ofkurid5
                                        RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.F31_ofkurid5, bririrex.TTAR.b)

                                    Case 21
                                        RET_Isk1 = Fil_STB.SKART.F30_ofiyisk6
                                        RET_DovizID = Fil_STB.SKART.F31_ofkurid6
                                        RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.F31_ofkurid6, bririrex.TTAR.b)

                                    Case 28, 29, 30, 31, 32
                                        RET_Isk1 = 0
                                        RET_DovizID = Fil_STB.SKART.S06_01_sfdovid
                                        RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.S06_01_sfdovid, bririrex.TTAR.b)

                                    Case Else
                                        RET_Isk1 = Fil_STB.SKART.S09_aisk
                                        RET_DovizID = 0
                                        RET_DovizKur = 1

                                End Select
                            End If


                            ' A step-2 price of 0 still leaves these fields set, and the route
                            ' moves on without clearing them.
                            RET_Fiyat_Isk = CARI_FIY - (CARI_FIY * RET_Isk1 / 100)
                            If RET_DovizKur = 0 Then
                                RET_DovizKur = 1
                            End If
                            ' The rate used here is the one tied to the policy, not the barcode
                            ' currency used for conversion. For example, 10 at a rate of 30 with
                            ' S98_Carpan 12 gives 25; with an unlisted S12_son the rate is 1, so
                            ' RET_DovizFiyat is 25 and RET_DovizID 0.
                            RET_DovizFiyat = CARI_FIY / RET_DovizKur


                            Exit Select

                        Case 3

                            ' Step 3 applies to sales only. For a purchase it does nothing, and
                            ' the route moves on unless this step's a_statu is 1.
                            If Fil_AL_SAT = "SAT" Then

                                ' This Integer Sfiy is separate from the String Sfiy of step 2,
                                ' because each Case block has its own scope.
                                Dim Sfiy As Integer = 0

                                ' With no user given, the level comes from KUL.PRM_SFiyon;
                                ' otherwise it comes from that user's a_sfiyon. The policy code is
                                ' the level minus one, so level 1 selects policy 0.
                                If Fil_Kul_Kod = 0 Then
                                    ' Str puts a leading space before a non-negative number, so
                                    ' FIYAT_BUL receives " 0" for level 1.
                                    CARI_FIY = bririrex.FIYAT_BUL(Str(KUL.PRM_SFiyon - 1), Fil_STB.SKART.S01_kod, cr.Cari_Hesap_Kodu, Fil_Isl_Tarih, True, 0, "TL", 0)
                                    ' Val turns the number into text and back, so Sfiy ends up as
                                    ' PRM_SFiyon - 1. For example, a PRM_SFiyon of 3 gives policy
                                    ' 2, which falls to Case Else: an S10_sisk discount in local
                                    ' currency.
                                    Sfiy = Val(KUL.PRM_SFiyon - 1)
                                Else
                                    ' tbl_user is read through the B_SQL connection and without
                                    ' the KUL.tfrm prefix that the other tables use.
                                    dt = bririrex.SQL_TABLO(bririrex.B_SQL, "SELECT a_sfiyon FROM tbl_user WHERE a_id=" & Fil_Kul_Kod, "T", False)
                                    ' Fil_Kul_Kod is spliced in as a number. When the user row is
                                    ' missing, the level is whatever NULN returns for the empty
                                    ' table, minus one.
                                    CARI_FIY = bririrex.FIYAT_BUL(Str(bririrex.NULN(dt, 0, "a_sfiyon") - 1), Fil_STB.SKART.S01_kod, cr.Cari_Hesap_Kodu, Fil_Isl_Tarih, True, 0, "TL", 0)
                                    Sfiy = bririrex.NULN(dt, 0, "a_sfiyon") - 1
                                End If

                                CARI_FIY = bririrex.Fiyat_Vergi(Fil_Tur, CARI_FIY, Fil_STB)
                                RET_Fiyat = CARI_FIY
                                RET_Isk1 = 0
                                RET_Isk2 = 0
                                RET_Isk3 = 0
                                RET_Isk4 = 0
                                RET_Isk5 = 0
                                RET_Isk6 = 0
                                RET_Yer_Ad = "STOK"
                                RET_Yer_Id = Fil_STB.SKART.S00_id

                                ' Sfiy is the number behind the text passed to FIYAT_BUL above, so
                                ' the discount and currency follow the same policy as the price.
                                Select Case Sfiy

                                    Case 0, 8
                                        RET_Isk1 = Fil_STB.SKART.S10_sisk
                                        RET_DovizID = Fil_STB.SKART.S06_01_sfdovid
                                        RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.S06_01_sfdovid, bririrex.TTAR.b)

                                    Case 1, 9
                                        RET_Isk1 = Fil_STB.SKART.S10_sisk
                                        RET_DovizID = Fil_STB.SKART.S05_01_afdovid
                                        RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.S05_01_afdovid, bririrex.TTAR.b)

                                    Case 16
                                        RET_Isk1 = Fil_STB.SKART.F30_ofiyisk1
                                        RET_DovizID = Fil_STB.SKART.F31_ofkurid1
                                        RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.F31_ofkurid1, bririrex.TTAR.b)

                                    Case 17
                                        RET_Isk1 = Fil_STB.SKART.F30_ofiyisk2
                                        RET_DovizID = Fil_STB.SKART.F31_ofkurid2
                                        RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.F31_ofkurid2, bririrex.TTAR.b)

                                    Case 18
                                        RET_Isk1 = Fil_STB.SKART.F30_ofiyisk3
                                        RET_DovizID = Fil_STB.SKART.F31_ofkurid3
                                        RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.F31_ofkurid3, bririrex.TTAR.b)

                                    Case 19
                                        RET_Isk1 = Fil_STB.SKART.F30_ofiyisk4
                                        RET_DovizID = Fil_STB.SKART.F31_ofkurid4
                                        RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.F31_ofkurid4, bririrex.TTAR.b)

                                    Case 20
                                        RET_Isk1 = Fil_STB.SKART.F30_ofiyisk5
                                        RET_DovizID = Fil_STB.SKART.F31_ofkurid5
                                        RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.F31_ofkurid5, bririrex.TTAR.b)

                                    Case 21
                                        RET_Isk1 = Fil_STB.SKART.F30_ofiyisk6
                                        RET_DovizID = Fil_STB.SKART.F31_ofkurid6
                                        RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.F31_ofkurid6, bririrex.TTAR.b)

                                    Case 28, 29, 30, 31, 32
                                        RET_Isk1 = 0
                                        RET_DovizID = Fil_STB.SKART.S06_01_sfdovid
                                        RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.S06_01_sfdovid, bririrex.TTAR.b)

                                    Case Else
                                        RET_Isk1 = Fil_STB.SKART.S10_sisk
                                        RET_DovizID = 0
                                        RET_DovizKur = 1

                                End Select

                                RET_Fiyat_Isk = CARI_FIY - (CARI_FIY * RET_Isk1 / 100)
                                If RET_DovizKur = 0 Then
                                    RET_DovizKur = 1
                                End If
                                RET_DovizFiyat = CARI_FIY / RET_DovizKur
                            End If


                            Exit Select

                        Case 4

                            ' Step 4 first looks for a list of this branch that is tied to this
                            ' customer, or to no customer when Fil_Cari_Id is 0.
                            SORGU = "SELECT DET.a_fid, DET.a_sid, DET.a_afiyat, DET.a_sfiyat, DET.a_sdoviz, DET.a_adoviz, MAS.a_subeid"
                            SORGU += " FROM "
                            SORGU += " " & KUL.tfrm & "flisted AS DET INNER JOIN"
                            SORGU += " " & KUL.tfrm & "flistem AS MAS ON DET.a_fid = MAS.a_id"
                            ' Unlike the protocol queries, a Fil_Sube_Id of 0 is not dropped here.
                            ' It only matches lists whose a_subeid is 0.
                            SORGU += " WHERE (DET.a_sid = " & Val(ST_KART.SKART.S00_id) & ") AND (MAS.a_subeid = " & Fil_Sube_Id & ")"
                            ' Fil_Cari_Id is used here, not cr.ID. A customer given only by
                            ' Fil_Cari_Kod therefore matches the lists with a_c_id = 0.
                            If Not Fil_Cari_Id = 0 Then
                                SORGU += " AND (MAS.a_c_id = " & Fil_Cari_Id & ")"
                            Else
                                SORGU += " AND (MAS.a_c_id = 0)"
                            End If
                            SORGU += " AND (MAS.a_aktif = N'E')"
                            ' The list must cover the whole day: it starts no later than 00:00:00
                            ' and ends no earlier than 23:59:00 of the document date.
                            SORGU += " AND (MAS.a_btarih <= N'" & TTAR.TR2UK(Fil_Isl_Tarih) & " 00:00:00') "
                            SORGU += " AND (MAS.a_starih >= N'" & TTAR.TR2UK(Fil_Isl_Tarih) & " 23:59:00') "
                            dt_FLISTE_D = bririrex.SQL_TABLO(SORGU, "T", False, False, False)

                            ' When there is no customer list, the search widens to the branch's
                            ' general lists, those with a_c_id = 0.
                            If dt_FLISTE_D.Rows.Count = 0 Then
                                SORGU = "SELECT DET.a_fid, DET.a_sid, DET.a_afiyat, DET.a_sfiyat, DET.a_sdoviz, DET.a_adoviz, MAS.a_subeid"
                                SORGU += " FROM "
                                SORGU += " " & KUL.tfrm & "flisted AS DET INNER JOIN"
                                SORGU += " " & KUL.tfrm & "flistem AS MAS ON DET.a_fid = MAS.a_id"
                                SORGU += " WHERE (DET.a_sid = " & Val(ST_KART.SKART.S00_id) & ") AND (MAS.a_subeid = " & Fil_Sube_Id & ")"
                                ' This second query always requires a_c_id = 0. With Fil_Cari_Id
                                ' at 0, it repeats the first query's filter and adds only the
                                ' a_hgrp condition and the ordering.
                                SORGU += " AND (MAS.a_c_id = 0)"
                                ' Trim removes the surrounding spaces, so a group made only of
                                ' spaces counts as no group at all.
                                If Not Trim(cr.Hesap_Grubu) = "" Then
                                    ' Both a list for the customer's account group and a list with
                                    ' an empty a_hgrp match.
                                    SORGU += " AND (MAS.a_hgrp = N'" & SQL_Metin(Trim(cr.Hesap_Grubu)) & "' OR MAS.a_hgrp = N'')"
                                End If
                                SORGU += " AND (MAS.a_aktif = N'E')"
                                SORGU += " AND (MAS.a_btarih <= N'" & TTAR.TR2UK(Fil_Isl_Tarih) & " 00:00:00') "
                                SORGU += " AND (MAS.a_starih >= N'" & TTAR.TR2UK(Fil_Isl_Tarih) & " 23:59:00') "
                                If Not Trim(cr.Hesap_Grubu) = "" Then
                                    ' DESC puts a non-empty a_hgrp before the empty one, because
                                    ' an empty string sorts lowest. A group list therefore lands
                                    ' in row 0 ahead of a general one.
                                    SORGU += " ORDER BY MAS.a_hgrp DESC"
                                Else
                                    ' Without a group, no a_hgrp filter applies, and ASC puts
                                    ' lists with an empty a_hgrp first.
                                    SORGU += " ORDER BY MAS.a_hgrp ASC"
                                End If

                                dt_FLISTE_D = bririrex.SQL_TABLO(SORGU, "T", False, False, False)
                            End If

                            If Fil_AL_SAT = "SAT" Then
                                ' Only row 0 is read. When several lists match, the ORDER BY above
                                ' decides which one that is, or the server decides when there is
                                ' no ORDER BY.
                                If Not dt_FLISTE_D.Rows.Count = 0 And Not bririrex.NULD(dt_FLISTE_D, 0, "a_sfiyat") = 0 Then

                                    CARI_FIY = bririrex.NULD(dt_FLISTE_D, 0, "a_sfiyat") * bririrex.doviz_kuru(bririrex.NULN(dt_FLISTE_D, 0, "a_sdoviz"), bririrex.TTAR.b)
                                    CARI_FIY = bririrex.Fiyat_Vergi(Fil_Tur, CARI_FIY, Fil_STB)
                                    RET_Fiyat = CARI_FIY

                                    RET_Isk1 = 0.0
                                    RET_Isk2 = 0.0
                                    RET_Isk3 = 0.0
                                    RET_Isk4 = 0.0
                                    RET_Isk5 = 0.0
                                    RET_Isk6 = 0.0
                                    RET_Yer_Ad = "FLISTE"
                                    RET_Yer_Id = bririrex.NULN(dt_FLISTE_D, 0, "a_fid")
                                    RET_DovizID = bririrex.NULN(dt_FLISTE_D, 0, "a_sdoviz")
                                    RET_DovizKur = bririrex.doviz_kuru(bririrex.NULN(dt_FLISTE_D, 0, "a_sdoviz"), bririrex.TTAR.b)
                                    If RET_DovizKur = 0 Then
                                        RET_DovizKur = 1

                                    End If
                                    RET_DovizFiyat = CARI_FIY / RET_DovizKur
                                End If
                            End If


                            If Fil_AL_SAT = "AL" Then
                                If Not dt_FLISTE_D.Rows.Count = 0 And Not bririrex.NULD(dt_FLISTE_D, 0, "a_afiyat") = 0 Then

                                    CARI_FIY = bririrex.NULD(dt_FLISTE_D, 0, "a_afiyat") * bririrex.doviz_kuru(bririrex.NULN(dt_FLISTE_D, 0, "a_adoviz"), bririrex.TTAR.b)
                                    CARI_FIY = bririrex.Fiyat_Vergi(Fil_Tur, CARI_FIY, Fil_STB)
                                    RET_Fiyat = CARI_FIY

                                    RET_Isk1 = 0.0
                                    RET_Isk2 = 0.0
                                    RET_Isk3 = 0.0
                                    RET_Isk4 = 0.0
                                    RET_Isk5 = 0.0
                                    RET_Isk6 = 0.0
                                    RET_Yer_Ad = "FLISTE"
                                    RET_Yer_Id = bririrex.NULN(dt_FLISTE_D, 0, "a_fid")
                                    RET_DovizID = bririrex.NULN(dt_FLISTE_D, 0, "a_adoviz")
                                    RET_DovizKur = bririrex.doviz_kuru(bririrex.NULN(dt_FLISTE_D, 0, "a_adoviz"), bririrex.TTAR.b)
                                    If RET_DovizKur = 0 Then
                                        RET_DovizKur = 1
                                    End If
                                    RET_DovizFiyat = CARI_FIY / RET_DovizKur
                                End If
                            End If


                            ' This is set whether or not a list price was found. A list price
                            ' carries no discount.
                            RET_Fiyat_Isk = CARI_FIY

                            Exit Select

                        Case 5
                            ' Step 5 runs only when S16_fliste is "E"; otherwise RET_Fiyat stays
                            ' as it was.
                            If Fil_STB.SKART.S16_fliste = "E" Then

                                ' For a side other than "SAT" or "AL", neither call runs, and the
                                ' CARI_FIY left by an earlier step is what gets stored below.
                                If Fil_AL_SAT = "SAT" Then
                                    CARI_FIY = bririrex.FIYAT_BUL_Liste(Val(Fil_STB.SKART.S18_sfliste), Val(Fil_STB.SKART.S00_id), "S")
                                End If

                                If Fil_AL_SAT = "AL" Then
                                    CARI_FIY = bririrex.FIYAT_BUL_Liste(Val(Fil_STB.SKART.S17_afliste), Val(Fil_STB.SKART.S00_id), "A")
                                End If


                                CARI_FIY = bririrex.Fiyat_Vergi(Fil_Tur, CARI_FIY, Fil_STB)

                                RET_Fiyat = CARI_FIY

                                RET_Isk1 = 0.0
                                RET_Isk2 = 0.0
                                RET_Isk3 = 0.0
                                RET_Isk4 = 0.0
                                RET_Isk5 = 0.0
                                RET_Isk6 = 0.0
                                RET_DovizID = 0
                                RET_DovizKur = 1
                                ' The result of FIYAT_BUL_Liste is taken as local money, so the
                                ' currency price equals the price at rate 1. RET_Fiyat_Isk is not
                                ' set in this step.
                                RET_DovizFiyat = CARI_FIY
                                RET_Yer_Ad = "SK_FLISTE"
                                ' The stored list number follows the side. For a side that is
                                ' neither "SAT" nor "AL", S18_sfliste is stored.
                                If Fil_AL_SAT = "AL" Then
                                    RET_Yer_Id = Val(Fil_STB.SKART.S17_afliste)
                                Else
                                    RET_Yer_Id = Val(Fil_STB.SKART.S18_sfliste)
                                End If

                            End If

                            Exit Select

                        Case 6


                            ' StoreProcedure_Cagir returns the first protocol match in its fixed
                            ' order, or a table with no rows.
                            dt_FLISTE_D = StoreProcedure_Cagir(cr)

                            ' Step 6 serves both sides. StoreProcedure_Cagir chooses purchase or
                            ' sales protocols from Fil_AL_SAT and opens its own connection rather
                            ' than going through SQL_TABLO.
                            If Not dt_FLISTE_D.Rows.Count = 0 Then
                                ' A nonzero a_fiyat is a fixed price in local currency, so the
                                ' currency is 0 at rate 1. When a_fiyat is 0, the price comes from
                                ' the policy code in a_fiypol.
                                If Not bririrex.NULD(dt_FLISTE_D, 0, "a_fiyat") = 0 Then
                                    CARI_FIY = bririrex.NULD(dt_FLISTE_D, 0, "a_fiyat")
                                    RET_DovizID = 0
                                    ' This value is replaced after Fiyat_Vergi below, by the
                                    ' adjusted price divided by the rate.
                                    RET_DovizFiyat = CARI_FIY
                                    RET_DovizKur = 1
                                Else
                                    CARI_FIY = bririrex.FIYAT_BUL(bririrex.NULN(dt_FLISTE_D, 0, "a_fiypol"), Fil_STB.SKART.S01_kod, cr.Cari_Hesap_Kodu, Fil_Isl_Tarih, True, 0, "TL", 0)
                                    ' The currency follows the same policy codes as in steps 1 to
                                    ' 3.
                                    Select Case bririrex.NULN(dt_FLISTE_D, 0, "a_fiypol")
                                        Case 0, 8
                                            RET_DovizID = Fil_STB.SKART.S06_01_sfdovid
                                            RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.S06_01_sfdovid, bririrex.TTAR.b)
                                        Case 1, 9
                                            RET_DovizID = Fil_STB.SKART.S05_01_afdovid
                                            RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.S05_01_afdovid, bririrex.TTAR.b)
                                        Case 16
                                            RET_DovizID = Fil_STB.SKART.F31_ofkurid1
                                            RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.F31_ofkurid1, bririrex.TTAR.b)
                                        Case 17
                                            RET_DovizID = Fil_STB.SKART.F31_ofkurid2
                                            RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.F31_ofkurid2, bririrex.TTAR.b)
                                        Case 18
                                            RET_DovizID = Fil_STB.SKART.F31_ofkurid3
                                            RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.F31_ofkurid3, bririrex.TTAR.b)
                                        Case 19
                                            RET_DovizID = Fil_STB.SKART.F31_ofkurid4
                                            RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.F31_ofkurid4, bririrex.TTAR.b)
                                        Case 20
                                            RET_DovizID = Fil_STB.SKART.F31_ofkurid5
                                            RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.F31_ofkurid5, bririrex.TTAR.b)
                                        Case 21
                                            RET_DovizID = Fil_STB.SKART.F31_ofkurid6
                                            RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.F31_ofkurid6, bririrex.TTAR.b)
                                        Case 28, 29, 30, 31, 32
                                            RET_Isk1 = 0
                                            RET_DovizID = Fil_STB.SKART.S06_01_sfdovid
                                            RET_DovizKur = bririrex.doviz_kuru(Fil_STB.SKART.S06_01_sfdovid, bririrex.TTAR.b)
                                        Case Else
                                            RET_DovizID = 0
                                            RET_DovizKur = 1
                                    End Select
                                End If
                                ' Fiyat_Vergi runs after the currency has been chosen, so
                                ' RET_DovizFiyat below is the adjusted local price divided by the
                                ' rate.
                                CARI_FIY = bririrex.Fiyat_Vergi(Fil_Tur, CARI_FIY, Fil_STB)
                                RET_Fiyat = CARI_FIY
                                If RET_DovizKur = 0 Then
                                    RET_DovizKur = 1
                                End If
                                RET_DovizFiyat = CARI_FIY / RET_DovizKur
                                ' Column a_isk fills RET_Isk1, and a_isk1 to a_isk5 fill RET_Isk2
                                ' to RET_Isk6, so the names are offset by one. These assignments
                                ' overwrite any RET_Isk1 set in the Select above.
                                RET_Isk1 = bririrex.NULD(dt_FLISTE_D, 0, "a_isk")
                                RET_Isk2 = bririrex.NULD(dt_FLISTE_D, 0, "a_isk1")
                                RET_Isk3 = bririrex.NULD(dt_FLISTE_D, 0, "a_isk2")
                                RET_Isk4 = bririrex.NULD(dt_FLISTE_D, 0, "a_isk3")
                                RET_Isk5 = bririrex.NULD(dt_FLISTE_D, 0, "a_isk4")
                                RET_Isk6 = bririrex.NULD(dt_FLISTE_D, 0, "a_isk5")
                                RET_Yer_Ad = "PROTOKOL"
                                RET_Yer_Id = bririrex.NULN(dt_FLISTE_D, 0, "a_id")

                                ' The six discounts compound, each one taken from what the
                                ' previous one left. For example, 100 with 10 and 5 gives 90 and
                                ' then 85.5, not 85.
                                RET_Fiyat_Isk = CARI_FIY - (CARI_FIY * RET_Isk1 / 100)
                                RET_Fiyat_Isk = RET_Fiyat_Isk - (RET_Fiyat_Isk * RET_Isk2 / 100)
                                RET_Fiyat_Isk = RET_Fiyat_Isk - (RET_Fiyat_Isk * RET_Isk3 / 100)
                                RET_Fiyat_Isk = RET_Fiyat_Isk - (RET_Fiyat_Isk * RET_Isk4 / 100)
                                RET_Fiyat_Isk = RET_Fiyat_Isk - (RET_Fiyat_Isk * RET_Isk5 / 100)
                                ' With all six discounts at 10, 100 goes 90, 81, 72.9, 65.61,
                                ' 59.049 and ends at 53.1441.
                                RET_Fiyat_Isk = RET_Fiyat_Isk - (RET_Fiyat_Isk * RET_Isk6 / 100)
                            End If


                    End Select

                    ' Any step that leaves RET_Fiyat nonzero ends the lookup, and a negative price
                    ' counts as found too. The RET_ fields are not cleared between steps. Values
                    ' written by a step whose price came out 0 therefore stay unless a later step
                    ' writes them again.
                    If Not RET_Fiyat = 0 Then
                        Exit Sub
                    End If

                    ' An a_statu of 1 makes this step the last one even when it found no price.
                    ' The fields then stay as this step left them.
                    If bririrex.NULN(dt_FIYTML, i, "a_statu") = 1 Then
                        Exit Sub
                    End If
                Next

        End Select

        Exit Sub

    End Sub

    ''' <summary>
    ''' Bir Cariye ait Farkli Tarih araliklarr olabilir
    ''' Bundan dolayi baglanti deyerlerinden Cari Id + Stok Id + Tarih kullanilmaktadir.
    ''' BTarih=STarih
    ''' </summary>
    Private Function StoreProcedure_Cagir(ByVal CAR As XCari.Cari_Kartlar) As DataTable

        ' Tries up to twenty stored procedures, from the most specific match to the least. It
        ' returns the first result that has rows. The order of the blocks below is the priority of
        ' the matches, so moving a block changes which protocol wins.
        Dim stTur As String = ""
        Dim stBTar As String = ""
        Dim stSTar As String = ""
        ' The procedure names end in the three characters of KUL.tfrm starting at index 4. If
        ' KUL.tfrm is shorter than seven characters, Substring throws ArgumentOutOfRangeException
        ' before any call is made.
        Dim TBL_CNM As String = KUL.tfrm.Substring(4, 3)


        ' The connection string is bririrex.B_SQL, the same one route step 3 uses for tbl_user.
        Dim cnn As SqlConnection = New SqlConnection(bririrex.B_SQL)
        ' One SqlCommand serves all twenty procedures. Each step clears its parameters and sets a
        ' new CommandText before it runs.
        Dim cmd As New SqlCommand()

        Dim adp As SqlDataAdapter

        Dim dsr As New DataSet
        ' dtb starts as an empty table, so if the very first Fill fails, the row check sees zero
        ' rows rather than Nothing.
        Dim dtb As New DataTable


        ' stTur must equal the type text stored with the protocols. For a Fil_AL_SAT other than
        ' "AL" or "SAT" it stays empty.
        If Fil_AL_SAT = "AL" Then
            stTur = "Alış"
        End If
        If Fil_AL_SAT = "SAT" Then
            stTur = "Satış"
        End If

        ' The document date is passed as both @BTarih and @STarih, so the procedures compare a
        ' single day against each protocol's window.
        stBTar = TTAR.TR2UK(Fil_Isl_Tarih)
        stSTar = TTAR.TR2UK(Fil_Isl_Tarih)

        ' One connection is opened and shared by all twenty calls, and it is closed before every
        ' Return. An error while opening is not caught here and reaches the caller.
        cnn.Open()

        '1-Stok ID - Cari ID Cari Grp Sube
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = cnn
        ' Each name is a fixed stem plus TBL_CNM, so every table set addressed by KUL.tfrm needs
        ' its own copy of all twenty procedures.
        cmd.CommandText = "Stok_Cari_ID_" & TBL_CNM
        cmd.Parameters.AddWithValue("@Tur", stTur)
        cmd.Parameters.AddWithValue("@BTarih", stBTar)
        cmd.Parameters.AddWithValue("@STarih", stSTar)
        ' The item id and the stock groups come from ST_KART, not from Fil_STB, so both must
        ' describe the same item when this runs.
        cmd.Parameters.AddWithValue("@Stok_ID", ST_KART.SKART.S00_id)
        ' CAR.ID is sent even when no customer was loaded. It then carries the constructor's
        ' value.
        cmd.Parameters.AddWithValue("@Cari_ID", CAR.ID)
        ' Fil_Sube_Id is passed as it is; a value of 0 is sent as 0.
        cmd.Parameters.AddWithValue("@Sube_ID", Fil_Sube_Id)

        ' The new adapter wraps the same command, so it runs with exactly the parameters just
        ' added.
        adp = New SqlDataAdapter(cmd)
        ' Each call needs a fresh DataSet. Filling the previous one would add the new rows to its
        ' existing "table" and mix the results of two procedures.
        dsr = New DataSet()
        Try
            ' Any error from a procedure is swallowed here: a missing procedure, a parameter it
            ' does not declare, or a failed conversion. dtb then still holds the previous table
            ' with no rows, and the search moves on to the next procedure.
            adp.Fill(dsr, "table")
            dtb = dsr.Tables("table")
        Catch ex As Exception

        End Try
        ' Any step that returns rows ends the search. The caller checks only the row count, so
        ' those rows are used even if they yield a zero price.
        If Not dtb.Rows.Count = 0 Then
            cnn.Close()
            Return dtb
        End If
        '2-Stok ID - CariGRP
        cmd.Parameters.Clear()
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = cnn
        cmd.CommandText = "CariGrp_StokID_" & TBL_CNM
        cmd.Parameters.AddWithValue("@Tur", stTur)

        cmd.Parameters.AddWithValue("@BTarih", stBTar)
        cmd.Parameters.AddWithValue("@STarih", stSTar)

        ' Step 2 matches the item by id and the customer by its group only, with no customer id.
        cmd.Parameters.AddWithValue("@Stok_ID", ST_KART.SKART.S00_id)

        If Not CAR.Hesap_Grubu = "" Then
            ' The group parameter is left out when it is empty, so the procedure has to declare a
            ' default for @Cari_Grp. Without one, SQL Server rejects the call, the error is
            ' swallowed, and this step never matches.
            cmd.Parameters.AddWithValue("@Cari_Grp", CAR.Hesap_Grubu)
        End If

        cmd.Parameters.AddWithValue("@Sube_ID", Fil_Sube_Id)

        adp = New SqlDataAdapter(cmd)
        dsr = New DataSet()
        Try
            adp.Fill(dsr, "table")
            dtb = dsr.Tables("table")
        Catch ex As Exception

        End Try
        If Not dtb.Rows.Count = 0 Then
            cnn.Close()
            Return dtb
        End If

        '3-CariID - Stok Grup 4
        cmd.Parameters.Clear()
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = cnn
        ' Steps 3 to 6 keep the customer id and narrow the item match from four stock groups down
        ' to one.
        cmd.CommandText = "CariID_StokGrup4_" & TBL_CNM

        cmd.Parameters.AddWithValue("@Tur", stTur)

        cmd.Parameters.AddWithValue("@BTarih", stBTar)
        cmd.Parameters.AddWithValue("@STarih", stSTar)

        ' Empty stock groups are left out rather than sent as empty text, so each @Stok_GrupN used
        ' by this procedure needs a default of its own.
        If Not ST_KART.SKART.S49_a_grup1 = "" Then
            cmd.Parameters.AddWithValue("@Stok_Grup1", ST_KART.SKART.S49_a_grup1)
        End If
        If Not ST_KART.SKART.S50_a_grup2 = "" Then
            cmd.Parameters.AddWithValue("@Stok_Grup2", ST_KART.SKART.S50_a_grup2)
        End If
        If Not ST_KART.SKART.S51_a_grup3 = "" Then
            cmd.Parameters.AddWithValue("@Stok_Grup3", ST_KART.SKART.S51_a_grup3)
        End If
        If Not ST_KART.SKART.S52_a_grup4 = "" Then
            cmd.Parameters.AddWithValue("@Stok_Grup4", ST_KART.SKART.S52_a_grup4)
        End If

        cmd.Parameters.AddWithValue("@Cari_ID", CAR.ID)

        cmd.Parameters.AddWithValue("@Sube_ID", Fil_Sube_Id)


        adp = New SqlDataAdapter(cmd)
        dsr = New DataSet()
        Try
            adp.Fill(dsr, "table")
            dtb = dsr.Tables("table")
        Catch ex As Exception

        End Try
        If Not dtb.Rows.Count = 0 Then
            cnn.Close()
            Return dtb
        End If

        '4-CariID - Stok Grup 3
        cmd.Parameters.Clear()
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = cnn
        cmd.CommandText = "CariID_StokGrup3_" & TBL_CNM

        cmd.Parameters.AddWithValue("@Tur", stTur)

        cmd.Parameters.AddWithValue("@BTarih", stBTar)
        cmd.Parameters.AddWithValue("@STarih", stSTar)

        ' Step 4 sends stock groups 1 to 3 only.
        If Not ST_KART.SKART.S49_a_grup1 = "" Then
            cmd.Parameters.AddWithValue("@Stok_Grup1", ST_KART.SKART.S49_a_grup1)
        End If
        If Not ST_KART.SKART.S50_a_grup2 = "" Then
            cmd.Parameters.AddWithValue("@Stok_Grup2", ST_KART.SKART.S50_a_grup2)
        End If
        If Not ST_KART.SKART.S51_a_grup3 = "" Then
            cmd.Parameters.AddWithValue("@Stok_Grup3", ST_KART.SKART.S51_a_grup3)
        End If

        cmd.Parameters.AddWithValue("@Cari_ID", CAR.ID)

        cmd.Parameters.AddWithValue("@Sube_ID", Fil_Sube_Id)

        adp = New SqlDataAdapter(cmd)
        dsr = New DataSet()
        Try
            adp.Fill(dsr, "table")
            dtb = dsr.Tables("table")
        Catch ex As Exception

        End Try
        If Not dtb.Rows.Count = 0 Then
            cnn.Close()
            Return dtb
        End If

        '5-CariID - Stok Grup 2
        cmd.Parameters.Clear()
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = cnn
        ' Step 5 sends stock groups 1 and 2 only.
        cmd.CommandText = "CariID_StokGrup2_" & TBL_CNM

        cmd.Parameters.AddWithValue("@Tur", stTur)

        cmd.Parameters.AddWithValue("@BTarih", stBTar)
        cmd.Parameters.AddWithValue("@STarih", stSTar)

        If Not ST_KART.SKART.S49_a_grup1 = "" Then
            cmd.Parameters.AddWithValue("@Stok_Grup1", ST_KART.SKART.S49_a_grup1)
        End If
        If Not ST_KART.SKART.S50_a_grup2 = "" Then
            cmd.Parameters.AddWithValue("@Stok_Grup2", ST_KART.SKART.S50_a_grup2)
        End If

        cmd.Parameters.AddWithValue("@Cari_ID", CAR.ID)
        cmd.Parameters.AddWithValue("@Sube_ID", Fil_Sube_Id)

        adp = New SqlDataAdapter(cmd)
        dsr = New DataSet()
        Try
            adp.Fill(dsr, "table")
            dtb = dsr.Tables("table")
        Catch ex As Exception

        End Try
        If Not dtb.Rows.Count = 0 Then
            cnn.Close()
            Return dtb
        End If

        '6-CariID - Stok Grup 1
        cmd.Parameters.Clear()
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = cnn
        ' Step 6 sends stock group 1 only.
        cmd.CommandText = "CariID_StokGrup1_" & TBL_CNM

        cmd.Parameters.AddWithValue("@Tur", stTur)

        cmd.Parameters.AddWithValue("@BTarih", stBTar)
        cmd.Parameters.AddWithValue("@STarih", stSTar)

        If Not ST_KART.SKART.S49_a_grup1 = "" Then
            cmd.Parameters.AddWithValue("@Stok_Grup1", ST_KART.SKART.S49_a_grup1)
        End If
        cmd.Parameters.AddWithValue("@Cari_ID", CAR.ID)
        cmd.Parameters.AddWithValue("@Sube_ID", Fil_Sube_Id)

        adp = New SqlDataAdapter(cmd)
        dsr = New DataSet()
        Try
            adp.Fill(dsr, "table")
            dtb = dsr.Tables("table")
        Catch ex As Exception

        End Try
        If Not dtb.Rows.Count = 0 Then
            cnn.Close()
            Return dtb
        End If

        '7-CariGrp - StokGrup4
        cmd.Parameters.Clear()
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = cnn
        ' Steps 7 to 10 repeat the group narrowing of steps 3 to 6, with the customer group in
        ' place of the customer id.
        cmd.CommandText = "CariGrup_StokGrup4_" & TBL_CNM

        cmd.Parameters.AddWithValue("@Tur", stTur)

        cmd.Parameters.AddWithValue("@BTarih", stBTar)
        cmd.Parameters.AddWithValue("@STarih", stSTar)

        If Not ST_KART.SKART.S49_a_grup1 = "" Then
            cmd.Parameters.AddWithValue("@Stok_Grup1", ST_KART.SKART.S49_a_grup1)
        End If
        If Not ST_KART.SKART.S50_a_grup2 = "" Then
            cmd.Parameters.AddWithValue("@Stok_Grup2", ST_KART.SKART.S50_a_grup2)
        End If

        If Not ST_KART.SKART.S51_a_grup3 = "" Then
            cmd.Parameters.AddWithValue("@Stok_Grup3", ST_KART.SKART.S51_a_grup3)
        End If
        If Not ST_KART.SKART.S52_a_grup4 = "" Then
            cmd.Parameters.AddWithValue("@Stok_Grup4", ST_KART.SKART.S52_a_grup4)
        End If

        If Not CAR.Hesap_Grubu = "" Then
            ' Steps 7 to 11 pass the customer group as @Cari_Grup, while steps 2 and 20 pass it as
            ' @Cari_Grp. Each name must match the one declared by its procedure.
            cmd.Parameters.AddWithValue("@Cari_Grup", CAR.Hesap_Grubu)
        End If
        cmd.Parameters.AddWithValue("@Sube_ID", Fil_Sube_Id)

        adp = New SqlDataAdapter(cmd)
        dsr = New DataSet()
        Try
            adp.Fill(dsr, "table")
            dtb = dsr.Tables("table")
        Catch ex As Exception

        End Try
        If Not dtb.Rows.Count = 0 Then
            cnn.Close()
            Return dtb
        End If

        '8-CariGrp - StokGrup3
        cmd.Parameters.Clear()
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = cnn
        cmd.CommandText = "CariGrup_StokGrup3_" & TBL_CNM

        cmd.Parameters.AddWithValue("@Tur", stTur)

        cmd.Parameters.AddWithValue("@BTarih", stBTar)
        cmd.Parameters.AddWithValue("@STarih", stSTar)

        If Not ST_KART.SKART.S49_a_grup1 = "" Then
            cmd.Parameters.AddWithValue("@Stok_Grup1", ST_KART.SKART.S49_a_grup1)
        End If
        If Not ST_KART.SKART.S50_a_grup2 = "" Then
            cmd.Parameters.AddWithValue("@Stok_Grup2", ST_KART.SKART.S50_a_grup2)
        End If

        If Not ST_KART.SKART.S51_a_grup3 = "" Then
            cmd.Parameters.AddWithValue("@Stok_Grup3", ST_KART.SKART.S51_a_grup3)
        End If

        If Not CAR.Hesap_Grubu = "" Then
            cmd.Parameters.AddWithValue("@Cari_Grup", CAR.Hesap_Grubu)
        End If
        cmd.Parameters.AddWithValue("@Sube_ID", Fil_Sube_Id)

        adp = New SqlDataAdapter(cmd)
        dsr = New DataSet()
        Try
            adp.Fill(dsr, "table")
            dtb = dsr.Tables("table")
        Catch ex As Exception

        End Try
        If Not dtb.Rows.Count = 0 Then
            cnn.Close()
            Return dtb
        End If

        '9-CariGrp - StokGrup2
        cmd.Parameters.Clear()
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = cnn
        cmd.CommandText = "CariGrup_StokGrup2_" & TBL_CNM

        cmd.Parameters.AddWithValue("@Tur", stTur)

        cmd.Parameters.AddWithValue("@BTarih", stBTar)
        cmd.Parameters.AddWithValue("@STarih", stSTar)

        If Not ST_KART.SKART.S49_a_grup1 = "" Then
            cmd.Parameters.AddWithValue("@Stok_Grup1", ST_KART.SKART.S49_a_grup1)
        End If
        If Not ST_KART.SKART.S50_a_grup2 = "" Then
            cmd.Parameters.AddWithValue("@Stok_Grup2", ST_KART.SKART.S50_a_grup2)
        End If

        If Not CAR.Hesap_Grubu = "" Then
            cmd.Parameters.AddWithValue("@Cari_Grup", CAR.Hesap_Grubu)
        End If
        cmd.Parameters.AddWithValue("@Sube_ID", Fil_Sube_Id)

        adp = New SqlDataAdapter(cmd)
        dsr = New DataSet()
        Try
            adp.Fill(dsr, "table")
            dtb = dsr.Tables("table")
        Catch ex As Exception

        End Try
        If Not dtb.Rows.Count = 0 Then
            cnn.Close()
            Return dtb
        End If

        '10-CariGrp - StokGrup1
        cmd.Parameters.Clear()
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = cnn
        cmd.CommandText = "CariGrup_StokGrup1_" & TBL_CNM

        cmd.Parameters.AddWithValue("@Tur", stTur)

        cmd.Parameters.AddWithValue("@BTarih", stBTar)
        cmd.Parameters.AddWithValue("@STarih", stSTar)

        If Not ST_KART.SKART.S49_a_grup1 = "" Then
            cmd.Parameters.AddWithValue("@Stok_Grup1", ST_KART.SKART.S49_a_grup1)
        End If

        If Not CAR.Hesap_Grubu = "" Then
            cmd.Parameters.AddWithValue("@Cari_Grup", CAR.Hesap_Grubu)
        End If
        cmd.Parameters.AddWithValue("@Sube_ID", Fil_Sube_Id)

        adp = New SqlDataAdapter(cmd)
        dsr = New DataSet()
        Try
            adp.Fill(dsr, "table")
            dtb = dsr.Tables("table")
        Catch ex As Exception

        End Try
        If Not dtb.Rows.Count = 0 Then
            cnn.Close()
            Return dtb
        End If

        '11-TumStok - CariGrup
        cmd.Parameters.Clear()
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = cnn
        ' Step 11 has no item condition at all, only the customer group.
        cmd.CommandText = "TumStok_CariGrup_" & TBL_CNM

        cmd.Parameters.AddWithValue("@Tur", stTur)

        cmd.Parameters.AddWithValue("@BTarih", stBTar)
        cmd.Parameters.AddWithValue("@STarih", stSTar)

        If Not CAR.Hesap_Grubu = "" Then
            cmd.Parameters.AddWithValue("@Cari_Grup", CAR.Hesap_Grubu)
        End If
        cmd.Parameters.AddWithValue("@Sube_ID", Fil_Sube_Id)

        adp = New SqlDataAdapter(cmd)
        dsr = New DataSet()
        Try
            adp.Fill(dsr, "table")
            dtb = dsr.Tables("table")
        Catch ex As Exception

        End Try
        If Not dtb.Rows.Count = 0 Then
            cnn.Close()
            Return dtb
        End If
        '12-TumCari - StokGrup4
        cmd.Parameters.Clear()
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = cnn
        ' Steps 12 to 15 drop the customer entirely and narrow the item from stock group 4 down to
        ' group 1.
        cmd.CommandText = "TumCari_StokGrup4_" & TBL_CNM

        cmd.Parameters.AddWithValue("@Tur", stTur)

        cmd.Parameters.AddWithValue("@BTarih", stBTar)
        cmd.Parameters.AddWithValue("@STarih", stSTar)

        If Not ST_KART.SKART.S49_a_grup1 = "" Then
            cmd.Parameters.AddWithValue("@Stok_Grup1", ST_KART.SKART.S49_a_grup1)
        End If
        If Not ST_KART.SKART.S50_a_grup2 = "" Then
            cmd.Parameters.AddWithValue("@Stok_Grup2", ST_KART.SKART.S50_a_grup2)
        End If

        If Not ST_KART.SKART.S51_a_grup3 = "" Then
            cmd.Parameters.AddWithValue("@Stok_Grup3", ST_KART.SKART.S51_a_grup3)
        End If
        If Not ST_KART.SKART.S52_a_grup4 = "" Then
            cmd.Parameters.AddWithValue("@Stok_Grup4", ST_KART.SKART.S52_a_grup4)
        End If

        cmd.Parameters.AddWithValue("@Sube_ID", Fil_Sube_Id)

        adp = New SqlDataAdapter(cmd)
        dsr = New DataSet()
        Try
            adp.Fill(dsr, "table")
            dtb = dsr.Tables("table")
        Catch ex As Exception

        End Try
        If Not dtb.Rows.Count = 0 Then
            cnn.Close()
            Return dtb
        End If
        '13-TumCari - StokGrup3
        cmd.Parameters.Clear()
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = cnn
        cmd.CommandText = "TumCari_StokGrup3_" & TBL_CNM

        cmd.Parameters.AddWithValue("@Tur", stTur)

        cmd.Parameters.AddWithValue("@BTarih", stBTar)
        cmd.Parameters.AddWithValue("@STarih", stSTar)

        If Not ST_KART.SKART.S49_a_grup1 = "" Then
            cmd.Parameters.AddWithValue("@Stok_Grup1", ST_KART.SKART.S49_a_grup1)
        End If
        If Not ST_KART.SKART.S50_a_grup2 = "" Then
            cmd.Parameters.AddWithValue("@Stok_Grup2", ST_KART.SKART.S50_a_grup2)
        End If

        If Not ST_KART.SKART.S51_a_grup3 = "" Then
            cmd.Parameters.AddWithValue("@Stok_Grup3", ST_KART.SKART.S51_a_grup3)
        End If
        cmd.Parameters.AddWithValue("@Sube_ID", Fil_Sube_Id)

        adp = New SqlDataAdapter(cmd)
        dsr = New DataSet()
        Try
            adp.Fill(dsr, "table")
            dtb = dsr.Tables("table")
        Catch ex As Exception

        End Try
        If Not dtb.Rows.Count = 0 Then
            cnn.Close()
            Return dtb
        End If
        '14-TumCari - StokGrup2
        cmd.Parameters.Clear()
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = cnn
        cmd.CommandText = "TumCari_StokGrup2_" & TBL_CNM

        cmd.Parameters.AddWithValue("@Tur", stTur)

        cmd.Parameters.AddWithValue("@BTarih", stBTar)
        cmd.Parameters.AddWithValue("@STarih", stSTar)

        If Not ST_KART.SKART.S49_a_grup1 = "" Then
            cmd.Parameters.AddWithValue("@Stok_Grup1", ST_KART.SKART.S49_a_grup1)
        End If
        If Not ST_KART.SKART.S50_a_grup2 = "" Then
            cmd.Parameters.AddWithValue("@Stok_Grup2", ST_KART.SKART.S50_a_grup2)
        End If

        cmd.Parameters.AddWithValue("@Sube_ID", Fil_Sube_Id)

        adp = New SqlDataAdapter(cmd)
        dsr = New DataSet()
        Try
            adp.Fill(dsr, "table")
            dtb = dsr.Tables("table")
        Catch ex As Exception

        End Try
        If Not dtb.Rows.Count = 0 Then
            cnn.Close()
            Return dtb
        End If
        '15-TumCari - StokGrup1
        cmd.Parameters.Clear()
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = cnn
        cmd.CommandText = "TumCari_StokGrup1_" & TBL_CNM

        cmd.Parameters.AddWithValue("@Tur", stTur)

        cmd.Parameters.AddWithValue("@BTarih", stBTar)
        cmd.Parameters.AddWithValue("@STarih", stSTar)

        If Not ST_KART.SKART.S49_a_grup1 = "" Then
            cmd.Parameters.AddWithValue("@Stok_Grup1", ST_KART.SKART.S49_a_grup1)
        End If

        cmd.Parameters.AddWithValue("@Sube_ID", Fil_Sube_Id)

        adp = New SqlDataAdapter(cmd)
        dsr = New DataSet()
        Try
            adp.Fill(dsr, "table")
            dtb = dsr.Tables("table")
        Catch ex As Exception

        End Try
        If Not dtb.Rows.Count = 0 Then
            cnn.Close()
            Return dtb
        End If

        '16-TumStok - Cari ID
        cmd.Parameters.Clear()
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = cnn
        ' Step 16 runs after steps 11 to 15, so a protocol for all customers on the item's groups
        ' is returned before one tied to this customer for all items.
        cmd.CommandText = "TumStok_CariID_" & TBL_CNM

        cmd.Parameters.AddWithValue("@Tur", stTur)

        cmd.Parameters.AddWithValue("@BTarih", stBTar)
        cmd.Parameters.AddWithValue("@STarih", stSTar)

        cmd.Parameters.AddWithValue("@Cari_ID", CAR.ID)
        cmd.Parameters.AddWithValue("@Sube_ID", Fil_Sube_Id)

        adp = New SqlDataAdapter(cmd)
        dsr = New DataSet()
        Try
            adp.Fill(dsr, "table")
            dtb = dsr.Tables("table")
        Catch ex As Exception

        End Try
        If Not dtb.Rows.Count = 0 Then
            cnn.Close()
            Return dtb
        End If
        '17-TumCari - StokID
        cmd.Parameters.Clear()
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = cnn
        ' Step 17 matches the item id for all customers. It comes only after every group-based
        ' step and the customer-id step.
        cmd.CommandText = "TumCari_StokID_" & TBL_CNM

        cmd.Parameters.AddWithValue("@Tur", stTur)

        cmd.Parameters.AddWithValue("@BTarih", stBTar)
        cmd.Parameters.AddWithValue("@STarih", stSTar)

        cmd.Parameters.AddWithValue("@Stok_ID", ST_KART.SKART.S00_id)

        cmd.Parameters.AddWithValue("@Sube_ID", Fil_Sube_Id)

        adp = New SqlDataAdapter(cmd)
        dsr = New DataSet()
        Try
            adp.Fill(dsr, "table")
            dtb = dsr.Tables("table")
        Catch ex As Exception

        End Try
        If Not dtb.Rows.Count = 0 Then
            cnn.Close()
            Return dtb
        End If

        '18-TumCari - StokGrup5
        cmd.Parameters.Clear()
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = cnn
        ' Steps 18 to 20 match the fifth stock group with, in turn, all customers, this customer
        ' id and this customer group. They are the last tries.
        cmd.CommandText = "TumCari_StokGrup5_" & TBL_CNM

        cmd.Parameters.AddWithValue("@Tur", stTur)

        cmd.Parameters.AddWithValue("@BTarih", stBTar)
        cmd.Parameters.AddWithValue("@STarih", stSTar)


        ' @Stok_Grp5 is always sent, even when the fifth stock group is empty. Its name also
        ' differs from the @Stok_GrupN pattern of the steps above.
        cmd.Parameters.AddWithValue("@Stok_Grp5", ST_KART.SKART.S53_a_grup5)


        cmd.Parameters.AddWithValue("@Sube_ID", Fil_Sube_Id)

        adp = New SqlDataAdapter(cmd)
        dsr = New DataSet()
        Try
            adp.Fill(dsr, "table")
            dtb = dsr.Tables("table")
        Catch ex As Exception

        End Try
        If Not dtb.Rows.Count = 0 Then
            cnn.Close()
            Return dtb
        End If

        '19-CariID - StokGrup5
        cmd.Parameters.Clear()
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = cnn
        cmd.CommandText = "CariID_StokGrup5_" & TBL_CNM

        cmd.Parameters.AddWithValue("@Tur", stTur)

        cmd.Parameters.AddWithValue("@BTarih", stBTar)
        cmd.Parameters.AddWithValue("@STarih", stSTar)

        cmd.Parameters.AddWithValue("@Stok_Grp5", ST_KART.SKART.S53_a_grup5)

        cmd.Parameters.AddWithValue("@Cari_ID", CAR.ID)

        cmd.Parameters.AddWithValue("@Sube_ID", Fil_Sube_Id)

        adp = New SqlDataAdapter(cmd)
        dsr = New DataSet()
        Try
            adp.Fill(dsr, "table")
            dtb = dsr.Tables("table")
        Catch ex As Exception

        End Try
        If Not dtb.Rows.Count = 0 Then
            cnn.Close()
            Return dtb
        End If

        '20-CariGrp - StokGrup5
        cmd.Parameters.Clear()
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = cnn
        cmd.CommandText = "CariGrup_StokGrup5_" & TBL_CNM

        cmd.Parameters.AddWithValue("@Tur", stTur)

        cmd.Parameters.AddWithValue("@BTarih", stBTar)
        cmd.Parameters.AddWithValue("@STarih", stSTar)

        cmd.Parameters.AddWithValue("@Stok_Grp5", ST_KART.SKART.S53_a_grup5)

        ' Unlike steps 2 and 7 to 11, the customer group is sent here even when it is empty.
        cmd.Parameters.AddWithValue("@Cari_Grp", CAR.Hesap_Grubu)

        cmd.Parameters.AddWithValue("@Sube_ID", Fil_Sube_Id)

        adp = New SqlDataAdapter(cmd)
        dsr = New DataSet()
        Try
            adp.Fill(dsr, "table")
            dtb = dsr.Tables("table")
        Catch ex As Exception

        End Try
        ' With no match, the table from the last step is returned with no rows. Case 6 treats that
        ' as no protocol found.
        If Not dtb.Rows.Count = 0 Then
            cnn.Close()
            Return dtb
        Else
            'Hic Kayit Yoksa..
            cnn.Close()
            Return dtb
        End If

    End Function

    ''' <summary>
    ''' Doubles each apostrophe so that the value stays one N'...' literal; for example, A'B becomes
    ''' A''B.
    ''' </summary>
    Private Function SQL_Metin(ByVal Deger As String) As String
        ' Only apostrophes are changed; every other character passes through as it is.
        Return Replace(Deger, "'", "''")
    End Function

End Class
