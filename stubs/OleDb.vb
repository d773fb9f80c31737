' A stand-in for System.Data.OleDb, which Mono does not implement, compiled in off Windows only.
' It reads a table of a Jet database file with mdb-export from Debian's mdbtools, and holds only
' what MacrosMDB calls.
Namespace OleDb

    Public Class OleDbConnection
        Public Property ConnectionString As String
    End Class

    Public Class OleDbDataAdapter

        Private ReadOnly selectCommandText As String
        Private ReadOnly selectConnection As OleDbConnection

        Sub New(ByVal selectCommandText As String, ByVal selectConnection As OleDbConnection)
            Me.selectCommandText = selectCommandText
            Me.selectConnection = selectConnection
        End Sub

        ' Adds the columns and rows of the table named after From in the select text, and returns
        ' the row count.
        Public Function Fill(ByVal dataTable As DataTable) As Integer
            Dim builder As New Common.DbConnectionStringBuilder
            builder.ConnectionString = selectConnection.ConnectionString
            Dim dbFullPath As String = builder("Data Source")
            Dim tableName As String = Text.RegularExpressions.Regex.Match(selectCommandText, "From\s+(\S+)", Text.RegularExpressions.RegexOptions.IgnoreCase).Groups(1).Value

            Dim start As New ProcessStartInfo("mdb-export", """" & dbFullPath & """ """ & tableName & """")
            start.UseShellExecute = False
            start.RedirectStandardOutput = True
            start.StandardOutputEncoding = Text.Encoding.UTF8
            Dim csv As String
            Using export As Process = Process.Start(start)
                csv = export.StandardOutput.ReadToEnd
                export.WaitForExit()
                If export.ExitCode <> 0 Then
                    Throw New InvalidOperationException("mdb-export could not read the table " & tableName & " of " & dbFullPath)
                End If
            End Using

            ' A header row, then quoted fields with doubled quotes and line breaks inside them.
            Using parser As New FileIO.TextFieldParser(New IO.StringReader(csv))
                parser.SetDelimiters(",")
                parser.HasFieldsEnclosedInQuotes = True
                For Each columnName As String In parser.ReadFields
                    dataTable.Columns.Add(columnName)
                Next
                Do Until parser.EndOfData
                    dataTable.Rows.Add(parser.ReadFields)
                Loop
            End Using
            Return dataTable.Rows.Count
        End Function

    End Class

End Namespace
