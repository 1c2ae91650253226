''' <summary>
''' Runs Form1 as the program does, on the test's own thread, on the stand-ins of stubs/ laid out
''' as stubs/start lays them out, in a fresh folder: ApplicationData ($XDG_CONFIG_HOME under Mono)
''' with the Minecraft stand-in, the working folder with drive C:'s backup folder, and the site
''' stand-in on its own port, which the program's web requests reach as their proxy. Presses the
''' button that a test names on each message box whose text holds the given words, OK on the others.
''' </summary>
Friend Class FormDriver
    Implements IDisposable

    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "dayz-test-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly AppData As String = Path.Combine(Root, "config")
    Public ReadOnly Work As String = Path.Combine(Root, "work")
    Public ReadOnly Minecraft As String = Path.Combine(AppData, ".minecraft")
    Public ReadOnly Brivanor As String = Path.Combine(AppData, "brivanor")
    Public ReadOnly Jar As String = Path.Combine(Minecraft, "bin", "minecraft.jar")
    Public ReadOnly CachedPackage As String = Path.Combine(Brivanor, "mod_temp", "DayZ1.4.5.zip")
    Public ReadOnly Backups As String = Path.Combine(Work, "C:", "Minecraft_Backup")
    Public ReadOnly SiteFiles As String = Path.Combine(Root, "site")
    Public Shared ReadOnly StubsFolder As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "stubs"))
    Public ReadOnly Messages As New List(Of String)
    Public Form As Form1

    Private ReadOnly answers As New List(Of KeyValuePair(Of String, String))
    Private ReadOnly answered As New HashSet(Of Form)
    Private WithEvents answerTimer As New Timer With {.Interval = 50}
    Private ReadOnly site As Net.HttpListener

    Private Declare Function symlink Lib "libc" (ByVal target As String, ByVal linkPath As String) As Integer
    Private Declare Function unlink Lib "libc" (ByVal path As String) As Integer

    Public Sub New(Optional ByVal siteUp As Boolean = True)
        Directory.CreateDirectory(AppData)
        Directory.CreateDirectory(Backups)
        FileIO.FileSystem.CopyDirectory(Path.Combine(StubsFolder, "minecraft", ".minecraft"), Minecraft)
        FileIO.FileSystem.CopyDirectory(Path.Combine(StubsFolder, "site", "files"), SiteFiles)
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ICSharpCode.SharpZipLib.dll"), Path.Combine(SiteFiles, "requisites", "vital", "ICSharpCode.SharpZipLib.dll"))
        For Each name As String In {"C:\Minecraft_Backup", "C:\Minecraft_Backup\"}
            symlink("C:/Minecraft_Backup", Work & "/" & name)
        Next
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", AppData)
        Environment.CurrentDirectory = Work
        Dim free As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        free.Start()
        Dim port As Integer = CType(free.LocalEndpoint, Net.IPEndPoint).Port
        free.Stop()
        If siteUp Then site = Stubs.Site.Start(SiteFiles, port)
        Net.WebRequest.DefaultWebProxy = New Net.WebProxy("127.0.0.1", port)
    End Sub

    ''' <summary>The names of the entries in a zip file.</summary>
    Public Shared Function Entries(ByVal zip As String) As List(Of String)
        Dim names As New List(Of String)
        Using file As New ICSharpCode.SharpZipLib.Zip.ZipFile(zip)
            For Each entry As ICSharpCode.SharpZipLib.Zip.ZipEntry In file
                names.Add(entry.Name)
            Next
        End Using
        Return names
    End Function

    ''' <summary>Presses button on the message boxes whose text holds words (the latest such answer counts).</summary>
    Public Sub Answer(ByVal words As String, ByVal button As String)
        answers.Insert(0, New KeyValuePair(Of String, String)(words, button))
    End Sub

    Public Function Start() As Form1
        Form = New Form1()
        answerTimer.Start()
        Form.Show()
        Return Form
    End Function

    Public Function Control(ByVal name As String) As Control
        Return Form.Controls.Find(name, True)(0)
    End Function

    Public Sub Click(ByVal name As String)
        CType(Control(name), Button).PerformClick()
    End Sub

    ''' <summary>Pumps the window's messages until the condition holds; False after the time is out.</summary>
    Public Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 30) As Boolean
        Dim deadline As Date = Now.AddSeconds(seconds)
        Do Until condition()
            If Now > deadline Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return True
    End Function

    ''' <summary>Waits until a message box whose text holds words has been answered.</summary>
    Public Function Saw(ByVal words As String) As Boolean
        Return WaitFor(Function() Messages.Exists(Function(m) m.Contains(words)))
    End Function

    Private Sub answerTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles answerTimer.Tick
        Dim boxes As New List(Of Form)
        Try
            For Each f As Form In Application.OpenForms
                If f.GetType().Name = "MessageBoxForm" AndAlso Not answered.Contains(f) Then boxes.Add(f)
            Next
        Catch ex As InvalidOperationException
            Return
        End Try
        For Each box As Form In boxes
            Dim text As String = CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box))
            Dim choice As String = "OK"
            For Each a In answers
                If text.Contains(a.Key) Then choice = a.Value : Exit For
            Next
            For Each b As Control In box.Controls
                If TypeOf b Is Button AndAlso b.Text = choice Then
                    answered.Add(box)
                    Messages.Add(text)
                    box.BeginInvoke(New MethodInvoker(AddressOf CType(b, Button).PerformClick))
                End If
            Next
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        answerTimer.Stop()
        If site IsNot Nothing Then site.Stop()
        If Form IsNot Nothing AndAlso Not Form.IsDisposed Then Form.Dispose()
        unlink(Work & "/C:\Minecraft_Backup\")
        Try
            Directory.Delete(Root, True)
        Catch ex As IOException
        End Try
    End Sub

End Class
