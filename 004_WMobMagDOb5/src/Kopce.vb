''' <summary>
''' Boolean helpers that decide how a key code, a typed character or a one-character string should
''' be read: as escape, enter, a "go on" shortcut, a document preview shortcut, or a move into the
''' grid. Several answers depend on the shared device values KojUred and PodTipUred, so the same key
''' can mean different things on different devices. For "#", ShortCutZaNatamuE and
''' ShortCutZaPregledDokE never both return True, because the SymbolMC70 check picks exactly one of
''' them.
''' </summary>
Public Class Kopce
    Public Shared Function EscapeE(ByVal k As System.Windows.Forms.Keys) As Boolean
        If k = Keys.Escape Then
            Return True
        ElseIf k = &H85 Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Shared Function EnterE(ByVal k As System.Windows.Forms.Keys) As Boolean
        If k = Keys.Enter Then
            ' On SymbolMC70, Keys.Enter is not treated as enter, but code &H86 still is unless the
            ' subtype is SymbolMC5574.
            If (KojUred = KoiUredi.SymbolMC70) Then
                Return False
            Else
                Return True
            End If
        ElseIf k = &H86 AndAlso Not (PodTipUred = PodTipUredi.SymbolMC5574) Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Shared Function EnterEKakoChar(ByVal c As Char) As Boolean
        If c = Chr(&HD) Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Shared Function EnterEKakoCharUslovno(ByVal c As Char) As Boolean
        If c = Chr(&HD) Then
            ' A carriage return counts only on SymbolMC70 with subtype SymbolMC5574, or on
            ' Unitech; on every other device this returns False.
            If (KojUred = KoiUredi.SymbolMC70 AndAlso PodTipUred = PodTipUredi.SymbolMC5574) Then
                Return True
            ElseIf (KojUred = KoiUredi.Unitech) Then
                Return True
            End If
        End If
        Return False
    End Function
    Public Shared Function DavaEnterNekakovPriKeyDown_i_Keypress() As Boolean
        If KojUred = KoiUredi.SymbolMC70 Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Shared Function ShortCutZaNatamuE(ByVal wChar As String) As Boolean

        ' "." is a shortcut on every device; "#" is one only on SymbolMC70.
        If wChar = "." Then
            Return True
        ElseIf wChar = "#" AndAlso KojUred = KoiUredi.SymbolMC70 Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Shared Function ShortCutZaNatamuRazlicenOdTockaE(ByVal wChar As String) As Boolean

        If wChar = "#" AndAlso KojUred = KoiUredi.SymbolMC70 Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Shared Function ShortCutZaPregledDokE(ByVal wChar As String) As Boolean
        ' "#" opens the preview on every device except SymbolMC70, where ShortCutZaNatamuE takes
        ' it instead.
        If wChar = "#" Then
            If KojUred = KoiUredi.SymbolMC70 Then
                Return False
            Else
                Return True
            End If
        Else
            Return False
        End If
    End Function
    Public Shared Function TarabataEShortcutZaPregled() As Boolean
        If KojUred = KoiUredi.SymbolMC70 Then
            Return False
        Else
            Return True
        End If
    End Function
    Public Shared Function ZaPreminVoGridE(ByVal wChar As String) As Boolean
        ' A space moves into the grid only on SymbolMC70.
        If KojUred = KoiUredi.SymbolMC70 AndAlso wChar = " " Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Shared Function UdiraEnterTerseneIEnterNormalen() As Boolean
        If KojUred = KoiUredi.SymbolMC70 Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
