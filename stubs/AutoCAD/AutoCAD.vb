' Plain stand-in for the AutoCAD .NET API, the host program that loads the plug-in; AutoCAD is not
' rebuilt here. It holds only the members that the plug-in calls, and what Host.vb needs to do the
' host's part: one document whose editor writes to standard output, and menu groups the host loads.
Imports System.Windows.Forms

Namespace Autodesk.AutoCAD.Runtime
    Public Interface IExtensionApplication
        Sub Initialize()
        Sub Terminate()
    End Interface

    <Flags>
    Public Enum CommandFlags
        Modal = 0
        UsePickSet = 1
        Session = 2
    End Enum

    <AttributeUsage(AttributeTargets.Method)>
    Public Class CommandMethodAttribute
        Inherits Attribute
        Public ReadOnly GlobalName As String

        Public Sub New(groupName As String, globalName As String, localizedNameId As String, flags As CommandFlags)
            Me.GlobalName = globalName
        End Sub
    End Class

    <AttributeUsage(AttributeTargets.Method)>
    Public Class LispFunctionAttribute
        Inherits Attribute
        Public ReadOnly GlobalName As String

        Public Sub New(globalName As String, localizedNameId As String)
            Me.GlobalName = globalName
        End Sub
    End Class
End Namespace

Namespace Autodesk.AutoCAD.DatabaseServices
    Public Class ResultBuffer
    End Class
End Namespace

Namespace Autodesk.AutoCAD.EditorInput
    Public Enum PromptStatus
        OK
        [Error]
    End Enum

    Public Class PromptSelectionResult
        Public ReadOnly Property Status As PromptStatus = PromptStatus.Error
    End Class

    Public Class Editor
        Public Sub WriteMessage(message As String)
            Console.Write(message.Replace(vbCr, vbLf))
        End Sub

        ' The stand-in has no drawing, so nothing is selected.
        Public Function GetSelection() As PromptSelectionResult
            Return New PromptSelectionResult()
        End Function
    End Class
End Namespace

Namespace Autodesk.AutoCAD.ApplicationServices
    Public NotInheritable Class Application
        Public Shared ReadOnly Property DocumentManager As New DocumentCollection()
        Public Shared ReadOnly Property MenuGroups As New MenuGroups()

        Public Shared Function ShowModalDialog(formToShow As Form) As DialogResult
            Return formToShow.ShowDialog()
        End Function
    End Class

    Public Class MenuGroups
        Private ReadOnly loaded As New List(Of String)

        Public Sub Load(groupName As String)
            loaded.Add(groupName)
        End Sub

        Public Sub Unload(groupName As String)
            loaded.Remove(groupName)
        End Sub

        ' Fails for a menu group that is not loaded.
        Public Function Item(groupName As String) As Object
            Return loaded.First(Function(g) String.Equals(g, groupName, StringComparison.OrdinalIgnoreCase))
        End Function
    End Class

    Public Class Document
        Public ReadOnly Property Editor As New EditorInput.Editor()
    End Class

    Public Class DocumentLockModeChangedEventArgs
        Inherits EventArgs
        Public ReadOnly Property GlobalCommandName As String
        Public Property Vetoed As Boolean

        Public Sub New(globalCommandName As String)
            Me.GlobalCommandName = globalCommandName
        End Sub

        Public Sub Veto()
            Vetoed = True
        End Sub
    End Class

    Public Class DocumentCollection
        Public Event DocumentLockModeChanged As EventHandler(Of DocumentLockModeChangedEventArgs)
        Public ReadOnly Property MdiActiveDocument As New Document()

        ' What the host does as a command starts: tells the handlers, and answers whether one vetoed it.
        Public Function StartCommand(globalCommandName As String) As Boolean
            Dim e As New DocumentLockModeChangedEventArgs(globalCommandName)
            RaiseEvent DocumentLockModeChanged(MdiActiveDocument, e)
            Return e.Vetoed
        End Function
    End Class
End Namespace
