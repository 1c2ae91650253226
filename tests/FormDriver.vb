''' <summary>
''' Runs Form1 as the program does, on the test's own thread, in a fresh folder: ApplicationData
''' ($XDG_CONFIG_HOME under Mono) and the working folder. Presses the button that a test names
''' on each message box whose text holds the given words, and OK on the others.
''' </summary>
Friend Class FormDriver
    Implements IDisposable

    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "dayz-test-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly AppData As String = Path.Combine(Root, "config")
    Public ReadOnly Work As String = Path.Combine(Root, "work")
    Public ReadOnly Messages As New List(Of String)
    Public Form As Form1

    Private ReadOnly answers As New List(Of KeyValuePair(Of String, String))
    Private ReadOnly answered As New HashSet(Of Form)
    Private WithEvents answerTimer As New Timer With {.Interval = 50}

    Public Sub New()
        Directory.CreateDirectory(AppData)
        Directory.CreateDirectory(Work)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", AppData)
        Environment.CurrentDirectory = Work
    End Sub

    Public Sub Answer(ByVal words As String, ByVal button As String)
        answers.Add(New KeyValuePair(Of String, String)(words, button))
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

    Public Function Saw(ByVal words As String, Optional ByVal seconds As Integer = 30) As Boolean
        Return WaitFor(Function() Shown(words), seconds)
    End Function

    Public Function Shown(ByVal words As String) As Boolean
        SyncLock Messages
            Return Messages.Exists(Function(m) m.Contains(words))
        End SyncLock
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
                    SyncLock Messages
                        Messages.Add(text)
                    End SyncLock
                    box.BeginInvoke(New MethodInvoker(AddressOf CType(b, Button).PerformClick))
                End If
            Next
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        answerTimer.Stop()
        If Form IsNot Nothing AndAlso Not Form.IsDisposed Then Form.Dispose()
        Try
            Directory.Delete(Root, True)
        Catch ex As IOException
        End Try
    End Sub

End Class
