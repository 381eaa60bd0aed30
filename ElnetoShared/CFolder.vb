Namespace ElnetoShared
    ' An Outlook folder as the pickers keep it.
    Public Class CFolder
        Public Property Name As String
        Public Property EntryId As String
        Public Property StoreId As String
    End Class
End Namespace
