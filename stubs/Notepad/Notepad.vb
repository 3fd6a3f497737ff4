' Stand-in for Notepad, which does not exist here: it shows the file it is given on standard output.
Module Notepad
    Sub Main(ByVal Argumente() As String)
        Console.Write(IO.File.ReadAllText(String.Join(" ", Argumente)))
    End Sub
End Module
