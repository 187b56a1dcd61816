' Stand-in for the licensing helper AdskLicensingInstHelper.exe, a host program this machine lacks.
' The registered products live in products.txt beside it, one a line: key, version and licence
' method (2 for STANDALONE, 4 for USER). "list" prints them; "change -pk KEY -pv VERSION -lm METHOD"
' sets one product's method and saves the file.
Imports System.IO

Module Program
    Function Main(args As String()) As Integer
        Dim productsFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "products.txt")
        Dim products As List(Of String()) = File.ReadAllLines(productsFile).Where(Function(l) l.Trim() <> "").Select(Function(l) l.Split(" "c)).ToList()

        If args.Length = 1 AndAlso args(0) = "list" Then
            ' A JSON array, as the helper prints it; Form1.ReadLic keeps its brackets and commas.
            Console.WriteLine("[" & String.Join(",", products.Select(Function(p) vbLf & vbTab & "{" & vbLf &
                vbTab & vbTab & """def_prod_key"": """ & p(0) & """," & vbLf &
                vbTab & vbTab & """def_prod_ver"": """ & p(1) & """," & vbLf &
                vbTab & vbTab & """lic_method"": " & p(2) & vbLf & vbTab & "}")) & vbLf & "]")
            Return 0
        End If

        If args.Length = 7 AndAlso args(0) = "change" AndAlso args(1) = "-pk" AndAlso args(3) = "-pv" AndAlso args(5) = "-lm" Then
            Dim target As String() = products.FirstOrDefault(Function(p) p(0) = args(2) AndAlso p(1) = args(4))
            If target Is Nothing Then
                Console.Error.WriteLine("No registered product " & args(2) & " " & args(4))
                Return 2
            End If
            Select Case args(6)
                Case "STANDALONE" : target(2) = "2"
                Case "USER" : target(2) = "4"
                Case Else
                    Console.Error.WriteLine("Unknown licence method " & args(6))
                    Return 3
            End Select
            File.WriteAllLines(productsFile, products.Select(Function(p) String.Join(" ", p)))
            Return 0
        End If

        Console.Error.WriteLine("Unknown command: " & String.Join(" ", args))
        Return 1
    End Function
End Module
