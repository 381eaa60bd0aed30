' Stands in for ComponentOne's docking tab controls (C1.Win.C1Command): plain WinForms tabs.
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace C1.Win.C1Command
    Public Enum TabStyleEnum
        Office2007
    End Enum

    Public Enum VisualStyle
        Office2010Blue
    End Enum

    Public Class C1DockingTab
        Inherits TabControl
        Implements ISupportInitialize

        ''' <summary>
        ''' Spacing and style properties are only stored here; ComponentOne's control uses them to
        ''' draw its tabs.
        ''' </summary>
        Public Property TabsSpacing As Integer
        Public Property TabStyle As TabStyleEnum
        Public Property VisualStyle As VisualStyle
        Public Property VisualStyleBase As VisualStyle

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class C1DockingTabPage
        Inherits TabPage
    End Class
End Namespace
