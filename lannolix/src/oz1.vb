' Holds the visual settings of one design object (name, enabled and visible flags, colours, font,
' text, alignment, position and size) as plain properties, each backed by a private field and
' listed in a property grid under the "E-Yaz_Tasarim" category. No property reads or changes
' another, so they can be set in any order, and each setter stores its value unchecked. The
' attributes only steer how a designer shows, resets and serializes each property; they do not
' initialise any field.
Imports System.ComponentModel

Public Class oz1
    ''' <summary>
    ''' Starts as Nothing; the "..." DefaultValue below only marks what a designer treats as the
    ''' default and never seeds this field.
    ''' </summary>
    Private _Adi As String
    ''' <summary>
    ''' ReadOnly(True) only locks the name in a property grid; code can still assign it through the
    ''' setter.
    ''' </summary>
    <Description("Nesne Adı"), Bindable(False), Browsable(True), [ReadOnly](True)> _
    <Category("E-Yaz_Tasarim"), DesignOnly(False), DefaultValue("...")> _
    Public Property Adi() As String
        Get
            Return _Adi
        End Get
        Set(ByVal value As String)
            _Adi = value
        End Set
    End Property

    ''' <summary>
    ''' Starts False, which matches its DefaultValue, so a designer sees a fresh instance's value as
    ''' the default.
    ''' </summary>
    Private _Gecerli As Boolean
    <Bindable(False), DefaultValue(False), Browsable(True), [ReadOnly](False)> _
    <Description("Nesne Geçerli Muktedir Olacak mı? "), DesignOnly(False), Category("E-Yaz_Tasarim")> _
    Public Property Gecerli() As Boolean
        Get
            Return _Gecerli
        End Get
        Set(ByVal value As Boolean)
            _Gecerli = value
        End Set
    End Property

    Private _Gorunur As Boolean
    <Bindable(False), DefaultValue(""), Browsable(True), [ReadOnly](False)> _
    <Description("Nesne Ekranda Gözükecek mi?"), DesignOnly(False), Category("E-Yaz_Tasarim")> _
    Public Property Gorunur() As Boolean
        Get
            Return _Gorunur
        End Get
        Set(ByVal value As Boolean)
            _Gorunur = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as Color.Empty until set; Color is a structure, so the getter hands out a copy.
    ''' </summary>
    Private _ZeminRengi As System.Drawing.Color
    <Description("Zemin Arka Plan Rengi"), Bindable(False), Browsable(True), [ReadOnly](False)> _
    <Category("E-Yaz_Tasarim"), DesignOnly(False), DefaultValue(GetType(System.Drawing.Color), "")> _
    Public Property ZeminRengi() As System.Drawing.Color
        Get
            Return _ZeminRengi
        End Get
        Set(ByVal value As System.Drawing.Color)
            _ZeminRengi = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing is stored as given, and the getter returns the same Font reference rather than a
    ''' copy.
    ''' </summary>
    Private _YaziFontu As System.Drawing.Font
    <DefaultValue(""), Category("E-Yaz_Tasarim"), Browsable(True), Description("Yazı Şekli"), DesignOnly(False), Bindable(False), [ReadOnly](False)> _
    Public Property YaziFontu() As System.Drawing.Font
        Get
            Return _YaziFontu
        End Get
        Set(ByVal value As System.Drawing.Font)
            _YaziFontu = value
        End Set
    End Property

    Private _YaziRengi As System.Drawing.Color
    <Bindable(False), Category("E-Yaz_Tasarim"), Browsable(True), Description("Yazı Rengi"), DesignOnly(False), DefaultValue(""), [ReadOnly](False)> _
    Public Property YaziRengi() As System.Drawing.Color
        Get
            Return _YaziRengi
        End Get
        Set(ByVal value As System.Drawing.Color)
            _YaziRengi = value
        End Set
    End Property

    Private _Yazi As String
    <Description("Metin Değeri"), Bindable(False), [ReadOnly](False), Browsable(True), Category("E-Yaz_Tasarim")> _
    <DesignOnly(False), DefaultValue("")> _
    Public Property Yazi() As String
        Get
            Return _Yazi
        End Get
        Set(ByVal value As String)
            _Yazi = value
        End Set
    End Property

    ''' <summary>
    ''' Starts at zero, which is not one of the named ContentAlignment members, until a value is
    ''' assigned.
    ''' </summary>
    Private _YaziHiza As System.Drawing.ContentAlignment
    <Description("Yazı Hizalaması"), DefaultValue(""), Browsable(True), Category("E-Yaz_Tasarim")> _
    <DesignOnly(False), Bindable(False), [ReadOnly](False)> _
    Public Property YaziHiza() As System.Drawing.ContentAlignment
        Get
            Return _YaziHiza
        End Get
        Set(ByVal value As System.Drawing.ContentAlignment)
            _YaziHiza = value
        End Set
    End Property

    ''' <summary>
    ''' Point is a structure, so moving the object means assigning a whole new Point; changing X or
    ''' Y on the returned copy would not touch this field.
    ''' </summary>
    Private _Yeri As System.Drawing.Point
    <DefaultValue(""), Bindable(False), Browsable(True), [ReadOnly](False), DesignOnly(False)> _
    <Description("Ekrandaki Yeri x,y Koordinat"), Category("E-Yaz_Tasarim")> _
    Public Property Yeri() As System.Drawing.Point
        Get
            Return _Yeri
        End Get
        Set(ByVal value As System.Drawing.Point)
            _Yeri = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as 0 by 0, and no check keeps the width or height non-negative.
    ''' </summary>
    Private _Ebat As System.Drawing.Size
    <Bindable(False), Description("Nesne Ebati Genişlik, Yükseklik"), DesignOnly(False), DefaultValue(""), [ReadOnly](False)> _
    <Browsable(True), Category("E-Yaz_Tasarim")> _
    Public Property Ebat() As System.Drawing.Size
        Get
            Return _Ebat
        End Get
        Set(ByVal value As System.Drawing.Size)
            _Ebat = value
        End Set
    End Property
End Class
