''' <summary>
''' Screen measures for laying out controls. Spro is the width unit, in pixels, that the
''' panels multiply by the number of characters a box shows on the 240 pixel wide screen.
''' </summary>
Public Class Monitor
    Public Const Spro As Integer = 20
End Class
