' Stand-in for DevExpress's SimpleButton (DevExpress is not served here). Not part of the product:
' a Button whose Appearance.Font/ForeColor apply when their Use* option is True, and a LookAndFeel that is only kept.
Namespace DevExpress.Utils
    Public Class AppearanceOptions
        Private ReadOnly Sahip As AppearanceObject
        Private mFont, mForeColor As Boolean

        Friend Sub New(ByVal S As AppearanceObject)
            Sahip = S
        End Sub

        Public Property UseFont() As Boolean
            Get
                Return mFont
            End Get
            Set(ByVal value As Boolean)
                mFont = value : Sahip.Uygula()
            End Set
        End Property

        Public Property UseForeColor() As Boolean
            Get
                Return mForeColor
            End Get
            Set(ByVal value As Boolean)
                mForeColor = value : Sahip.Uygula()
            End Set
        End Property
    End Class

    Public Class AppearanceObject
        Private ReadOnly Hedef As Control
        Private mFont As Font
        Private mForeColor As Color = Color.Empty
        Public ReadOnly Property Options As AppearanceOptions

        Public Sub New(ByVal H As Control)
            Hedef = H : Options = New AppearanceOptions(Me)
        End Sub

        Public Property Font() As Font
            Get
                Return mFont
            End Get
            Set(ByVal value As Font)
                ' Setting Font or ForeColor leaves UseFont and UseForeColor unchanged, so the
                ' button changes only once the option is True; in DevExpress, assigning an
                ' appearance property turns its Use option on by itself.
                mFont = value : Uygula()
            End Set
        End Property

        Public Property ForeColor() As Color
            Get
                Return mForeColor
            End Get
            Set(ByVal value As Color)
                mForeColor = value : Uygula()
            End Set
        End Property

        Friend Sub Uygula()
            If Options.UseFont AndAlso mFont IsNot Nothing Then Hedef.Font = mFont
            If Options.UseForeColor AndAlso Not mForeColor.IsEmpty Then Hedef.ForeColor = mForeColor
        End Sub
    End Class
End Namespace

Namespace DevExpress.LookAndFeel
    Public Class UserLookAndFeel
        Public Property SkinName As String = ""
        Public Property UseDefaultLookAndFeel As Boolean = True
    End Class
End Namespace

Namespace DevExpress.XtraEditors
    Public Class SimpleButton
        Inherits Button
        Public ReadOnly Property Appearance As DevExpress.Utils.AppearanceObject
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel

        Public Sub New()
            Appearance = New DevExpress.Utils.AppearanceObject(Me)
        End Sub
    End Class
End Namespace
