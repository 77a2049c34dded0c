' Stands in for the Team Portal (SkywarnArkansasTeam.exe) that the installer downloads and starts.
Module Program
    Sub Main()
        Console.WriteLine("Team Portal stand-in started in " & Environment.CurrentDirectory)
    End Sub
End Module
