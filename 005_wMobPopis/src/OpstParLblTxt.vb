' Text box with a caption label on its left, optionally limited to a list of allowed values.
' DozvVrednosti splits a string into one-character values, and the Validating handler maps typed
' digits, empty input and wrong input onto that list. With no list set, input is never checked.
' The parameterless constructor places nothing; the positioned ones call CistoNew.
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports System.ComponentModel

Public Class OpstParLblTxt
    Inherits OpstTextBox

    Public lblPole As Label
    ''' <summary>
    ''' One allowed value per element, filled by DozvVrednosti; Nothing turns validation off.
    ''' </summary>
    Dim DozvVred() As String

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal VoContain As OpstPanel, ByVal xKoor As Int32, ByVal yKoor As Int32, _
                   ByVal Sirina As Int32, ByVal TextLblPole As String)
        MyBase.New(VoContain)
        ' Caption starts at x=2 unless the other overload gives xKoorLbl.
        Call CistoNew(VoContain, xKoor, yKoor, Sirina, TextLblPole, 2)
    End Sub
    Public Sub New(ByVal VoContain As OpstPanel, ByVal xKoor As Int32, ByVal yKoor As Int32, _
                   ByVal Sirina As Int32, ByVal TextLblPole As String, ByVal xKoorLbl As Int32)
        MyBase.New(VoContain)
        Call CistoNew(VoContain, xKoor, yKoor, Sirina, TextLblPole, xKoorLbl)
    End Sub
    ''' <summary>
    ''' Caption width is xKoor - xKoorLbl - 5, e.g. label at 2 and box at 90 give 83. Any earlier
    ''' allowed-value list is cleared.
    ''' </summary>
    Public Sub CistoNew(ByVal VoContain As OpstPanel, ByVal xKoor As Int32, ByVal yKoor As Int32, _
                   ByVal Sirina As Int32, ByVal TextLblPole As String, ByVal xKoorLbl As Int32)

        DozvVred = Nothing
        VoContain.Controls.Add(Me)
        Me.Location = New Point(xKoor, yKoor)
        Me.Size = New Size(Sirina, Me.Size.Height)
        lblPole = New Label()

        Dim xKoorCeloPole As Int32 = xKoorLbl

        VoContain.Controls.Add(lblPole)
        lblPole.Location = New Point(xKoorCeloPole, yKoor)
        lblPole.Size = New Size(xKoor - xKoorCeloPole - 5, Me.Size.Height)
        lblPole.Text = ResNasi.UslDaj(TextLblPole)
    End Sub

    Public Sub Vidliv(ByVal DaliVidliv As Boolean)
        Me.Visible = DaliVidliv
        lblPole.Visible = DaliVidliv
    End Sub

    Public Property DozvVrednosti() As String
        Get
        End Get
        Set(ByVal Value As String)
            ' An empty string leaves the current list unchanged.
            If Value <> "" Then
                Dim j As Int32
                Dim step1 As Int16 = 1      'промени го при додавање повеке барања - на претходна позиција и на претходна опција
                ' With step1 = 1 each character becomes one element: "DNX" gives {"D","N","X"}.
                ReDim DozvVred(CInt(Value.Length / step1) - 1)
                For j = 0 To Value.Length - 1 Step step1
                    DozvVred(j) = Value.Substring(j, step1)
                Next
            End If
        End Set
    End Property

    Private Sub OpstParLblTxt_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Validating
        If DozvVred Is Nothing Then Exit Sub

        Dim j As Int32
        Dim bNas As Boolean = False

        Me.Text = Me.Text.Trim()
        ' Typed 1 to 4 stands for the allowed value at that position if the list is that long;
        ' with "DNX", "2" becomes "N", while "4" stays and is checked as text.
        If Me.Text = "1" Then

            If UBound(DozvVred) >= 0 Then Me.Text = DozvVred(0)
        ElseIf Me.Text = "2" Then
            If UBound(DozvVred) >= 1 Then Me.Text = DozvVred(1)
        ElseIf Me.Text = "3" Then
            If UBound(DozvVred) >= 2 Then Me.Text = DozvVred(2)
        ElseIf Me.Text = "4" Then
            If UBound(DozvVred) >= 3 Then Me.Text = DozvVred(3)
        End If

        ' Empty input takes the last allowed value, e.g. "X" for "DNX", without cancelling.
        If Me.Text = "" Then
            Me.Text = DozvVred(UBound(DozvVred))
        Else
            ' Uppercased before matching, so "n" is accepted as "N"; the comparison itself is
            ' exact.
            Me.Text = UCase(Me.Text)

            For j = 0 To UBound(DozvVred)
                If DozvVred(j) = Me.Text Then
                    bNas = True
                    Exit For
                End If
            Next
            ' Cancelling keeps focus in the box; with "DNX", "q" becomes "Q", is not found, and
            ' the text is reset to "X".
            e.Cancel = Not bNas
            If Not bNas Then Me.Text = DozvVred(UBound(DozvVred))
        End If

    End Sub

End Class
