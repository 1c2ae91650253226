''' <summary>Downloads a file from the web to a path on disk.</summary>
Public Class WebFileDownloader

    ''' <summary>Downloads URL to Location and returns once the file is there; throws when it can't.</summary>
    Public Sub DownloadFileWithProgress(ByVal URL As String, ByVal Location As String)
        Using client As New System.Net.WebClient()
            client.DownloadFile(URL, Location)
        End Using
    End Sub

End Class
