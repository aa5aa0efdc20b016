' Relays each completed scan from the IxroVex scanner as a ProcitanKod event, passing the decoded
' text through unchanged. Activation and deactivation only toggle Scanner1.Enabled. The code type
' argument plays no part here, because routing by type is done by the caller.
Imports IxroVex.Barcode
Imports IxroVex.Barcode.ScannerServices

''' <summary>
''' Dalsavan scanner wrapper. The constructor connects the scanner to the ScannerServices driver and
''' sets the barcode types it decodes.
''' </summary>
Public Class IfcBarKodDalsavan

    Private WithEvents Scanner1 As New IxroVex.Barcode.Scanner
    Private WithEvents ScannerServicesDriver1 As New IxroVex.Barcode.ScannerServices.ScannerServicesDriver


    Public Event ProcitanKod(ByVal BarKodot As String)

    Public Sub New(ByVal VoForma As Form)
        ' The scanner is bound to this driver before the driver's options are set; the form
        ' argument is not used.
        Scanner1.Driver = Me.ScannerServicesDriver1

        Me.ScannerServicesDriver1.ClickData = "0"
        Me.ScannerServicesDriver1.ClickTime = 0
        Me.ScannerServicesDriver1.CodabarEnabled = False
        Me.ScannerServicesDriver1.Code11Enabled = False
        ' Only Code128, Code39, EAN13, EAN8, interleaved 2 of 5 and the UPC symbologies are
        ' enabled; every other listed symbology is switched off.
        Me.ScannerServicesDriver1.Code128Enabled = True
        Me.ScannerServicesDriver1.Code39Enabled = True
        Me.ScannerServicesDriver1.Code93Enabled = False
        Me.ScannerServicesDriver1.Discrete2Of5Enabled = False
        Me.ScannerServicesDriver1.DotTime = 1
        Me.ScannerServicesDriver1.EAN13Enabled = True
        Me.ScannerServicesDriver1.EAN8Enabled = True
        Me.ScannerServicesDriver1.I2Of5Enabled = True
        Me.ScannerServicesDriver1.IATA2Of5 = False
        Me.ScannerServicesDriver1.MSIPlesseyEnabled = False
        Me.ScannerServicesDriver1.ScanBeep = True
        Me.ScannerServicesDriver1.ScanIndicator = True
        Me.ScannerServicesDriver1.ScanLog = True
        Me.ScannerServicesDriver1.ScanResult = True
        Me.ScannerServicesDriver1.ScanResultTime = 1
        Me.ScannerServicesDriver1.Security = 1
        Me.ScannerServicesDriver1.ShortCode = True
        Me.ScannerServicesDriver1.UPCAEnabled = True
        Me.ScannerServicesDriver1.UPCEANEnabled = True
        Me.ScannerServicesDriver1.UPCEEnabled = True
        Me.ScannerServicesDriver1.Verify = 1

    End Sub
    Private Sub Scanner1_ScanCompleteEvent(ByVal sender As Object, ByVal e As ScanCompleteEventArgs) Handles Scanner1.ScanCompleteEvent
        Dim wProcit As String
        ' Unlike the USICF wrapper, no CR or LF trimming is done here, so any terminator in e.Text
        ' reaches the listener.
        wProcit = e.Text
        RaiseEvent ProcitanKod(wProcit)
    End Sub

    Public Sub AktBarKodCitac(ByVal KojTipNaKod As IfcBarKodUnv.TipNaKod)
        If Scanner1 Is Nothing = False Then Scanner1.Enabled = True
    End Sub

    Public Sub DeAktBarKodCitac()
        If Scanner1 Is Nothing = False Then Scanner1.Enabled = False
    End Sub


End Class
