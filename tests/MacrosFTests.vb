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
        Assert.Equal("key3", saved(2))
    End Sub

End Class
