' Stands in for ComponentOne's list and combo controls (C1.Win.C1List): a WinForms list box and
' combo box that accept the styling the designers set.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Windows.Forms

Namespace C1.Win.C1List
    Public Enum DataModeEnum
        AddItem
    End Enum

    Public Enum LineStyleEnum
        None
    End Enum

    Public Enum VisualStyle
        Office2007
    End Enum

    Public Class Divider
        Public Property Style As LineStyleEnum
    End Class

    Public Class PrintInfo
        Public Property PageSettings As PageSettings
    End Class

    Public Class PreviewInfo
        Public Property Location As Point
        Public Property Size As Size
        Public Property ZoomFactor As Double
    End Class

    Public Class C1List
        Inherits ListBox
        Implements ISupportInitialize

        Public Property AddItemSeparator As Char
        Public Property Caption As String
        Public Property ColumnHeaders As Boolean
        Public Property DataMode As DataModeEnum
        Public Property DeadAreaBackColor As Color
        Public Property ExtendRightColumn As Boolean
        Public ReadOnly Property Images As New List(Of Image)
        Public Property MatchEntryTimeout As Long
        Public ReadOnly Property PreviewInfo As New PreviewInfo
        Public ReadOnly Property PrintInfo As New PrintInfo
        Public Property PropBag As String
        Public ReadOnly Property RowDivider As New Divider
        Public Property RowSubDividerColor As Color
        Public Property ShowHeaderCheckBox As Boolean
        Public Property VisualStyle As VisualStyle

        ''' <summary>
        ''' This stub adds the whole text as one item and ignores AddItemSeparator. ComponentOne's
        ''' C1List splits the text at that separator into columns.
        ''' </summary>
        Public Sub AddItem(ByVal text As String)
            Items.Add(text)
        End Sub

        Public Sub ClearItems()
            Items.Clear()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class C1Combo
        Inherits ComboBox
        Implements ISupportInitialize

        Public Property AddItemSeparator As Char
        Public Property AutoSelect As Boolean
        Public Property Caption As String
        Public Property CharacterCasing As CharacterCasing
        Public Property ColumnHeaders As Boolean
        Public Property DataMode As DataModeEnum
        Public Property DeadAreaBackColor As Color
        Public Property EditorBackColor As Color
        Public Property EditorFont As Font
        Public Property EditorForeColor As Color
        Public Property ExtendRightColumn As Boolean
        Public ReadOnly Property Images As New List(Of Image)
        ''' <summary>
        ''' In this stub LimitToList is only stored, so any typed text is kept. ComponentOne's
        ''' C1Combo uses it to limit entries to list items.
        ''' </summary>
        Public Property LimitToList As Boolean
        Public Property MatchEntryTimeout As Long
        Public Property MouseCursor As Cursor
        Public Property PropBag As String
        Public ReadOnly Property RowDivider As New Divider
        Public Property RowSubDividerColor As Color
        Public Property VisualStyle As VisualStyle

        Public Sub AddItem(ByVal text As String)
            Items.Add(text)
        End Sub

        Public Sub ClearItems()
            Items.Clear()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
