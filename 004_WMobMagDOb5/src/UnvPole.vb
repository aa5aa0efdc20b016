''' <summary>
''' Provides array helpers that shift elements in place or grow an array by one slot.
''' </summary>
Public Class UnvPole
    ''' <summary>
    ''' Copies from the top down so no source element is overwritten before it is read. The array
    ''' length is unchanged and the last ZaKolku values are dropped. For example, {a,b,c,d,e} with
    ''' KadeVmetni=1 and ZaKolku=2 becomes {a,b,c,b,c}, leaving slots 1 and 2 for the caller to
    ''' overwrite.
    ''' </summary>
    Public Shared Sub ShiftNadolu(ByVal acPole() As String, ByVal KadeVmetni As Integer, ByVal ZaKolku As Integer)
        Dim i As Integer
        For i = UBound(acPole) To KadeVmetni + ZaKolku Step -1
            acPole(i) = acPole(i - ZaKolku)
        Next
        Return
    End Sub
    ''' <summary>
    ''' ByRef is required because ReDim replaces the array. A Nothing or zero-length array becomes a
    ''' one-element array holding NovElem.
    ''' </summary>
    Public Shared Sub DodajElementBaza(ByRef Pole() As String, ByVal NovElem As String)
        Dim iDolzPole As Integer
        If Pole Is Nothing Then
            iDolzPole = 0
        Else
            iDolzPole = UBound(Pole) + 1
        End If
        If iDolzPole = 0 Then
            ReDim Pole(iDolzPole)
        Else
            ReDim Preserve Pole(iDolzPole)
        End If
        Pole(iDolzPole) = NovElem
    End Sub
    Public Shared Sub DodajElementBaza(ByRef Pole() As Decimal, ByVal NovElem As Decimal)
        Dim iDolzPole As Integer
        If Pole Is Nothing Then
            iDolzPole = 0
        Else
            iDolzPole = UBound(Pole) + 1
        End If
        If iDolzPole = 0 Then
            ReDim Pole(iDolzPole)
        Else
            ReDim Preserve Pole(iDolzPole)
        End If
        Pole(iDolzPole) = NovElem
    End Sub

End Class
