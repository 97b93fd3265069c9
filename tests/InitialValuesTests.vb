''' <summary>
''' Checks IniSara_InitialValues against an ini in the DRIVE_C folder: with no file it gives a
''' default for each key, and once the file exists it gives the key's value with spaces around =
''' trimmed, an empty value as "", and the default for keys the file lacks.
''' </summary>
Public Class InitialValuesTests

    <Fact>
    Public Sub KeyInIniGivesItsValueAndAbsentKeyItsDefault()
        Dim drive As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Environment.SetEnvironmentVariable("DRIVE_C", drive)
        ' The random folder is never created here, so no ini exists yet.
        Assert.Equal("c:\sara2004\SaraKeiriB.mdb", InitialValues.IniSara_InitialValues("KeiriBFileName"))

        ' The code reads C:\SARA2004\sara2004.ini; drive C: matches names without regard to case.
        Directory.CreateDirectory(Path.Combine(drive, "sara2004"))
        File.WriteAllText(Path.Combine(drive, "sara2004", "sara2004.ini"),
                          "[Startup]" & vbLf & "KeiriBFileName = c:\data\b.mdb" & vbLf & "KeiriFileName=" & vbLf)
        Assert.Equal("c:\data\b.mdb", InitialValues.IniSara_InitialValues("KeiriBFileName"))
        Assert.Equal("", InitialValues.IniSara_InitialValues("KeiriFileName"))
        Assert.Equal("c:\sara2004\SaraKeiriA.mdb", InitialValues.IniSara_InitialValues("KeiriAFileName"))
    End Sub

End Class
