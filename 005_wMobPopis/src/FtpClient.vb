' Transfers single files to and from an FTP server on port 21 through the WinINet functions
' declared below, using a direct, passive-mode connection and binary transfers. Each shared method
' opens an internet handle, connects, changes to the remote directory rdir, then puts or gets the
' file. A failed step throws an empty exception only to reach Catch. Catch turns the last Win32
' error, or the server's response text for extended errors, into a new exception with an "Error:"
' message. Finally closes whichever handles were obtained, on success and failure alike.
Imports System.Text
Imports System.Runtime.InteropServices

Public Class FtpClient

  Private Declare Function FtpSetCurrentDirectory Lib "wininet.dll" (ByVal hConnect As Integer, ByVal lpszDirectory As String) As Boolean
  Private Declare Function InternetConnect Lib "wininet.dll" (ByVal hInternet As Integer, ByVal lpszServerName As String, ByVal nServerPort As Integer, ByVal lpszUserName As String, ByVal lpszPassword As String, ByVal dwService As Integer, ByVal dwFlags As Integer, ByVal dwContext As Integer) As Integer
  Private Declare Function FtpPutFile Lib "wininet.dll" (ByVal hFtpSession As Integer, ByVal lpszLocalFile As String, ByVal lpszRemoteFile As String, ByVal dwFlags As Integer, ByVal dwContext As Integer) As Boolean
  Private Declare Function FtpGetFile Lib "wininet.dll" (ByVal hFtpSession As Integer, ByVal lpszRemoteFile As String, ByVal lpszNewFile As String, ByVal fFailIfExists As Boolean, ByVal dwFlagsAndAttributes As Integer, ByVal dwFlags As Integer, ByVal dwContext As Integer) As Boolean
  Private Declare Function InternetGetLastResponseInfo Lib "wininet.dll" (ByRef lpdwError As Integer, ByVal lpszBuffer As System.Text.StringBuilder, ByRef lpdwBufferLength As Integer) As Boolean
  Private Declare Function InternetCloseHandle Lib "wininet.dll" (ByVal hInternet As Integer) As Boolean
  Private Declare Function InternetOpen Lib "wininet.dll" (ByVal sAgent As String, ByVal lAccessType As Integer, ByVal sProxyName As String, ByVal sProxyBypass As String, ByVal lFlags As Integer) As Integer

  ''' <summary>
  ''' Character capacity of the buffer that receives the server's last response text.
  ''' </summary>
  Const MaxErrorBufferSize As Integer = 1024
  ''' <summary>
  ''' WinINet code meaning the server returned an extended error whose text must be fetched with
  ''' InternetGetLastResponseInfo.
  ''' </summary>
  Const ERROR_INTERNET_EXTENDED_ERROR As Integer = 12003
  Const INTERNET_FLAG_TRANSFER_BINARY As Integer = &H2

  Const INTERNET_SERVICE_FTP As Integer = 1
  Const INTERNET_OPEN_TYPE_DIRECT As Integer = 1
  ''' <summary>
  ''' Passed to InternetConnect so data connections are opened in passive mode.
  ''' </summary>
  Const INTERNET_FLAG_PASSIVE As Integer = &H8000000

  Private Sub ZemiSetinzi()

    Dim dsXMLInfo As DataSet = New DataSet()
    dsXMLInfo.Tables.Add("Settings")
    dsXMLInfo.Tables(0).Columns.Add("")

  End Sub

  Public Shared Sub UploadFile(ByVal fileName As String,
  ByVal host As String, ByVal username As String,
  ByVal password As String, ByVal rdir As String)
    Dim hInternetSession As Integer
    Dim hFTPSession As Integer

    Try
      ' The agent string is fixed, and the direct access type means no proxy is used.
      hInternetSession = InternetOpen("test", INTERNET_OPEN_TYPE_DIRECT, Nothing, Nothing, 0)
      hFTPSession = InternetConnect(hInternetSession, host, 21, username,
      password, INTERNET_SERVICE_FTP, INTERNET_FLAG_PASSIVE, 0)

      ' A zero handle means connecting or logging in failed; the throw only routes control into
      ' Catch.
      If hFTPSession = 0 Then
        Throw New Exception
      Else
        Dim bLogon As Boolean = FtpSetCurrentDirectory(hFTPSession, rdir)

        If bLogon = False Then
          Throw New Exception
        Else
          ' The remote name is the local path with the configured base path removed; for example,
          ' if PatekaKonfig were "\App\" then "\App\popis.xml" is stored in rdir as "popis.xml".
          bLogon = FtpPutFile(hFTPSession, fileName,
           fileName.Replace(wMobPopis.modPrv.PatekaKonfig, ""), INTERNET_FLAG_TRANSFER_BINARY, 0)
          If bLogon = False Then
            Throw New Exception
          End If
          If bLogon = False Then
            Throw New Exception
          End If
        End If
      End If

    Catch
      ' Read first, before any other API call can overwrite the last error.
      Dim iErr As Integer = Marshal.GetLastWin32Error()

      If iErr = ERROR_INTERNET_EXTENDED_ERROR Then
        Dim iLen As Integer
        Dim sError As New System.Text.StringBuilder(MaxErrorBufferSize)
        iLen = MaxErrorBufferSize
        ' iErr is passed ByRef and overwritten with the server's code, but only the text in sError
        ' goes into the message.
        InternetGetLastResponseInfo(iErr, sError, iLen)
        Throw New Exception("Error:" & sError.ToString())
      Else
        Throw New Exception("Error:" & iErr)
      End If

    Finally
      ' A handle stays 0 if its call failed or never ran, so only opened handles are closed, the
      ' FTP session before the internet handle it was made from.
      If hFTPSession > 0 Then InternetCloseHandle(hFTPSession)
      If hInternetSession > 0 Then InternetCloseHandle(hInternetSession)
    End Try
  End Sub

  Public Shared Sub DownloadFile(ByVal fileName As String,
  ByVal host As String, ByVal username As String,
  ByVal password As String, ByVal rdir As String)
    Dim hInternetSession As Integer
    Dim hFTPSession As Integer, stPatekaTemp As String
    ' Downloads always land in the \Temp folder under the remote file's name.
    stPatekaTemp = "\Temp" & "\"

    Try
      hInternetSession = InternetOpen("test", INTERNET_OPEN_TYPE_DIRECT, Nothing, Nothing, 0)
      hFTPSession = InternetConnect(hInternetSession, host, 21, username,
      password, INTERNET_SERVICE_FTP, INTERNET_FLAG_PASSIVE, 0)

      If hFTPSession = 0 Then
        Throw New Exception
      Else
        Dim bLogon As Boolean = FtpSetCurrentDirectory(hFTPSession, rdir)

        If bLogon = False Then
          Throw New Exception
        Else
          ' bLogon is True here, so it is passed as fFailIfExists and the download fails if \Temp
          ' already holds a file of that name.
          bLogon = FtpGetFile(hFTPSession, fileName, stPatekaTemp + fileName,
           bLogon, 1, INTERNET_FLAG_TRANSFER_BINARY, 0)
          If bLogon = False Then
            Throw New Exception
          End If
        End If
      End If

    Catch
      ' Same error translation as UploadFile.
      Dim iErr As Integer = Marshal.GetLastWin32Error()

      If iErr = ERROR_INTERNET_EXTENDED_ERROR Then
        Dim iLen As Integer
        Dim sError As New System.Text.StringBuilder(MaxErrorBufferSize)
        iLen = MaxErrorBufferSize
        InternetGetLastResponseInfo(iErr, sError, iLen)
        Throw New Exception("Error:" & sError.ToString())

      Else
        Throw New Exception("Error:" & iErr)
      End If

    Finally
      If hFTPSession > 0 Then InternetCloseHandle(hFTPSession)
      If hInternetSession > 0 Then InternetCloseHandle(hInternetSession)
    End Try
  End Sub

End Class
