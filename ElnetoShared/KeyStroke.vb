Namespace HookLibrary
    ' A key with its modifiers, shown as e.g. "Ctrl+Shft+Alt+F7" and rebuilt from that text.
    Public Class KeyStroke
        ''' <summary>
        ''' Holds the key alone; the modifiers live in the three Boolean properties.
        ''' </summary>
        Public Property KeyCode As Keys
        Public Property Shift As Boolean
        Public Property Control As Boolean
        Public Property Alt As Boolean

        Public Sub New()
        End Sub

        ' keyData as in KeyEventArgs.KeyData: the key and its modifiers.
        Public Sub New(ByVal keyData As Keys)
            ' Masking with Keys.KeyCode strips the modifier bits, so F7 with Control gives KeyCode
            ' F7 and Control True.
            KeyCode = keyData And Keys.KeyCode
            Shift = (keyData And Keys.Shift) = Keys.Shift
            Control = (keyData And Keys.Control) = Keys.Control
            Alt = (keyData And Keys.Alt) = Keys.Alt
        End Sub

        Public Overrides Function ToString() As String
            ' Modifiers are always written in the fixed order Ctrl, Shft, Alt, whatever order they
            ' were parsed in.
            Return If(Control, "Ctrl+", "") & If(Shift, "Shft+", "") & If(Alt, "Alt+", "") & KeyCode.ToString()
        End Function

        Public Shared Function Parse(ByVal text As String) As KeyStroke
            Dim result As New KeyStroke
            ' Parts may come in any order and any case, with "ctrl"/"control" and "shft"/"shift"
            ' accepted; every other part goes to Enum.Parse, which throws on an unknown key name,
            ' and a later key part overwrites an earlier one.
            For Each part As String In text.Split("+"c)
                Select Case part.Trim().ToLowerInvariant()
                    Case "ctrl", "control" : result.Control = True
                    Case "shft", "shift" : result.Shift = True
                    Case "alt" : result.Alt = True
                    Case Else : result.KeyCode = CType([Enum].Parse(GetType(Keys), part.Trim(), True), Keys)
                End Select
            Next
            Return result
        End Function
    End Class
End Namespace
