' Lets a user switch one product release's licensing method between standalone (serial number) and
' user (trial) by running an external licensing helper executable. On load the form reads the
' release year from a command-line flag and themes itself for that year. It then calls ReadLic,
' which runs the helper's list command and sets the shared licType field from the lic_method
' digit, and the button for the current type is disabled. A button click calls UpdateLicType to
' run the helper's change command, then ReadLic again to confirm, and the process exits either
' way. Each step appends a timestamped line to a log in the temp folder through WriteToLog, and
' unexpected exceptions open that log in Explorer and exit with codes 1000 to 1002.
Imports System.Environment
Imports System.IO
Imports System.Net.WebRequestMethods
Imports System.Linq
Imports Microsoft.Win32
Imports File = System.IO.File

Public Class Form1
    Private tmp As String = Path.GetTempPath()
    Private logName As String = "ChangeFXCADLicenseType.log"
    ''' <summary>
    ''' The log lives in the user's temp folder, so every run writes to the same path; the Catch
    ''' blocks point Explorer at it.
    ''' </summary>
    Private logFile As String = Path.Combine(tmp, logName)
    ''' <summary>
    ''' Opening with append False truncates any earlier log when the form is constructed; WriteToLog
    ''' later reopens the file in append mode for each line.
    ''' </summary>
    Private appLog As StreamWriter = New StreamWriter(logFile, False)

    ''' <summary>
    ''' The helper is looked up under the 32-bit common program files folder; both ReadLic and
    ''' UpdateLicType run helperExe from here.
    ''' </summary>
    Private helperDir As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFilesX86), "Autodesk Shared\AdskLicensing\Current\helper")
    Private helperExe As String = Path.Combine(helperDir, "AdskLicensingInstHelper.exe")

    ''' <summary>
    ''' Written only by ReadLic and read by Form1_Load and the click handlers; stays "Unknown"
    ''' unless the lic_method digit is 2 or 4.
    ''' </summary>
    Private licType As String = "Unknown"
    ''' <summary>
    ''' Stays 0 when no Release flag is passed, which is what the Nothing test in Form1_Load
    ''' detects, since Nothing is 0 for Int16.
    ''' </summary>
    Private release As Int16 = 0

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Closing here releases the file handle so the first OpenTextFileWriter call in
            ' WriteToLog does not find the file still held by this writer.
            appLog.Close()

            WriteToLog("----------------------------------------------------")
            WriteToLog("ChangeFXCADLicType logfile:  " & Now())
            WriteToLog("----------------------------------------------------")


            'verify helper app exists
            If Not Directory.Exists(helperDir) Or Not File.Exists(helperExe) Then
                ' Execution continues after the message; starting the helper in ReadLic then
                ' throws and ends in its Catch with exit code 1001.
                WriteToLog(Now() & " | Unable to locate the AdskLicensingHelper directory/file. Aborting")
                MsgBox("Unable to locate the files necessary to change the F/X CAD License Type. Please ensure the following directory and file exists." & vbNewLine & vbNewLine & helperExe)
            End If


            'get args
            Dim args As String
            Dim parameters As String() = Environment.GetCommandLineArgs()
            For Each args In parameters
                ' Matches any argument containing Release, case-sensitive; the four characters
                ' after the first = become the year, so Release=2023 gives "2023", converted
                ' implicitly to 2023. Without =, IndexOf returns -1, the substring starts at 0
                ' giving "Rele", and the failed conversion lands in the Catch with code 1000.
                If args.Contains("Release") Then
                    'get fx CAD year
                    release = args.Substring(args.IndexOf("=") + 1, 4)
                    WriteToLog(Now & " | Command line flag release=" & release)
                End If
            Next

            ' With no flag the handler logs, asks the application to exit and leaves before any
            ' helper call.
            If release = Nothing Then
                Dim msg As String = "Missing required product identifier required to reset the F/X CAD license type. Please contact Contoso support for further assitance."
                WriteToLog(Now & " | " & msg)
                Application.Exit()
                Exit Sub
            Else
                ' Only 2022, 2023 and 2024 get a background image; 2023 and 2024 also switch form
                ' text to white and button text to black. Other years keep the designer defaults.
                If release = 2022 Then
                    Me.BackgroundImage = My.Resources.background_22
                ElseIf release = 2023 Then
                    Me.BackgroundImage = My.Resources.background_23
                    Me.ForeColor = Color.White
                    Button1.ForeColor = Color.Black
                    TrialButton.ForeColor = Color.Black
                    SNButton.ForeColor = Color.Black
                ElseIf release = 2024 Then
                    Me.BackgroundImage = My.Resources.background_24
                    Me.ForeColor = Color.White
                    Button1.ForeColor = Color.Black
                    TrialButton.ForeColor = Color.Black
                    SNButton.ForeColor = Color.Black
                End If

            End If

            'read current license type
            ReadLic()

            'disable button for current licType
            If licType = "STANDALONE" Then
                ' The button for the type already set is disabled and its Current label shown;
                ' with Unknown both buttons stay enabled.
                SNButton.Enabled = False
                SNLblCurrent.Visible = True
            ElseIf licType = "USER" Then
                TrialButton.Enabled = False
                TrialLblCurrent.Visible = True
            End If
        Catch ex As Exception
            MsgBox("An unexpected error was encountered, please contact Contoso support for further assistance and provide the " & logName & "file that will come up after clicking OK.")
            ' Unqualified ExitCode is Environment.ExitCode through the Imports at the top; 1000
            ' marks load failures, 1001 reading and 1002 changing.
            ExitCode = 1000
            WriteToLog(Now() & " | Unhandled Exception encountered in Form1 Load event. Error code: " & ExitCode & vbNewLine & ex.Message & vbNewLine & ex.StackTrace)
            ' The /select, argument opens Explorer with the log file highlighted so the user can
            ' hand it over.
            Process.Start("explorer.exe", "/select," & logFile)
            Environment.Exit(1000)
        End Try
    End Sub

    Private Sub WriteToLog(logStr)
        ' Reopens in append mode and closes after every line, so entries are already on disk when
        ' a later step calls Environment.Exit.
        appLog = My.Computer.FileSystem.OpenTextFileWriter(logFile, True)
        appLog.WriteLine(logStr)
        appLog.Close()
    End Sub

    Private Sub TrialButton_Click(sender As Object, e As EventArgs) Handles TrialButton.Click
        WriteToLog(Now() & " | Changing license type to USER")
        ' The re-read licType field, not the change step alone, decides which message is shown;
        ' both outcomes end the process with code 0.
        UpdateLicType("USER")

        WriteToLog(Now() & " | Verifying license type was successfully changed")
        ReadLic()
        If licType = "USER" Then
            MsgBox("Successfully changed F/X CAD license type to: User\Trial")

            WriteToLog(Now() & " | License change complete")
            Environment.Exit(0)
        Else
            Dim msg As String = "Unable to change F/X CAD license type, please contact Contoso support for further assistance."
            WriteToLog(Now & " | " & msg)
            MsgBox(msg)
            Environment.Exit(0)
        End If
    End Sub

    Private Sub SNButton_Click(sender As Object, e As EventArgs) Handles SNButton.Click
        WriteToLog(Now() & " | Changing license type to STANDALONE")
        ' Same flow as TrialButton_Click, targeting STANDALONE and checking for it after the
        ' re-read.
        UpdateLicType("STANDALONE")

        WriteToLog(Now() & " | Verifying license type was successfully changed")
        ReadLic()
        If licType = "STANDALONE" Then
            'success
            MsgBox("Successfully changed F/X CAD license type to: Standalone\Serial Number")

            WriteToLog(Now() & " | License change complete")
            Environment.Exit(0)
        Else
            Dim msg As String = "Unable to change F/X CAD license type, please contact Contoso support for further assistance."
            WriteToLog(Now & " | " & msg)
            MsgBox(msg)
            Environment.Exit(0)
        End If
    End Sub

    ''' <summary>
    ''' Callers ignore the return value and read the licType field instead.
    ''' </summary>
    Public Function ReadLic()
        Try
            WriteToLog(Now() & " | Reading configured F/X CAD license type")

            Dim listProcess As New Process()
            listProcess.StartInfo.FileName = helperExe
            listProcess.StartInfo.Arguments = "list"
            listProcess.StartInfo.UseShellExecute = False
            listProcess.StartInfo.CreateNoWindow = True
            listProcess.StartInfo.RedirectStandardOutput = True
            listProcess.StartInfo.RedirectStandardError = True

            listProcess.Start()

            ' Reading standard output to the end before WaitForExit avoids blocking when the child
            ' fills the output pipe. The Regex below keeps only letters, digits and the characters
            ' : . , \ s + [ ] _, so spaces, tabs and line breaks vanish and entries run together
            ' as text such as def_prod_ver:2023.0.0.F.
            Dim listOutput As String = listProcess.StandardOutput.ReadToEnd()
            'strip out all the tabs and \n path, leaving 1 long string for simplicity
            listOutput = System.Text.RegularExpressions.Regex.Replace(listOutput, "[^a-zA-Z0-9:.,\\s+\[\]_]", "")

            listProcess.WaitForExit()

            ' A nonzero helper exit ends the whole process with that same code.
            If listProcess.ExitCode <> 0 Then
                'failed
                WriteToLog(Now() & " | Read License failed with Exit Code: " & listProcess.ExitCode)
                MsgBox("Reading currently configured licenses failed unexpectedly, please contact Contoso Support for further assistance.", , "Failed to Read License Configuration")

                Environment.Exit(listProcess.ExitCode)
            End If

            listProcess.Dispose()


            'now for a severe bit of string manipulation - euch
            If listOutput.Contains(release) Then
                WriteToLog(Now() & " | " & release & " product license found")

                ' Jumps to the first def_prod_ver entry for this release; if the year occurs in
                ' the output but not in this form, IndexOf returns -1, Substring throws and the
                ' Catch exits with 1001.
                Dim findStr As String = "def_prod_ver:" & release & ".0.0.F"
                listOutput = listOutput.Substring(listOutput.IndexOf(findStr))

                If listOutput.Contains("lic_method:") Then
                    ' Skips the 11 characters of lic_method: and keeps one character from the
                    ' first lic_method after this release's entry; lic_method:4 gives "4" and
                    ' USER, lic_method:2 gives STANDALONE. The comparisons convert the string to a
                    ' number, so a non-digit throws into the Catch.
                    listOutput = listOutput.Substring(listOutput.IndexOf("lic_method:") + 11).Remove(1)
                    If listOutput = 2 Then
                        licType = "STANDALONE"
                    ElseIf listOutput = 4 Then
                        licType = "USER"
                    Else
                        licType = "Unknown"
                    End If
                    WriteToLog(Now() & " | License type = " & licType)
                Else
                    licType = "Unknown"
                End If
            Else
                ' Reached when the year text never occurs in the output; Application.Exit does not
                ' stop the current call, so the function still returns licType.
                WriteToLog(Now() & " | No registered F/X CAD products appear in the Autodesk licensing system on this computer, unable to continue.")
                MsgBox("No registered F/X CAD products appear in the Autodesk licensing system on this computer, unable to continue. Please contact Contoso Support for further assistance.", , "No Registered Products Found")
                Application.Exit()
            End If
        Catch ex As Exception
            MsgBox("An unexpected error was encountered, please contact Contoso support for further assistance and provide the " & logName & " file that will come up after clicking OK.")
            ExitCode = 1001
            WriteToLog(Now() & " | Unhandled Exception encountered while Reading License. Error code: " & ExitCode & vbNewLine & ex.Message & vbNewLine & ex.StackTrace)
            Process.Start("explorer.exe", "/select," & logFile)
            Environment.Exit(1001)
        End Try

        Return licType
    End Function

    ''' <summary>
    ''' The licType parameter hides the field, so this method never changes the shared value; both
    ''' callers refresh it with ReadLic afterwards.
    ''' </summary>
    Private Sub UpdateLicType(licType As String)
        Try
            WriteToLog(Now() & " | Updating F/X CAD license type")

            'then issue the command
            Dim changeCMD As New List(Of String) From {"change -pk 001N1 -pv 2022.0.0.F -lm ", "change -pk 001O1 -pv 2023.0.0.F -lm ", "change -pk 001P1 -pv 2024.0.0.F -lm "}
            ' Picks the change command whose text contains the year, so 2023 selects the second
            ' entry; each entry ends in -lm and a space, so appending the type gives -lm USER or
            ' -lm STANDALONE.
            Dim cmdStr As String = ""
            For Each c As String In changeCMD
                If c.Contains(release) Then
                    cmdStr = c
                End If
            Next

            ' A year outside the list leaves cmdStr empty and ends the process with code 0 before
            ' the helper runs.
            If cmdStr = "" Then
                Dim msg As String = "Unable to locate the reset string required for F/X CAD " & release & ". Please contact Contoso support for further assistance."
                WriteToLog(Now() & " | " & msg)
                MsgBox(msg)
                Environment.Exit(0)
            End If

            Dim changeProcess As New Process()
            changeProcess.StartInfo.FileName = helperExe
            changeProcess.StartInfo.Arguments = cmdStr & licType
            changeProcess.StartInfo.UseShellExecute = False
            changeProcess.StartInfo.CreateNoWindow = True
            changeProcess.StartInfo.RedirectStandardOutput = True
            changeProcess.StartInfo.RedirectStandardError = True

            changeProcess.Start()

            Dim changeOutput As String = changeProcess.StandardOutput.ReadToEnd()

            changeProcess.WaitForExit()

            ' A nonzero exit opens the log in Explorer and exits with the helper's code; the
            ' success branch only logs, leaving confirmation to ReadLic.
            If changeProcess.ExitCode <> 0 Then
                WriteToLog(Now() & " | Change license type failed with Exit Code: " & changeProcess.ExitCode)
                MsgBox("Changing license type failed unexpectedly, please contact Contoso Support for further assistance and provide the " & logFile & ".", , "Failed to Change License Type")
                Process.Start("explorer.exe", "/select," & logFile)
                Environment.Exit(changeProcess.ExitCode)
            Else
                WriteToLog(Now() & " | CAD license type changed to: " & licType)
            End If

            changeProcess.Dispose()
        Catch ex As Exception
            MsgBox("An unexpected error was encountered, please contact Contoso support for further assistance and provide the " & logName & " file that will come up after clicking OK.")
            ExitCode = 1002
            WriteToLog(Now() & " | Unhandled Exception encountered while Changing License. Error code: " & ExitCode & vbNewLine & ex.Message & vbNewLine & ex.StackTrace)
            Process.Start("explorer.exe", "/select," & logFile)
            Environment.Exit(1002)
        End Try
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Closes without making any change, with exit code 0.
        Environment.Exit(0)
    End Sub
End Class
