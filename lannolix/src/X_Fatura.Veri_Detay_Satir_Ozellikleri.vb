Partial Public Class X_Fatura

    Partial Public Class Veri_Detay
        ''' <summary>
        ''' The value passes straight to a_oivy with no range check, so any Double, negative ones
        ''' included, is kept as given.
        ''' </summary>
        Public Property Satir_Ozel_Iletisim_Vergi_Orani As Double
            Get
                Return a_oivy
            End Get
            Set(value As Double)
                a_oivy = value
            End Set
        End Property
        ''' <summary>
        ''' Outside callers can only read this; its value comes from a_oivt.
        ''' </summary>
        Public ReadOnly Property Satir_Ozel_Iletisim_Vergi_Tutari As Double
            Get
                Return a_oivt
            End Get
        End Property
        ''' <summary>
        ''' This rate and Satir_Genel_İskonto_Tutari are stored apart; setting one never recomputes
        ''' the other, and nothing here keeps them consistent.
        ''' </summary>
        Public Property Satir_Genel_İskonto_Orani As Double
            Get
                Return a_gsisko
            End Get
            Set(value As Double)
                a_gsisko = value
            End Set
        End Property
        Public Property Satir_Genel_İskonto_Tutari As Double
            Get
                Return a_gsiskt
            End Get
            Set(value As Double)
                a_gsiskt = value
            End Set
        End Property
        ''' <summary>
        ''' Any Long, zero included, is stored in a_refsira without checking that another line has
        ''' that id.
        ''' </summary>
        Public Property Satir_Bagli_Satir_Id As Long
            Get
                Return a_refsira
            End Get
            Set(value As Long)
                a_refsira = value
            End Set
        End Property
        ''' <summary>
        ''' stok_yansit copies the detail table's a_sube_id column into stkhdet unchanged when it
        ''' finalises a document.
        ''' </summary>
        Public ReadOnly Property Satir_Sube_Id As Long
            Get
                Return a_sube_id
            End Get
        End Property
        Public ReadOnly Property Satir_Tutar_Toplamı As Double
            Get
                ' The line's amount with excise, before VAT and discounts, to the cent: 30.75 reads 30.75.
                Return x_stutar
            End Get
        End Property
        ''' <summary>
        ''' Satir_Asorti_Miktari and Satir_Asorti_Id are set independently of each other;
        ''' stok_yansit copies both columns, a_asorti_mik and a_asorti_id, into stkhdet as they are.
        ''' </summary>
        Public Property Satir_Asorti_Miktari As Long
            Get
                Return a_asorti_mik
            End Get
            Set(value As Long)
                a_asorti_mik = value
            End Set
        End Property
        Public Property Satir_Asorti_Id As Long
            Get
                Return a_asorti_id
            End Get
            Set(value As Long)
                a_asorti_id = value
            End Set
        End Property
        ''' <summary>
        ''' The string is kept as given, Nothing or empty included, without trimming or any format
        ''' check.
        ''' </summary>
        Public Property Satir_Barkod_Bilgisi As String
            Get
                Return a_barkod
            End Get
            Set(value As String)
                a_barkod = value
            End Set
        End Property

    End Class
End Class
