' Stand-in for ComponentOne's zip library (C1.C1Zip): reads zip files through System.IO.Compression.
Imports System.IO.Compression

Namespace C1.C1Zip
    Public Class C1ZipFile
        Private ReadOnly m_zip As ZipArchive

        Public ReadOnly Property Entries As New C1ZipEntryCollection()

        Public Shared Function IsZipFile(ByVal fileName As String) As Boolean
            Try
                ZipFile.OpenRead(fileName).Dispose()
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' The whole file is read into memory and opened for reading only, so later changes to the
        ''' file on disk are not seen here; ComponentOne's own class can also add entries to a zip,
        ''' which this stub cannot.
        ''' </summary>
        Public Sub New(ByVal fileName As String)
            Dim bytes = File.ReadAllBytes(fileName)
            m_zip = New ZipArchive(New MemoryStream(bytes))
            ' ZipArchive hides the encryption flag (bit 0 of the flags), so it is read from the central directory.
            Dim p = bytes.Length - 22
            While BitConverter.ToInt32(bytes, p) <> &H6054B50
                p -= 1
            End While
            Dim q = BitConverter.ToInt32(bytes, p + 16)
            For Each entry In m_zip.Entries
                Entries.Items.Add(New C1ZipEntry(entry, (bytes(q + 8) And 1) = 1))
                q += 46 + BitConverter.ToUInt16(bytes, q + 28) + BitConverter.ToUInt16(bytes, q + 30) + BitConverter.ToUInt16(bytes, q + 32)
            Next
        End Sub

        Public Sub Close()
            m_zip.Dispose()
        End Sub
    End Class

    Public Class C1ZipEntryCollection
        Friend ReadOnly Items As New List(Of C1ZipEntry)

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As C1ZipEntry
            Get
                Return Items(index)
            End Get
        End Property
    End Class

    Public Class C1ZipEntry
        Private ReadOnly m_entry As ZipArchiveEntry

        Public ReadOnly Property FileName As String
        Public ReadOnly Property Attributes As FileAttributes
        Public ReadOnly Property IsEncrypted As Boolean

        Friend Sub New(ByVal entry As ZipArchiveEntry, ByVal encrypted As Boolean)
            m_entry = entry
            FileName = entry.FullName
            Attributes = CType(entry.ExternalAttributes And &HFFFF, FileAttributes)
            If FileName.EndsWith("/") Then Attributes = Attributes Or FileAttributes.Directory
            IsEncrypted = encrypted
        End Sub

        Public Sub Extract(ByVal destFileName As String)
            m_entry.ExtractToFile(destFileName, True)
        End Sub
    End Class
End Namespace
