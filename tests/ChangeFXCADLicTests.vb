Imports System.IO
Imports Xunit

' Both parts show windows on the one display, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Starts the real ChangeFXCADLic.exe through the README's start script and drives it with xdotool.
Public Class ChangeFXCADLicTests
    Implements IDisposable

    Private Const MainWindow As String = "^Change F/X CAD License Type$"
    Private Shared ReadOnly Top As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", ".."))
    Private Shared ReadOnly LogFile As String = Path.Combine(Path.GetTempPath(), "ChangeFXCADLicenseType.log")
    Private ReadOnly RunDir As String = Path.Combine(Path.GetTempPath(), "ChangeFXCADLic-test-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly ProductsFile As String = Path.Combine(RunDir, "Autodesk Shared", "AdskLicensing", "Current", "helper", "products.txt")
    Private Output As String

    ' Starts the program with one argument; each pair of steps waits for a window of that name and
    ' types the keys into it. Returns the program's exit code.
    Private Function Run(argument As String, ParamArray steps As String()) As Integer
        Dim start As New ProcessStartInfo("bash", """" & Path.Combine(Top, "stubs", "start-ChangeFXCADLic.sh") & """ " & argument) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        start.EnvironmentVariables("RUN_DIR") = RunDir
        Dim program As Process = Process.Start(start)
        Try
            For i As Integer = 0 To steps.Length - 1 Step 2
                Xdotool("search --sync --onlyvisible --name """ & steps(i) & """")
                Threading.Thread.Sleep(500)
                Xdotool("key " & steps(i + 1))
            Next
            Output = program.StandardOutput.ReadToEnd()
            Assert.True(program.WaitForExit(30000))
            Return program.ExitCode
        Finally
            If Not program.HasExited Then program.Kill()
        End Try
    End Function

    Private Shared Sub Xdotool(arguments As String)
        Dim xdotool As Process = Process.Start(New ProcessStartInfo("timeout", "20 xdotool " & arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        xdotool.WaitForExit()
        Assert.Equal(0, xdotool.ExitCode)
    End Sub

    Private Sub WriteProducts(products As String)
        Directory.CreateDirectory(Path.GetDirectoryName(ProductsFile))
        File.WriteAllText(ProductsFile, products)
    End Sub

    <Fact>
    Public Sub StartReadsTheTypeAndCloseChangesNothing()
        Assert.Equal(0, Run("Release=2023", MainWindow, "space"))
        Assert.Contains("License type = USER", File.ReadAllText(LogFile))
        Assert.Contains("001O1 2023.0.0.F 4", File.ReadAllText(ProductsFile))
    End Sub

    <Fact>
    Public Sub TrialChangesTheTypeToUser()
        WriteProducts("001O1 2023.0.0.F 2")
        ' Close has the focus; Tab reaches Trial, as Serial Number, the current type, is disabled.
        Assert.Equal(0, Run("Release=2023", MainWindow, "Tab space", "^ChangeFXCADLic$", "Return"))
        Assert.Equal("001O1 2023.0.0.F 4", File.ReadAllText(ProductsFile).Trim())
        Assert.Contains("License change complete", File.ReadAllText(LogFile))
    End Sub

    <Fact>
    Public Sub SerialNumberChangesTheTypeToStandalone()
        Assert.Equal(0, Run("Release=2023", MainWindow, "Tab space", "^ChangeFXCADLic$", "Return"))
        Assert.Contains("001O1 2023.0.0.F 2", File.ReadAllText(ProductsFile))
        Assert.Contains("License change complete", File.ReadAllText(LogFile))
    End Sub

    <Fact>
    Public Sub ErrorPathsEndTheProgram()
        Assert.Equal(0, Run(""))
        Assert.Contains("Missing required product identifier", File.ReadAllText(LogFile))

        Assert.Equal(0, Run("Release=2025", "^No Registered Products Found$", "Return"))

        ' The helper lists 2023 under another key, so it refuses the change: the log is shown in
        ' Explorer and the program exits with the helper's code.
        WriteProducts("001O9 2023.0.0.F 4")
        Assert.Equal(2, Run("Release=2023", MainWindow, "Tab space", "^Failed to Change License Type$", "Return"))
        Assert.Contains("explorer.exe /select," & LogFile, Output)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(RunDir, True)
    End Sub
End Class
