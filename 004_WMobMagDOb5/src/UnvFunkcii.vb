''' <summary>
''' IznosSoBukvi spells the integer part of an amount as words ending in " denari". Negative input
''' gives an empty string, and an amount that CLng rounds to 0 gives "nula". The rounded integer is
''' right-aligned in 15 characters and read as five three-digit groups, from position 1 (thousands
''' of billions) down to 13 (units), skipping blank or "000" groups. Each group adds hundreds, tens
''' or teens, an "i" joiner, units ("edna"/"dve" for 1/2 at positions 1 and 10), then its scale
''' word. Example: 21 gives "dvaeset", "i", "eden", so "dvaesetieden denari".
''' </summary>
Public Class UnvFunkcii

    Public Shared Function IznosSoBukvi(ByVal sngIzn As Decimal) As String
        Dim s1 As String
        Dim Un As String
        Dim M1 As Double, M2 As Double, M3 As Double
        Dim i As Integer, brcif As Integer
        Dim QrBr(9) As String
        Dim wRab As String, wCif As String, wRab3 As String
        Dim PrviPat As Boolean

        PrviPat = True

        If sngIzn < 0 Then
            wRab = ""
            Return wRab
        ElseIf CLng(sngIzn) = 0 Then
            wRab = "nula"
            Return wRab
        End If

        QrBr(1) = "eden"
        QrBr(2) = "dva"
        QrBr(3) = "tri"
        QrBr(4) = "~etiri"
        QrBr(5) = "pet"
        QrBr(6) = "{est"
        QrBr(7) = "sedum"
        QrBr(8) = "osum"
        QrBr(9) = "devet"

        wRab3 = ""
        s1 = Konv.ObjVoStr(CLng(sngIzn))
        brcif = Konv.ObjVoInt(sngIzn) - Konv.ObjVoInt(s1)
        brcif = brcif * 100
        Un = Space(15 - Len(s1)) + s1

        For i = 1 To 14 Step 3
            wCif = Mid(Un, i, 3)

            If wCif = "   " Or wCif = "000" Then
                GoTo PrNext
            End If

            M1 = Val(Mid(wCif, 1, 1))
            M2 = Val(Mid(wCif, 2, 1))
            M3 = Val(Mid(wCif, 3, 1))

            Select Case M1
                Case 1
                    wRab3 = wRab3 & "sto"
                Case 2
                    wRab3 = wRab3 & "dvesta"
                Case 3
                    wRab3 = wRab3 & "trista"
                Case Is > 3.5
                    wRab3 = wRab3 & QrBr(Konv.ObjVoInt(M1))
            End Select

            If M1 > 3.5 Then wRab3 = wRab3 & "stotini"

            Select Case M2
                Case 5
                    wRab3 = wRab3 & "ped"
                Case 6
                    wRab3 = wRab3 & "{e"
                Case 9
                    wRab3 = wRab3 & "deve"

                Case 1
                    Select Case M3
                        Case 0
                            wRab3 = wRab3 & "deset"
                        Case 1
                            wRab3 = wRab3 & "edi"
                        Case 6
                            wRab3 = wRab3 & "{es"
                        Case Else
                            wRab3 = wRab3 & QrBr(Konv.ObjVoInt(M3))
                    End Select

                    If M3 > 0 Then wRab3 = wRab3 & "naeset"
                Case Else
                    wRab3 = wRab3 & QrBr(Konv.ObjVoInt(M2))
            End Select

            If M2 > 1 And M2 < 7 Then wRab3 = wRab3 & "eset"
            If M2 > 6 Then wRab3 = wRab3 & "deset"
            If Not M2 = 1 And Not M3 = 0 And (i = 13 Or Not Val(wCif) = 1) Then
                If Val(wCif) > 20.5 Or PrviPat = False Then wRab3 = wRab3 & "i"

                If (i = 1 Or i = 10) And M3 = 1 Then
                    wRab3 = wRab3 & "edna"
                ElseIf (i = 1 Or i = 10) And M3 = 2 Then
                    wRab3 = wRab3 & "dve"
                Else
                    wRab3 = wRab3 & QrBr(Konv.ObjVoInt(M3))
                End If
            End If

            Select Case i
                Case 10
                    If M3 = 1 Then
                        wRab3 = wRab3 & "iljada"
                    Else
                        wRab3 = wRab3 & "iljadi"
                    End If
                Case 7
                    wRab3 = wRab3 & "milion"
                    If Not M3 = 1 Then wRab3 = wRab3 & "i"
                Case 4
                    wRab3 = wRab3 & "milijard"

                    If Val(wCif) = 1 Then
                        wRab3 = wRab3 & "a"
                    Else : wRab3 = wRab3 & "i"
                    End If
                Case 1
                    If M3 = 1 Then
                        wRab3 = wRab3 & "iljadamilijardi"
                    Else
                        wRab3 = wRab3 & "iljadimilijardi"
                    End If
            End Select
            PrviPat = False

PrNext:
        Next

        wRab = wRab3 & " denari"
        Return wRab

    End Function

End Class
