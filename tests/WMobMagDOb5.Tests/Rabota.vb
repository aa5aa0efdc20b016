Imports WMobMagDOb5

''' <summary>
''' WMobMagDOb5 as a user reaches it: a fresh local database with the try settings, Sub Main, the main screen.
''' </summary>
Module Rabota
    Public ReadOnly Property PatekaExe As String
        Get
            Return IO.Path.GetDirectoryName(GetType(modPrv).Assembly.Location)
        End Get
    End Property

    ''' <summary>A fresh local database, the try settings changed by Sql.</summary>
    Public Function NovaBaza(Optional ByVal Sql As String = "") As String
        Dim Baza = NovaLokalnaBaza("004_WMobMagDOb5/src/LokalnaBaza.sql", "stubs/eKonfig004.sql", PatekaExe)
        If Sql <> "" Then Sqlite3(Baza, Sql)
        Return Baza
    End Function

    ''' <summary>
    ''' Sub Main starts, Cekor runs on frmGlavna once it shows, then the program is left (the exit question
    ''' answered Yes). The windows Cekor opens go to Odgovor; a question (MsgKraj) is kept as "? Poraka" and,
    ''' unless Odgovor answers it, answered No. Returns the message boxes, then the questions.
    ''' </summary>
    Public Function SoGlavna(ByVal Cekor As Action(Of frmGlavna), Optional ByVal Odgovor As Action(Of Form) = Nothing) As List(Of String)
        Dim Gotovo As Boolean = False
        Dim Prasanja As New List(Of String)
        Dim Poraki = SoProzorci(AddressOf modPrv.Main,
                                    Sub(f)
                                        If TypeOf f Is frmGlavna Then
                                            Try
                                                Cekor(f)
                                            Finally
                                                Gotovo = True
                                            End Try
                                        ElseIf Gotovo AndAlso TypeOf f Is MsgKraj Then
                                            f.DialogResult = DialogResult.Yes
                                        Else
                                            If TypeOf f Is MsgKraj Then Prasanja.Add(("? " & CType(f, MsgKraj).Poraka).Trim())
                                            If Odgovor IsNot Nothing Then Odgovor(f)
                                        End If
                                    End Sub, True)
        Poraki.AddRange(Prasanja)
        Return Poraki
    End Function
End Module
