''' <summary>
''' Nests an enumeration whose members and values match SostDataObj.
''' </summary>
Public Class UnvMask
    Public Enum SostMaskCE
        Nedefiniran = 0
        DefiniranNov = 1
        DefiniranOdBaza = 2
    End Enum
End Class
