' Stand-in for Gnostice PDFOne's document-information class and the enums IMS uses.
Namespace Gnostice.PDFOne
    Public Class PDFDocInfo
        Public Property Author As String
        Public Property Keywords As String
        Public Property Subject As String
        Public Property Title As String
        Public Property Creator As String
    End Class

    Public Enum PDFCompressionLevel
        Best = 0
        Low = 1
        Lowest = 2
        Normal = 3
    End Enum

    Public Enum PDFVersion
        v1_0 = 0
        v1_1 = 1
        v1_2 = 2
        v1_3 = 3
        v1_4 = 4
        v1_5 = 5
        v1_6 = 6
        v1_7 = 7
    End Enum

    Public Enum PDFPageElementType
        Image = 29
    End Enum
End Namespace
