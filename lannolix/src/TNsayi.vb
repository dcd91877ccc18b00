''' <summary>
''' Adds nothing to Tsayi: a right-aligned, fill-docked text box control.
''' </summary>
Public Class TNsayi
    Inherits Tsayi
End Class
