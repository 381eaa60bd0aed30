' Stands in for ComponentOne's C1SuperLabel (C1.Win.C1SuperTooltip): a WinForms label.
Imports System.Windows.Forms

Namespace C1.Win.C1SuperTooltip
    Public Class C1SuperLabel
        Inherits Label
    End Class
End Namespace
