' Test helpers: a temporary copy of the stand-in drive, and SQL through Debian's sqlite3.
Module TestDrive

    ' A new temporary folder for DRIVE_C holding the stand-in ini, with its database laid out.
    Function NewDrive() As String
        Dim stubs As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "stubs")
        Dim drive As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(Path.Combine(drive, "sara2004"))
        File.Copy(Path.Combine(stubs, "drive", "sara2004", "sara2004.ini"), Path.Combine(drive, "sara2004", "sara2004.ini"))
        Sql(Path.Combine(drive, "years.db"), ".read '" & Path.Combine(stubs, "years.sql") & "'")
        Return drive
    End Function

    ' Runs SQL (no double quotes) on a database file and gives the rows printed, columns joined by |.
    Function Sql(ByVal database As String, ByVal text As String) As String()
        Dim start As New ProcessStartInfo("sqlite3", """" & database & """ """ & text & """") With {.UseShellExecute = False, .RedirectStandardOutput = True, .StandardOutputEncoding = System.Text.Encoding.UTF8}
        Using sqlite As Process = Process.Start(start)
            Dim rows As String() = sqlite.StandardOutput.ReadToEnd().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
            sqlite.WaitForExit()
            Assert.Equal(0, sqlite.ExitCode)
            Return rows
        End Using
    End Function

End Module
