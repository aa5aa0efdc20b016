''' <summary>
''' Plays a WAV file. A missing file or a failing sound device plays nothing and gives False,
''' so a sound never interrupts the work around it.
''' </summary>
Public Class Zvuci
    Private Pateka As String

    Public Sub New(ByVal wPateka As String)
        Pateka = wPateka
    End Sub

    Public Function Play() As Boolean
        Try
            If Not IO.File.Exists(Pateka) Then Return False
            Dim Plejer As New System.Media.SoundPlayer(Pateka)
            Plejer.Play()
            Return True
        Catch
            Return False
        End Try
    End Function
End Class
