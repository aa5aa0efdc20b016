''' <summary>
''' What the screen of the device in use allows.
''' </summary>
Public Class Ured
    ''' <summary>
    ''' True on Pocket PC screens, which Main marks with DaliPocketPC "D" (Ipaq and SymbolMC50).
    ''' </summary>
    Public Shared Function PocketPC_Ekran() As Boolean
        Return modPrv.DaliPocketPC = "D"
    End Function
End Class
