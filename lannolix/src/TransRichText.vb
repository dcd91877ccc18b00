''' <summary>
''' A RichTextBox that paints no background and redraws its parent after vertical scrolls and text
''' changes, so the parent shows behind it.
''' </summary>
Public Class TransRichText
    Inherits RichTextBox
    Public Sub New()
        Me.ScrollBars = RichTextBoxScrollBars.None
    End Sub
    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            ' Or keeps the base extended styles and adds one bit.
            cp.ExStyle = cp.ExStyle Or &H20
            Return cp
        End Get
    End Property
    ''' <summary>
    ''' Not calling the base skips background painting.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        'Transparent
        Me.DoubleBuffered = True
    End Sub
    Protected Overrides Sub OnVScroll(ByVal e As EventArgs)
        MyBase.OnVScroll(e)
        ' An unparented control has nothing to redraw.
        If Me.Parent IsNot Nothing Then
            Me.Parent.Refresh()
        End If
    End Sub
    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        MyBase.OnTextChanged(e)
        Me.Refresh()
        Me.Invalidate()
        If Me.Parent IsNot Nothing Then
            Me.Parent.Refresh()
        End If
    End Sub
End Class
