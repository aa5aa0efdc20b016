' Loads the first eKonfig row once into a shared DataRow, then serves single fields from it by
' column name as text.
Option Explicit On
Option Strict On
Imports System.data.SqlServerCe

Public Class CacheParamCE


    Private Shared RowParam As DataRow

    Public Shared Function PodigniParamOdBaza() As Boolean
        Dim cmdKonfig As New SqlCeCommand
        With cmdKonfig
            .Connection = cn
            .CommandType = CommandType.Text
            .CommandText = "Select * from eKonfig"
        End With
        Dim dtParam As New DataTable
        Dim daParam As New SqlCeDataAdapter
        daParam.SelectCommand = cmdKonfig

        ' Fill runs outside the Try, so a query error propagates to the caller instead of
        ' returning False.
        daParam.Fill(dtParam)
        Dim RetBul As Boolean = False
        Try
            ' An empty eKonfig makes Rows(0) throw; the error is reported and RowParam keeps its
            ' previous value.
            RowParam = dtParam.Rows(0)
            RetBul = True
        Catch ex As Exception
            MsgBox("Ne ja procitav eKonfig")
        End Try
        Return RetBul
    End Function 'PodigniParamOdBaza

    Public Shared Function ZemiNekoePolePoImeAkoGoIma(ByVal ImePole As String) As String
        Dim PrtSlikiDoc As String
        Try
            ' Returns "" when RowParam was never loaded or the column does not exist, since both
            ' cases throw inside the Try.
            PrtSlikiDoc = ObjVoStr(RowParam.Item(ImePole))
        Catch ex As Exception
            PrtSlikiDoc = ""
        End Try
        Return PrtSlikiDoc
    End Function

End Class
