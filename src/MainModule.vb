' Restores saved key macros for each local user profile. Main splits the current user's local
' app-data path around the profile folder name and rebuilds that path for every sibling folder.
' Where the app folder exists, Macros.xml is backed up once into Old, then ConvertMacros copies 24
' key names and macros from the Old copy into Macros.xml. The profile named by the first argument
' skips the backup step, and a failure skips only that profile.
Imports System.Text.RegularExpressions
Imports System.IO


Module MainModule

    Sub Main(ByVal args() As String)
        Dim noBackupProfile As String = args(0)
        Dim userDir, userDir_Main, userDir_Sub As String
        userDir_Main = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)

        ' Split user profile path into main and sub, 
        ' replacing the profile folder name with vbnullstring
        Dim userDir_Name As String = Path.GetFileName(System.Environment.GetFolderPath(Environment.SpecialFolder.UserProfile))
        Dim userDir_Split As String() = New Regex(Regex.Escape(userDir_Name)).Split(userDir_Main, 2)
        userDir_Main = userDir_Split(0)
        userDir_Sub = userDir_Split(1)

        ' Walk through all user profiles and port the macro file
        Dim parentDir As New DirectoryInfo(userDir_Main)
        For Each subDir As DirectoryInfo In parentDir.GetDirectories
            userDir = userDir_Main & subDir.Name & userDir_Sub & "\Calritra Express"
            Try
                If subDir.Name = noBackupProfile Then
                    ConvertMacros(userDir)
                    Continue For
                End If
                If Directory.Exists(userDir) Then
                    If Not Directory.Exists(userDir & "\Old") Then
                        Directory.CreateDirectory(userDir & "\Old")
                    End If
                    If File.Exists(userDir & "\Macros.xml") AndAlso Not File.Exists(userDir & "\Old\Macros.xml") Then
                        ' An earlier backup holds the old macros, so it is kept.
                        File.Copy(userDir & "\Macros.xml", userDir & "\Old\Macros.xml", True)

                    End If
                    ConvertMacros(userDir)
                End If
            Catch ex As Exception

            End Try

        Next

    End Sub

    Private Sub ConvertMacros(ByVal userDir As String)

        Dim xmlMacros_New As New MacrosXML(userDir)
        Dim xmlMacros_Old As New MacrosXML(userDir & "\Old")
        ' Rows 0 to 23 must exist in both files; a shorter table throws, and Main catches that for
        ' this profile.
        For i = 0 To 23
            xmlMacros_New.KeyName(i) = xmlMacros_Old.KeyName(i)
            xmlMacros_New.Macro(i) = xmlMacros_Old.Macro(i)
        Next
        xmlMacros_New.Save()
    End Sub

End Module
