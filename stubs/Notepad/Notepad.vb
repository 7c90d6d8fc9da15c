' Stand-in for the Windows notepad that the program opens its log with: it shows the text of the
' file it is given on standard output; not the real program.
Module Notepad
    Function Main(args As String()) As Integer
        If args.Length < 1 OrElse Not IO.File.Exists(args(0)) Then
            Console.Error.WriteLine("notepad: no such file: " & String.Join(" ", args))
            Return 1
        End If
        Console.WriteLine("notepad: " & args(0))
        Console.Write(IO.File.ReadAllText(args(0)))
        Return 0
    End Function
End Module
