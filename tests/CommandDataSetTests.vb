''' <summary>
''' Tests CommandDataSet against real SQLite files in a temporary drive folder, with DRIVE_C
''' pointing at it so the ini's c:\ paths resolve there. AccountsDrive must run first in each test,
''' because it rewrites the ini and resets DRIVE_C, which is shared by the whole process. Every
''' database starts with the same row, so whichever file changed shows which ini key the name
''' argument chose. FormInitRMaxID is checked to give the selected TotalCount plus one, or 1 when
''' there is nothing to count.
''' </summary>
Public Class CommandDataSetTests

    ' A drive whose ini names b.db for KeiriB and keiri.db for KeiriFileName, each holding Accounts
    ' with the row (41, 'old'); DRIVE_C points at it.
    Private Shared Function AccountsDrive() As String
        Dim drive As String = NewDrive()
        ' This overwrites the ini that NewDrive copied in, leaving only these two keys.
        File.WriteAllText(Path.Combine(drive, "sara2004", "sara2004.ini"), "[Startup]" & vbLf & "KeiriBFileName=c:\b.db" & vbLf & "KeiriFileName=c:\keiri.db" & vbLf)
        For Each database As String In {"b.db", "keiri.db"}
            Sql(Path.Combine(drive, database), "CREATE TABLE Accounts (ID INTEGER, Name TEXT); INSERT INTO Accounts VALUES (41, 'old');")
        Next
        Environment.SetEnvironmentVariable("DRIVE_C", drive)
        Return drive
    End Function

    <Fact>
    Public Sub UpdateSearchCreateRunsRegisterTextOnTheDatabaseMDBNameNames()
        Dim drive As String = AccountsDrive()

        ' The name "KeiriB" resolves through KeiriBFileName, so only b.db changes.
        Assert.True(CommandDataSet.UpdateSearchCreate("UPDATE Accounts SET Name = 'B'", "SELECT * FROM Accounts", "Accounts", "KeiriB"))
        Assert.Equal({"41|B"}, Sql(Path.Combine(drive, "b.db"), "SELECT * FROM Accounts"))
        Assert.Equal({"41|old"}, Sql(Path.Combine(drive, "keiri.db"), "SELECT * FROM Accounts"))

        ' A name with no matching key falls back to KeiriFileName's file.
        Assert.True(CommandDataSet.UpdateSearchCreate("UPDATE Accounts SET Name = 'other'", "SELECT * FROM Accounts", "Accounts", "Unknown"))
        Assert.Equal({"41|other"}, Sql(Path.Combine(drive, "keiri.db"), "SELECT * FROM Accounts"))
    End Sub

    <Fact>
    Public Sub UpdateSearchCreateWithAFailingSelectChangesNothing()
        Dim drive As String = AccountsDrive()

        ' The select fails on a missing table, so the call returns False and the update is not
        ' kept.
        Assert.False(CommandDataSet.UpdateSearchCreate("UPDATE Accounts SET Name = 'B'", "SELECT * FROM Missing", "Missing", "KeiriB"))
        Assert.Equal({"41|old"}, Sql(Path.Combine(drive, "b.db"), "SELECT * FROM Accounts"))
    End Sub

    <Fact>
    Public Sub FormInitRMaxIDGivesTotalCountPlusOneElseOne()
        AccountsDrive()

        ' Max(ID) is 41, so the result is 41 + 1 = 42.
        Assert.Equal(42L, CommandDataSet.FormInitRMaxID("SELECT Max(ID) AS TotalCount FROM Accounts", "Accounts", "KeiriB"))
        Assert.Equal(1L, CommandDataSet.FormInitRMaxID("SELECT ID AS TotalCount FROM Accounts WHERE ID < 0", "Accounts", "KeiriB"))
        ' Max over no rows still yields one row, holding NULL, and that also gives 1.
        Assert.Equal(1L, CommandDataSet.FormInitRMaxID("SELECT Max(ID) AS TotalCount FROM Accounts WHERE ID < 0", "Accounts", "KeiriB"))
    End Sub

End Class
