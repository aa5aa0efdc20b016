Public Class UnvBazi

    ''' <summary>
    ''' Maps a first letter S, Z or C, in either case, to "[", "@" or "^" and keeps the rest;
    ''' "sapun" becomes "[apun". Otherwise wDod is left unchanged.
    ''' </summary>
    Public Shared Function AdjNasiBukvi_Z_S_C(ByVal wPole As String, _
                            ByRef wDod As String) As Boolean

        ' Zima S-vo [  ,  Z-vo @, C-vo ^
        Dim LenNas As Integer = wPole.Length
        If LenNas > 0 Then
            Dim Prva As String
            Prva = wPole.Substring(0, 1).ToUpper

            If Prva = "S" Then
                wDod = "["
            ElseIf Prva = "Z" Then
                wDod = "@"
            ElseIf Prva = "C" Then
                wDod = "^"
            Else
                Return False
            End If

            If LenNas > 1 Then wDod = wDod + wPole.Substring(1)

            Return True
        Else
            Return False
        End If

    End Function
End Class
