' Stand-in for the Windows shell explorer.exe, which Linux lacks: it prints what it was asked to show.
Module Explorer
    Sub Main(args As String())
        Console.WriteLine("explorer.exe " & String.Join(" ", args))
    End Sub
End Module
