' Renders a trimmed text string into a black-on-white bitmap and sends it over a serial port as
' one text line. The line is a header with bytes per row, row count and the X/Y position, followed
' by the image packed one bit per pixel and written as hex pairs. PrintTxtKakoSlikaHex_Brzo sizes
' and draws the bitmap, then locks its bits. It passes them to BmpTextVoHex, which appends the
' packed rows to the StringBuilder that already holds the header. BmpSlikaVoHex packs the same way
' but thresholds the mean of the three colour bytes.
Imports System.IO.Ports
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Text

Public Class TekstKakoSlika

    ''' <summary>
    ''' Returns True only when the port is open and the line was written. Empty text, a null font or
    ''' port, a closed port or any exception (shown in a message box) give False. The top
    ''' wPocniOdLin rows of the drawing are cut off, so the header height is iVisina minus that
    ''' count.
    ''' </summary>
    Public Shared Function PrintTxtKakoSlikaHex_Brzo(ByVal sKojTekst As String, _
                    ByRef pKojPort As SerialPort, _
                    ByVal fKojFont As Font, ByVal iX As Integer, ByVal iY As Integer, _
                    ByVal iSirina As Integer, ByVal iVisina As Integer, _
                    ByVal wPocniOdLin As Integer) As Boolean

        Dim RetVal As Boolean = False

        If sKojTekst = "" Then Return False
        If fKojFont Is Nothing Then Return False
        If pKojPort Is Nothing Then Return False

        Try
            sKojTekst = sKojTekst.Trim

            Dim Dod As Integer
            ' Pads the width up to the next multiple of 8 so each row fills whole bytes, and Dod
            ' ends as the padded width. Example: 100 Mod 8 = 4, so the loop steps to 104, Dod =
            ' 104 and the header carries 104 / 8 = 13 bytes per row. A width already on a
            ' multiple, such as 96, is kept.
            Dod = 8 - (iSirina Mod 8)
            If Dod = 8 Then
                Dod = iSirina
            Else
                Dim wBrDodajDo8 As Integer = 0
                While Dod <> 8
                    iSirina = iSirina + 1
                    Dod = 8 - (iSirina Mod 8)
                End While
                Dod = iSirina
            End If

            Dim TekstLayout As New RectangleF(0, 0, iSirina, iVisina)
            Dim drawFormat As New StringFormat With _
                   {.Alignment = StringAlignment.Near, .LineAlignment = StringAlignment.Near}

            Dim bmp As New System.Drawing.Bitmap(iSirina, iVisina, Imaging.PixelFormat.Format24bppRgb)
            Dim gr As Graphics
            gr = System.Drawing.Graphics.FromImage(bmp)

            Dim brBela As New Drawing.SolidBrush(Color.White)
            Dim brCrna As New Drawing.SolidBrush(Color.Black)

            With gr
                .FillRectangle(brBela, 0, 0, iSirina, iVisina)
                .DrawString(sKojTekst, fKojFont, brCrna, TekstLayout, drawFormat)
            End With

            gr.Dispose()
            brBela.Dispose()
            brCrna.Dispose()

            ' Example: iVisina 40 with wPocniOdLin 4 gives 36 rows, so at width 104 the hex part
            ' is 13 * 36 = 468 bytes, or 936 characters.
            Dim vkHeight As Integer = iVisina - wPocniOdLin

            Dim sSlikaEGXX As String
            sSlikaEGXX = "EG " + CInt(Dod / 8).ToString + " " + _
                         vkHeight.ToString + " " + _
                         iX.ToString + " " + _
                         iY.ToString + " "

            Dim strBuilder As StringBuilder = New StringBuilder
            strBuilder.Append(sSlikaEGXX)
            Dim bmpData As BitmapData = bmp.LockBits(New Rectangle(0, 0, iSirina, iVisina), Imaging.ImageLockMode.ReadWrite, PixelFormat.Format24bppRgb)

            BmpTextVoHex(bmpData, strBuilder, wPocniOdLin)
            bmp.UnlockBits(bmpData)
            bmp.Dispose()
            sSlikaEGXX = strBuilder.ToString

            If pKojPort.IsOpen Then
                pKojPort.WriteLine(sSlikaEGXX)
                ' The thread is held for 500 ms after each write, so back-to-back calls reach the
                ' port at least that far apart.
                System.Threading.Thread.Sleep(500)

                sSlikaEGXX = String.Empty
                RetVal = True
            End If


        Catch ioex As IO.IOException
            MsgBox(ioex.Message, MsgBoxStyle.Critical, "IO Exception")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Exception")

        End Try

        Return RetVal
    End Function

    Private Shared Sub BmpTextVoHex(ByRef bmpData As BitmapData, _
                                       ByRef strBuilder As StringBuilder, _
                                       ByVal wPocniOdLin As Integer)
        Dim m As Integer
        Dim x As Integer
        Dim k As Integer
        Dim z As Integer

        ' Take each pixel and set it in the packed format (8 pixels per byte)
        Dim ptrBmp As IntPtr = bmpData.Scan0
        Dim bytes As Integer = (bmpData.Stride * bmpData.Height)
        Dim rgbArrValues(bytes - 1) As Byte
        Runtime.InteropServices.Marshal.Copy(ptrBmp, rgbArrValues, 0, bytes)

        ' Starts at the first byte of row wPocniOdLin, skipping the rows above. The padded width
        ' makes the stride width*3 a multiple of 4 with no row padding, so each 3-byte step is one
        ' pixel across row ends. Only the first stored byte of each pixel is read, since the
        ' drawing is black on white.
        Dim iz As Integer = wPocniOdLin * bmpData.Stride
        m = &H80       ' Mask byte for setting the bits, starts at b 1000 0000
        k = 0          ' Byte being built from 8 mono pixels
        x = 0
        z = 0          ' Inverted color value of the pixel

        For n As Integer = iz To bytes - 1 Step 3
            ' A byte of 127 or less inverts to 128 or more and sets the bit under mask m. Bits
            ' fill from the high bit, so the leftmost of 8 pixels is bit 7. Example: dark, six
            ' light, dark gives &H81, written as "81".
            z = 255 - CInt(rgbArrValues(n))

            If z >= &H80 Then
                k = k Or m
            End If

            m = m >> 1

            If m = 0 Then
                strBuilder.Append(k.ToString("X2"))
                m = &H80
                k = 0
            End If
        Next n

    End Sub

    ''' <summary>
    ''' Packs a locked 24-bit bitmap from its first row, with the same bit order as BmpTextVoHex but
    ''' thresholding the mean of each pixel's three bytes. n walks the flat copy one byte at a time,
    ''' so rows need no padding for pixels to stay aligned.
    ''' </summary>
    Private Shared Sub BmpSlikaVoHex(ByRef bmpData As BitmapData, _
                                  ByRef strBuilder As StringBuilder, _
                                  ByVal SamoText As Boolean)
        Dim m As Integer
        Dim x As Integer
        Dim k As Integer
        Dim z As Integer
        Dim H As Integer
        Dim S As Integer
        Dim V As Integer

        ' Take each pixel and set it in the packed format (8 pixels per byte)
        Dim ptrBmp As IntPtr = bmpData.Scan0
        Dim bytes As Integer = (bmpData.Stride * bmpData.Height)
        Dim rgbArrValues(bytes - 1) As Byte
        Runtime.InteropServices.Marshal.Copy(ptrBmp, rgbArrValues, 0, bytes)

        m = &H80       ' Mask byte for setting the bits, starts at b 1000 0000
        k = 0          ' Byte being built from 8 mono pixels
        x = 0
        z = 0          ' Inverted gray value of the pixel
        Dim n As Integer = 0
        While n < bytes
            H = rgbArrValues(n)
            n = n + 1
            S = rgbArrValues(n)
            n = n + 1
            V = rgbArrValues(n)
            n = n + 1

            ' Example: bytes 100, 120, 140 average to 120, so z = 135 ≥ &H80 and the bit is set.
            ' Bytes 200, 200, 200 give z = 55, so the bit stays clear.
            z = 255 - CInt(((H + S + V) / 3))

            If z >= &H80 Then
                k = k Or m
            End If

            m = m >> 1

            If m = 0 Then
                strBuilder.Append(k.ToString("X2"))
                m = &H80
                k = 0
            End If
        End While

    End Sub

End Class
