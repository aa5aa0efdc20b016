''' <summary>
''' Turns the AzServer and PecKade configuration letters into yes/no switches. They decide what the
''' confirm flow sends to the server and whether it prints.
''' </summary>
Public Class TekOpcProv
    ''' <summary>
    ''' P, D and an empty value send the pack list. D and M send the document, so D sends both and
    ''' any other letter sends neither.
    ''' </summary>
    Public Shared ReadOnly Property PakuvNaServer() As Boolean
        Get
            Dim tazAz As String = BazaKonfigCE.TekOpcii.AzServer
            If tazAz = "P" Then Return True
            If tazAz = "D" Then Return True
            If tazAz = "" Then Return True
            Return False
        End Get
    End Property

    Public Shared ReadOnly Property DokrNaServer() As Boolean
        Get
            Dim tazAz As String = BazaKonfigCE.TekOpcii.AzServer
            If tazAz = "D" Then
                Return True
            ElseIf tazAz = "M" Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' An empty PecKade value also counts as printing the whole document.
    ''' </summary>
    Public Shared ReadOnly Property PecCelDok() As Boolean
        Get
            Dim tazPk As String = BazaKonfigCE.TekOpcii.PecKade
            If tazPk = "C" Then
                Return True
            ElseIf tazPk = "" Then
                Return True
            End If
            Return False
        End Get
    End Property

    Public Shared ReadOnly Property PecVednasLinija() As Boolean
        Get
            Dim tazPk As String = BazaKonfigCE.TekOpcii.PecKade
            If tazPk = "V" Then
                Return True
            End If
            Return False
        End Get
    End Property
End Class
