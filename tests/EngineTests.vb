Imports System.IO
Imports Ellerix.Migration.Staging
Imports Xunit

''' <summary>017: the engine's start paths, run as the program from the output folder.</summary>
Public Class EngineTests

    Private Shared Function RunEngine(ParamArray args As String()) As String
        Dim exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Ellerix.Staging.Engine.exe")
        Dim psi As New ProcessStartInfo("mono", """" & exe & """ " & String.Join(" ", args.Select(Function(a) """" & a & """")))
        psi.UseShellExecute = False
        psi.RedirectStandardInput = True
        psi.RedirectStandardOutput = True
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        ' Read as lines arrive: the licence server that the engine starts keeps the pipe open.
        Dim output As New Text.StringBuilder
        Using engine As New Process With {.StartInfo = psi}
            AddHandler engine.OutputDataReceived, Sub(sender, e)
                                                      SyncLock output
                                                          output.AppendLine(e.Data)
                                                      End SyncLock
                                                  End Sub
            engine.Start()
            engine.BeginOutputReadLine()
            engine.StandardInput.Close()
            Assert.True(engine.WaitForExit(60000))
            Threading.Thread.Sleep(500)
            SyncLock output
                Return output.ToString()
            End SyncLock
        End Using
    End Function

    Private Shared Function NewFolder() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "agreement-" & Guid.NewGuid.ToString("N"))).FullName
    End Function

    <Fact>
    Public Sub WithoutAnAgreementFolderItSaysItIsNotRunDirectly()
        Assert.Contains("This console is not designed to be run directly", RunEngine())
    End Sub

    <Fact>
    Public Sub AFolderWithoutOptionsDatIsRefused()
        Assert.Contains("missing a key system file (options.dat)", RunEngine(NewFolder()))
    End Sub

    <Fact>
    Public Sub AnAgreementStartsLogsAndStopsAtTheLicenceCheck()
        Dim folder = NewFolder()
        Dim agreement As New options
        agreement.SourceCreds = New NetCredential With {.ServerName = "dc1.source.test", .Domain = "SOURCE", .Username = "admin", .Password = "s3cret"}
        agreement.SerializeToFile(Path.Combine(folder, "options.dat"))
        Call New PropsCollection().SerializeToFile(Path.Combine(folder, "props.dat"))

        Dim output = RunEngine(folder)

        Assert.Contains("The current license has expired", output)
        Assert.Contains("The current license has expired", File.ReadAllText(Directory.GetFiles(Path.Combine(folder, "logs"), "*.Synch.log").Single()))
    End Sub

End Class
