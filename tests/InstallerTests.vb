<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class InstallerTests

    <Fact>
    Public Sub StartWithoutMinecraftJarSaysSoAndCloses()
        Using run As New FormDriver()
            Dim form As Form1 = run.Start()
            Assert.True(run.Saw("Minecraft.jar file could not be found! Please run minecraft"))
            Assert.True(run.WaitFor(Function() Not form.Visible))
        End Using
    End Sub

End Class
