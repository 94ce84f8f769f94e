' Stand-in for the desktop programs that SELTEVIO hands a folder or a start over to: explorer.exe
' (File > Programmverzeichnisse) and the original front end ORIGAPP (File > Original-Frontend
' starten). It opens nothing: it records its own file name and what it was asked to open in
' opened.log beside itself, and writes the same line to the console.
Module Desktop
    Sub Main(ByVal args As String())
        Dim line As String = Now.ToString("s") & " " & IO.Path.GetFileName(Reflection.Assembly.GetEntryAssembly().Location) & " " & String.Join(" ", args)
        IO.File.AppendAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "opened.log"), line & Environment.NewLine)
        Console.WriteLine(line)
    End Sub
End Module
