Module Module1

    Public objOleDbconnection As System.Data.OleDb.OleDbConnection
    Public TableName As String
    ''' <summary>
    ''' Fixed folder path, not read from the INI file like the database paths.
    ''' </summary>
    Public xmlFilePath As String = "C:\SARA2004\xml"

End Module
