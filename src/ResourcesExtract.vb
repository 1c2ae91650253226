''' <summary>Writes the files embedded in the installer out to disk.</summary>
Public Class ResourcesExtract

    ''' <summary>Writes the embedded resource ResourceName to the file FileName; throws when it can't.</summary>
    Public Shared Sub SaveToDisk(ByVal ResourceName As String, ByVal FileName As String)
        Using resource As IO.Stream = GetType(ResourcesExtract).Assembly.GetManifestResourceStream(ResourceName)
            Using output As New IO.FileStream(FileName, IO.FileMode.Create)
                resource.CopyTo(output)
            End Using
        End Using
    End Sub

End Class
