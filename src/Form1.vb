Imports System.IO
Imports ICSharpCode.SharpZipLib.Zip
''' <summary>
''' Installer window that backs up the game folder, downloads a mod archive and prerequisite files,
''' and merges them into the game jar and game folders on a worker thread. It can also restore
''' backups and clear the mods and config folders. At startup it fetches a whitespace-separated
''' version line, and Timer1_Tick parses that line before Button1 can start an install.
''' </summary>
Public Class Form1

    Dim appdata As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)

    ''' <summary>
    ''' The live game jar. Installer overwrites it with the rebuilt archive, and AuxFixDelete and
    ''' AuxFixAdd edit it in place.
    ''' </summary>
    Dim jarPath As String = appdata & "\.minecraft\bin\minecraft.jar"

    ''' <summary>
    ''' Extraction folder for the jar's contents. Installer re-zips it into jarNewPath, and both
    ''' Installer and tempclear delete it.
    ''' </summary>
    Dim savePath As String = appdata & "\.minecraft\bin\backups\temp\Minecraft_jar\"
    Dim jarNewPath As String = appdata & "\.minecraft\bin\backups\temp\minecraft.jar"

    Dim Metainf As String = appdata & "\.minecraft\bin\backups\temp\Minecraft_jar\META-INF"

    ''' <summary>
    ''' Staging folder where the prerequisite and mod archives are unpacked. Its class, mods,
    ''' resources and minecraft subfolders below are each copied to a different target.
    ''' </summary>
    Dim modPath As String = appdata & "\.minecraft\bin\backups\temp\Minecraft_mod\"

    Dim classPath As String = appdata & "\.minecraft\bin\backups\temp\Minecraft_mod\class\"
    Dim modsPath As String = appdata & "\.minecraft\bin\backups\temp\Minecraft_mod\mods\"
    Dim resPath As String = appdata & "\.minecraft\bin\backups\temp\Minecraft_mod\resources\"
    Dim minecraftPath As String = appdata & "\.minecraft\bin\backups\temp\Minecraft_mod\minecraft\"

    ''' <summary>
    ''' Same folder as savePath. Files from the staging class subfolder therefore land inside the
    ''' unpacked jar and end up in the rebuilt jar.
    ''' </summary>
    Dim class1Path As String = appdata & "\.minecraft\bin\backups\temp\Minecraft_jar\"
    Dim res1Path As String = appdata & "\.minecraft\resources\"
    Dim mods1Path As String = appdata & "\.minecraft\mods\"
    Dim minecraft1Path As String = appdata & "\.minecraft\"


    Dim configPath As String = appdata & "\.minecraft\config\"
    ''' <summary>
    ''' The folder TabPage2 and Label5 show and open. backup writes to the same literal path.
    ''' </summary>
    Dim minecraftBackup As String = "C:\Minecraft_Backup"


    ''' <summary>
    ''' True while a backup or install thread runs. FormClosing asks before closing while it is set;
    ''' instally24 and the error paths reset it.
    ''' </summary>
    Dim threadwork As Boolean
    ''' <summary>
    ''' Filled by Timer1_Tick from the downloaded version line. Index 0 is compared with version,
    ''' index 1 is an update page, index 2 is the mod version, and an optional index 3 is the
    ''' prerequisite file name.
    ''' </summary>
    Dim versionParts() As String
    Dim version_info As String

    ''' <summary>
    ''' Mod version read from the text file beside the cached archive. It is compared with
    ''' modVersion_new to decide whether the cached archive is stale.
    ''' </summary>
    Dim modVersion_Installed As String
    Dim modVersion_new As String

    Dim webpage As String = "http://forum.example/topic/dayz-mod/"

    Dim modIs As String = "Day Z"
    Dim aboutdownload As String = "http://www.downloads.example/mods/1.4.5/DayZ1.4.5.txt"
    Dim mod_download As String = "http://www.downloads.example/mods/1.4.5/DayZ1.4.5.zip"
    ''' <summary>
    ''' Cached mod archive. Installer downloads it only when it is absent, so deleting it (stale
    ''' version, small size, reset) forces a new download. The same path plus ".txt" stores the
    ''' version the archive belongs to.
    ''' </summary>
    Dim modtemp As String = appdata & "\brivanor\mod_temp\DayZ1.4.5.zip"
    ''' <summary>
    ''' Installer version. A different first token in the version line prompts the user to visit the
    ''' update page.
    ''' </summary>
    Dim version As String = "v1"

    Dim msgboxname As String = modIs & " Mod Installed"
    Dim minecraftversion As String = " for Minecraft 1.4.5"
    Dim backupname As String = "Before Installing " & modIs

    Private WithEvents _Downloader As WebFileDownloader

    ''' <summary>
    ''' Folder for cached prerequisite archives, with forgeversion appended as the file name.
    ''' </summary>
    Dim forgetouse As String = appdata & "\brivanor\mod_prerequisites\"
    ''' <summary>
    ''' Stays Nothing when the version line has three or fewer tokens, which makes Installer skip
    ''' the prerequisite download.
    ''' </summary>
    Dim forgeversion As String
    Dim forgetodownload As String = "http://www.downloads.example/requisites/1.4.5/"

    ''' <summary>
    ''' Cached class file that AuxFixAdd writes into the jar as aux.class.
    ''' </summary>
    Dim auxpath As String = appdata & "\brivanor\mod_prerequisites\AuxFix\aux5.class"
    ''' <summary>
    ''' Expected SHA-256 of the zip library, written as uppercase hex without separators to match
    ''' the format SharpHashCheck builds.
    ''' </summary>
    Dim sharpSha256 As String = "177AE290D0ECA45583CA882D451BB5F8085DBB377B7187EE74D9AC12C5D14AD4"


    ''' <summary>
    ''' Closing is held back while threadwork is set. OK cancels the close; Cancel clears the flag
    ''' so the following Close goes through without the prompt.
    ''' </summary>
    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Dim result As MsgBoxResult
        If threadwork = True Then
            result = MsgBox("Please wait until installation finishes.", MsgBoxStyle.OkCancel)

            If result = MsgBoxResult.Cancel Then
                threadwork = False
                Me.Close()

            ElseIf result = MsgBoxResult.Ok Then
                e.Cancel = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Stops if the jar is missing, since every install step reads it. Otherwise it starts the
    ''' version check on BackgroundWorker1 and clears leftover temp folders on a separate thread.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        If Not My.Computer.FileSystem.FileExists(jarPath) Then
            MsgBox("Minecraft.jar file could not be found! Please run minecraft, log in and then use the installer.")
            Me.Close()
            Exit Sub
        End If

        If BackgroundWorker1.IsBusy <> True Then
            ' Start the asynchronous operation.
            BackgroundWorker1.RunWorkerAsync()
        End If

        Dim thread As New System.Threading.Thread(AddressOf tempclear)
        thread.Start()
    End Sub
    ''' <summary>
    ''' Downloads the zip library next to the executable when it is missing, checks its hash, and
    ''' restarts so the new file is loaded. Any failure, including the hash mismatch thrown by
    ''' SharpHashCheck, ends in the manual-download message.
    ''' </summary>
    Public Sub SharpDownloadCheck()
        Try
            If Not My.Computer.FileSystem.FileExists(Environment.CurrentDirectory & "\ICSharpCode.SharpZipLib.dll") Then
                _Downloader = New WebFileDownloader()

                _Downloader.DownloadFileWithProgress("http://www.downloads.example/requisites/vital/ICSharpCode.SharpZipLib.dll", Environment.CurrentDirectory & "\ICSharpCode.SharpZipLib.dll")
                SharpHashCheck(Environment.CurrentDirectory & "\ICSharpCode.SharpZipLib.dll")
                Application.Restart()
            End If
        Catch ex As Exception
            MsgBox("Installer cannot download file for resource extracting. Please either restart the installer and try again or run the installer as administrator or download the file manually and place it next to the installer." & vbNewLine & " To download manually open this link in web browser http://www.downloads.example/requisites/1.4.5/ICSharpCode.SharpZipLib.dll")
        End Try
    End Sub
    ''' <summary>
    ''' Hashes the file, turns the bytes into hex with BitConverter, drops the dashes and compares
    ''' the result with sharpSha256. For example, bytes 1A 2B become "1A-2B" and then "1A2B". On a
    ''' mismatch the file is deleted and an IOException goes to the caller.
    ''' </summary>
    Private Sub SharpHashCheck(ByVal dllPath As String)
        Dim hash As String
        Using sha As System.Security.Cryptography.SHA256 = System.Security.Cryptography.SHA256.Create(), dll As FileStream = File.OpenRead(dllPath)
            hash = BitConverter.ToString(sha.ComputeHash(dll)).Replace("-", "")
        End Using
        If Not hash = sharpSha256 Then
            My.Computer.FileSystem.DeleteFile(dllPath)
            Throw New IOException("The downloaded ICSharpCode.SharpZipLib.dll is not the one the installer needs and was deleted.")
        End If
    End Sub
    ''' <summary>
    ''' Makes sure the zip library exists before InstallMod runs, since the backup and install paths
    ''' use its FastZip and ZipFile types. If ResourcesExtract.SaveToDisk throws, the download
    ''' fallback runs and this click skips the install.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            If Not My.Computer.FileSystem.FileExists(Environment.CurrentDirectory & "\ICSharpCode.SharpZipLib.dll") Then
                ResourcesExtract.SaveToDisk("ICSharpCode.SharpZipLib.dll", Environment.CurrentDirectory & "\ICSharpCode.SharpZipLib.dll")
                Me.Refresh()
            End If

        Catch ex As Exception
            SharpDownloadCheck()
            Exit Sub
        End Try

        InstallMod()

    End Sub
    ''' <summary>
    ''' Choosing Yes runs backup on a thread, which ends by calling callInstaller through
    ''' backup_finish, so the install follows only a finished backup. Choosing No starts the install
    ''' at once.
    ''' </summary>
    Private Sub InstallMod()

        Dim result As MsgBoxResult

        Try

            result = MsgBox("Backup Minecraft before installing?", MsgBoxStyle.YesNo)

            If result = MsgBoxResult.Yes Then
                Label2.Visible = True
                Label2.Text = ("Backing Up Minecraft..")
                threadwork = True
                Dim backupThread As New System.Threading.Thread(AddressOf backup)
                backupThread.Start()
            ElseIf result = MsgBoxResult.No Then
                Label2.Visible = True
                Label2.Text = ("Installing Mod..")
                callInstaller()
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try


    End Sub
    ''' <summary>
    ''' Runs Installer off the UI thread; every control update inside it goes through Me.Invoke.
    ''' </summary>
    Sub callInstaller()
        Try
            threadwork = True
            ProgressBar1.Visible = True
            Dim thread As New System.Threading.Thread(AddressOf Installer)
            thread.Start()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Runs on its own thread, so labels change through Me.Invoke while MsgBox is called directly.
    ''' Only a successful backup reaches backup_finish and the install. A failure clears threadwork
    ''' and hides the progress controls instead.
    ''' </summary>
    Public Sub backup()
        SyncLock ("runner")
            Try
                MsgBox("Depending on how many world saves you have and how big they are the backup might take a while. Please be Patient!")

                If (Not (System.IO.Directory.Exists("C:\Minecraft_Backup\"))) Then
                    System.IO.Directory.CreateDirectory("C:\Minecraft_Backup\")
                End If

                Dim Date1 As String
                Dim Time1 As String

                Me.Invoke(New MethodInvoker(AddressOf backupy))

                ' The name is day-month-year, then "@", then the hour without a leading zero and
                ' two-digit minutes. So 9:07 gives "907" and 14:30 gives "1430", and two backups
                ' in the same minute get the same name.
                Date1 = Format(Now, "dd-MM-yyyy")
                Time1 = Format(Now, "Hmm")
                Dim backupDateAndTime As String = Date1 & "@" & Time1

                Me.Invoke(New MethodInvoker(AddressOf backupy2))
                ' Dir returns an empty string when nothing matches, so Kill, which throws when no
                ' file matches its pattern, runs only when at least one .tga screenshot exists.
                If Dir(appdata & "\.minecraft\screenshots\*.tga") <> "" Then
                    Kill(appdata & "\.minecraft\screenshots\*.tga")
                End If

                Dim zipFile As String = "C:\Minecraft_Backup\" & backupDateAndTime & " (" & backupname & ").zip"

                Me.Invoke(New MethodInvoker(AddressOf backupy3))

                Dim Zipper As New FastZip

                ' Zips the whole game folder recursively with no file filter.
                Zipper.CreateZip(zipFile, minecraft1Path, True, "")
                MsgBox("A backup of your Minecraft has been created." & vbNewLine & vbNewLine & "It can be found by going to C:\Minecraft_Backup")

                Me.Invoke(New MethodInvoker(AddressOf backup_finish))
            Catch ex As Exception
                Try
                    threadwork = False
                    Me.Invoke(New MethodInvoker(AddressOf checkifnotgood))
                    MsgBox(ex.Message)
                Catch exz As Exception
                End Try
            End Try
        End SyncLock
    End Sub

    ''' <summary>
    ''' Install sequence on a worker thread: clear old cached files, fetch missing downloads, strip
    ''' aux.class from the jar, unpack the jar, merge the staged files, rebuild and replace the jar,
    ''' re-add aux.class, then delete the temp folders. Each Invoke between steps moves the progress
    ''' bar and label on the UI thread.
    ''' </summary>
    Public Sub Installer()
        SyncLock ("runner2")
            Try

                Me.Invoke(New MethodInvoker(AddressOf instally3))
                ' Removes cached files whose names contain older version strings, so none of them
                ' is picked up again.
                If My.Computer.FileSystem.DirectoryExists(appdata & "\brivanor\") Then
                    Dim fileCount As Integer

                    Me.Invoke(New MethodInvoker(AddressOf instally4))

                    For Each FoundFile As String In My.Computer.FileSystem.GetFiles(appdata & "\brivanor\", FileIO.SearchOption.SearchAllSubDirectories, "*1.3.2*")

                        fileCount = fileCount + 1
                        Me.Invoke(New MethodInvoker(Sub() Label2.Text = "clearing " & fileCount))
                        My.Computer.FileSystem.DeleteFile(FoundFile)
                    Next

                    For Each FoundFile As String In My.Computer.FileSystem.GetFiles(appdata & "\brivanor\", FileIO.SearchOption.SearchAllSubDirectories, "*1.3.1*")
                        fileCount = fileCount + 1
                        Me.Invoke(New MethodInvoker(Sub() Label2.Text = "clearing " & fileCount))
                        My.Computer.FileSystem.DeleteFile(FoundFile)
                    Next

                    For Each FoundFile As String In My.Computer.FileSystem.GetFiles(appdata & "\brivanor\", FileIO.SearchOption.SearchAllSubDirectories, "*1.2.5*")
                        fileCount = fileCount + 1
                        Me.Invoke(New MethodInvoker(Sub() Label2.Text = "clearing " & fileCount))
                        My.Computer.FileSystem.DeleteFile(FoundFile)
                    Next

                    For Each FoundFile As String In My.Computer.FileSystem.GetFiles(appdata & "\brivanor\", FileIO.SearchOption.SearchAllSubDirectories, "*1.4.2*")

                        fileCount = fileCount + 1
                        Me.Invoke(New MethodInvoker(Sub() Label2.Text = "clearing " & fileCount))
                        My.Computer.FileSystem.DeleteFile(FoundFile)
                    Next

                    ' Prerequisite files under 200 bytes are deleted; if one matches forgeversion,
                    ' the step below downloads it again. Larger files are kept.
                    For Each FoundFile As String In My.Computer.FileSystem.GetFiles(appdata & "\brivanor\", FileIO.SearchOption.SearchAllSubDirectories, "*Forge*")

                        fileCount = fileCount + 1
                        Me.Invoke(New MethodInvoker(Sub() Label2.Text = "checking " & fileCount))
                        Dim FileInfo As New FileInfo(FoundFile)
                        Dim length As Long = FileInfo.Length
                        If length < 200 Then
                            My.Computer.FileSystem.DeleteFile(FoundFile)
                        End If

                    Next
                End If

                Me.Invoke(New MethodInvoker(AddressOf instally5))
                ' The aux class file is downloaded once and reused by AuxFixAdd at the end of each
                ' install.
                If Not My.Computer.FileSystem.FileExists(auxpath) Then
                    If Not My.Computer.FileSystem.DirectoryExists(appdata & "\brivanor\mod_prerequisites\AuxFix\") Then
                        My.Computer.FileSystem.CreateDirectory(appdata & "\brivanor\mod_prerequisites\AuxFix\")
                    End If
                    _Downloader = New WebFileDownloader()
                    _Downloader.DownloadFileWithProgress("http://www.downloads.example/requisites/vital/aux5.class", auxpath)
                End If

                ' When forgeversion is Nothing, forgetouse & forgeversion is just the folder path,
                ' which FileExists reports as absent. The prerequisite extraction further down is
                ' therefore skipped as well.
                If Not forgeversion = Nothing Then

                    If Not My.Computer.FileSystem.DirectoryExists(forgetouse) Then
                        My.Computer.FileSystem.CreateDirectory(forgetouse)
                    End If

                    If Not My.Computer.FileSystem.FileExists(forgetouse & forgeversion) Then
                        _Downloader = New WebFileDownloader()

                        _Downloader.DownloadFileWithProgress(forgetodownload & forgeversion, forgetouse & forgeversion)

                    End If
                End If

                If Not My.Computer.FileSystem.FileExists(modtemp) Then
                    ' Arguments: no credentials, show the download progress UI, a 2000 ms
                    ' connection timeout, and overwrite any existing file.
                    My.Computer.Network.DownloadFile(mod_download, modtemp, Nothing, Nothing, True, 2000, True)
                End If
                Me.Invoke(New MethodInvoker(AddressOf instally6))



                ' Runs before the jar is unpacked, so the extracted copy and the jar rebuilt from
                ' it lack the old aux.class. AuxFixAdd adds the cached one back afterward.
                AuxFixDelete()

                If My.Computer.FileSystem.FileExists(jarPath) Then

                    Dim jarJar As New FastZip
                    jarJar.ExtractZip(jarPath, savePath, "")
                Else
                    Exit Sub
                End If

                Me.Invoke(New MethodInvoker(AddressOf instally7))
                ' META-INF holds the jar's manifest and signature files. Removing it keeps the
                ' rebuilt jar from carrying signatures that no longer match the changed classes.
                If My.Computer.FileSystem.DirectoryExists(Metainf) Then
                    My.Computer.FileSystem.DeleteDirectory(Metainf, FileIO.DeleteDirectoryOption.DeleteAllContents)
                End If

                Me.Invoke(New MethodInvoker(AddressOf instally8))

                ' The prerequisite archive is unpacked only when the unpacked jar lacks
                ' fmlversion.properties and the cached prerequisite file exists.
                If Not My.Computer.FileSystem.FileExists(savePath & "fmlversion.properties") Then

                    If My.Computer.FileSystem.FileExists(forgetouse & forgeversion) Then
                        Dim forgeJar As New FastZip
                        forgeJar.ExtractZip(forgetouse & forgeversion, modPath, "")
                    End If

                End If
                ' Unpacked after the prerequisite archive into the same folder, so a file in the
                ' mod archive overwrites a prerequisite file with the same path.
                If My.Computer.FileSystem.FileExists(modtemp) Then
                    Dim modJar As New FastZip
                    modJar.ExtractZip(modtemp, modPath, "")
                End If

                ' The top-level files and folders of the class subfolder are copied into the
                ' unpacked jar, overwriting same-named files. The same pattern repeats below for
                ' mods, resources and the game root.
                If My.Computer.FileSystem.DirectoryExists(classPath) Then
                    Dim dirInfos = New DirectoryInfo(classPath).GetFileSystemInfos()
                    For Each fileInfos In dirInfos

                        ' Only the entry name is kept, so each top-level entry maps to the same
                        ' name directly under the target folder.
                        Dim subPath = Path.Combine(class1Path, fileInfos.Name)

                        If TypeOf fileInfos Is FileInfo Then
                            File.Copy(fileInfos.FullName, subPath, True)
                        Else
                            My.Computer.FileSystem.CopyDirectory(fileInfos.FullName, subPath, True)
                        End If
                    Next
                End If

                Me.Invoke(New MethodInvoker(AddressOf instally9))
                ' The mods folder is created first so File.Copy into it works on a fresh install.
                If Not My.Computer.FileSystem.DirectoryExists(mods1Path) Then
                    My.Computer.FileSystem.CreateDirectory(mods1Path)
                End If

                Me.Invoke(New MethodInvoker(AddressOf instally10))


                If My.Computer.FileSystem.DirectoryExists(modsPath) Then
                    Dim dirInfos = New DirectoryInfo(modsPath).GetFileSystemInfos()
                    For Each fileInfos In dirInfos

                        Dim subPath = Path.Combine(mods1Path, fileInfos.Name)
                        If TypeOf fileInfos Is FileInfo Then
                            File.Copy(fileInfos.FullName, subPath, True)
                        Else
                            My.Computer.FileSystem.CopyDirectory(fileInfos.FullName, subPath, True)
                        End If

                    Next
                End If

                Me.Invoke(New MethodInvoker(AddressOf instally12))
                ' No folder is created here, so File.Copy needs the resources folder to exist
                ' already.
                If My.Computer.FileSystem.DirectoryExists(resPath) Then
                    Me.Invoke(New MethodInvoker(AddressOf instally13))
                    Dim dirInfos = New DirectoryInfo(resPath).GetFileSystemInfos()
                    For Each fileInfos In dirInfos

                        Dim subPath = Path.Combine(res1Path, fileInfos.Name)
                        If TypeOf fileInfos Is FileInfo Then
                            File.Copy(fileInfos.FullName, subPath, True)
                        Else
                            My.Computer.FileSystem.CopyDirectory(fileInfos.FullName, subPath, True)
                        End If

                    Next

                End If


                Me.Invoke(New MethodInvoker(AddressOf instally14))


                ' Files in this staging subfolder go straight into the game's root folder and
                ' replace same-named files there.
                If My.Computer.FileSystem.DirectoryExists(minecraftPath) Then
                    Me.Invoke(New MethodInvoker(AddressOf instally15))
                    Dim dirInfos = New DirectoryInfo(minecraftPath).GetFileSystemInfos()
                    For Each fileInfos In dirInfos

                        Dim subPath = Path.Combine(minecraft1Path, fileInfos.Name)
                        If TypeOf fileInfos Is FileInfo Then
                            File.Copy(fileInfos.FullName, subPath, True)
                        Else
                            My.Computer.FileSystem.CopyDirectory(fileInfos.FullName, subPath, True)
                        End If

                    Next

                End If

                Me.Invoke(New MethodInvoker(AddressOf instally16))
                Me.Invoke(New MethodInvoker(AddressOf instally17))


                Dim jarzip As New FastZip

                ' Recursively zips the patched folder into a new jar beside the temp folders.
                jarzip.CreateZip(jarNewPath, savePath, True, "")

                Me.Invoke(New MethodInvoker(AddressOf instally18))
                Me.Invoke(New MethodInvoker(AddressOf instally19))
                ' AuxFixAdd must come after this copy, because it edits jarPath in place and the
                ' copy would replace its change.
                My.Computer.FileSystem.CopyFile(jarNewPath, jarPath, True)

                Me.Invoke(New MethodInvoker(AddressOf instally20))
                AuxFixAdd()
                ' The temp folders and the new jar copy are removed only after the live jar is
                ' replaced. After an earlier failure, tempclear removes them instead.
                My.Computer.FileSystem.DeleteDirectory(savePath, FileIO.DeleteDirectoryOption.DeleteAllContents)
                Me.Invoke(New MethodInvoker(AddressOf instally21))
                My.Computer.FileSystem.DeleteDirectory(modPath, FileIO.DeleteDirectoryOption.DeleteAllContents)
                Me.Invoke(New MethodInvoker(AddressOf instally22))
                My.Computer.FileSystem.DeleteFile(jarNewPath)


                Me.Invoke(New MethodInvoker(AddressOf instally23))
                ' Shown from the worker thread. instally24 then clears threadwork so the form can
                ' close without asking.
                MsgBox(msgboxname)
                Me.Invoke(New MethodInvoker(AddressOf instally24))
            Catch ex As Exception
                Try
                    threadwork = False
                    Me.Invoke(New MethodInvoker(AddressOf checkifnotgood))
                    If My.Computer.FileSystem.FileExists(modtemp) Then
                        My.Computer.FileSystem.DeleteFile(modtemp)
                    End If

                    If My.Computer.FileSystem.FileExists(forgetouse & forgeversion) Then
                        My.Computer.FileSystem.DeleteFile(forgetouse & forgeversion)
                    End If

                    If My.Computer.FileSystem.FileExists(modtemp & ".txt") Then
                        My.Computer.FileSystem.DeleteFile(modtemp & ".txt")
                    End If

                    SharpDownloadCheck()

                    Dim thread As New System.Threading.Thread(AddressOf tempclear)
                    thread.Start()

                    MsgBox(ex.Message)
                Catch exz As Exception
                End Try

            End Try
        End SyncLock

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        System.Diagnostics.Process.Start(webpage)

    End Sub
    ''' <summary>
    ''' Deletes the jar extraction folder, the staging folder and the rebuilt jar when present. It
    ''' is called at startup and after a failed install.
    ''' </summary>
    Private Sub tempclear()
        If My.Computer.FileSystem.DirectoryExists(savePath) Then
            My.Computer.FileSystem.DeleteDirectory(savePath, FileIO.DeleteDirectoryOption.DeleteAllContents)
        End If
        If My.Computer.FileSystem.DirectoryExists(modPath) Then
            My.Computer.FileSystem.DeleteDirectory(modPath, FileIO.DeleteDirectoryOption.DeleteAllContents)
        End If
        If My.Computer.FileSystem.FileExists(jarNewPath) Then
            My.Computer.FileSystem.DeleteFile(jarNewPath)
        End If
    End Sub
    ''' <summary>
    ''' Restore empties the mods folder first so mods missing from the backup do not survive, then
    ''' unpacks the chosen zip over the game folder. This runs on the UI thread, which is why
    ''' Refresh paints the label before the blocking extraction.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Try
            Dim result As MsgBoxResult = MsgBox("Are you sure you wish to restore to earlier backup?", MsgBoxStyle.YesNo)
            If result = MsgBoxResult.Yes Then

                If TextBox1.Text = "" Then
                    MsgBox("Please select a backup before trying to restore.")
                    Exit Sub
                End If

                ' Only an existing mods folder is emptied and recreated; a missing one stays
                ' missing.
                If My.Computer.FileSystem.DirectoryExists(mods1Path) Then
                    My.Computer.FileSystem.DeleteDirectory(mods1Path, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    My.Computer.FileSystem.CreateDirectory(mods1Path)
                End If

                Label3.Text = ("Please Wait... Restoring")
                Label3.Refresh()
                Label3.Text = ("Please Wait... Restoring")

                Dim restoreFromBackup As New FastZip

                restoreFromBackup.ExtractZip(TextBox1.Text, minecraft1Path, "")

                Beep()
                MsgBox("Your backup has been restored.")
                TextBox1.Text = ""
                Label3.Text = ""
            ElseIf result = MsgBoxResult.No Then
                MsgBox("Restore Aborted.")
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Shows the backup folder path only once that folder exists.
    ''' </summary>
    Private Sub TabPage2_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabPage2.Enter
        If My.Computer.FileSystem.DirectoryExists(minecraftBackup) Then
            Label5.Text = minecraftBackup
        End If

    End Sub
    Private Sub Label5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label5.Click
        If My.Computer.FileSystem.DirectoryExists(minecraftBackup) Then
            System.Diagnostics.Process.Start(minecraftBackup)
        End If

    End Sub

    ''' <summary>
    ''' Downloads the version line and passes it as UserState to ProgressChanged, which stores it
    ''' and starts Timer1 for parsing. On any failure the label shows the name without a version.
    ''' Button1 is then enabled only if a cached archive of at least 2 bytes exists; otherwise a
    ''' connection message is shown.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Try
            Dim wc As New System.Net.WebClient()
            Dim dataFromTheWeb As String = wc.DownloadString(aboutdownload)
            ' Report progress after it started the work. 

            BackgroundWorker1.ReportProgress(100, dataFromTheWeb)
            ' Cancel the operation silently.
            BackgroundWorker1.CancelAsync()
        Catch
            ' DoWork runs off the UI thread, so controls are set through Me.Invoke.
            Me.Invoke(New MethodInvoker(Sub() Timer1.Enabled = False))
            Me.Invoke(New MethodInvoker(Sub() Label4.Text = modIs & " " & minecraftversion))

            If My.Computer.FileSystem.FileExists(modtemp) Then
                Dim modFileinfo As System.IO.FileInfo = My.Computer.FileSystem.GetFileInfo(modtemp)
                If modFileinfo.Length >= 2 Then
                    Me.Invoke(New MethodInvoker(AddressOf old4good))
                End If
            Else
                Me.Invoke(New MethodInvoker(AddressOf cant_connect))
            End If
            ' Cancel the operation silently.
            BackgroundWorker1.CancelAsync()
        End Try

    End Sub

    ''' <summary>
    ''' ProgressChanged is raised on the thread that started the worker, here the UI thread, so
    ''' Timer1 can be enabled directly. Trim strips line breaks around the downloaded text.
    ''' </summary>
    Private Sub BackgroundWorker1_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged
        version_info = e.UserState.ToString.Trim
        Timer1.Enabled = True
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim open As New OpenFileDialog
        open.InitialDirectory = "C:\Minecraft_Backup\" 'Sets the initial directory to the correct one.
        open.Filter = "Zip Files|*.zip" 'Sets the filter to only show zip files.
        open.FilterIndex = 1
        open.RestoreDirectory = True

        If open.ShowDialog() = Windows.Forms.DialogResult.OK Then
            TextBox1.Text = open.FileName
        End If

    End Sub
    ''' <summary>
    ''' Polls until version_info is set, then parses it once. Split with an empty separator array
    ''' splits on whitespace, and RemoveEmptyEntries drops runs of blanks. So "v2 page 1.4
    ''' prereq.zip" gives four tokens: modVersion_new is "1.4", forgeversion is "prereq.zip", and
    ''' since "v2" differs from "v1" the update prompt appears. Fewer than three tokens throw at
    ''' versionParts(2), and the empty Catch ends the tick with the timer already off.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        Try
            If Not version_info = Nothing Then
                Timer1.Enabled = False
                versionParts = version_info.Split(New String() {}, StringSplitOptions.RemoveEmptyEntries)
                modVersion_new = versionParts(2).Trim
                If versionParts.Count > 3 Then
                    forgeversion = versionParts(3).Trim()
                End If
                Label4.Text = modIs & " " & modVersion_new & minecraftversion

                ' A cached archive of 120 bytes or less is deleted so Installer downloads it
                ' again.
                If My.Computer.FileSystem.FileExists(modtemp) Then
                    Dim templength As Long = My.Computer.FileSystem.GetFileInfo(modtemp).Length
                    If templength <= 120 Then
                        My.Computer.FileSystem.DeleteFile(modtemp)
                    End If
                End If
                Button1.Enabled = True
                ' CreateDirectory does nothing when the folder exists. It is needed before the
                ' version text file is written.
                My.Computer.FileSystem.CreateDirectory(appdata & "\brivanor\mod_temp\")
                ' The text file records the mod version the cached archive belongs to. It is
                ' written on first run. When it holds a different version, the cached archive is
                ' deleted and the file is rewritten, so Installer fetches the new archive.
                If Not My.Computer.FileSystem.FileExists(modtemp & ".txt") Then
                    My.Computer.FileSystem.WriteAllText(modtemp & ".txt", modVersion_new, False)
                ElseIf My.Computer.FileSystem.FileExists(modtemp & ".txt") Then
                    modVersion_Installed = My.Computer.FileSystem.ReadAllText(modtemp & ".txt")
                    If modVersion_Installed = modVersion_new Then

                    Else
                        If My.Computer.FileSystem.FileExists(modtemp) Then
                            My.Computer.FileSystem.DeleteFile(modtemp)
                        End If
                        My.Computer.FileSystem.WriteAllText(modtemp & ".txt", modVersion_new, False)
                    End If
                End If

                ' A first token other than version means a newer installer has been published.
                If Not versionParts(0) = "" Then
                    If Not versionParts(0) = version Then

                        Dim result As MsgBoxResult = MsgBox("There is an updated installer for this mod!" & vbNewLine & "Would you like to visit installer page for download?", MsgBoxStyle.YesNo)

                        If result = MsgBoxResult.Yes Then
                            Try
                                ' Only http or https addresses are opened; any other second token
                                ' is skipped silently. Choosing Yes also deletes the cached
                                ' archive.
                                Dim updatePage As String = versionParts(1).Trim
                                If updatePage.StartsWith("http://", StringComparison.OrdinalIgnoreCase) OrElse updatePage.StartsWith("https://", StringComparison.OrdinalIgnoreCase) Then
                                    System.Diagnostics.Process.Start(updatePage)
                                End If
                            Catch ex As Exception
                            End Try
                            My.Computer.FileSystem.DeleteFile(modtemp)
                        End If


                    End If
                End If


            End If

        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Opens the game folder in the shell; a failure shows the exception message.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click

        Try
            System.Diagnostics.Process.Start(minecraft1Path)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Reset deletes the cached downloads and the version text, re-downloads the zip library if it
    ''' is missing and verifies its hash, then restarts the application. A download error or hash
    ''' mismatch stops before the restart and shows the message.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Try

            If My.Computer.FileSystem.FileExists(modtemp) Then
                My.Computer.FileSystem.DeleteFile(modtemp)
            End If

            If My.Computer.FileSystem.FileExists(forgetouse & forgeversion) Then
                My.Computer.FileSystem.DeleteFile(forgetouse & forgeversion)
            End If

            If My.Computer.FileSystem.FileExists(modtemp & ".txt") Then
                My.Computer.FileSystem.DeleteFile(modtemp & ".txt")
            End If

            If Not My.Computer.FileSystem.FileExists(Environment.CurrentDirectory & "\ICSharpCode.SharpZipLib.dll") Then
                My.Computer.Network.DownloadFile("http://www.downloads.example/requisites/vital/ICSharpCode.SharpZipLib.dll", Environment.CurrentDirectory & "\ICSharpCode.SharpZipLib.dll", Nothing, Nothing, True, 2000, True)
                SharpHashCheck(Environment.CurrentDirectory & "\ICSharpCode.SharpZipLib.dll")

            End If


            MsgBox("Reset Complete - Restart Installer")
            Application.Restart()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Clears the mods folder by deleting and recreating it, or simply creates it if it is missing.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Try
            Dim result As DialogResult
            result = MessageBox.Show("Clear all mods in the mods folder?", "Delete Confirm", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If result = Windows.Forms.DialogResult.Yes Then

                If Not My.Computer.FileSystem.DirectoryExists(mods1Path) Then
                    My.Computer.FileSystem.CreateDirectory(mods1Path)
                Else
                    My.Computer.FileSystem.DeleteDirectory(mods1Path, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    My.Computer.FileSystem.CreateDirectory(mods1Path)
                End If
                MsgBox("Mods Folder Cleared")
            Else
                Exit Sub
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Clears the config folder the same way Button7 clears the mods folder.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        Try
            Dim result As DialogResult
            result = MessageBox.Show("Clear all config files in the config folder?", "Delete Confirm", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If result = Windows.Forms.DialogResult.Yes Then

                If Not My.Computer.FileSystem.DirectoryExists(configPath) Then
                    My.Computer.FileSystem.CreateDirectory(configPath)
                Else
                    My.Computer.FileSystem.DeleteDirectory(configPath, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    My.Computer.FileSystem.CreateDirectory(configPath)
                End If
                MsgBox("Config Folder Cleared")
            Else
                Exit Sub
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Opens the live jar and removes aux.class in one update. Any exception, such as a locked jar,
    ''' is ignored and the install goes on.
    ''' </summary>
    Private Sub AuxFixDelete()
        Dim zip As ICSharpCode.SharpZipLib.Zip.ZipFile = Nothing
        Try
            zip = New ICSharpCode.SharpZipLib.Zip.ZipFile(jarPath)
            zip.BeginUpdate()
            zip.Delete("aux.class")
            zip.CommitUpdate()
            zip.Close()

        Catch ex As Exception
        Finally
            If zip IsNot Nothing Then zip.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Writes the cached aux file into the live jar as aux.class. On failure the cached file is
    ''' deleted so the next install downloads it again.
    ''' </summary>
    Private Sub AuxFixAdd()
        Dim zip As ICSharpCode.SharpZipLib.Zip.ZipFile = Nothing
        Try
            zip = New ICSharpCode.SharpZipLib.Zip.ZipFile(jarPath)
            zip.BeginUpdate()
            zip.Add(auxpath, "aux.class")
            zip.CommitUpdate()
            zip.Close()

        Catch ex As Exception
            MsgBox("Cannot add aux.class! Please make sure minecraft is closed the try installing again!!")
            If My.Computer.FileSystem.FileExists(auxpath) Then
                My.Computer.FileSystem.DeleteFile(auxpath)
            End If
        Finally
            If zip IsNot Nothing Then zip.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Label helpers called through Me.Invoke from backup, because controls belong to the UI
    ''' thread.
    ''' </summary>
    Private Sub backupy()
        Label2.Text = "packing backup files"
    End Sub
    Private Sub backupy2()
        Label2.Text = "removing tga files"
    End Sub
    Private Sub backupy3()
        Label2.Text = "compressing backup files"
    End Sub
    ''' <summary>
    ''' Called on the UI thread at the end of a successful backup, so the install starts only after
    ''' the zip exists.
    ''' </summary>
    Private Sub backup_finish()
        callInstaller()
    End Sub

    ''' <summary>
    ''' Progress steps for Installer, each called through Me.Invoke. Their bar values never fall,
    ''' going from 2 up to 100 across the sequence.
    ''' </summary>
    Private Sub instally3()
        ProgressBar1.Value = 2
        Label2.Text = "clearing check"
    End Sub
    Private Sub instally4()
        ProgressBar1.Value = 2
        Label2.Text = "doing cleanups..this might take a sec."
    End Sub
    Private Sub instally5()
        ProgressBar1.Value = 6
        Label2.Text = "loading package"
    End Sub

    Private Sub instally6()
        ProgressBar1.Value = 10
        Label2.Text = "extracting resources"
    End Sub
    Private Sub instally7()
        ProgressBar1.Value = 15
        Label2.Text = "check META-INF"
    End Sub
    Private Sub instally8()
        ProgressBar1.Value = 22
        Label2.Text = "adding resources"
    End Sub
    Private Sub instally9()
        ProgressBar1.Value = 29
        Label2.Text = "adding class files"
    End Sub
    Private Sub instally10()
        ProgressBar1.Value = 33

    End Sub

    Private Sub instally12()
        ProgressBar1.Value = 37
        Label2.Text = "adding resources"
    End Sub
    Private Sub instally13()
        ProgressBar1.Value = 39

    End Sub
    Private Sub instally14()
        ProgressBar1.Value = 45
        Label2.Text = "doing more stuff"
    End Sub
    Private Sub instally15()
        ProgressBar1.Value = 50

    End Sub
    Private Sub instally16()
        ProgressBar1.Value = 56
        Label2.Text = "adding resources.."
    End Sub
    Private Sub instally17()
        ProgressBar1.Value = 60

    End Sub

    Private Sub instally18()
        ProgressBar1.Value = 69
        Label2.Text = "finishing.."
    End Sub

    Private Sub instally19()
        ProgressBar1.Value = 72

    End Sub

    Private Sub instally20()
        ProgressBar1.Value = 78
        Label2.Text = "almost done.."
    End Sub

    Private Sub instally21()
        ProgressBar1.Value = 89
        Label2.Text = "removing temp files"
    End Sub
    Private Sub instally22()
        ProgressBar1.Value = 94

    End Sub

    Private Sub instally23()
        ProgressBar1.Value = 100
        Label2.Text = ("installed")
    End Sub
    ''' <summary>
    ''' Last step of a successful install; clearing threadwork lets the form close without the wait
    ''' prompt.
    ''' </summary>
    Private Sub instally24()
        Label2.Text = (" ")
        ProgressBar1.Visible = False
        Label2.Visible = False
        threadwork = False
    End Sub
    ''' <summary>
    ''' Used by the failure paths of backup and Installer to hide the progress controls.
    ''' </summary>
    Private Sub checkifnotgood()
        ProgressBar1.Visible = False
        Label2.Visible = False
    End Sub
    ''' <summary>
    ''' Enables installing from the cached archive when the version check could not connect.
    ''' </summary>
    Private Sub old4good()
        Button1.Enabled = True
    End Sub
    Private Sub cant_connect()
        Label2.Visible = True
        Label2.Text = "can't connect to download site"
    End Sub

End Class
