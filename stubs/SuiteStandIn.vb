' Stand-in for the phone-suite program that the launcher asks for and starts; the real suite is
' another program that can't be had. Its file version is the lowest the launcher accepts. Started,
' it prints each command file waiting in the share folder (its name and its text) and deletes it,
' so that a run shows what the launcher handed on.
Module SuiteStandIn

    Sub Main()
        Dim shareFolder As String = IO.Path.Combine(IO.Path.GetTempPath(), "91Share")
        If Not IO.Directory.Exists(shareFolder) Then Return
        For Each file As String In IO.Directory.GetFiles(shareFolder)
            Console.WriteLine(IO.Path.GetFileName(file) & ": " & IO.File.ReadAllText(file))
            IO.File.Delete(file)
        Next
    End Sub

End Module
