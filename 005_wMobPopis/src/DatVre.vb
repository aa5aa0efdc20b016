''' <summary>
''' Date helpers for the date text boxes.
''' </summary>
Public Class DatVre
    ''' <summary>
    ''' The date without its time, as text in the current culture's short date format, the form
    ''' OpstTextDate shows and Convert.ToDateTime reads back.
    ''' </summary>
    Public Shared Function IscistiOdVremeKakoString(ByVal Datum As Date) As String
        Return Datum.Date.ToShortDateString()
    End Function
End Class
