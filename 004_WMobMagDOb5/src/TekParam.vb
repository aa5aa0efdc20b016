''' <summary>
''' Reads settings from the server's Konfig table over a connection that UnvSQL opens and closes
''' again on each call. ZemiOpciiodKonfigSQLB reads the first Konfig row and returns one named
''' column as text through ZemiStrOdReader. The two reader helpers turn any read error into an empty
''' string or a zero instead of throwing.
''' </summary>
Public Class TekParam
    Public Shared SpecFormaPecProc As Decimal = 0
    Public Shared SpecFormaPecKoic As String = ""

    ''' <summary>
    ''' Only opens and closes the server connection, so True means nothing more than that the
    ''' connection could be made.
    ''' </summary>
    Public Shared Function ZemiOpciiodKonfigSQL() As Boolean
        Dim sqlCmd As New SqlClient.SqlCommand
        Dim sqlCnServis As SqlClient.SqlConnection

        If Not UnvSQL.KonektirajSeServer(sqlCnServis, False) Then Return False

        UnvSQL.ZatvoriServerSQL(True, False)
        Return True
    End Function

    ''' <summary>
    ''' Returns an empty string when the connection fails, when Konfig has no rows, or when the
    ''' query throws. Only the first row is read.
    ''' </summary>
    Public Shared Function ZemiOpciiodKonfigSQLB(ByVal ImePole As String) As String
        Dim sqlReader As SqlClient.SqlDataReader
        Dim sqlCmd As New SqlClient.SqlCommand
        Dim sqlCnServis As SqlClient.SqlConnection
        Dim sRes As String

        sRes = ""
        If Not UnvSQL.KonektirajSeServer(sqlCnServis, False) Then Return sRes

        Try
            With sqlCmd
                .Connection = sqlCnServis
                .CommandType = CommandType.Text
                .CommandText = "SELECT * FROM Konfig"

                sqlReader = .ExecuteReader()
            End With

            With sqlReader
                If .Read Then
                    sRes = ZemiStrOdReader(ImePole, sqlReader)
                End If

                .Close()
            End With

            sqlCnServis.Close()

        Catch ex As Exception
            MessageBox.Show("Zemam param. od konfig: " & ex.Message)
            Try
                sqlReader.Close()
            Catch ex2 As Exception
            End Try
        End Try

        UnvSQL.ZatvoriServerSQL(True, False)

        Return sRes
    End Function

    Public Shared Function ZemiStrOdReader(ByVal ImePole As String, ByVal sqlRead As SqlClient.SqlDataReader) As String
        Dim sVred As String = ""
        Try
            With sqlRead
                sVred = Konv.ObjVoStr(.Item(ImePole))
            End With
        Catch ex As Exception
        End Try
        Return sVred
    End Function

    ''' <summary>
    ''' A missing column or a value that cannot be converted gives 0 rather than an error.
    ''' </summary>
    Public Shared Function ZemiDecOdReader(ByVal ImePole As String, ByVal sqlRead As SqlClient.SqlDataReader) As Decimal
        Dim decVred As Decimal = 0
        Try
            With sqlRead
                decVred = Konv.ObjVoDec(.Item(ImePole))
            End With
        Catch ex As Exception
        End Try
        Return decVred
    End Function
End Class
