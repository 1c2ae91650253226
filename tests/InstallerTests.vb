<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test builds a FormDriver in a fresh temporary root and drives Form1 through it. The driver
''' answers message boxes and polls while pumping messages, and disposing it stops the site and
''' deletes the folder. The assembly attribute above turns off parallel runs because the driver
''' changes process-wide state: XDG_CONFIG_HOME, the current directory and
''' Net.WebRequest.DefaultWebProxy.
''' </summary>
Public Class InstallerTests

    <Fact>
    Public Sub StartWithoutMinecraftJarSaysSoAndCloses()
        Using run As New FormDriver()
            ' The jar is removed from the copied Minecraft tree before Start, so the form sees no
            ' minecraft.jar from its very first check.
            File.Delete(run.Jar)
            Dim form As Form1 = run.Start()
            Assert.True(run.Saw("Minecraft.jar file could not be found! Please run minecraft"))
            ' WaitFor pumps messages and polls Visible, so this passes once the form has hidden or
            ' closed, within the default 30 seconds.
            Assert.True(run.WaitFor(Function() Not form.Visible))
        End Using
    End Sub

    <Fact>
    Public Sub StartReadsTheModVersionFromTheSite()
        Using run As New FormDriver()
            ' Only the mod_temp folder is created here. The test then expects the form to write
            ' the site's version into CachedPackage plus ".txt".
            Directory.CreateDirectory(Path.GetDirectoryName(run.CachedPackage))
            run.Start()
            ' Button1 becoming enabled is the signal these tests use for the end of the startup
            ' version check.
            Assert.True(run.WaitFor(Function() run.Control("Button1").Enabled))
            Assert.Equal("Day Z 0.2.1 for Minecraft 1.4.5", run.Control("Label4").Text)
            Assert.Equal("0.2.1", File.ReadAllText(run.CachedPackage & ".txt"))
        End Using
    End Sub

    <Fact>
    Public Sub StartWithTheSiteUnreachable()
        ' With siteUp False no listener starts, but the constructor still points DefaultWebProxy
        ' at the port it found free. Every web request therefore reaches a closed loopback port.
        Using run As New FormDriver(siteUp:=False)
            run.Start()
            Assert.True(run.WaitFor(Function() run.Control("Label2").Text = "can't connect to download site"))
            Assert.False(run.Control("Button1").Enabled)
        End Using
        Using run As New FormDriver(siteUp:=False)
            Directory.CreateDirectory(Path.GetDirectoryName(run.CachedPackage))
            ' A cached file holding only the two characters "PK" is enough, as the next assertion
            ' expects, for Button1 to be enabled with no site at all.
            File.WriteAllText(run.CachedPackage, "PK")
            run.Start()
            Assert.True(run.WaitFor(Function() run.Control("Button1").Enabled))
        End Using
    End Sub

    <Fact>
    Public Sub CachedPackageIsDroppedWhenTooSmallOrOfAnotherVersion()
        Using run As New FormDriver()
            Directory.CreateDirectory(Path.GetDirectoryName(run.CachedPackage))
            ' VB array bounds are inclusive, so New Byte(119) gives 120 bytes. With the version
            ' matching, only its size can explain the drop.
            File.WriteAllBytes(run.CachedPackage, New Byte(119) {})
            File.WriteAllText(run.CachedPackage & ".txt", "0.2.1")
            run.Start()
            Assert.True(run.WaitFor(Function() run.Control("Button1").Enabled))
            Assert.False(File.Exists(run.CachedPackage))
        End Using
        Using run As New FormDriver()
            Directory.CreateDirectory(Path.GetDirectoryName(run.CachedPackage))
            File.WriteAllBytes(run.CachedPackage, New Byte(120) {})
            ' This package is one byte larger (121 bytes) but records version 0.2.0, so only the
            ' version mismatch can make the form drop it.
            File.WriteAllText(run.CachedPackage & ".txt", "0.2.0")
            run.Start()
            ' The wait ends when the .txt has been rewritten to 0.2.1, the site's version; by then
            ' the old package must be gone.
            Assert.True(run.WaitFor(Function() File.ReadAllText(run.CachedPackage & ".txt") = "0.2.1"))
            Assert.False(File.Exists(run.CachedPackage))
        End Using
    End Sub

    <Fact>
    Public Sub UpdatedInstallerIsAnnouncedAndYesDropsTheCachedPackage()
        Using run As New FormDriver()
            ' The site's version file becomes one space-separated line: v2, a page address, the
            ' mod version 0.2.1 and the Forge package name. Its first field is what the test
            ' expects to trigger the updated-installer box.
            File.WriteAllText(Path.Combine(run.SiteFiles, "mods", "1.4.5", "DayZ1.4.5.txt"), "v2 http://forum.example/topic/dayz-mod/ 0.2.1 MinecraftForge-1.4.5.zip")
            Directory.CreateDirectory(Path.GetDirectoryName(run.CachedPackage))
            ' 1001 bytes with a matching version keeps both earlier drop rules from applying, so
            ' only the Yes answer explains the package disappearing.
            File.WriteAllBytes(run.CachedPackage, New Byte(1000) {})
            File.WriteAllText(run.CachedPackage & ".txt", "0.2.1")
            ' The answer is registered before Start because the answer timer starts with the form
            ' and may see the box on its first tick.
            run.Answer("There is an updated installer for this mod!", "Yes")
            run.Start()
            Assert.True(run.Saw("There is an updated installer for this mod!"))
            Assert.True(run.WaitFor(Function() Not File.Exists(run.CachedPackage)))
        End Using
    End Sub

    ''' <summary>Waits for the version check, then clicks Install Mod and answers whether to back up.</summary>
    Private Shared Sub Install(ByVal run As FormDriver, ByVal backup As String)
        ' Answer inserts at the front of the list, so this answer outranks any earlier one holding
        ' the same words.
        run.Answer("Backup Minecraft before installing?", backup)
        ' A test that has already started the form, as the closing test does, reuses it; any other
        ' test starts it here.
        If run.Form Is Nothing Then run.Start()
        Assert.True(run.WaitFor(Function() run.Control("Button1").Enabled))
        run.Click("Button1")
    End Sub

    <Fact>
    Public Sub InstallModWithoutBackupPatchesTheJarAndCopiesTheModFiles()
        Using run As New FormDriver()
            Dim prerequisites As String = Path.Combine(run.Brivanor, "mod_prerequisites")
            Directory.CreateDirectory(prerequisites)
            ' Each of these files holds the three characters "old"; after the install none of them
            ' may remain. BigForge.zip, 200 zero bytes, must survive.
            Dim old() As String = {"DayZ1.3.2.zip", "DayZ1.3.1.zip", "DayZ1.2.5.zip", "DayZ1.4.2.zip", "OldForge.zip"}
            For Each name As String In old
                File.WriteAllText(Path.Combine(prerequisites, name), "old")
            Next
            File.WriteAllBytes(Path.Combine(prerequisites, "BigForge.zip"), New Byte(199) {})
            ' With the library gone from the site, any download of it would get a 404. The install
            ' must succeed without it, which the final assertion checks.
            File.Delete(Path.Combine(run.SiteFiles, "requisites", "vital", "ICSharpCode.SharpZipLib.dll"))
            Install(run, "No")
            Assert.True(run.Saw("Day Z Mod Installed"))

            For Each name As String In old
                Assert.False(File.Exists(Path.Combine(prerequisites, name)), name)
            Next
            Assert.True(File.Exists(Path.Combine(prerequisites, "BigForge.zip")))
            Assert.True(File.Exists(Path.Combine(prerequisites, "MinecraftForge-1.4.5.zip")))
            Assert.True(File.Exists(run.CachedPackage))
            Dim jar As List(Of String) = FormDriver.Entries(run.Jar)
            ' A patched jar has no META-INF entries. The failed and aborted installs below instead
            ' expect META-INF/MANIFEST.MF to be left in place.
            Assert.DoesNotContain(jar, Function(e) e.StartsWith("META-INF"))
            For Each name As String In {"a.class", "aux.class", "dayz.class", "net/minecraft/src/mod_DayZ.class", "forge.class", "fmlversion.properties"}
                Assert.Contains(name, jar)
            Next
            Using zip As New ICSharpCode.SharpZipLib.Zip.ZipFile(run.Jar), aux As New StreamReader(zip.GetInputStream(zip.GetEntry("aux.class")))
                ' The jar's aux.class must equal the site's aux5.class exactly, compared as text.
                Assert.Equal(File.ReadAllText(Path.Combine(run.SiteFiles, "requisites", "vital", "aux5.class")), aux.ReadToEnd())
            End Using
            Assert.True(File.Exists(Path.Combine(run.Minecraft, "mods", "DayZ", "dayz.txt")))
            Assert.True(File.Exists(Path.Combine(run.Minecraft, "resources", "sound", "dayz", "zombie.txt")))
            Assert.True(File.Exists(Path.Combine(run.Minecraft, "dayz.txt")))
            ' After a successful install the three working copies under bin/backups/temp must be
            ' gone.
            Assert.False(Directory.Exists(Path.Combine(run.Minecraft, "bin", "backups", "temp", "Minecraft_jar")))
            Assert.False(Directory.Exists(Path.Combine(run.Minecraft, "bin", "backups", "temp", "Minecraft_mod")))
            Assert.False(File.Exists(Path.Combine(run.Minecraft, "bin", "backups", "temp", "minecraft.jar")))
            ' SharpZipLib provisioning: the library was written beside the installer from its own resource.
            Assert.Equal(File.ReadAllBytes(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ICSharpCode.SharpZipLib.dll")), File.ReadAllBytes(Path.Combine(run.Work, "ICSharpCode.SharpZipLib.dll")))
        End Using
    End Sub

    <Fact>
    Public Sub InstallModLeavesOutForgeWhenTheJarHasItOrTheSiteNamesNone()
        Using run As New FormDriver()
            Using zip As New ICSharpCode.SharpZipLib.Zip.ZipFile(run.Jar)
                zip.BeginUpdate()
                ' An fmlversion.properties entry is added to the jar so that it already counts as
                ' having Forge; its content is just an existing file.
                zip.Add(New ICSharpCode.SharpZipLib.Zip.StaticDiskDataSource(Path.Combine(FormDriver.StubsFolder, "site", "files", "requisites", "vital", "aux5.class")), "fmlversion.properties")
                zip.CommitUpdate()
            End Using
            Install(run, "No")
            Assert.True(run.Saw("Day Z Mod Installed"))
            Dim jar As List(Of String) = FormDriver.Entries(run.Jar)
            Assert.Contains("dayz.class", jar)
            Assert.DoesNotContain("forge.class", jar)
        End Using
        Using run As New FormDriver()
            ' This v1 line has no fourth field, so the site names no Forge package to add.
            File.WriteAllText(Path.Combine(run.SiteFiles, "mods", "1.4.5", "DayZ1.4.5.txt"), "v1 http://forum.example/topic/dayz-mod/ 0.2.1")
            Install(run, "No")
            Assert.True(run.Saw("Day Z Mod Installed"))
            Assert.DoesNotContain("forge.class", FormDriver.Entries(run.Jar))
        End Using
    End Sub

    <Fact>
    Public Sub InstallModThatFailsDropsTheDownloadsAndSaysWhy()
        Using run As New FormDriver()
            ' Forge's 404 is the error the test waits for. The cached package is a real copy of
            ' the site's package with a matching version, so the failure can only come from Forge.
            File.Delete(Path.Combine(run.SiteFiles, "requisites", "1.4.5", "MinecraftForge-1.4.5.zip"))
            Directory.CreateDirectory(Path.GetDirectoryName(run.CachedPackage))
            File.Copy(Path.Combine(run.SiteFiles, "mods", "1.4.5", "DayZ1.4.5.zip"), run.CachedPackage)
            File.WriteAllText(run.CachedPackage & ".txt", "0.2.1")
            Install(run, "No")
            Assert.True(run.Saw("(404) Not Found"))
            Assert.False(File.Exists(run.CachedPackage))
            Assert.False(File.Exists(run.CachedPackage & ".txt"))
            ' The manifest still being in the jar shows the failed install left it unpatched.
            Assert.Contains("META-INF/MANIFEST.MF", FormDriver.Entries(run.Jar))
        End Using
    End Sub

    <Fact>
    Public Sub InstallModWithBackupZipsMinecraftFirst()
        Using run As New FormDriver()
            ' The backup name embeds the day-month-year and the hour and minute. For example, at
            ' 9:05 "Hmm" gives "905". Both the start and end times are tried in case the minute
            ' changes during the install.
            Dim before As Date = Now
            Install(run, "Yes")
            Assert.True(run.Saw("Day Z Mod Installed"))
            Assert.True(run.Saw("Please be Patient!"))
            Dim names As New List(Of String)
            For Each t As Date In {before, Now}
                names.Add(Path.Combine(run.Backups, Format(t, "dd-MM-yyyy") & "@" & Format(t, "Hmm") & " (Before Installing Day Z).zip"))
            Next
            Dim zip As String = names.Find(AddressOf File.Exists)
            Assert.NotNull(zip)
            Dim entries As List(Of String) = FormDriver.Entries(zip)
            Assert.Contains("saves/World1/level.dat", entries)
            ' The backup holds the world save but not the mod's dayz.txt, which shows it was
            ' zipped before the mod files were copied.
            Assert.DoesNotContain("mods/DayZ/dayz.txt", entries)
            Assert.True(File.Exists(Path.Combine(run.Minecraft, "mods", "DayZ", "dayz.txt")))
        End Using
        Using run As New FormDriver()
            ' This deletes the real backups folder, so the two links in Work that the constructor
            ' made, both pointing at C:/Minecraft_Backup relative to Work, now lead nowhere.
            Directory.Delete(run.Backups)
            Install(run, "Yes")
            ' Label2 hiding marks the end of the run. Neither a backup message nor a patched jar
            ' may follow.
            Assert.True(run.WaitFor(Function() Not run.Control("Label2").Visible))
            Assert.DoesNotContain(run.Messages, Function(m) m.Contains("A backup of your Minecraft has been created."))
            Assert.Contains("META-INF/MANIFEST.MF", FormDriver.Entries(run.Jar))
        End Using
    End Sub

    <Fact>
    Public Sub SharpDownloadCheckFetchesTheLibraryFromTheSite()
        Using run As New FormDriver()
            ' Application.Restart, which follows, can't restart a test host: it stops short there.
            run.Start().SharpDownloadCheck()
            ' The library written into Work must match the site's copy byte for byte.
            Assert.Equal(File.ReadAllBytes(Path.Combine(run.SiteFiles, "requisites", "vital", "ICSharpCode.SharpZipLib.dll")), File.ReadAllBytes(Path.Combine(run.Work, "ICSharpCode.SharpZipLib.dll")))
        End Using
    End Sub

    <Fact>
    Public Sub RestoreTab()
        Using run As New FormDriver()
            Dim backup As String = Path.Combine(run.Backups, "backup.zip")
            Dim saved As String = Path.Combine(run.Root, "saved")
            Directory.CreateDirectory(Path.Combine(saved, "mods"))
            File.WriteAllText(Path.Combine(saved, "mods", "Restored.txt"), "restored")
            ' A filter of "" with recursion zips the whole saved folder, so the archive holds
            ' mods/Restored.txt.
            Call New ICSharpCode.SharpZipLib.Zip.FastZip().CreateZip(backup, saved, True, "")
            run.Start()
            ' Restore is the TabControl's name. Index 1 is the page holding TextBox1 and Label5,
            ' and index 2 is the page with Buttons 6 to 8.
            CType(run.Control("Restore"), TabControl).SelectedIndex = 1
            run.Control("TextBox1").Focus()
            ' The expected label is the Windows-style path; under Mono it leads to Backups through
            ' the links in Work.
            Assert.True(run.WaitFor(Function() run.Control("Label5").Text = "C:\Minecraft_Backup"))

            run.Answer("Are you sure you wish to restore to earlier backup?", "Yes")
            run.Click("Button2")
            ' TextBox1 is still empty, so even a Yes answer must end in the request to select a
            ' backup.
            Assert.True(run.Saw("Please select a backup before trying to restore."))
            run.Answer("Are you sure you wish to restore to earlier backup?", "No")
            run.Click("Button2")
            ' The newer No answer outranks the Yes given above, and the restore is aborted.
            Assert.True(run.Saw("Restore Aborted."))

            run.Answer("Are you sure you wish to restore to earlier backup?", "Yes")
            run.Control("TextBox1").Text = backup
            run.Click("Button2")
            Assert.True(run.Saw("Your backup has been restored."))
            ' After the restore, mods must hold Restored.txt and no other file.
            Assert.Equal({"Restored.txt"}, Directory.GetFiles(Path.Combine(run.Minecraft, "mods")).Select(AddressOf Path.GetFileName))
            ' A successful restore must also leave TextBox1 empty.
            Assert.Equal("", run.Control("TextBox1").Text)
        End Using
    End Sub

    <Fact>
    Public Sub OptionsTabClearsFolders()
        Using run As New FormDriver()
            run.Start()
            CType(run.Control("Restore"), TabControl).SelectedIndex = 2
            run.Answer("Clear all mods in the mods folder?", "Yes")
            run.Click("Button7")
            Assert.True(run.Saw("Mods Folder Cleared"))
            Assert.Empty(Directory.GetFileSystemEntries(Path.Combine(run.Minecraft, "mods")))
            run.Answer("Clear all config files in the config folder?", "No")
            run.Click("Button8")
            ' After the No answer, OldMod.cfg, which comes from the copied Minecraft files, must
            ' still be in place.
            Assert.True(File.Exists(Path.Combine(run.Minecraft, "config", "OldMod.cfg")))
            run.Answer("Clear all config files in the config folder?", "Yes")
            run.Click("Button8")
            Assert.True(run.Saw("Config Folder Cleared"))
            Assert.Empty(Directory.GetFileSystemEntries(Path.Combine(run.Minecraft, "config")))
        End Using
    End Sub

    <Fact>
    Public Sub ResetInstallerDropsTheDownloadsAndFetchesTheLibrary()
        Using run As New FormDriver()
            Dim forge As String = Path.Combine(run.Brivanor, "mod_prerequisites", "MinecraftForge-1.4.5.zip")
            Directory.CreateDirectory(Path.GetDirectoryName(forge))
            ' Both downloads are 301 bytes; the reset must delete them along with the version
            ' file.
            File.WriteAllBytes(forge, New Byte(300) {})
            Directory.CreateDirectory(Path.GetDirectoryName(run.CachedPackage))
            File.WriteAllBytes(run.CachedPackage, New Byte(300) {})
            run.Start()
            ' The version file appearing shows the startup check has finished before the reset is
            ' clicked.
            Assert.True(run.WaitFor(Function() File.Exists(run.CachedPackage & ".txt")))
            ' Application.Restart, which follows, can't restart a test host: it stops short there.
            CType(run.Control("Restore"), TabControl).SelectedIndex = 2
            run.Click("Button6")
            Assert.True(run.Saw("Reset Complete - Restart Installer"))
            Assert.False(File.Exists(run.CachedPackage))
            Assert.False(File.Exists(run.CachedPackage & ".txt"))
            Assert.False(File.Exists(forge))
            ' The reset must leave the library in Work, fetched from the site.
            Assert.True(File.Exists(Path.Combine(run.Work, "ICSharpCode.SharpZipLib.dll")))
        End Using
        Using run As New FormDriver()
            Dim served As String = Path.Combine(run.SiteFiles, "requisites", "vital", "ICSharpCode.SharpZipLib.dll")
            ' The served library is cut to its first 100000 bytes. The test expects the reset to
            ' reject it and to write nothing into Work.
            File.WriteAllBytes(served, File.ReadAllBytes(served).Take(100000).ToArray())
            run.Start()
            CType(run.Control("Restore"), TabControl).SelectedIndex = 2
            run.Click("Button6")
            Assert.True(run.Saw("is not the one the installer needs"))
            Assert.False(File.Exists(Path.Combine(run.Work, "ICSharpCode.SharpZipLib.dll")))
        End Using
    End Sub

    <Fact>
    Public Sub ClosingDuringAnInstallAsksToWait()
        Using run As New FormDriver()
            ' Mono ignores a close while a message box is open: close while a download hangs instead.
            Dim hanging As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
            ' This listener accepts connections but never reads or answers them, so a download
            ' routed through it hangs.
            hanging.Start()
            run.Start()
            Assert.True(run.WaitFor(Function() run.Control("Button1").Enabled))
            ' The proxy is switched only after the version check, so the check runs against the
            ' site and only the install's downloads hang.
            Net.WebRequest.DefaultWebProxy = New Net.WebProxy("127.0.0.1", CType(hanging.LocalEndpoint, Net.IPEndPoint).Port)
            Install(run, "No")
            ' Pending turns true once the install's request is waiting on the silent listener, so
            ' the close below happens mid-download.
            Assert.True(run.WaitFor(AddressOf hanging.Pending))
            run.Form.Close()
            Assert.True(run.Saw("Please wait until installation finishes."))
            ' The close must be refused, leaving the form on screen.
            Assert.True(run.Form.Visible)
            Dim shown As Integer = run.Messages.Count
            ' Stopping the listener ends the hung download, and the test expects the form to show
            ' one more message box after the count taken above.
            hanging.Stop()
            Assert.True(run.WaitFor(Function() run.Messages.Count > shown))
        End Using
    End Sub

End Class
