' Manages one shared SQL Server connection. KonektirajSeServer first calls ZatvoriServerSQL, which
' closes the previous connection unless keeping it is requested. With the keep option it then
' hands back that shared connection instead of opening a new one. Otherwise it builds a connection
' string, where non-empty configuration values replace the default server and database names. A
' successful open is recorded in cnPosleden, and a failure shows a message box, clears it and
' returns False.
Option Strict On
Option Explicit On

Imports System.Data.SqlClient

Public Class UnvSQL
    ''' <summary>
    ''' Holds the most recently opened connection. It is cleared on open failure or after a
    ''' successful close.
    ''' </summary>
    Public Shared cnPosleden As SqlConnection

    Public Shared Function KonektirajSeServer(ByRef cnTemp As SqlConnection, ByVal OpcDrziKonekcija As Boolean) As Boolean
        Dim wStrConn As String
        Dim wImeServer As String
        Dim wImeBaza As String

        ' Must run before the reuse check: without the keep option it closes and clears
        ' cnPosleden, so a fresh connection is always opened.
        ZatvoriServerSQL(False, OpcDrziKonekcija)
        If OpcDrziKonekcija = True AndAlso Not (cnPosleden Is Nothing) Then
            cnTemp = cnPosleden
            Return True
        End If

        wImeServer = ImeNaSQLServerot
        wImeBaza = ImeNaBazata
        If BazaKonfigCE.TekOpcii.IPAdr <> "" Then wImeServer = BazaKonfigCE.TekOpcii.IPAdr   'Ova ne se logira na konc
        If BazaKonfigCE.TekOpcii.ImeBaza <> "" Then wImeBaza = BazaKonfigCE.TekOpcii.ImeBaza   'Ova ne se logira na konc
        wStrConn = "server=" & wImeServer & ";database=" & wImeBaza & ";user ID=" & ImeNaUserot & _
                    ";password=" & Passwordot & "; Connection Timeout=30"
        cnTemp = New SqlConnection(wStrConn)
        Try
            cnTemp.Open()
            cnPosleden = cnTemp
            Return True
        Catch ex As SqlException
            ' cnTemp still refers to the unopened connection object after a failure.
            MsgBox("Konekcija " & ex.Message & ex.GetType.ToString)
            cnPosleden = Nothing
            Return False
        Catch ex As Exception
            MsgBox("Konekcija " & ex.Message & ex.GetType.ToString)
            cnPosleden = Nothing
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Closes only when forced or when keeping is not requested. If Close throws, the error is
    ''' ignored and cnPosleden keeps its reference.
    ''' </summary>
    Public Shared Sub ZatvoriServerSQL(ByVal wForsZatvori As Boolean, ByVal OpcDrziKonekcija As Boolean)
        If cnPosleden Is Nothing Then Exit Sub
        If wForsZatvori = False AndAlso OpcDrziKonekcija = True Then Exit Sub
        Try
            cnPosleden.Close()
            cnPosleden = Nothing
        Catch
        End Try
    End Sub
    Public Shared Sub ResetKonekcijaSQL()
        ZatvoriServerSQL(True, False)
    End Sub
End Class
