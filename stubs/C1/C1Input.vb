' Stands in for ComponentOne's input controls (C1.Win.C1Input): a WinForms button and text box.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace C1.Win.C1Input
    Public Enum VisualStyle
        Office2007Blue
    End Enum

    Public Class C1Button
        Inherits Button

        Public Property VisualStyleBaseStyle As VisualStyle

        Private Shared ReadOnly s_clicking As New Dictionary(Of Form, Integer), s_closing As New Dictionary(Of Form, DialogResult)

        ' As on Windows, the button's DialogResult closes its modal form after the click handlers, once no
        ' other click of that form is still running (Mono's Button closes the form before the handlers).
        Protected Overrides Sub OnClick(e As EventArgs)
            Dim result = Me.DialogResult, form = FindForm()
            If form Is Nothing Then
                MyBase.OnClick(e)
                Return
            End If
            Me.DialogResult = System.Windows.Forms.DialogResult.None
            s_clicking(form) = If(s_clicking.ContainsKey(form), s_clicking(form), 0) + 1
            Try
                MyBase.OnClick(e)
            Finally
                Me.DialogResult = result
                If result <> System.Windows.Forms.DialogResult.None Then s_closing(form) = result
                s_clicking(form) -= 1
                If s_clicking(form) = 0 Then
                    s_clicking.Remove(form)
                    If s_closing.TryGetValue(form, result) Then
                        s_closing.Remove(form)
                        If form.Visible Then form.DialogResult = result
                    End If
                End If
            End Try
        End Sub
    End Class

    Public Class C1TextBox
        Inherits TextBox
        Implements ISupportInitialize

        Public Property BorderColor As Color
        Public Property TextDetached As Boolean

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
