' Helpers around the shared connection cn and database file ImeBazaCE. KonekcProvAkt reopens the
' connection when it is missing or closed, and PrikaziCEGreska shows every error carried by a
' SqlCeException. KompaktBaza and Snimi close cn, work on the database file, then reconnect
' through PovrziSeCE at the end of their success path. A failure before that point leaves cn
' closed.
Imports System.Data.SqlServerCe
Imports System.IO

Public Class UnvCE

    Public Shared Sub KonekcProvAkt()
        Dim poprazniCN As Boolean = False
        ' Only a missing or Closed connection is rebuilt, and other states are left alone. Errors
        ' from closing the old object are ignored so the reconnect is still tried.
        If cn Is Nothing Then
            poprazniCN = True
        ElseIf (cn.State = ConnectionState.Closed) Then
            poprazniCN = True
        End If

        If poprazniCN Then
            Try
                If Not (cn Is Nothing) Then
                    cn.Close()
                    cn.Dispose()
                End If
            Catch
            End Try
            Try
                modPrv.PovrziSeCE(True)
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End If

    End Sub

    Public Shared Sub PrikaziCEGreska(ByVal eX As System.Data.SqlServerCe.SqlCeException)
        ' Create a message string to display
        ' all errors.  SqlCeException contains 
        ' a collection (SqlCeErrorCollection) that you 
        ' can navigate through and inspect for informative
        ' errors.  Note: even if one error is fatal,
        ' there may be additional informative information in 
        ' in subsequent array items so you need to check to
        ' see if there are additional errors to display.

        Dim errCollection As System.Data.SqlServerCe.SqlCeErrorCollection = eX.Errors
        Dim eCurrError As System.Data.SqlServerCe.SqlCeError
        Dim wStr As String
        Dim innerEx As Exception = eX.InnerException

        ' The inner exception gets its own box first. Then each entry of the error collection gets
        ' one box with hex HResult, message, native error and source, plus only nonzero numeric
        ' and nonempty string parameters, lines split by Chr(13).
        If Not innerEx Is Nothing Then
            MessageBox.Show("Vnatresna greska: " + innerEx.ToString())
        End If

        wStr = ""
        For Each eCurrError In errCollection
            wStr = wStr + "Code: " + eCurrError.HResult.ToString("X") + Chr(13)
            wStr = wStr + "Message:" + eCurrError.Message + Chr(13)
            wStr = wStr + "Minor:" + CStr(eCurrError.NativeError) + Chr(13)
            wStr = wStr + "Source:" + eCurrError.Source + Chr(13)

            ' Notice that the following is an integer array and NOT an error message
            Dim i As Integer
            For Each i In eCurrError.NumericErrorParameters
                If Not (i = 0) Then wStr = wStr + " Num.Par. : " + CStr(i) + Chr(13)
            Next i

            ' Notice that the following is a string array and IS the error  message
            Dim j As String
            For Each j In eCurrError.ErrorParameters
                If Not (j Is Nothing) And Not j = "" Then wStr = wStr + " Err.Par. : " + j + Chr(13)
            Next j
            MessageBox.Show(wStr)
            wStr = ""
        Next eCurrError

    End Sub

    Public Shared Function KompaktBaza(ByVal OtvorenaBaza As Boolean, ByRef Porakata As String) As Boolean
        Dim DirHome As String = "\MobBck"
        Dim ImeBazaCEPateka As String = DirHome + "\wMobTmp.sdf"

        ' Porakata gains one CR/LF line per step, so after a failure its last line names the last
        ' step reached.
        Porakata = ""
        Try
            ' With OtvorenaBaza False the caller must have closed cn already, and no backup copy
            ' is made.
            If OtvorenaBaza Then
                cn.Close()
            End If

            If Not Directory.Exists(DirHome) Then
                Porakata = Porakata + "Otvaram Dir " + DirHome + Chr(13) + Chr(10)
                Directory.CreateDirectory(DirHome)
            End If
            ' A leftover temp file is removed first so the compact target path is free.
            If File.Exists(ImeBazaCEPateka) Then
                Porakata = Porakata + "Brisam " + ImeBazaCEPateka + Chr(13) + Chr(10)
                File.Delete(ImeBazaCEPateka)
            End If

            If OtvorenaBaza Then
                Porakata = Porakata + "Kopiram vo " + PatekaKonfig + "wTrgBck.sdf" + Chr(13) + Chr(10)
                File.Copy(ImeBazaCE, PatekaKonfig + "wTrgBck.sdf", True)
            End If

            Using engine As New SqlCeEngine("Data Source = " + ImeBazaCE)
            Porakata = Porakata + "Pred kompakt vo " + ImeBazaCEPateka + Chr(13) + Chr(10)
            engine.Compact("Data Source = " + ImeBazaCEPateka)
            Porakata = Porakata + "Po kompakt" + Chr(13) + Chr(10)
            End Using
            ' The original is deleted only after Compact succeeded. If Move then fails, the
            ' compacted database exists only at ImeBazaCEPateka.
            Porakata = Porakata + "Brisam " + ImeBazaCE + Chr(13) + Chr(10)
            File.Delete(ImeBazaCE)
            Porakata = Porakata + "Move " + ImeBazaCEPateka + " vo " + ImeBazaCE + Chr(13) + Chr(10)
            File.Move(ImeBazaCEPateka, ImeBazaCE)
            Porakata = Porakata + "Povtorno povrzuvanje " + Chr(13) + Chr(10)
            PovrziSeCE(True)
            BazaSiteCE.CmdInicSite()

            Porakata = Porakata + "Gotovo"
            Return True
        Catch SqlCeEx As SqlCeException
            UnvCE.PrikaziCEGreska(SqlCeEx)
            Return False
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Return False
        End Try
    End Function

    Public Shared Sub Snimi()
        Try
            ' cn is closed before the copy; if the copy throws, PovrziSeCE is skipped and cn stays
            ' closed until a later reconnect. Each call overwrites wTrgBckR.sdf.
            cn.Close()
            File.Copy(ImeBazaCE, PatekaKonfig + "wTrgBckR.sdf", True)
            PovrziSeCE(True)
            MessageBox.Show("BAZATA E SNIMENA")
        Catch SqlCeEx As SqlCeException
            UnvCE.PrikaziCEGreska(SqlCeEx)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

End Class
