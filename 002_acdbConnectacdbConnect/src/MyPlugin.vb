Option Explicit On
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports System
Imports System.Runtime.InteropServices.Marshal
Imports System.IO
Imports System.Xml
Imports Microsoft.Win32
Imports System.Data.Odbc

''' <summary>
''' Plugin that AutoCAD loads through IExtensionApplication. It filters commands as they start by
''' listening for document lock-mode changes and vetoing the ones that the embedded command list or
''' the license check disallows. The event handler reads the shared license fields, and
''' CheckForLicense writes them.
''' </summary>
Public Class MyPlugin
    Implements IExtensionApplication

    ' Class to store commands to be managed
    Private Class CCmdList
        ''' <summary>
        ''' Command name as read from the resource, with underscores removed so it can be compared
        ''' with the stripped GlobalCommandName.
        ''' </summary>
        Public cmdName As String
        ''' <summary>
        ''' Status text from the resource. When the license is valid, only "FULL" (in any case) lets
        ''' a listed command run.
        ''' </summary>
        Public status As String
    End Class

    ' Class level license variables
    Public Shared LICENSEVALID As Boolean
    ''' <summary>
    ''' Starting value for the link shown in the dialog. Each failure branch in vetoCommands assigns
    ''' its own link before the dialog is shown.
    ''' </summary>
    Public Shared LINK As String
    ''' <summary>
    ''' Result code from 1 to 8, written by CheckForLicense from the _install_.xml, network and ODBC
    ''' checks. vetoCommands maps each code to dialog text. The field keeps its last value whenever
    ''' CheckForLicense assigns nothing.
    ''' </summary>
    Public Shared LICENSETYPE As Integer
    ''' <summary>
    ''' Server name read from the ODBC data source registry key, or "No Server Found" when that
    ''' value is missing. It is also shown inside one of the dialog messages.
    ''' </summary>
    Public Shared SERVER As String
    ''' <summary>
    ''' CheckForLicense clears this when the server answers a ping but the ODBC connection did not
    ''' open. vetoCommands uses it to choose among the code 4 messages.
    ''' </summary>
    Public Shared ODBCConnected As Boolean

    ' Class level list of commands to be veto'ed
    Private cmdList As New List(Of CCmdList)

    ''' <summary>
    ''' AutoCAD calls this when the assembly loads. The command list is filled first so the handler
    ''' does not see an empty list once events start arriving.
    ''' </summary>
    Public Sub Initialize() Implements IExtensionApplication.Initialize
        'Each opened document can be in a different lockmode
        'i.e. resulting from the VBA command that just completed,
        'or another command executed at the AutoCAD command line...
        ' Need to wire up the event handler here
        ReadEnabledCommands()
        ' DocumentLockModeChanged fires when a command locks a document, which is the point where
        ' the command can still be cancelled with e.Veto.
        AddHandler Application.DocumentManager.DocumentLockModeChanged, AddressOf vetoCommands
    End Sub


    ''' <summary>
    ''' Nothing is undone on unload: the handler and the cached command list stay as they are.
    ''' </summary>
    Public Sub Terminate() Implements IExtensionApplication.Terminate
    End Sub


    ' The DocumentLockModeChanged event handler receives the commandName.
    ' We can test this name here to find out if we want to disable it for the user.
    '
    ' GlobalCommandName includes the underscore, so we need to modify it. The method below
    ' removes underscores.

    Private Sub vetoCommands(ByVal sender As Object, ByVal e As DocumentLockModeChangedEventArgs)

        ' blnMNU stays at its default of False unless the menu group lookup below succeeds.
        Dim blnLicense As Boolean
        Dim blnMNU, blnInstallPath As Boolean
        Dim strPath As String = My.Computer.FileSystem.SpecialDirectories.Desktop

        ' Entry names found in this list are exempt from the license veto, but they can still be
        ' vetoed by status when the license is valid. Array.IndexOf compares case-sensitively, so
        ' an entry matches only when its cmdName is spelled in these same lowercase letters.
        Dim strDeniedCommands() As String = {"options", "menuload", "cuiload", "cuiunload", "setvar", "netload", "ribbon",
                                        "properties", "commandline", "cmdecho", "ortho", "regen", "close", "quit", "undefine",
                                        "xattach", "layer", "externalreferences"}
        ' Uppercase names that make the handler return at once, before any registry or menu check
        ' runs. The comparison is against strName converted to upper case.
        Dim strExceptions() As String = {"GETTEXTSTYLESHAPECOMMAND", "PREVIEWEND", "PARTIALREGEN", "PREFERENCES", "BGPLOTRECEIVE"}
        Dim strName As String = e.GlobalCommandName

        ' Example: "_LINE" becomes "LINE". A name with both characters, such as "_A#B", ends as
        ' "AB", because the second Replace works on the already stripped strName.
        If e.GlobalCommandName.Contains("_") Then
            strName = e.GlobalCommandName.Replace("_", "")
        End If

        If e.GlobalCommandName.Contains("#") Then
            strName = strName.Replace("#", "")
        End If

        If Array.IndexOf(strExceptions, strName.ToUpper) > -1 Then
            Exit Sub
        End If

        ' Copies of the shared fields, taken once per event. strLink is local, so assigning it
        ' below never changes LINK.
        blnLicense = LICENSEVALID
        Dim strLink As String = LINK

        ' Static locals keep their text between events. Branches that don't set strCmdInfo (code 4
        ' with a reachable remote server, codes 7 and 8, and the unknown case) show whatever the
        ' previous veto left there, or the starting text on the first event.
        Static strMessage As String = ""
        Static strSubTitle As String = ""
        Static strCmdInfo As String = "Click here to see steps to resolve this issue"
        Static objInstallpath As Object

        Try
            ' This first read catches only a SecurityException. The read below repeats it with a
            ' broad Catch, and that second result is the one that sets blnInstallPath and is
            ' passed to CheckForLicense.
            objInstallpath = My.Computer.Registry.GetValue _
                     ("HKEY_LOCAL_MACHINE\Software\Zalnovik\NorvoRo", "InstallPath", Nothing)
        Catch ex As System.Security.SecurityException
            ' The user does not have the permissions required to read from the registry key.
        End Try

        'Verify state of menu
        Dim licenseDialog As New Form1

        Try
            ' MenuGroups.Item throws when no group of that name is loaded, so reaching the next
            ' line means the menu is present. The returned value itself is not used.
            Dim mnuGroups As Object = Application.MenuGroups.Item("DordeVex")
            blnMNU = True
        Catch

        End Try

        ' Verify F/X Server is installed
        blnInstallPath = False
        Try

            objInstallpath = My.Computer.Registry.GetValue _
                 ("HKEY_LOCAL_MACHINE\Software\Zalnovik\NorvoRo", "InstallPath", Nothing)
            ' With Object operands this is a late-bound comparison in which an empty string also
            ' equals Nothing. So only a non-empty InstallPath value marks the installation as
            ' found.
            If (objInstallpath <> Nothing) Then
                blnInstallPath = True
            End If
        Catch

        End Try

        ' There is no Exit For, so each matching entry (duplicates included) runs its own branch.
        ' More than one entry can show a dialog or call Veto for the same command.
        For Each entry As CCmdList In cmdList
            ' Compare the command name, without underscores, with those stored in this entry 
            If strName.ToUpper = entry.cmdName.ToUpper Or strName.ToUpper = "(C:" & entry.cmdName.ToUpper & ")" Then

                ' Without a valid license, the checks run in a fixed order: installation path
                ' first, then menu, then CheckForLicense. The first failure picks the message.
                If Not blnLicense Then
                    ' A result of -1 means the entry name is not in strDeniedCommands, so the
                    ' entry is subject to the license veto.
                    If Array.IndexOf(strDeniedCommands, entry.cmdName) <= -1 Then

                        ' Not a valid license

                        ' Check for installation paths
                        If blnInstallPath = False Then
                            ' No workstation detected
                            strSubTitle = "No installation of F/X Workstation Found"
                            ' A missing install path takes priority over every other cause, and
                            ' CheckForLicense is not called on this path.
                            strMessage = "F/X Workstation does not appear to be installed." & System.Environment.NewLine &
                                       "Please install F/X Workstation to allow to NorvoRo to" & System.Environment.NewLine &
                                       "function correctly."
                            strLink = "https://www.dordevex.com/kb/admin-issues/errors/item/5821-no-workstation-installation.html"
                            strCmdInfo = "Install F/X Workstation"

                            ' Check menu state
                        ElseIf blnMNU = False Then
                            strSubTitle = "NorvoRo menus not loaded properly"
                            ' Reached only when the install path exists but the menu group lookup
                            ' threw.
                            strMessage = "There was an issue in loading your NorvoRo menus." & System.Environment.NewLine &
                                         "Please reload the menus."
                            strLink = "https://www.dordevex.com/kb/admin-issues/menus-ribbons/item/645-menuload.html"
                            strCmdInfo = "Load the NorvoRo menus"

                        Else

                            ' Check licensing type
                            CheckForLicense(objInstallpath)

                            ' Code 1 means license_id had content and the ping target answered.
                            ' The message treats this as all cloud seats being in use; code 3
                            ' shows the same text.
                            If LICENSETYPE = 1 Then
                                ' LICENSETYPE = 1
                                ' "Cloud Licensing Error...see desktop log for more details."
                                ' Cloud licensing failed Look at desktop log
                                ' Set up links for various resolutions
                                strSubTitle = "Not enough NorvoRo licenses available"
                                strMessage = "All your NorvoRo licenses are currently in use." & System.Environment.NewLine &
                                             "Another NorvoRo user in your network will need to close" & System.Environment.NewLine &
                                             "CAD."
                                strLink = "https://www.dordevex.com/kb/admin-issues/errors/item/5817-not-enough-licenses.html"
                                strCmdInfo = "License Manager - release license"

                            ElseIf LICENSETYPE = 2 Then
                                ' LICENSETYPE = 2
                                ' "Server Deactivated or Failed Internet Connection"
                                ' network unavailable.  Cloud licensing detected.
                                strSubTitle = "NorvoRo Cloud Licensing is having trouble connecting"
                                ' Code 2: license_id had content, but either no network was
                                ' available or the ping got no reply.
                                strMessage = "Please validate your internet connection."
                                strLink = "https://www.dordevex.com/kb/admin-issues/errors/item/5816-cloud-connecting.html"
                                strCmdInfo = "Check Internet & Validate Cloud Connection"

                            ElseIf LICENSETYPE = 3 Then
                                ' LICENSETYPE = 3
                                ' "Server Deactivated"
                                ' SQL LITE with odbc
                                strSubTitle = "Not enough NorvoRo licenses available"
                                ' Code 3: data_id was MYSQL, and either the ODBC connection opened
                                ' or no driver name was registered for the data source.
                                strMessage = "All your NorvoRo licenses are currently in use." & System.Environment.NewLine &
                                             "Another NorvoRo user in your network will need to close" & System.Environment.NewLine &
                                             "CAD."
                                strLink = "https://www.dordevex.com/kb/admin-issues/errors/item/5817-not-enough-licenses.html"
                                strCmdInfo = "License Manager - release license"

                            ElseIf LICENSETYPE = 4 Then
                                ' LICENSETYPE = 4
                                ' "Error contacting server.  \r\n1) Check if MySQL service running.  \r\n2) Check firewall to see if port is blocked."
                                ' MYSQL with COnnectivity Issue
                                If SERVER = "No Server Found" Then
                                    strSubTitle = "Unable to detect a NorvoRo installation"
                                    strMessage = "We were unable to locate a defined NorvoRo server" & System.Environment.NewLine &
                                                 "for your installation."
                                    strLink = "https://www.dordevex.com/kb/admin-issues/errors/item/5818-unable-detect.html"
                                    strCmdInfo = "Click here to see steps to resolve this issue"

                                ElseIf Not ODBCConnected And SERVER = "127.0.0.1" Then
                                    strSubTitle = "NorvoRo database connection interrupted"
                                    strMessage = "There was a connection issue to your NorvoRo database. Please" & System.Environment.NewLine &
                                                 "verify whether your MySQL service is running before contacting" & System.Environment.NewLine &
                                                 "technical support."
                                    strLink = "https://www.dordevex.com/kb/installation-help/mysql-database/item/1527-unable-to-connect.html"
                                    strCmdInfo = "Verify MySQL connection"

                                ElseIf SERVER = "127.0.0.1" Then
                                    strSubTitle = "NorvoRo database connection interrupted"
                                    strMessage = "There was a connection issue to your NorvoRo database. Please" & System.Environment.NewLine &
                                                 "verify whether your MySQL service is running before contacting" & System.Environment.NewLine &
                                                 "technical support."
                                    strLink = "https://www.dordevex.com/kb/installation-help/mysql-database/item/1527-unable-to-connect.html"
                                    strCmdInfo = "Verify MySQL connection"

                                ElseIf Not ODBCConnected Then
                                    strSubTitle = "NorvoRo cannot connect to MySQL"
                                    strMessage = "Your MySQL service may not be running or a firewall may be" & System.Environment.NewLine &
                                                 "blocking access. Please verify whether your MySQL service is" & System.Environment.NewLine &
                                                 "before contacting technical support."
                                    strLink = "https://www.dordevex.com/kb/installation-help/mysql-database/item/5820-cannot-connect.html"
                                    strCmdInfo = "Verify MySQL connection"

                                Else
                                    ' Remote server with ODBCConnected True. The server name is
                                    ' placed in the message, and strCmdInfo keeps the text from an
                                    ' earlier event.
                                    strSubTitle = "F/X CAD requires a NorvoRo license in order to run"
                                    strMessage = "We're unable to connect to your NorvoRo License server. Please" & System.Environment.NewLine &
                                             "double check your connection to: " & SERVER & " before restarting F/X CAD."
                                    strLink = "https://www.dordevex.com/kb/installation-help/mysql-database/item/521-configure-odbc.html#multi"
                                End If

                            ElseIf LICENSETYPE = 5 Then
                                ' LICENSETYPE = 5
                                ' "Error contacting server.  \r\n1) Insufficent Licensing for Standalone."
                                ' Standalone no license
                                strSubTitle = "F/X CAD requires a NorvoRo license"
                                ' Code 5: data_id was SQLITE, the standalone database.
                                strMessage = "All your NorvoRo licenses are currently in use." & System.Environment.NewLine &
                                             "Another NorvoRo user in your network will need to close" & System.Environment.NewLine &
                                             "CAD."
                                strLink = "https://www.dordevex.com/kb/autocad-fxcad/errors/item/5819-requires-license.html"
                                strCmdInfo = "License Manager - release license"

                            ElseIf LICENSETYPE = 6 Then
                                ' LICENSETYPE = 6
                                ' F/X Server missing or unavailable
                                strSubTitle = "Unable to detect a NorvoRo installation"
                                ' Code 6: data_id was MYSQL, but the data source key had no SERVER
                                ' value.
                                strMessage = "We were unable to locate a defined NorvoRo server" & System.Environment.NewLine &
                                             "for your installation."
                                strLink = "https://www.dordevex.com/kb/admin-issues/errors/item/5818-unable-detect.html"
                                strCmdInfo = "Click here to see steps to resolve this issue"

                            ElseIf LICENSETYPE = 7 Then
                                ' LICENSETYPE = 7
                                ' "Error contacting server.  \r\n1) Insufficent Licensing allocated to this Unique ID."
                                ' License not assigned to this station.
                                strSubTitle = "F/X CAD requires a NorvoRo license"
                                ' Code 7: license_id had no child nodes, and data_id had none
                                ' either.
                                strMessage = "No NorvoRo licenses available for your station. Please" & System.Environment.NewLine &
                                             "use the NorvoRo license manager to ensure a license is assigned" & System.Environment.NewLine &
                                             "to the station listed as the ""(current installation)"""
                                strLink = "https://www.dordevex.com/kb/autocad-fxcad/errors/item/4799-cannot-function-licenses.html"

                            ElseIf LICENSETYPE = 8 Then
                                'LICENSETYPE = 8
                                'unable to locate _install_.xml
                                strSubTitle = "F/X Server installation missing XML"
                                ' Code 8: the install path was set, but _install_.xml was not
                                ' found in it.
                                strMessage = "Unable to locate the _install_.xml file in your F/X" & System.Environment.NewLine &
                                             "Server installation which is required for the software to" & System.Environment.NewLine &
                                             "function. Please use the steps on the following article" & System.Environment.NewLine &
                                             "to recover or restore that file."
                                strLink = "https://www.dordevex.com/kb/admin-issues/errors/item/4073-install-xml.html"

                            Else
                                ' ERROR UNKNOWN
                                strSubTitle = "Unknown Error Encountered"
                                ' Covers any other code. That includes the case where data_id held
                                ' text other than MYSQL or SQLITE, which leaves LICENSETYPE at its
                                ' earlier value (0 if none was ever set).
                                strMessage = "An unknown error has occurred with F/X CAD. Please reach" & System.Environment.NewLine &
                                             " out to technical support for further assistance."
                                strLink = "https://www.dordevex.com/support.html#submit-ticket"

                            End If
                        End If
                        ' The labels are filled only after a branch above has chosen all four
                        ' texts. ShowModalDialog blocks until the user closes the dialog, so the
                        ' command-line message and the veto happen afterwards.
                        licenseDialog.LabelErrorType.Text = strMessage
                        licenseDialog.WebDestinationLabel.Text = strLink
                        licenseDialog.Label1.Text = strSubTitle
                        licenseDialog.LinkLabel1.Text = strCmdInfo
                        Application.ShowModalDialog(licenseDialog)
                        ' The message repeats strMessage, so multi-line messages print with their
                        ' line breaks as well.
                        Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(
                            vbCr & "The " & entry.cmdName & " command is not available: " & strMessage)
                        ' Veto cancels the command that caused the lock-mode change.
                        e.Veto()
                    End If
                Else
                    ' Licensed path: entries whose status is anything other than FULL
                    ' (case-insensitive) are blocked without a dialog. strDeniedCommands plays no
                    ' part here.
                    If entry.status.ToUpper() <> "FULL" Then
                        Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(
                            vbCr & "The " & entry.cmdName & " command is not available in this product...")
                        e.Veto()
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds cmdList from the embedded XML resource, which is read once at load. The expected
    ''' shape is WizardData/OemCmdArray/OemCmd, with each OemCmd holding Name and Status children.
    ''' For example, Name "_FOO" with Status "FULL" becomes an entry with cmdName "FOO" and status
    ''' "FULL".
    ''' </summary>
    Private Sub ReadEnabledCommands()
        Dim xDoc As New XmlDocument()
        Dim xNode As XmlNode = Nothing
        Dim xChild As XmlNode
        Dim xChildNames As XmlNode
        Dim cmdObject As CCmdList

        ' LoadXml throws on malformed text. Because this runs inside Initialize, the handler is
        ' then never attached.
        xDoc.LoadXml(My.Resources.Resource1.fxcad_xml)        ' Load the XML data into the XMLDocument object

        ' The FXCAD_XML resource contains the list of enabled and disabled commands
        ' The list is stored in an XML format to allow easy update for future changes

        ' Get the current list of enabled commands
        ' Search for the list of commands within the OemCmdArray node in the XMLDocument data
        xNode = xDoc.SelectSingleNode("WizardData")
        ' If either node is missing, xNode ends as Nothing and cmdList stays empty, so no command
        ' is ever vetoed.
        If xNode IsNot Nothing Then
            xNode = xNode.SelectSingleNode("OemCmdArray")
        End If


        ' Process the command list if it exists
        If xNode IsNot Nothing Then
            ' Children with other names, as well as comment and text nodes, are skipped by the
            ' name test.
            For Each xChild In xNode
                If xChild.Name = "OemCmd" Then
                    cmdObject = New CCmdList
                    For Each xChildNames In xChild
                        If xChildNames.Name = "Name" Then
                            cmdObject.cmdName = xChildNames.InnerText
                            ' This stripping mirrors the stripping of GlobalCommandName in
                            ' vetoCommands, so both sides compare without underscores.
                            cmdObject.cmdName = cmdObject.cmdName.Replace("_", "")
                        End If
                        If xChildNames.Name = "Status" Then
                            cmdObject.status = xChildNames.InnerText
                        End If
                    Next
                    ' An OemCmd is added even when its Name or Status child is absent; the missing
                    ' field stays Nothing.
                    cmdList.Add(cmdObject)
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Classifies the license setup from _install_.xml under the install path and returns the
    ''' shared LICENSETYPE that it sets. Only some paths assign the field; the others return the
    ''' value left by the previous call. When INSTALLPATH compares equal to Nothing, the file is
    ''' never read.
    ''' </summary>
    Public Function CheckForLicense(ByVal INSTALLPATH As Object) As Object

        If INSTALLPATH <> Nothing Then
            Dim xmlDoc As New XmlDocument()
            ' With no resolver, Load does not fetch external DTDs or entities that the file may
            ' reference.
            xmlDoc.XmlResolver = Nothing

            ' Change the file path for _install_.xml to F/X install directory
            Dim filePath As String = Path.Combine(CStr(INSTALLPATH), "_install_.xml")

            ' A missing file yields code 8.
            If File.Exists(filePath) Then
                Dim fsXML As New FileStream(filePath, FileMode.Open, FileAccess.Read)
                xmlDoc.Load(fsXML)
                Dim xmlnode As XmlNodeList

                ' A non-empty license_id element means cloud licensing. Otherwise, data_id names
                ' the database backend.
                xmlnode = xmlDoc.GetElementsByTagName("license_id")

                ' If license_id contains any value at all, this is a Cloud License (validate internet connection)
                If xmlnode IsNot Nothing Then
                    ' Cloud branch: network availability and a ping decide between code 1
                    ' (reachable) and code 2 (no network or no reply).
                    If xmlnode(0).HasChildNodes Then
                        If xmlnode(0).ChildNodes.Item(0).InnerText.Trim() IsNot Nothing Then

                            ' If Cloud License is invalid, deactivate the product and notify the user
                            If My.Computer.Network.IsAvailable Then

                                If My.Computer.Network.Ping("dordevex.com") Then
                                    LICENSETYPE = 1

                                Else
                                    ' Can't connect to server
                                    LICENSETYPE = 2


                                End If

                            Else
                                ' Network unavailable.
                                LICENSETYPE = 2                                ' Server Deactivated or Failed Internet Connection
                            End If
                        End If
                    Else
                        ' Check if it is ODBC
                        xmlnode = xmlDoc.GetElementsByTagName("data_id")
                        ' If data_id has text, it selects MYSQL or SQLITE handling. If it has no
                        ' child nodes, the result is code 7.
                        If xmlnode(0).HasChildNodes Then

                            Dim sqlType As String = xmlnode(0).ChildNodes.Item(0).InnerText.Trim()

                            ' For MYSQL, the SERVER value of the ODBC data source decides the
                            ' path. A missing value gives code 6; otherwise the network and
                            ' connection checks decide between 3 and 4.
                            If sqlType = "MYSQL" Then
                                'SERVER -- this is the SERVER name and should be read in from registry
                                SERVER = CStr(My.Computer.Registry.GetValue _
                                     ("HKEY_LOCAL_MACHINE\Software\ODBC\ODBC.INI\dordevex", "SERVER", Nothing))

                                If SERVER IsNot Nothing Then
                                    If My.Computer.Network.IsAvailable Then
                                        Dim driverName As String = CStr(My.Computer.Registry.GetValue _
                                                ("HKEY_LOCAL_MACHINE\Software\ODBC\ODBC.INI\ODBC Data Sources", "dordevex", Nothing))
                                        If driverName IsNot Nothing Then

                                            ' Built from the registered driver name and SERVER,
                                            ' plus a fixed database and user. For example, driver
                                            ' "X" and server "srv1" give "DRIVER={X};SERVER=srv1;"
                                            ' followed by the fixed DATABASE and USER parts.
                                            Dim connstring As String =
                                                "DRIVER={" & driverName & "};" &
                                                "SERVER=" & SERVER & ";" &
                                                "DATABASE=" & "dordevex" & ";" &
                                                "USER=" & "ODBC;"
                                            Dim cbcConnection As New OdbcConnection(connstring)

                                            ' Open errors are swallowed; the connection state
                                            ' checked next is what decides the code.
                                            Try
                                                cbcConnection.Open()
                                            Catch
                                            End Try

                                            ' An open connection is closed at once, because it
                                            ' only served as a reachability test.
                                            If cbcConnection.State = Data.ConnectionState.Open Then
                                                cbcConnection.Close()
                                                ' Found local mysql, and could connect to it
                                                LICENSETYPE = 3
                                            ElseIf My.Computer.Network.Ping(SERVER) Then
                                                ' Should have a mysql service available, but can't connect to it
                                                LICENSETYPE = 4
                                                ' A server that answers a ping but refuses the ODBC
                                                ' connection clears this flag, which vetoCommands
                                                ' uses to choose the firewall message.
                                                ODBCConnected = False
                                            Else
                                                LICENSETYPE = 4
                                            End If
                                        Else
                                            ' If no driver name is registered for the data source,
                                            ' the result is also code 3.
                                            LICENSETYPE = 3
                                        End If
                                    Else

                                        ' With no network at all, the result is code 4 and no
                                        ' connection is attempted.
                                        LICENSETYPE = 4
                                    End If
                                Else
                                    ' Set server to a default server
                                    SERVER = "No Server Found"
                                    ' Code 6, with SERVER set to the text that vetoCommands tests
                                    ' for in its code 4 branch.
                                    LICENSETYPE = 6
                                End If

                            ElseIf sqlType = "SQLITE" Then
                                ' Standalone License
                                ' Dordevex database on system (sqlLite Stand Alone)
                                LICENSETYPE = 5

                            End If
                        Else
                            ' Missing license
                            LICENSETYPE = 7
                        End If

                    End If
                End If
            Else
                LICENSETYPE = 8
            End If

        End If

        ' Returns the shared field, so callers can use either the return value or LICENSETYPE.
        ' vetoCommands reads the field.
        Return LICENSETYPE

    End Function

End Class
