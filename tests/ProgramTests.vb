' The program's job as users run it: the built exe under Xvfb, its dialogs answered with xdotool.
Public Class ProgramTests

    ''' <summary>
    ''' Seed rows that the program must replace: MasterYear's 2020 row has reading 'old', so the Yes
    ''' test can see rows after 2019 rewritten while 2018 and 2019 keep their values.
    ''' </summary>
    Private Const OldRows As String = "INSERT INTO MasterYear2 VALUES ('2009', '平成21年'), ('2019', '令和1年');" &
        "INSERT INTO MasterYear VALUES (2018, '平成三十年', 'へいせい'), (2019, '令和元年', 'れいわ'), (2020, '令和2年', 'old');"

    ' Starts the program on the drive, clicks the named buttons in turn, and gives its exit code.
    Private Shared Function Run(ByVal drive As String, ParamArray buttons() As String) As Integer
        Dim start As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "KeiriRenumber.exe") & """") With {.UseShellExecute = False}
        start.EnvironmentVariables("DRIVE_C") = drive
        Using program As Process = Process.Start(start)
            For Each button As String In buttons
                ' xdotool waits for a visible window titled exactly with the button's name, then
                ' clicks at 5,5 inside it, and timeout ends each wait after 30 seconds. The
                ' buttons must be listed in the order the dialogs appear.
                Process.Start("timeout", "30 xdotool search --sync --onlyvisible --name ^" & button & "$ mousemove --window %1 5 5 click 1").WaitForExit()
            Next
            ' The program has 60 seconds to exit, so a missed dialog fails the test instead of
            ' hanging it.
            Assert.True(program.WaitForExit(60000))
            Return program.ExitCode
        End Using
    End Function

    <Fact>
    Public Sub YesRewritesMasterYear2AndMasterYearAfter2019()
        Dim drive As String = NewDrive()
        Dim database As String = Path.Combine(drive, "years.db")
        Sql(database, OldRows)

        Assert.Equal(0, Run(drive, "Yes", "OK"))

        ' MasterYear2 ends up holding 2010 through 2022, which is 13 rows, and the 2009 seed row
        ' is gone.
        Assert.Equal(Enumerable.Range(2010, 13).Select(Function(year) year.ToString()), Sql(database, "SELECT seireki FROM MasterYear2 ORDER BY seireki"))
        Assert.Equal({"令和元年", "令和4年"}, Sql(database, "SELECT jpn FROM MasterYear2 WHERE seireki IN ('2019', '2022') ORDER BY seireki"))
        ' MasterYear ends up holding 2018 through 2068, which is 51 codes.
        Assert.Equal(Enumerable.Range(2018, 51).Select(Function(year) year.ToString()), Sql(database, "SELECT code FROM MasterYear ORDER BY code"))
        Assert.Equal({"2018|平成三十年|へいせい", "2019|令和元年|れいわ", "2020|令和二年|れいわ", "2068|令和五十年|れいわ"},
                     Sql(database, "SELECT * FROM MasterYear WHERE code IN (2018, 2019, 2020, 2068) ORDER BY code"))
        ' Codes 2020 through 2068 are 49 rows, and all of them, including the old 2020 row, must
        ' now read れいわ.
        Assert.Equal({"49"}, Sql(database, "SELECT count(*) FROM MasterYear WHERE code > 2019 AND furigana = 'れいわ'"))
    End Sub

    <Fact>
    Public Sub NoLeavesBothTablesAsTheyWere()
        Dim drive As String = NewDrive()
        Dim database As String = Path.Combine(drive, "years.db")
        Sql(database, OldRows)
        ' A full dump taken before the run, so any change made after No shows up in the
        ' comparison.
        Dim before As String() = Sql(database, ".dump")

        Assert.Equal(0, Run(drive, "No"))

        Assert.Equal(before, Sql(database, ".dump"))
    End Sub

    ' Yes, then the message asking to run where the application is installed, answered OK.
    <Fact>
    Public Sub MissingDatabaseIsReportedAndNothingWritten()
        Dim drive As String = NewDrive()
        Dim database As String = Path.Combine(drive, "years.db")
        ' NewDrive created years.db, so it is deleted here to leave the program no database to
        ' open.
        File.Delete(database)

        Assert.Equal(0, Run(drive, "Yes", "OK"))

        ' The stub's Open refuses to create a missing file, and this checks that nothing else
        ' created one either.
        Assert.False(File.Exists(database))
    End Sub

End Class
