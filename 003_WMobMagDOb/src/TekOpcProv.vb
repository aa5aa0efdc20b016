''' <summary>
''' Turns stored option codes into switches. PakuvNaServer is true for AzServer "P", "D" or empty,
''' and DokrNaServer is true for "D" or "M". PecCelDok is true for PecKade "C" or empty, and
''' PecVednasLinija only for "V".
''' </summary>
Public Class TekOpcProv
    Public Shared ReadOnly Property PakuvNaServer() As Boolean
        Get
            Select Case BazaKonfigCE.TekOpcii.AzServer
                Case "P", "D", ""
                    PakuvNaServer = True
                Case Else
                    PakuvNaServer = False
            End Select
        End Get
    End Property

    Public Shared ReadOnly Property DokrNaServer() As Boolean
        Get
            Select Case BazaKonfigCE.TekOpcii.AzServer
                Case "D", "M"
                    Return True
                Case Else
                    Return False
            End Select
        End Get
    End Property

    Public Shared ReadOnly Property PecCelDok() As Boolean
        Get
            Select Case BazaKonfigCE.TekOpcii.PecKade
                Case "C", ""
                    Return True
                Case Else
                    Return False
            End Select
        End Get
    End Property

    Public Shared ReadOnly Property PecVednasLinija() As Boolean
        Get
            ' Any PecKade other than "C", empty or "V" leaves both print switches false.
            Select Case BazaKonfigCE.TekOpcii.PecKade
                Case "V"
                    Return True
                Case Else
                    Return False
            End Select
        End Get
    End Property
End Class 'TekOpcProv
