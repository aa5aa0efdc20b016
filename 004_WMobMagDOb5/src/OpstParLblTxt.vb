''' <summary>
''' Text box paired with a caption label to its left, both added to the same panel by CistoNew.
''' Setting DozvVrednosti turns on validation, and each character of the string becomes one allowed
''' value. On Validating the entry is trimmed and the digits 1 to 4 pick an allowed value by
''' position. An empty entry takes the last allowed value, and anything else is upper-cased and must
''' match one of them.
''' </summary>
Public Class OpstParLblTxt
    Inherits OpstTextBox

    Public lblPole As Label
    Private DozvVred() As String

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal VoContain As OpstPanel, ByVal xKoor As Integer, ByVal yKoor As Integer, ByVal Sirina As Integer, ByVal TextLblPole As String)
        MyBase.New(VoContain)
        CistoNew(VoContain, xKoor, yKoor, Sirina, TextLblPole, 2)
    End Sub

    Public Sub New(ByVal VoContain As OpstPanel, ByVal xKoor As Integer, ByVal yKoor As Integer, ByVal Sirina As Integer, ByVal TextLblPole As String, ByVal xKoorLbl As Integer)
        MyBase.New(VoContain)
        CistoNew(VoContain, xKoor, yKoor, Sirina, TextLblPole, xKoorLbl)
    End Sub

    Public Sub CistoNew(ByVal VoContain As OpstPanel, ByVal xKoor As Integer, ByVal yKoor As Integer, ByVal Sirina As Integer, ByVal TextLblPole As String, ByVal xKoorLbl As Integer)

        DozvVred = Nothing
        VoContain.Controls.Add(Me)
        Me.Location = New Point(xKoor, yKoor)
        Me.Size = New Size(Sirina, Me.Size.Height)

        lblPole = New Label
        Dim xKoorLblVr As Integer = xKoorLbl

        VoContain.Controls.Add(lblPole)
        lblPole.Location = New Point(xKoorLblVr, yKoor)
        ' The label fills the gap between its own x and the text box, less 5 pixels; with xKoor 70
        ' and xKoorLbl 2 it is 63 wide.
        lblPole.Size = New Size(xKoor - xKoorLblVr - 5, Me.Size.Height)
        lblPole.Text = ResNasi.UslDaj(TextLblPole)

    End Sub

    Public Sub Vidliv(ByVal DaliVidliv As Boolean)
        Me.Visible = DaliVidliv : lblPole.Visible = DaliVidliv
    End Sub

    Public Property DozvVrednosti() As String
        Get
        End Get
        Set(ByVal Value As String)
            ' An empty string leaves the current allowed values unchanged.
            If Value <> "" Then
                Dim i As Integer
                Dim znak As Short = 1
                ' With znak 1 the array holds one entry per character, so "DN" gives ("D", "N").
                ReDim DozvVred(CInt(Value.Length / znak) - 1)
                For i = 0 To Value.Length - 1 Step znak
                    DozvVred(i) = Value.Substring(i, znak)

                Next i
            End If
        End Set

    End Property

    Private Sub OpstParLblTxt_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Validating
        ' Without allowed values the entry is not checked here.
        If Not DozvVred Is Nothing Then
            Me.Text = Me.Text.Trim()

            If Me.Text = "1" Then
                If UBound(DozvVred, 1) >= 0 Then
                    Me.Text = DozvVred(0)
                End If
            ElseIf Me.Text = "2" Then
                If UBound(DozvVred, 1) >= 1 Then
                    Me.Text = DozvVred(1)
                End If

            ElseIf Me.Text = "3" Then
                If UBound(DozvVred, 1) >= 2 Then
                    Me.Text = DozvVred(2)
                End If

            ElseIf Me.Text = "4" Then
                If UBound(DozvVred, 1) >= 3 Then
                    Me.Text = DozvVred(3)
                End If

            End If
            ' With allowed values "DN", an empty entry becomes "N", and "2" has already become "N"
            ' above.
            If Me.Text = "" Then
                Me.Text = DozvVred(UBound(DozvVred, 1))
            Else
                Dim i As Integer
                Me.Text = UCase(Me.Text)
                Dim nasol As Boolean = False
                For i = 0 To UBound(DozvVred, 1)
                    If DozvVred(i) = Me.Text Then
                        nasol = True
                        Exit For
                    End If
                Next
                ' A value not in the list keeps focus in the box and is replaced by the last
                ' allowed value; "x" becomes "X", fails against "DN", and ends as "N".
                e.Cancel = Not nasol
                If Not nasol Then
                    Me.Text = DozvVred(UBound(DozvVred, 1))
                End If

            End If
        End If

    End Sub
End Class
