Module TestFiles

    ' Writes a Macros.xml of count keys, named prefix & 1 and up, into the folder, and returns the
    ' folder.
    Function WriteMacros(ByVal folder As String, ByVal count As Integer, ByVal prefix As String) As String
        Directory.CreateDirectory(folder)
        Dim xml As String = "<NewDataSet>"
        For i = 1 To count
            xml &= "<macros><KeyName>" & prefix & i & "</KeyName><KeyMacro>" & prefix & " macro " & i & "</KeyMacro></macros>"
        Next
        File.WriteAllText(Path.Combine(folder, "Macros.xml"), xml & "</NewDataSet>")
        Return folder
    End Function

    Function NewTempFolder() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString)).FullName
    End Function

End Module
