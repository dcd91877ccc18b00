''' <summary>
''' Declares class Form1 with an empty body: no fields, methods or event handlers.
''' </summary>
Public Class Form1

End Class
