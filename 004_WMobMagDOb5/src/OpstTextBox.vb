''' <summary>
''' Base text box for panel fields that moves between controls from the keyboard. Enter or Down asks
''' the owning OpstPanel for SlednaKontrola and Up asks for PrethodnaKontrola, and both steps happen
''' only when GledajSleden is true and a panel was given to the constructor. Key-down first passes
''' the event to the NaKeyDownPodklasa hook for subclasses. MojReadOnly switches read-only state and
''' background colour unless MozeReadOnly is off.
''' </summary>
Public Class OpstTextBox
    Inherits System.Windows.Forms.TextBox
    Private bDelOdKluc As Boolean = False
    Private bMozeReadOnly As Boolean = True
    Private bImaPromena As Boolean = False
    Private bGledajSleden As Boolean = True
    ''' <summary>
    ''' Stays Nothing with the parameterless constructor, which disables all navigation.
    ''' </summary>
    Protected bVoPanel As OpstPanel

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal VoPanel As OpstPanel)
        MyBase.New()
        bVoPanel = VoPanel
    End Sub

    Public Overridable Function VoRed() As Boolean
        Return True

    End Function

    Public Overridable Sub VoFormat()

    End Sub

#Region "Properties"
    Property DelOdKluc() As Boolean
        Get
            Return bDelOdKluc
        End Get
        Set(ByVal Value As Boolean)
            bDelOdKluc = Value
        End Set
    End Property


    Property MozeReadOnly() As Boolean
        Get
            Return bMozeReadOnly
        End Get
        Set(ByVal Value As Boolean)
            bMozeReadOnly = Value
        End Set
    End Property

    Property ImaPromena() As Boolean
        Get
            Return bImaPromena
        End Get
        Set(ByVal Value As Boolean)
            bImaPromena = Value
        End Set
    End Property
    Property GledajSleden() As Boolean
        Get
            Return bGledajSleden
        End Get
        Set(ByVal Value As Boolean)
            bGledajSleden = Value
        End Set
    End Property


    Public Sub MojReadOnly(ByVal DaliReadOnly As Boolean)

        ' When MozeReadOnly is false the call is ignored, leaving ReadOnly and colour as they are.
        If Not bMozeReadOnly Then
        Else
            Me.ReadOnly = DaliReadOnly
            If Me.ReadOnly Then
                Me.BackColor = System.Drawing.SystemColors.Control
            Else
                Me.BackColor = Drawing.Color.WhiteSmoke
            End If

        End If
    End Sub
#End Region ' Properties

#Region "Tastatura"
    Protected Sub me_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' The subclass hook runs before navigation on every key-down, regardless of GledajSleden.
        Call NaKeyDownPodklasa(e)
        If bGledajSleden Then
            Call Cisto_Key(e)
        End If

    End Sub

    Protected Overridable Sub NaKeyDownPodklasa(ByVal e As System.Windows.Forms.KeyEventArgs)

    End Sub

    Private Sub OpstTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress

        If bGledajSleden Then
            ' When EnterEKakoCharUslovno accepts the character, the press is marked handled so the
            ' character is not added to the text.
            If EnterEKakoCharUslovno(e.KeyChar) Then
                If Not (bVoPanel Is Nothing) Then
                    e.Handled = True
                    bVoPanel.SlednaKontrola(Me)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Only Enter (as judged by EnterE), Down and Up are acted on; any other key passes through
    ''' unchanged.
    ''' </summary>
    Protected Sub Cisto_Key(ByVal e As System.Windows.Forms.KeyEventArgs)
        If EnterE(e.KeyCode) Then
            If Not (bVoPanel Is Nothing) Then
                e.Handled = True
                bVoPanel.SlednaKontrola(Me)
            End If
        ElseIf (e.KeyCode = Windows.Forms.Keys.Down) Then
            If Not (bVoPanel Is Nothing) Then
                e.Handled = True
                bVoPanel.SlednaKontrola(Me)
            End If
        ElseIf (e.KeyCode = Windows.Forms.Keys.Up) Then
            If Not (bVoPanel Is Nothing) Then
                e.Handled = True
                bVoPanel.PrethodnaKontrola(Me)
            End If
        End If


    End Sub
#End Region ' Tastatura

End Class
