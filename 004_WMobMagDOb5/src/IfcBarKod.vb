''' <summary>
''' Wraps a USICF scanner bound to the given form, turns each DataReady callback into a ProcitanKod
''' event with the text trimmed, and switches the scanner on or off through EnableScanner.
''' </summary>
Public Class IfcBarKod
    Private WithEvents myUSI As USICF.USIClass = Nothing
    Public Event ProcitanKod(ByVal BarKodot As String)
    Public Sub New(ByVal VoForma As Form)
        MyBase.New()
        myUSI = New USICF.USIClass(VoForma)

    End Sub
    Private Sub myUSI_DataReady(ByVal sender As Object, ByVal e As USICF.USIEventArgs) Handles myUSI.DataReady
        Dim wProcit As String, wProcit2() As Char = {Chr(13), Chr(10)}
        wProcit = e.BarcodeData
        ' Trim removes only CR and LF characters from both ends, so 12345 followed by CR LF
        ' becomes 12345.
        wProcit = wProcit.Trim(wProcit2)
        RaiseEvent ProcitanKod(wProcit)
    End Sub
    Public Sub AktBarKodCitac(ByVal KojTipNaKod As IfcBarKodUnv.TipNaKod)
        If myUSI Is Nothing = False Then myUSI.EnableScanner(True)
    End Sub
    Public Sub DeAktBarKodCitac()
        If myUSI Is Nothing = False Then myUSI.EnableScanner(False)
    End Sub


    Public Sub IskluciZrakSkener()
        myUSI.EnableScanner(False)
    End Sub

    Public Sub VkluciZrakSkener()
        myUSI.EnableScanner(True)
    End Sub

End Class
