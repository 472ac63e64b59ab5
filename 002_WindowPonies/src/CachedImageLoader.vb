''' <summary>
''' Caches images by file path in a shared dictionary, so each path is read from disk once until
''' reset clears every entry.
''' </summary>
Public Class CachedImageLoader

    Private Shared map As New Dictionary(Of String, Image)

    Public Shared Function load(ByRef path As String) As Image
        Try
            Return map(path)
        Catch e As KeyNotFoundException
            map.Add(path, Image.FromFile(path))
            Return map(path)
        End Try

    End Function

    Public Shared Sub reset()
        map.Clear()
    End Sub
End Class
