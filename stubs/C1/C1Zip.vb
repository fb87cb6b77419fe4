' Stands in for the ComponentOne zip library (C1.C1Zip), which is not available: own code on
' System.IO.Compression, with only the members the program calls.
Namespace C1.C1Zip

    Public Class C1ZipFile
        Private m_Entries As C1ZipEntryCollection

        ''' <summary>Opens an existing zip file and lists its entries.</summary>
        Public Sub Open(fileName As String)
            m_Entries = New C1ZipEntryCollection(Path.GetFullPath(fileName))
        End Sub

        Public ReadOnly Property Entries As C1ZipEntryCollection
            Get
                Return m_Entries
            End Get
        End Property
    End Class

    Public Class C1ZipEntry
    End Class

    Public Class C1ZipEntryCollection
        Implements System.Collections.IEnumerable

        Private ReadOnly m_ZipPath As String
        Private ReadOnly m_Entries As New List(Of C1ZipEntry)

        Friend Sub New(zipPath As String)
            m_ZipPath = zipPath
            Using zip As ZipArchive = ZipFile.OpenRead(zipPath)
                For i As Integer = 1 To zip.Entries.Count
                    m_Entries.Add(New C1ZipEntry())
                Next
            End Using
        End Sub

        ''' <summary>Writes entry index to a file of the entry's name in the zip file's folder
        ''' (replacing it). The list itself is not changed, so it may be enumerated meanwhile.</summary>
        Public Sub Extract(index As Integer)
            Using zip As ZipArchive = ZipFile.OpenRead(m_ZipPath)
                Dim entry As ZipArchiveEntry = zip.Entries(index)
                Dim target As String = Path.Combine(Path.GetDirectoryName(m_ZipPath), entry.FullName)
                Directory.CreateDirectory(Path.GetDirectoryName(target))
                entry.ExtractToFile(target, True)
            End Using
        End Sub

        Private Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return m_Entries.GetEnumerator()
        End Function
    End Class

End Namespace
