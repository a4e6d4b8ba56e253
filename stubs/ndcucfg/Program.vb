' Plain stand-in for ndcucfg.exe, the panel's configuration tool that TelroZo runs as
' `ndcucfg.exe -c "reg save"` to make its registry changes last. Mono keeps its registry in files
' already, so there is nothing to save: it says so and ends with success.
Module Program
    Sub Main(ByVal args As String())
        Console.WriteLine("ndcucfg " & String.Join(" ", args) & ": nothing to save here")
    End Sub
End Module
