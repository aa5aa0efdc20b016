' Uploads or downloads a single file over FTP through the WinInet functions declared below. Each
' public method follows the same sequence: open an Internet session, connect to the host on port
' 21 in passive mode, change to the remote directory, then transfer in binary mode. Any failed
' step throws a bare exception. The handler reads the last Win32 error and rethrows it as a new
' exception carrying either the server's response text or the numeric code. The Finally block
' closes the connection handle and then the session handle, skipping any that stayed zero.
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Text

Public Class FtpClient
    ''' <summary>
    ''' Capacity of the StringBuilder, and the length passed by reference, when the server's last
    ''' response text is read, so at most this many characters come back.
    ''' </summary>
    Private Const MaxErrorBufferSize As Integer = 1024
    Private Const ERROR_INTERNET_EXTENDED_ERROR As Integer = 12003
    Private Const INTERNET_FLAG_TRANSFER_BINARY As Integer = &H2
    Private Const INTERNET_SERVICE_FTP As Integer = 1
    Private Const INTERNET_OPEN_TYPE_DIRECT As Integer = 1
    ''' <summary>
    ''' Passive mode has the client open the data connection; both transfer methods connect with it.
    ''' </summary>
    Private Const INTERNET_FLAG_PASSIVE As Integer = &H8000000

    'wininet.dll API Functions here (used for FTP):
    <DllImport("wininet.dll", SetLastError:=True)> _
    Private Shared Function FtpSetCurrentDirectory(ByVal hConnect As Integer, ByVal lpszDirectory As String) As Boolean
    End Function

    <DllImport("wininet.dll", SetLastError:=True)> _
    Private Shared Function InternetConnect(ByVal hInternet As Integer, _
                                            ByVal lpszServerName As String, _
                                            ByVal nServerPort As Integer, _
                                            ByVal lpszUserName As String, _
                                            ByVal lpszPassword As String, _
                                            ByVal dwService As Integer, _
                                            ByVal dwFlags As Integer, _
                                            ByVal dwContext As Integer) As Integer
    End Function

    <DllImport("wininet.dll", SetLastError:=True)> _
    Private Shared Function FtpPutFile(ByVal hFtpSession As Integer, ByVal lpszLocalFile As String, ByVal lpszRemoteFile As String, ByVal dwFlags As Integer, ByVal dwContext As Integer) As Boolean
    End Function

    <DllImport("wininet.dll", SetLastError:=True)> _
    Private Shared Function FtpGetFile(ByVal hFtpSession As Integer, ByVal lpszRemoteFile As String, ByVal lpszNewFile As String, ByVal fFailIfExists As Boolean, ByVal dwFlagsAndAttributes As Integer, ByVal dwFlags As Integer, ByVal dwContext As Integer) As Boolean
    End Function

    <DllImport("wininet.dll", SetLastError:=True)> _
    Private Shared Function InternetGetLastResponseInfo(ByRef lpdwError As Integer, ByVal lpszBuffer As StringBuilder, ByRef lpdwBufferLength As Integer) As Boolean
    End Function

    <DllImport("wininet.dll", SetLastError:=True)> _
    Private Shared Function InternetCloseHandle(ByVal hInternet As Integer) As Boolean
    End Function

    <DllImport("wininet.dll", SetLastError:=True)> _
    Private Shared Function InternetOpen(ByVal sAgent As String, ByVal lAccessType As Integer, ByVal sProxyName As String, ByVal sProxyBypass As String, ByVal lFlags As Integer) As Integer
    End Function


    Private Sub ZemiSetinzi()

        Dim DSZnimiPod As New DataSet
        DSZnimiPod.Tables.Add("Settings")
        DSZnimiPod.Tables(0).Columns.Add("")
    End Sub

    Public Shared Sub UploadFile(ByVal fileName As String, ByVal host As String, ByVal username As String, ByVal password As String, ByVal rdir As String)
        Dim hInternet As Integer
        Dim hFtpSession As Integer

        Try
            'Open Internet session and connect to FTP server
            hInternet = InternetOpen("test", INTERNET_OPEN_TYPE_DIRECT, vbNullString, vbNullString, 0)
            ' A zero session handle from InternetOpen makes this call fail and return zero as
            ' well, so the check below also catches a failed session open.
            hFtpSession = InternetConnect(hInternet, host, 21, username, password, INTERNET_SERVICE_FTP, INTERNET_FLAG_PASSIVE, 0)
            If hFtpSession = 0 Then Throw New Exception

            'Set Working Directory ath FTP server
            Dim success As Boolean
            ' The remote file names used by the transfer calls are relative to this directory, so
            ' the change must succeed before any transfer.
            success = FtpSetCurrentDirectory(hFtpSession, rdir)
            If (Not success) Then Throw New Exception

            'Upload file
            success = FtpPutFile(hFtpSession, fileName, fileName.Replace(PatekaKonfig, ""), INTERNET_FLAG_TRANSFER_BINARY, 0)
            ' The upload above names the remote file as the local path with every occurrence of
            ' PatekaKonfig removed, so PatekaKonfig followed by name.txt is stored as name.txt in
            ' rdir.
            If (Not success) Then Throw New Exception

            If (Not success) Then Throw New Exception

        Catch e As Exception

            ' Every Throw in the Try follows a DllImport call declared with SetLastError, so the
            ' error saved by that failing call is still the latest one here; the caught exception
            ' e is discarded.
            Dim iError As Integer = Marshal.GetLastWin32Error

            ' For this error the server's reply explains the failure: InternetGetLastResponseInfo
            ' overwrites iError and iLength by reference and fills sError up to MaxErrorBufferSize
            ' characters.
            If (iError = ERROR_INTERNET_EXTENDED_ERROR) Then
                Dim sError As StringBuilder = New StringBuilder(MaxErrorBufferSize)
                Dim iLength As Integer = MaxErrorBufferSize

                InternetGetLastResponseInfo(iError, sError, iLength)

                Throw New Exception("Error:" + sError.ToString)

            Else
                Throw New Exception("Error:" & iError)

            End If
        Finally
            'Close all connection
            If (hFtpSession > 0) Then InternetCloseHandle(hFtpSession)
            ' The session handle is closed after the connection handle that was opened from it; a
            ' zero handle means that step never succeeded, so it is skipped.
            If (hInternet > 0) Then InternetCloseHandle(hInternet)
        End Try

    End Sub

    Public Shared Sub DownloadFile(ByVal fileName As String, ByVal host As String, ByVal username As String, ByVal password As String, ByVal rdir As String)
        Dim hInternet As Integer
        Dim hFtpSession As Integer
        ' Local target folder. The download is saved as this folder plus fileName, so a.txt lands
        ' at \Temp\a.txt.
        Dim rLokDir As String = "\Temp" & "\"


        Try
            'Open Internet session and connect to FTP server
            hInternet = InternetOpen("test", INTERNET_OPEN_TYPE_DIRECT, vbNullString, vbNullString, 0)
            hFtpSession = InternetConnect(hInternet, host, 21, username, password, INTERNET_SERVICE_FTP, INTERNET_FLAG_PASSIVE, 0)
            If hFtpSession = 0 Then Throw New Exception

            'Set Working Directory ath FTP server
            Dim success As Boolean
            success = FtpSetCurrentDirectory(hFtpSession, rdir)
            If (Not success) Then Throw New Exception

            ' success is True here because it passed the check above, so as fFailIfExists it makes
            ' the download fail when the local file already exists.
            success = FtpGetFile(hFtpSession, fileName, rLokDir & fileName, success, 1, INTERNET_FLAG_TRANSFER_BINARY, 0)
            If (Not success) Then Throw New Exception

        Catch e As Exception

            ' Same error translation as in UploadFile: extended errors carry the server response
            ' text, all others only the numeric code.
            Dim iError As Integer = Marshal.GetLastWin32Error

            If (iError = ERROR_INTERNET_EXTENDED_ERROR) Then
                Dim sError As StringBuilder = New StringBuilder(MaxErrorBufferSize)
                Dim iLength As Integer = MaxErrorBufferSize

                InternetGetLastResponseInfo(iError, sError, iLength)

                Throw New Exception("Error:" + sError.ToString)
            Else
                Throw New Exception("Error:" & iError)

            End If
        Finally
            'Close all connection
            If (hFtpSession > 0) Then InternetCloseHandle(hFtpSession)
            If (hInternet > 0) Then InternetCloseHandle(hInternet)
        End Try

    End Sub

End Class
