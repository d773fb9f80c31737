''' <summary>
''' Runs the built program once under mono against a temporary Users tree and then checks every
''' profile's macro files. The profiles differ in whether they have an Old folder, whether
''' Macros.xml holds 24 keys or 5, and whether the application folder exists.
''' </summary>
Public Class MainModuleTests

    <Fact>
    Public Sub MigratesEveryProfileAndTakesTheNamedOneFromItsOldFile()
        Dim users As String = Path.Combine(NewTempFolder(), "Users")
        Dim app As String = Path.Combine("AppData", "Local", "Calritra Express")
        Dim plainDir As String = WriteMacros(Path.Combine(users, "plain", app), 24, "plain")
        Dim namedDir As String = WriteMacros(Path.Combine(users, "named", app), 24, "new")
        WriteMacros(Path.Combine(namedDir, "Old"), 24, "old")
        Dim shortDir As String = WriteMacros(Path.Combine(users, "short", app), 5, "short")
        Dim keptDir As String = WriteMacros(Path.Combine(users, "kept", app), 24, "current")
        WriteMacros(Path.Combine(keptDir, "Old"), 24, "old")
        Directory.CreateDirectory(Path.Combine(users, "without", "AppData", "Local"))
        ' The original texts are read before the run so the Old copies can be compared with them
        ' character for character.
        Dim plainXml As String = File.ReadAllText(Path.Combine(plainDir, "Macros.xml"))
        Dim namedOldXml As String = File.ReadAllText(Path.Combine(namedDir, "Old", "Macros.xml"))
        Dim shortXml As String = File.ReadAllText(Path.Combine(shortDir, "Macros.xml"))

        ' Starts the assembly that holds MacrosXML, with the one argument named.
        Dim start As New ProcessStartInfo("mono", """" & GetType(MacrosXML).Assembly.Location & """ named")
        start.UseShellExecute = False
        ' The profile folder is not named as the user, and its name is part of "Local".
        start.EnvironmentVariables("USER") = "current"
        start.EnvironmentVariables("HOME") = Path.Combine(users, "al")
        start.EnvironmentVariables("XDG_DATA_HOME") = Path.Combine(users, "al", "AppData", "Local")
        start.EnvironmentVariables("MONO_IOMAP") = "all"
        Using program As Process = Process.Start(start)
            program.WaitForExit()
            Assert.Equal(0, program.ExitCode)
        End Using

        Assert.Equal(plainXml, File.ReadAllText(Path.Combine(plainDir, "Old", "Macros.xml")))
        ' The rewritten file carries an inline schema, yet index 23 still reads plain24, so all 24
        ' keys remain.
        Assert.Contains("<xs:schema", File.ReadAllText(Path.Combine(plainDir, "Macros.xml")))
        Assert.Equal("plain24", New MacrosXML(plainDir).KeyName(23))
        Assert.Equal(namedOldXml, File.ReadAllText(Path.Combine(namedDir, "Old", "Macros.xml")))
        Dim named As New MacrosXML(namedDir)
        ' The named profile's key names and macros now come from its Old file, which stays
        ' unchanged.
        Assert.Equal("old1", named.KeyName(0))
        Assert.Equal("old macro 24", named.Macro(23))
        ' The kept profile's Old file was written with the same prefix and count, so namedOldXml
        ' is its expected text too.
        Assert.Equal(namedOldXml, File.ReadAllText(Path.Combine(keptDir, "Old", "Macros.xml")))
        Assert.Equal("old1", New MacrosXML(keptDir).KeyName(0))
        Assert.Equal(shortXml, File.ReadAllText(Path.Combine(shortDir, "Old", "Macros.xml")))
        Assert.Equal(shortXml, File.ReadAllText(Path.Combine(shortDir, "Macros.xml")))
        ' A profile without the application folder gets none created.
        Assert.False(Directory.Exists(Path.Combine(users, "without", app)))
    End Sub

End Class
