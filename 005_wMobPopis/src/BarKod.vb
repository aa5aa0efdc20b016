' Wraps three handheld barcode reader libraries behind the same shape. Each class takes a form,
' exposes a ProcitanKod event carrying the scanned text, and offers AktBarKodCitac and
' DeAktBarKodCitac to turn reading on and off. The USI and Dalsavan wrappers switch the device
' with a single enable flag and forward each decode event. The Symbol wrapper submits one read per
' activation and releases its reader through ZavrsiBarKodCitac. None of the three uses the
' code-type argument passed to AktBarKodCitac.
Imports USICF
Imports IxroVex.Barcode
Imports IxroVex.Barcode.ScannerServices
Imports Symbol.Barcode

Public Class IfcBarKod
  ''' <summary>
  ''' Created in the constructor around the caller's form; WithEvents lets myUSI_DataReady receive
  ''' its DataReady events.
  ''' </summary>
  Private WithEvents myUSI As USIClass = Nothing

  Public Sub New(ByVal VoForma As System.Windows.Forms.Form)

    myUSI = New USIClass(VoForma)
  End Sub

  Public Event ProcitanKod(ByVal BarKodot As String)

  Private Sub myUSI_DataReady(ByVal sender As Object, ByVal e As USICF.USIEventArgs) Handles myUSI.DataReady
    Dim SoStr As String
    SoStr = e.BarcodeData

    Dim BefStr As String
    ' Trim with ControlChars.CrLf strips carriage-return and line-feed characters from both ends,
    ' so a scan arriving as "4001234" followed by CR LF is raised as "4001234"; inner characters
    ' are untouched.
    BefStr = SoStr.Trim(ControlChars.CrLf)

    RaiseEvent ProcitanKod(BefStr)
  End Sub

  ''' <summary>
  ''' KojTipNaKod is not used; the scanner is enabled the same way for every code type.
  ''' </summary>
  Public Sub AktBarKodCitac(ByVal KojTipNaKod As IfcBarKodUnv.TipNaKod)

    If Not myUSI Is Nothing Then
      myUSI.EnableScanner(True)
    End If

  End Sub

  Public Sub DeAktBarKodCitac()

    If Not myUSI Is Nothing Then
      myUSI.EnableScanner(False)
    End If

  End Sub

  ''' <summary>
  ''' Same effect as DeAktBarKodCitac, but without the Nothing check on myUSI.
  ''' </summary>
  Public Sub IskluciZrakSkener()
    myUSI.EnableScanner(False)
  End Sub

  Public Sub VkluciZrakSkener()
    myUSI.EnableScanner(True)
  End Sub
End Class

Public Class IfcBarKodDalsavan
  Private WithEvents Scanner1 As New Scanner
  Private WithEvents ScannerServicesDriver1 As New ScannerServicesDriver

  Public Sub New(ByVal VoForma As System.Windows.Forms.Form)
    ' Attaches the driver first, then configures it: only Code 128, Code 39, EAN-13, EAN-8,
    ' interleaved 2 of 5 and the UPC symbologies are switched on, along with beep, indicator and
    ' logging.
    Scanner1.Driver = ScannerServicesDriver1

    ScannerServicesDriver1.ClickData = "0"
    ScannerServicesDriver1.ClickTime = 0
    ScannerServicesDriver1.CodabarEnabled = False
    ScannerServicesDriver1.Code11Enabled = False
    ScannerServicesDriver1.Code128Enabled = True
    ScannerServicesDriver1.Code39Enabled = True
    ScannerServicesDriver1.Code93Enabled = False
    ScannerServicesDriver1.Discrete2Of5Enabled = False
    ScannerServicesDriver1.DotTime = 1
    ScannerServicesDriver1.EAN13Enabled = True
    ScannerServicesDriver1.EAN8Enabled = True
    ScannerServicesDriver1.I2Of5Enabled = True
    ScannerServicesDriver1.IATA2Of5 = False
    ScannerServicesDriver1.MSIPlesseyEnabled = False
    ScannerServicesDriver1.ScanBeep = True
    ScannerServicesDriver1.ScanIndicator = True
    ScannerServicesDriver1.ScanLog = True
    ScannerServicesDriver1.ScanResult = True
    ScannerServicesDriver1.ScanResultTime = 1
    ScannerServicesDriver1.Security = 1
    ScannerServicesDriver1.ShortCode = True
    ScannerServicesDriver1.UPCAEnabled = True
    ScannerServicesDriver1.UPCEANEnabled = True
    ScannerServicesDriver1.UPCEEnabled = True
    ScannerServicesDriver1.Verify = 1
  End Sub

  Public Event ProcitanKod(ByVal BarKodot As String)

  Private Sub Scanner1_ScanCompleteEvent(ByVal sender As Object, ByVal e As IxroVex.Barcode.ScanCompleteEventArgs) Handles Scanner1.ScanCompleteEvent
    Dim SoStr As String
    SoStr = e.Text

    ' Unlike IfcBarKod, the text is passed on without trimming line-end characters.
    RaiseEvent ProcitanKod(SoStr)
  End Sub

  Public Sub AktBarKodCitac(ByVal KojTipNaKod As IfcBarKodUnv.TipNaKod)
    If Not Scanner1 Is Nothing Then
      Scanner1.Enabled = True
    End If
  End Sub

  Public Sub DeAktBarKodCitac()
    If Not Scanner1 Is Nothing Then
      Scanner1.Enabled = False
    End If
  End Sub
End Class

Public Class IfcBarKodSymbol
  Private MyReader As Symbol.Barcode.Reader = Nothing
  ''' <summary>
  ''' Single reusable text buffer sized for the maximum label length; StartRead submits it, and
  ''' IsPending tells AktBarKodCitac whether a read is still outstanding.
  ''' </summary>
  Private MyReaderData As Symbol.Barcode.ReaderData = Nothing
  Private MyEventHandler As EventHandler = Nothing

  Public Sub New(ByVal VoForma As System.Windows.Forms.Form)
    ' The fields are still Nothing when the constructor runs, so this branch always executes.
    If MyReader Is Nothing Then
      MyReader = New Symbol.Barcode.Reader

      MyReaderData = New Symbol.Barcode.ReaderData( _
          Symbol.Barcode.ReaderDataTypes.Text, _
          Symbol.Barcode.ReaderDataLengths.MaximumLabel)
      ' Kept in a field so that the same delegate instance can be removed later in StartRead and
      ' StopRead.
      MyEventHandler = _
          New EventHandler(AddressOf MyReader_ReadNotify)

      ' Apply reader defaults.
      MyReader.Actions.Enable()

    End If
  End Sub

  Private Sub StartRead()

    If (MyReader Is Nothing And MyReaderData Is Nothing) Then
      Exit Sub
    End If

    ' Assign the event handler for the reader
    RemoveHandler MyReader.ReadNotify, MyEventHandler
    ' Removing before adding means repeated StartRead calls leave exactly one subscription, so
    ' each completed read raises ProcitanKod once.
    AddHandler MyReader.ReadNotify, MyEventHandler

    ' Submit a read to the reader
    MyReader.Actions.Read(MyReaderData)
  End Sub

  Private Sub StopRead()
    If Not MyReader Is Nothing Then
      RemoveHandler MyReader.ReadNotify, MyEventHandler
      ' Flush discards reads still queued on the reader after the handler is detached.
      MyReader.Actions.Flush()
    End If
  End Sub

  ''' <summary>
  ''' Runs once per completed read and does not submit another, so after one scan AktBarKodCitac
  ''' must be called again to keep reading. Any result other than SUCCESS is dropped without raising
  ''' ProcitanKod.
  ''' </summary>
  Private Sub MyReader_ReadNotify(ByVal o As Object, ByVal e As EventArgs)
    Dim ReaderData As Symbol.Barcode.ReaderData

    ' Get a handle to the just-arrived data.
    ReaderData = MyReader.GetNextReaderData()

    ' See if the data is good
    If (ReaderData.Result = Symbol.Results.SUCCESS) Then
      ' ReaderData.Text contains the Barcode data as a string.
      RaiseEvent ProcitanKod(ReaderData.Text)
    End If
  End Sub

  Public Event ProcitanKod(ByVal BarKodot As String)

  Public Sub AktBarKodCitac(ByVal KojTipNaKod As IfcBarKodUnv.TipNaKod)

    'Dajose sostojbata dali skenerot e aktivan
    If MyReaderData.IsPending = False Then
      ' Submits only when no read is outstanding, so calling AktBarKodCitac twice does not queue a
      ' second read on the same buffer.
      StartRead()
    End If

  End Sub

  Public Sub DeAktBarKodCitac()
    StopRead()
  End Sub

  Public Sub ZavrsiBarKodCitac()
    ' StopRead removes the handler and flushes the queue before the reader objects are disposed.
    StopRead()
    ' Call this last: afterwards the reader and buffer are disposed and the wrapper cannot be
    ' reactivated.
    MyReader.Dispose()
    MyReaderData.Dispose()
  End Sub
End Class
