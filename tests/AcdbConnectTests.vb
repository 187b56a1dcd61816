Imports System.IO
Imports System.Reflection
Imports acdbConnect.acdbConnect
Imports Autodesk.AutoCAD.ApplicationServices
Imports Microsoft.Win32
Imports Xunit

' Drives the plug-in as the CAD host joins it: Initialize once, then each command started through the
' stand-in's document manager. The licence dialog the plug-in shows is read and closed by the test.
Public Class AcdbConnectTests
    Implements IDisposable

    ''' <summary>
    ''' Shared, so Initialize runs only once for the whole class even though xUnit builds a new
    ''' instance for each test; per-test state therefore lives in instance fields, and Dispose
    ''' resets what the plug-in and host keep between tests.
    ''' </summary>
    Private Shared ReadOnly Plugin As MyPlugin = Initialized()
    ''' <summary>
    ''' Each test instance gets its own GUID-named temporary folder, which Dispose deletes with
    ''' everything written into it.
    ''' </summary>
    Private ReadOnly InstallDir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "acdbConnect-test-" & Guid.NewGuid().ToString("N"))).FullName
    ''' <summary>
    ''' Texts of Label1, LabelErrorType, LinkLabel1 and WebDestinationLabel, in that order, from the
    ''' last dialog closed during Start; Nothing if no dialog appeared.
    ''' </summary>
    Private Dialog As String()
    ''' <summary>
    ''' Everything written to standard output during the last Start, which is where the host's
    ''' editor writes its messages.
    ''' </summary>
    Private Editor As String
    Private ClickLink As Boolean

    Private Shared Function Initialized() As MyPlugin
        Dim loaded As New MyPlugin()
        loaded.Initialize()
        Return loaded
    End Function

    ' Starts a command as the host does and answers whether the plug-in vetoed it.
    Private Function Start(command As String) As Boolean
        ' Cleared so a veto that shows no dialog can be told apart from one that does.
        Dialog = Nothing
        Dim console As TextWriter = System.Console.Out
        Dim output As New StringWriter()
        ' Output is redirected only for the call; the Finally restores it, so an exception or
        ' failed assertion never leaves later output captured.
        System.Console.SetOut(output)
        ' StartCommand blocks inside the modal ShowDialog; a Windows Forms timer ticks through the
        ' message loop that dialog pumps, so ReadAndCloseDialog can read and close it every 100 ms
        ' instead of the test hanging.
        Using timer As New Windows.Forms.Timer With {.Interval = 100}
            AddHandler timer.Tick, AddressOf ReadAndCloseDialog
            timer.Start()
            Try
                ' True when any handler called Veto on the event arguments.
                Return Application.DocumentManager.StartCommand(command)
            Finally
                System.Console.SetOut(console)
                Editor = output.ToString()
            End Try
        End Using
    End Function

    Private Sub ReadAndCloseDialog(sender As Object, e As EventArgs)
        ' Copied to an array first because closing a form changes OpenForms during the loop.
        For Each form As Form1 In Windows.Forms.Application.OpenForms.OfType(Of Form1)().ToArray()
            Dialog = {"Label1", "LabelErrorType", "LinkLabel1", "WebDestinationLabel"}.Select(Function(name) form.Controls(name).Text).ToArray()
            If ClickLink Then
                Dim link As Windows.Forms.LinkLabel = form.Controls("LinkLabel1")
                ' OnLinkClicked is protected, so reflection calls it with the first link to raise
                ' LinkClicked as a user click would, running Form1's handler.
                GetType(Windows.Forms.LinkLabel).GetMethod("OnLinkClicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(link, {New Windows.Forms.LinkLabelLinkClickedEventArgs(link.Links(0))})
            End If
            ' Closing ends ShowDialog, which lets StartCommand return.
            form.Close()
        Next
    End Sub

    Private Shared Sub SetRegistry(key As String, name As String, value As String)
        Using opened As RegistryKey = Registry.LocalMachine.CreateSubKey(key)
            ' Nothing deletes the value, and a missing value is no error; otherwise the key is
            ' created if absent and the string stored.
            If value Is Nothing Then opened.DeleteValue(name, False) Else opened.SetValue(name, value)
        End Using
    End Sub

    <Fact>
    Public Sub UnlicensedListedCommandIsVetoedWithTheDiagnosis()
        ' With no install path registered, the first check fails; Dialog(0) is the subtitle and
        ' Dialog(2) the link text.
        Assert.True(Start("PLANTSCHEDULE"))
        Assert.Equal({"No installation of F/X Workstation Found", "Install F/X Workstation"}, {Dialog(0), Dialog(2)})
        Assert.Contains("The PLANTSCHEDULE command is not available: F/X Workstation does not appear to be installed.", Editor)

        ' An install path alone is not enough while the menu group is unloaded; the underscore
        ' form of the command is vetoed too.
        SetRegistry("Software\Zalnovik\NorvoRo", "InstallPath", InstallDir)
        Assert.True(Start("_PIPESIZER"))
        Assert.Equal("NorvoRo menus not loaded properly", Dialog(0))

        ' With the menu group loaded, InstallDir itself has no _install_.xml, so that diagnosis
        ' follows; the Lisp form of the command is also vetoed, and Dialog(3) holds the address.
        Application.MenuGroups.Load("DordeVex")
        Assert.True(Start("(C:PLANTSCHEDULE)"))
        Assert.Equal("F/X Server installation missing XML", Dialog(0))
        Assert.Contains("4073-install-xml", Dialog(3))
    End Sub

    <Fact>
    Public Sub DeniedExceptedAndUnlistedCommandsPass()
        For Each commandName In {"LAYER", "PREFERENCES", "LINE"}
            ' Each passes with no licence set and shows no dialog.
            Assert.False(Start(commandName))
            Assert.Null(Dialog)
        Next
    End Sub

    <Fact>
    Public Sub TheDialogLinkOpensItsAddress()
        ' An xdg-open of the test's own records what it was asked to open.
        File.WriteAllText(Path.Combine(InstallDir, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" > """ & InstallDir & "/opened""" & vbLf)
        ' The script needs its execute bit so Process.Start can run it by name from PATH.
        Process.Start("chmod", "+x """ & Path.Combine(InstallDir, "xdg-open") & """").WaitForExit()
        Dim pathVariable As String = Environment.GetEnvironmentVariable("PATH")
        ' Prepended so this script is found before any other xdg-open, which Form1 calls on Unix;
        ' the Finally restores PATH.
        Environment.SetEnvironmentVariable("PATH", InstallDir & ":" & pathVariable)
        Try
            ClickLink = True
            Assert.True(Start("PLANTSCHEDULE"))
            Dim opened As String = Path.Combine(InstallDir, "opened")
            ' Process.Start does not wait for the script, so the file is polled for at most 50 ×
            ' 100 ms, five seconds.
            For wait As Integer = 1 To 50
                If File.Exists(opened) Then Exit For
                Threading.Thread.Sleep(100)
            Next
            ' Trim drops the newline echo appends.
            Assert.Equal(Dialog(3), File.ReadAllText(opened).Trim())
        Finally
            Environment.SetEnvironmentVariable("PATH", pathVariable)
        End Try
    End Sub

    <Fact>
    Public Sub LispFunctionsSetAndClearTheLicence()
        Dim commands As New MyCommands()
        Assert.Equal(10, commands.fxLock(Nothing))
        ' After fxLock, PIPESIZER is vetoed with only an editor message and PLANTSCHEDULE passes;
        ' after fxUnLock, PLANTSCHEDULE is vetoed with the dialog again.
        Assert.True(Start("_PIPESIZER"))
        Assert.Null(Dialog)
        Assert.Contains("The PIPESIZER command is not available in this product...", Editor)
        Assert.False(Start("PLANTSCHEDULE"))

        Assert.Equal(10, commands.fxUnLock(Nothing))
        Assert.True(Start("PLANTSCHEDULE"))
        Assert.NotNull(Dialog)
    End Sub

    ' The host example loads the plug-in as NETLOAD does and runs the template commands.
    <Fact>
    Public Sub TheHostLoadsThePluginAndRunsItsCommands()
        Dim bin As String = AppDomain.CurrentDomain.BaseDirectory
        ' A separate process loads the plug-in with its own static state and no menu groups.
        Dim host As Process = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(bin, "AutoCAD.exe") & """ """ & Path.Combine(bin, "acdbConnectacdbConnect.dll") & """") With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True})
        host.StandardInput.Write("MyCommand" & vbLf & "MyPickFirst" & vbLf & "MySessionCmd" & vbLf & "(O0O0O0O0)" & vbLf & "_PIPESIZER" & vbLf)
        ' Closing input makes the host's ReadLine return Nothing, ending its loop.
        host.StandardInput.Close()
        ' Output is read to the end before waiting, so a full pipe cannot block the host.
        Dim output As String = host.StandardOutput.ReadToEnd()
        host.WaitForExit()
        Assert.Equal(0, host.ExitCode)
        ' "Command: 10" because the prompt and the Lisp result share one line.
        For Each expected In {"MyCommand runs", "MyPickFirst runs", "MySessionCmd runs", "Command: 10", "The PIPESIZER command is not available in this product...", "_PIPESIZER vetoed"}
            Assert.Contains(expected, output)
        Next
    End Sub

    ' Writes an _install_.xml with that data_id into a new folder: the plug-in leaves each file it reads open.
    Private Function InstallFolder(dataId As String) As String
        Dim folder As String = Directory.CreateDirectory(Path.Combine(InstallDir, Guid.NewGuid().ToString("N"))).FullName
        File.WriteAllText(Path.Combine(folder, "_install_.xml"), "<install><license_id></license_id><data_id>" & dataId & "</data_id></install>")
        Return folder
    End Function

    Private Shared Sub SetOdbc(server As String, driver As String)
        ' SERVER under the data source's key and its entry under ODBC Data Sources; Nothing
        ' deletes each.
        SetRegistry("Software\ODBC\ODBC.INI\dordevex", "SERVER", server)
        SetRegistry("Software\ODBC\ODBC.INI\ODBC Data Sources", "dordevex", driver)
    End Sub

    Private Shared Sub Shell(command As String)
        Dim shellProcess As Process = Process.Start("bash", "-c """ & command & """")
        shellProcess.WaitForExit()
        Assert.Equal(0, shellProcess.ExitCode)
    End Sub

    ' The MariaDB server that .ci/run starts on 127.0.0.1 has the database dordevex and the user ODBC.
    <Fact>
    Public Sub CheckForLicenseTellsEachSetUp()
        ' Reachable server gives 3, unreachable 4, server without the Data Sources entry still 3,
        ' no server 6; a SQLITE data_id gives 5, an empty one 7, and a folder without
        ' _install_.xml 8.
        SetOdbc("127.0.0.1", "MariaDB Unicode")
        Assert.Equal(3, Plugin.CheckForLicense(InstallFolder("MYSQL")))
        SetOdbc("127.0.0.2", "MariaDB Unicode")
        Assert.Equal(4, Plugin.CheckForLicense(InstallFolder("MYSQL")))
        SetOdbc("127.0.0.1", Nothing)
        Assert.Equal(3, Plugin.CheckForLicense(InstallFolder("MYSQL")))
        SetOdbc(Nothing, "MariaDB Unicode")
        Assert.Equal(6, Plugin.CheckForLicense(InstallFolder("MYSQL")))
        Assert.Equal(5, Plugin.CheckForLicense(InstallFolder("SQLITE")))
        Assert.Equal(7, Plugin.CheckForLicense(InstallFolder("")))
        Assert.Equal(8, Plugin.CheckForLicense(InstallDir))
    End Sub

    <Fact>
    Public Sub VetoShowsTheDatabaseDiagnosis()
        Application.MenuGroups.Load("DordeVex")
        ' Sets the server, points the install path at a fresh MYSQL folder and returns the vetoed
        ' dialog's subtitle; the menu group is loaded first so the checks reach the database.
        Dim subtitle = Function(server As String) As String
                           SetOdbc(server, "MariaDB Unicode")
                           SetRegistry("Software\Zalnovik\NorvoRo", "InstallPath", InstallFolder("MYSQL"))
                           Assert.True(Start("PLANTSCHEDULE"))
                           Return Dialog(0)
                       End Function
        Assert.Equal("Not enough NorvoRo licenses available", subtitle("127.0.0.1"))
        Assert.Equal("NorvoRo cannot connect to MySQL", subtitle("127.0.0.2"))
        Assert.Equal("Unable to detect a NorvoRo installation", subtitle(Nothing))
        ' The server is stopped for the interrupted case; the Finally restarts it in the
        ' background and pings for up to 30 seconds, asserting success so later tests still have
        ' it.
        Shell("mysqladmin shutdown")
        Try
            Assert.Equal("NorvoRo database connection interrupted", subtitle("127.0.0.1"))
        Finally
            Shell("(mysqld_safe > /dev/null 2>&1 &); for i in $(seq 30); do mysqladmin ping && exit; sleep 1; done; exit 1")
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Resets the shared licence flag, menu group and registry values, so the shared plug-in
        ' and host state start clean in the next test.
        MyPlugin.LICENSEVALID = False
        Application.MenuGroups.Unload("DordeVex")
        SetRegistry("Software\Zalnovik\NorvoRo", "InstallPath", Nothing)
        SetOdbc(Nothing, Nothing)
        Directory.Delete(InstallDir, True)
    End Sub
End Class
