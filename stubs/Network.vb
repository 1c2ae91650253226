' Stand-in for one member of Visual Basic's run-time library as Mono ships it:
' My.Computer.Network.DownloadFile with seven parameters. Mono's throws NullReferenceException
' when showUI is True (its progress dialog), and with showUI False it does not create the
' destination folder. This one downloads the file for real, creates its folder, keeps the
' connection timeout and the overwrite rule, and shows no progress dialog.
Namespace My

    Partial Friend Class MyComputer
        Public Shadows ReadOnly Property Network As DownloadingNetwork
            Get
                Return New DownloadingNetwork()
            End Get
        End Property
    End Class

    Friend Class DownloadingNetwork
        Inherits Microsoft.VisualBasic.Devices.Network

        Public Shadows Sub DownloadFile(ByVal address As String, ByVal destinationFileName As String, ByVal userName As String, ByVal password As String, ByVal showUI As Boolean, ByVal connectionTimeout As Integer, ByVal overwrite As Boolean)
            If IO.File.Exists(destinationFileName) AndAlso Not overwrite Then
                Throw New IO.IOException("The file '" & destinationFileName & "' already exists.")
            End If
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(destinationFileName))
            Dim request As Net.WebRequest = Net.WebRequest.Create(address)
            request.Timeout = connectionTimeout
            Using response As Net.WebResponse = request.GetResponse(), source As IO.Stream = response.GetResponseStream(), target As New IO.FileStream(destinationFileName, IO.FileMode.Create)
                source.CopyTo(target)
            End Using
        End Sub
    End Class

End Namespace
