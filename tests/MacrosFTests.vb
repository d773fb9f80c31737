''' <summary>
''' Checks that MacrosXML keeps edits to key names and macros through Save and a fresh load, and
''' that MacrosMDB reads the macros table's quoted, multiline and empty fields and then takes edits
''' in memory.
''' </summary>
Public Class MacrosFTests

    <Fact>
    Public Sub MacrosXMLSavesChangedKeys()
        Dim folder As String = WriteMacros(NewTempFolder(), 3, "key")
        Dim macros As New MacrosXML(folder)
        macros(1) = "F2"
        macros.Macro(1) = "changed"
        macros.Save()

        Dim saved As New MacrosXML(folder)
        Assert.Equal("F2", saved.KeyName(1))
        Assert.Equal("changed", saved.Macro(1))
        ' Index 2 was not edited, so it keeps the name WriteMacros gave the third key.
        Assert.Equal("key3", saved(2))
    End Sub

    <Fact>
    Public Sub MacrosMDBReadsTheMacrosTable()
        Dim macros As New MacrosMDB(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "macros.mdb"))
        Assert.Equal("F1", macros(0))
        Assert.Equal("Dear Sir, ""thanks""", macros.Macro(0))
        Assert.Equal("F2", macros.KeyName(1))
        ' A line break inside a quoted field stays in the one value as CR LF.
        Assert.Equal("first line" & vbCrLf & "second line", macros.Macro(1))
        Assert.Equal("F3", macros(2))
        Assert.Equal("", macros.Macro(2))

        macros(2) = "F4"
        macros.Macro(2) = "edited"
        Assert.Equal("F4", macros(2))
        Assert.Equal("edited", macros.Macro(2))
    End Sub

End Class
