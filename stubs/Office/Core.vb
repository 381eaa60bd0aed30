' Stand-in for the Office core library (office.dll): the MsoTriState and MsoLineStyle enums, and the
' 1-based collection that the Office, Outlook and Redemption stand-ins share.
Namespace Microsoft.Office.Core
    Public Enum MsoTriState
        msoTrue = -1
        msoFalse = 0
    End Enum

    Public Enum MsoLineStyle
        msoLineSingle = 1
    End Enum

    Public Class OfficeCollection(Of T)
        Implements IEnumerable
        Friend ReadOnly m_items As New List(Of T)

        Public ReadOnly Property Count As Integer
            Get
                Return m_items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Integer) As T
            Get
                Return m_items(Index - 1)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_items.GetEnumerator()
        End Function
    End Class
End Namespace
