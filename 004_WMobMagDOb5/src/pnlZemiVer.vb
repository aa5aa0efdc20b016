Imports wMobSerPec
Imports System.Data.SqlClient
Imports System.Data.SqlServerCe
Imports System.IO

Partial Public Class pnlZemiVer
    Inherits OpstPanel
    Private bIzlezenStatus As frmGlavna.IzlezniStatusi
    Private bVoForma As OpstForm
    ''' <summary>
    ''' Raised with Kraj when the exit button is pressed, so the owning form can close this panel.
    ''' </summary>
    Event BaraIzlez(ByVal IzlStatus As frmGlavna.IzlezniStatusi)
    Private WithEvents txtPoraki As OpstTextBox
    Private WithEvents cmdIzlez As OpstButtonLok
    Private WithEvents cmdZemiVer As OpstButtonLok
    ' The server and its account come from the ftpServer setting (ZemiKonfig).
    Private FTPIPAdresa As String
    Private FTPUsername As String
    Private FTPPassword As String
    ''' <summary>
    ''' The default applies only when the ftpServer value has credentials but no "/" after the host.
    ''' Otherwise ZemiKonfig overwrites it.
    ''' </summary>
    Private FTPDir As String = "wMobVer"

    Public Sub New(ByVal VoForma As OpstForm)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        bVoForma = VoForma
        DrugoInic()
        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub DrugoInic()
        txtPoraki = New OpstTextBox(Me)
        Me.Controls.Add(txtPoraki)
        txtPoraki.Location = New System.Drawing.Point(10, 10)
        txtPoraki.Multiline = True
        ' The message box is sized from the panel's own dimensions, so it depends on the size
        ' InitializeComponent has already set.
        txtPoraki.Height = Me.Height + 70
        txtPoraki.Width = Me.Width + 15
        txtPoraki.ReadOnly = True
        txtPoraki.ScrollBars = ScrollBars.Vertical

        cmdIzlez = New wMobSerPec.OpstButtonLok(Me, 120, 190, 100, 30, "k-izlez")
        cmdZemiVer = New wMobSerPec.OpstButtonLok(Me, 10, 190, 100, 30, "k-zemiver")

        Prikazi()
    End Sub
    Private Sub Prikazi()
    End Sub
    ReadOnly Property IzlStatus() As frmGlavna.IzlezniStatusi
        Get
            Return bIzlezenStatus
        End Get
    End Property
    Private Sub cmdIzlez_Kliknat() Handles cmdIzlez.Kliknat
        CistoPonisti()
    End Sub
    Private Sub CistoPotvrdi()
        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Potvrda)
    End Sub
    Private Sub CistoPonisti()
        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Kraj)
    End Sub

    ''' <summary>
    ''' Selects the whole text of the focused TextBox so typing replaces it.
    ''' </summary>
    Private Sub Selekt_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim txtKont As TextBox = CType(sender, TextBox)
        txtKont.SelectAll()
    End Sub 'Selekt_GotFocus
    ''' <summary>
    ''' The update runs as download, then apply, then log, then an optional restart. Each step runs
    ''' only if the previous one returned True.
    ''' </summary>
    Private Sub cmdZemiVer_Kliknat() Handles cmdZemiVer.Kliknat
        cmdIzlez.Enabled = False
        cmdZemiVer.Enabled = False
        If PrevzemiFTP() Then

            If KopirajOdTemp() Then
                SaveTextToFile(txtPoraki.Text)
                If Msg.Kazi("k-restart", "", False) = True Then
                    Application.Exit()
                End If

            End If
        End If
        ' Only the exit button is re-enabled, so the download button stays disabled after one
        ' attempt, whatever the result.
        cmdIzlez.Enabled = True
    End Sub

    ''' <summary>
    ''' Overwrites a per-org-unit log file under PatekaKonfig with the message text, then uploads it
    ''' to the same FTP account and folder used for the download. Any failure is shown in the
    ''' message box and returns False.
    ''' </summary>
    Function SaveTextToFile(ByVal strData As String) As Boolean
        Dim FILE_NAME As String = modPrv.PatekaKonfig + "LogOE" + modPrv.TekovnaOrgEd + ".log"
        Dim bAns As Boolean = False
        Try
            Dim objReader As StreamWriter
            objReader = New StreamWriter(FILE_NAME)
            objReader.Write(strData)
            objReader.Close()
            FtpClient.UploadFile(FILE_NAME, FTPIPAdresa, FTPUsername, FTPPassword, FTPDir)
            bAns = True
        Catch Ex As Exception
            Poraka(Ex.Message)
            bAns = False
        End Try
        Return bAns
    End Function


    ''' <summary>
    ''' Files in \Temp ending in .sql are executed against cn instead of copied. Files ending in
    ''' .xml go to PatekaXml, and every other file goes to PatekaKonfig, overwriting existing
    ''' copies.
    ''' </summary>
    Private Function KopirajOdTemp() As Boolean
        Try
            For Each sFile As String In System.IO.Directory.GetFiles("\Temp")
                If sFile.ToLower.EndsWith(".sql") Then
                    IzvrsiSQL(sFile)
                Else
                    Dim sDestFile As String = PatekaKonfig + Path.GetFileName(sFile)
                    If sFile.ToLower.EndsWith(".xml") Then
                        sDestFile = PatekaXml + Path.GetFileName(sFile)
                    End If

                    Dim FajlovShifnata As FileInfo = New FileInfo(sFile)
                    Dim FajlovDestShifnata As FileInfo = New FileInfo(sDestFile)

                    'vo slucaj da nemoze da se prekopira (vo slucaj deka e file vo primer konfig. vo use.)
                    If System.IO.File.Exists(sDestFile) Then
                        ' Clears the read-only flag so CopyTo with overwrite can replace the
                        ' destination.
                        If (FajlovDestShifnata.Attributes And FileAttributes.ReadOnly) Then FajlovDestShifnata.Attributes = FajlovDestShifnata.Attributes And Not FileAttributes.ReadOnly
                    End If
                    Try
                        Poraka("Copy " + sDestFile + "....")
                        FajlovShifnata.CopyTo(sDestFile, True)
                    Catch ex As Exception
                        ' If the copy fails because the destination is in use, any old .tmp
                        ' leftover is removed. The current file is renamed to .tmp and the copy is
                        ' retried once. A second failure reaches the outer catch, which stops
                        ' processing the remaining files.
                        Dim FajlTemp As FileInfo = New FileInfo(sDestFile & ".tmp")
                        If FajlTemp.Exists Then
                            If (FajlTemp.Attributes And FileAttributes.ReadOnly) Then FajlTemp.Attributes = FajlTemp.Attributes And Not FileAttributes.ReadOnly
                            FajlTemp.Delete()
                        End If
                        FajlovDestShifnata.MoveTo(sDestFile & ".tmp")
                        FajlovShifnata.CopyTo(sDestFile, True)
                    End Try
                End If
            Next
        Catch ex As Exception
            Poraka(ex.Message)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Runs only the text between #BEGIN and #END marker lines, with each block sent as one
    ''' command. Lines outside blocks are ignored, and a block with no closing #END is never run. It
    ''' returns False only when the file does not exist.
    ''' </summary>
    Private Function IzvrsiSQL(ByVal sFileSql As String) As Boolean
        Poraka("Exec " + sFileSql + "....")
        Dim bExecute As Boolean
        bExecute = False
        Dim sKomanda As String
        sKomanda = ""
        If System.IO.File.Exists(sFileSql) Then
            Dim objReader As System.IO.StreamReader

            objReader = New System.IO.StreamReader(sFileSql)
            Do While objReader.Peek() <> -1
                Dim linija As String
                linija = objReader.ReadLine()
                ' The colon puts both statements in the Then clause. On #END, accumulation stops
                ' and the collected text runs if it is not blank. This check comes before the
                ' append, so the #END line itself is never added.
                If linija.ToUpper.Trim = "#END" Then bExecute = False : If sKomanda.Trim <> "" Then IzvrsiKomandaSql(sKomanda)
                If linija.ToUpper.Trim = "#END" Then sKomanda = ""

                If bExecute Then sKomanda = sKomanda & " " & linija
                ' This check comes after the append, so the #BEGIN line is not added and
                ' collection starts from the next line. For example, "#BEGIN / a / b / #END" runs
                ' " a b".
                If linija.ToUpper.Trim = "#BEGIN" Then bExecute = True

            Loop
            objReader.Close()
        Else
            Return False
        End If
        Return True

    End Function

    ''' <summary>
    ''' A SQL error is only reported in the message box and does not stop the script, so later
    ''' blocks still run.
    ''' </summary>
    Private Function IzvrsiKomandaSql(ByVal sKomanda As String) As Boolean
        Using myCmd As SqlCeCommand = New SqlCeCommand

        With myCmd
            .Connection = cn
            .CommandText = sKomanda
            Try
                .ExecuteNonQuery()
            Catch IzlezenEx As SqlCeException
                Poraka(sKomanda & "ERROR : " & IzlezenEx.Message)
            End Try
        End With
        End Using
    End Function

    ''' <summary>
    ''' The steps are parse the settings, empty \Temp, fetch FileList.txt, then fetch each listed
    ''' name. The first failure returns False, so KopirajOdTemp is not reached with a partial set.
    ''' </summary>
    Private Function PrevzemiFTP() As Boolean
        'Zemi od FTP se so odreden prefix i vo temp dir se snima
        If ZemiKonfig() Then
            If BrisiOdTemp() Then
                If ZemiFile("FileList.txt") Then
                    Dim vFileList As ArrayList = SrediFileList()
                    For Each oFile As Object In vFileList
                        If Not ZemiFile(oFile.ToString) Then
                            Return False
                        End If
                    Next
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Else
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Clears read-only flags before deleting so that stale files from an earlier run cannot block
    ''' the new download.
    ''' </summary>
    Private Function BrisiOdTemp() As Boolean
        Try
            For Each sFile As String In System.IO.Directory.GetFiles("\Temp")
                If System.IO.File.Exists(sFile) Then
                    Dim fFile As FileInfo = New FileInfo(sFile)
                    If (fFile.Attributes And FileAttributes.ReadOnly) Then fFile.Attributes = fFile.Attributes And Not FileAttributes.ReadOnly
                    fFile.Delete()
                End If
            Next
        Catch ex As Exception
            Poraka(ex.Message)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Reads each line of \Temp\FileList.txt as one file name. A missing list is only reported and
    ''' gives an empty list, so no further files are fetched.
    ''' </summary>
    Private Function SrediFileList() As ArrayList
        Dim vTemp As ArrayList = New ArrayList
        Dim FILE_NAME As String = "\Temp\FileList.txt"
        If File.Exists(FILE_NAME) Then
            Dim objReader As StreamReader
            objReader = New StreamReader(FILE_NAME)
            Do While objReader.Peek() <> -1
                vTemp.Add(objReader.ReadLine())
            Loop
            objReader.Close()
        Else
            Poraka("File Does Not Exist" + FILE_NAME)
        End If
        Return vTemp
    End Function
    Private Function ZemiKonfig() As Boolean
        Dim sURL As String = zemiUrl.ftpServer.Trim

        If sURL.StartsWith("ftp://") Then
            sURL = sURL.Replace("ftp://", "")
        End If
        Try
            ' Credentials are used only when both ":" and "@" appear after the first character.
            If sURL.IndexOf(":") > 0 AndAlso sURL.IndexOf("@") > 0 Then
                'Ja zema vistinskata vrednost
                FTPUsername = sURL.Substring(0, sURL.IndexOf(":"c))
                FTPPassword = sURL.Substring(sURL.IndexOf(":"c) + 1, sURL.IndexOf("@"c) - sURL.IndexOf(":"c) - 1)
                FTPIPAdresa = sURL.Substring(sURL.IndexOf("@"c) + 1)
                ' For example, "host/dir/sub" takes "dir" as the folder. Only the second segment
                ' is kept.
                If sURL.Substring(sURL.IndexOf("@"c) + 1).IndexOf("/"c) > 0 Then
                    FTPDir = FTPIPAdresa.Split("/"c)(1)
                    FTPIPAdresa = FTPIPAdresa.Split("/"c)(0)
                Else
                    FTPIPAdresa = sURL.Substring(sURL.IndexOf("@"c) + 1)
                End If
            Else
                ' Without credentials, fixed anonymous login values are used and the value must
                ' contain "/". With "host" alone, the index 1 lookup throws, which is reported and
                ' returns False.
                FTPUsername = "anonymous"
                FTPPassword = "user@example.com"
                FTPDir = sURL.Split("/"c)(1)
                FTPIPAdresa = sURL.Split("/"c)(0)
            End If

            Return True
        Catch ex As Exception
            Poraka(ex.Message)
            Return False
        End Try


    End Function
    ''' <summary>
    ''' Each file is fetched with the account and folder set by ZemiKonfig, so that method must run
    ''' first. Errors are reported and give False.
    ''' </summary>
    Private Function ZemiFile(ByVal FileName As String) As Boolean
        Try
            Poraka("Downloading " + FileName + ".....")
            FtpClient.DownloadFile(FileName, FTPIPAdresa, FTPUsername, FTPPassword, FTPDir)
            Return True
        Catch ex As Exception
            Poraka(ex.Message)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Appends one line to the message box and scrolls to the caret so progress stays visible.
    ''' </summary>
    Private Sub Poraka(ByVal str As String)
        txtPoraki.Text = txtPoraki.Text + str + vbCrLf
        txtPoraki.ScrollToCaret()
    End Sub
End Class
