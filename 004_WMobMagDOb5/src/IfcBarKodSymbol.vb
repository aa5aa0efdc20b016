Imports Symbol

Public Class IfcBarKodSymbol

    Private MyReader As Barcode.Reader
    Private MyReaderData As Barcode.ReaderData
    Private MyEventHandler As EventHandler

    Public Event ProcitanKod(ByVal BarKodot As String)

    Public Sub New(ByVal VoForma As Form)
        MyReader = Nothing
        MyReaderData = Nothing
        MyEventHandler = Nothing

        ' This is always true, because MyReader was set to Nothing just above.
        If MyReader Is Nothing Then
            ' Create Reader.
            MyReader = New Barcode.Reader

            ' Create ReaderData.
            MyReaderData = New Barcode.ReaderData(Barcode.ReaderDataTypes.Text, Barcode.ReaderDataLengths.MaximumLabel)
            ' Create Event Handlers.
            MyEventHandler = New EventHandler(AddressOf MyReader_ReadNotify)

            ' Enable Reader.
            MyReader.Actions.Enable()
        End If
    End Sub

    Private Sub StartRead()
        If MyReader Is Nothing And MyReaderData Is Nothing Then
            Return
        End If

        ' The handler is removed before it is added, so repeated calls never attach it twice.
        RemoveHandler MyReader.ReadNotify, MyEventHandler
        AddHandler MyReader.ReadNotify, MyEventHandler
        MyReader.Actions.Read(MyReaderData)
    End Sub
    Private Sub StopRead()
        If MyReader Is Nothing = False Then
            ' Remove Data Handler.
            RemoveHandler MyReader.ReadNotify, MyEventHandler
            ' Flush Data Queue.
            ' If you do not flush, the unread items will fire an
            ' event. This becomes an issue if, when handing an event,
            ' the form is closed or another form is displayed. The
            ' extra read events clear the display.
            MyReader.Actions.Flush()
        End If
    End Sub

    Private Sub MyReader_ReadNotify(ByVal o As Object, ByVal e As EventArgs)
        ' Get Data.
        Dim myData As Barcode.ReaderData = MyReader.GetNextReaderData()

        ' Check Result Code.
        If myData.Result = Symbol.Results.SUCCESS Then
            RaiseEvent ProcitanKod(myData.Text)
        End If
    End Sub

    Public Sub AktBarKodCitac(ByVal KojTipNaKod As IfcBarKodUnv.TipNaKod)
        If MyReaderData.IsPending = True Then Exit Sub
        StartRead()
    End Sub

    Public Sub DeAktBarKodCitac()
        StopRead()
    End Sub

    Public Sub ZavrsiBarKodCitac()
        ' StopRead runs first, so the handler is removed and the queue flushed before the reader
        ' objects are disposed.
        StopRead()
        MyReader.Dispose()
        MyReaderData.Dispose()
    End Sub
End Class
