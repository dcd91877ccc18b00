''' <summary>
''' Unlocks Tmetin0's Metin box for editing after the base constructor runs.
''' </summary>
Public Class Tmetin
    Inherits Tmetin0

    Public Sub New()
        MyBase.New()
        Metin.ReadOnly = False
    End Sub
End Class
