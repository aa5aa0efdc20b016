''' <summary>
''' Provides string helpers that strip a character or force a string to an exact length.
''' </summary>
Public Class UnvStr
    ''' <summary>
    ''' Compares each one-character substring with wOdChar, so "12.34.5" with "." gives "12345". A
    ''' longer wOdChar never matches, and Nothing input returns "".
    ''' </summary>
    Public Shared Function IscistiOdChar(ByVal wPole As String, ByVal wOdChar As String) As String
        Dim i As Integer
        Dim s As String
        Dim Stmp As String = ""
        If wPole IsNot Nothing Then
            For i = 0 To wPole.Length - 1
                s = wPole.Substring(i, 1)
                If s <> wOdChar Then Stmp &= s
            Next
        End If
        Return Stmp
    End Function
    ''' <summary>
    ''' Always returns exactly PotrebnaDolz characters. "42",5,"0"c gives "00042", while "123456",4
    ''' is truncated to "1234", keeping the left part.
    ''' </summary>
    Public Shared Function LevoPopolni(ByVal OrigPole As String, ByVal PotrebnaDolz As Integer, ByVal PopolniSo As Char) As String
        Dim iWidth As Integer = OrigPole.Length
        If iWidth = PotrebnaDolz Then
            Return OrigPole
        ElseIf iWidth > PotrebnaDolz Then
            Return OrigPole.Substring(0, PotrebnaDolz)
        Else
            Return OrigPole.PadLeft(PotrebnaDolz, PopolniSo)
        End If
    End Function
    ''' <summary>
    ''' Same length rule, but pads on the right; truncation still keeps the left part.
    ''' </summary>
    Public Shared Function DesnoPopolni(ByVal OrigPole As String, ByVal PotrebnaDolz As Integer, ByVal PopolniSo As Char) As String
        Dim iWidth As Integer = OrigPole.Length
        If iWidth = PotrebnaDolz Then
            Return OrigPole
        ElseIf iWidth > PotrebnaDolz Then
            Return OrigPole.Substring(0, PotrebnaDolz)
        Else
            Return OrigPole.PadRight(PotrebnaDolz, PopolniSo)
        End If
    End Function
End Class
