Option Strict On
Option Explicit On
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput


Public Class MyCommands
    ' The CommandMethod attribute can be applied to any public  member 
    ' function of any public class.
    ' The function should take no arguments and return nothing.
    ' If the method is an intance member then the enclosing class is 
    ' intantiated for each document. If the member is a static member then
    ' the enclosing class is NOT intantiated.
    '
    ' NOTE: CommandMethod has overloads where you can provide helpid and
    ' context menu.

    ' Modal Command with localized name
    <CommandMethod("MyGroup", "MyCommand", "MyCommandLocal", CommandFlags.Modal)>
    Public Sub MyCommand() ' This method can have any name
    End Sub

    ' Modal Command with pickfirst selection
    <CommandMethod("MyGroup", "MyPickFirst", "MyPickFirstLocal", CommandFlags.Modal Or CommandFlags.UsePickSet)>
    Public Sub MyPickFirst() ' This method can have any name
        Dim result As PromptSelectionResult = Application.DocumentManager.MdiActiveDocument.Editor.GetSelection()
        If result.Status = PromptStatus.OK Then
            ' There are selected entities
        Else
            ' There are no selected entities
        End If
    End Sub

    ' Application Session Command with localized name
    <CommandMethod("MyGroup", "MySessionCmd", "MySessionCmdLocal", CommandFlags.Modal Or CommandFlags.Session)>
    Public Sub MySessionCmd() ' This method can have any name
    End Sub


    ' LispFunction is similar to CommandMethod but it creates a lisp 
    ' callback function. The argument is the function name to be used
    ' from AutoCAD. Use the CommandFlags enumeration to set various 
    ' options.

    <LispFunction("O0O0O0O0", "fxLockLocal")>
    Public Function fxLock(ByVal args As ResultBuffer) As Object
        MyPlugin.LICENSEVALID = True
        Return 10
    End Function

    <LispFunction("0O0O0O0O", "fxUnLockLocal")>
    Public Function fxUnLock(ByVal args As ResultBuffer) As Object
        MyPlugin.LICENSEVALID = False
        Return 10
    End Function
End Class
