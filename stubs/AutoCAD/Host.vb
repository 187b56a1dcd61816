' One short example that does the CAD host's part around the stand-in in AutoCAD.vb:
'   AutoCAD.exe PLUGIN.dll [MENUGROUP ...]
' It loads the plug-in as NETLOAD does, calls Initialize on its IExtensionApplication class and
' loads the menu groups named. It then reads commands from standard input, one a line: "(NAME)"
' calls the LispFunction NAME and prints what it returns; any other line starts a command, and unless
' the plug-in vetoes it, runs the CommandMethod of that name if there is one.
Imports System.Reflection
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime

Module Host
    Sub Main(args As String())
        Dim plugin As Assembly = Assembly.LoadFrom(args(0))
        Dim methods As MethodInfo() = plugin.GetTypes().SelectMany(Function(t) t.GetMethods()).ToArray()
        For Each extension In plugin.GetTypes().Where(Function(t) GetType(IExtensionApplication).IsAssignableFrom(t))
            CType(Activator.CreateInstance(extension), IExtensionApplication).Initialize()
        Next
        For Each group In args.Skip(1)
            Application.MenuGroups.Load(group)
        Next

        Console.Write("Command: ")
        Dim line As String = Console.ReadLine()
        Do While line IsNot Nothing
            line = line.Trim()
            Dim lisp As MethodInfo = methods.FirstOrDefault(Function(m) m.GetCustomAttributes(Of LispFunctionAttribute)().Any(Function(a) "(" & a.GlobalName & ")" = line))
            If lisp IsNot Nothing Then
                Console.WriteLine(Invoke(lisp, New Autodesk.AutoCAD.DatabaseServices.ResultBuffer()))
            ElseIf line <> "" Then
                If Application.DocumentManager.StartCommand(line) Then
                    Console.WriteLine()
                    Console.WriteLine(line & " vetoed")
                Else
                    Dim command As MethodInfo = methods.FirstOrDefault(Function(m) m.GetCustomAttributes(Of CommandMethodAttribute)().Any(Function(a) String.Equals(a.GlobalName, line.TrimStart("_"c), StringComparison.OrdinalIgnoreCase)))
                    If command IsNot Nothing Then Invoke(command)
                    Console.WriteLine(line & " runs")
                End If
            End If
            Console.Write("Command: ")
            line = Console.ReadLine()
        Loop
    End Sub

    ' An instance method gets an instance of its class, as for a document.
    Private Function Invoke(method As MethodInfo, ParamArray arguments As Object()) As Object
        Return method.Invoke(If(method.IsStatic, Nothing, Activator.CreateInstance(method.DeclaringType)), arguments)
    End Function
End Module
