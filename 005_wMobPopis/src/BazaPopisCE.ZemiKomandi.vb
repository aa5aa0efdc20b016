' Adds lazily built, cached commands to the partial class BazaPopisCE for reading the ePopis table
' and the eKatArt article table, plus CmdInicSiteDrugi to dispose and reset them. Each Podgotvi
' method creates and prepares its command against cn on the first call and leaves it untouched
' afterwards. Callers then set Parameters(0) where there is one, and execute. Because each field
' is assigned before its Try, a command whose setup threw stays in place and is reused until the
' reset.
Option Strict On
Option Explicit On 

Imports System.Data.SqlServerCe

Partial Public Class BazaPopisCE


    Public Shared cmdKartArtZaPopis As SqlCeCommand
    Public Shared cmdZemiStrPopNiza As SqlCeCommand
    Public Shared cmdZemiStrPop As SqlCeCommand
    Public Shared cmdZemiStrPopOper As SqlCeCommand
    Public Shared cmdZemiKartArtOper As SqlCeCommand


    ''' <summary>
    ''' Sets every command to Nothing so each is rebuilt on next use, picking up the current
    ''' cn. CmdInicSite in BazaPopisCE.vb calls it.
    ''' </summary>
    Private Shared Sub CmdInicSiteDrugi()
        If cmdKartArtZaPopis IsNot Nothing Then cmdKartArtZaPopis.Dispose()
        cmdKartArtZaPopis = Nothing
        If cmdZemiStrPopNiza IsNot Nothing Then cmdZemiStrPopNiza.Dispose()
        cmdZemiStrPopNiza = Nothing
        If cmdZemiStrPop IsNot Nothing Then cmdZemiStrPop.Dispose()
        cmdZemiStrPop = Nothing
        If cmdZemiStrPopOper IsNot Nothing Then cmdZemiStrPopOper.Dispose()
        cmdZemiStrPopOper = Nothing
        If cmdZemiKartArtOper IsNot Nothing Then cmdZemiKartArtOper.Dispose()
        cmdZemiKartArtOper = Nothing

    End Sub

    Public Shared Sub PodgotviZemiStrPopNiza()
        If (Not cmdZemiStrPopNiza Is Nothing) Then
            ' postoi veke
        Else
            ' treba da se pravi
            cmdZemiStrPopNiza = New SqlCeCommand
            Try
                With cmdZemiStrPopNiza
                    .Connection = cn
                    .CommandType = CommandType.Text
                    ' Returns every ePopis row with no filter, so this command has no parameters
                    ' to set.
                    .CommandText = "Select * From ePopis"
                    .Parameters.Clear()

                    .Prepare()
                End With
            Catch sqlExc As SqlCeException
                PrikaziCEGreska(sqlExc)
            Catch exc As Exception
                MessageBox.Show(exc.Message)
            End Try
        End If
    End Sub

    Public Shared Sub PodgotviZemiStr()
        If (Not cmdZemiStrPop Is Nothing) Then
            ' postoi veke
        Else
            ' treba da se pravi
            cmdZemiStrPop = New SqlCeCommand
            Try
                With cmdZemiStrPop
                    .Connection = cn
                    .CommandType = CommandType.Text
                    ' The single ? is bound through Parameters(0), which the caller sets to the
                    ' PopisID before executing.
                    .CommandText = "Select * From ePopis Where PopisID= ? "
                    .Parameters.Clear()
                    .Parameters.Add(New SqlCeParameter("PopisID", SqlDbType.Int))
                    .Prepare()
                End With
            Catch sqlExc As SqlCeException
                PrikaziCEGreska(sqlExc)
            Catch exc As Exception
                MessageBox.Show(exc.Message)
            End Try
        End If
    End Sub

    Public Shared Sub PodgotviZemiStrOper()
        If (Not cmdZemiStrPopOper Is Nothing) Then
            ' postoi veke
        Else
            ' treba da se pravi
            cmdZemiStrPopOper = New SqlCeCommand
            Try
                With cmdZemiStrPopOper
                    .Connection = cn
                    .CommandType = CommandType.Text
                    ' Filters ePopis by Operater; the caller supplies the operator text in
                    ' Parameters(0).
                    .CommandText = "Select * From ePopis Where Operater=? "
                    .Parameters.Clear()
                    ' NVarChar sized to the largest nvarchar length; the operator value is bound as passed.
                    .Parameters.Add(New SqlCeParameter("Operater", SqlDbType.NVarChar, 4000))
                    .Prepare()
                End With
            Catch sqlExc As SqlCeException
                PrikaziCEGreska(sqlExc)
            Catch exc As Exception
                MessageBox.Show(exc.Message)
            End Try
        End If
    End Sub

    Public Shared Sub PodgotviZemiStrArtOper()
        If (Not cmdZemiKartArtOper Is Nothing) Then
            ' postoi veke
        Else
            ' treba da se pravi
            cmdZemiKartArtOper = New SqlCeCommand
            Try
                With cmdZemiKartArtOper
                    .Connection = cn
                    .CommandType = CommandType.Text
                    ' Returns the operator's articles except the one whose Sifra_Art is exactly
                    ' the text '2'; because the comparison is against a string, a code such as
                    ' '02' is not excluded.
                    .CommandText = "Select * From eKatArt Where Operater=? and Sifra_Art<>'2'"
                    .Parameters.Clear()
                    .Parameters.Add(New SqlCeParameter("Operater", SqlDbType.NVarChar, 4000))
                    .Prepare()
                End With
            Catch sqlExc As SqlCeException
                PrikaziCEGreska(sqlExc)
            Catch exc As Exception
                MessageBox.Show(exc.Message)
            End Try
        End If
    End Sub


End Class
