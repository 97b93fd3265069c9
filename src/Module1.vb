''' <summary>
''' Shared program state: an OleDb connection field, a table name, the kernel32
''' GetPrivateProfileString import that InitialValues calls, and an XML folder path.
''' </summary>
Module Module1

    Public objOleDbconnection As System.Data.OleDb.OleDbConnection
    Public TableName As String
    Public Declare Auto Function GetPrivateProfileString Lib "kernel32" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As System.Text.StringBuilder, ByVal nSize As UInteger, ByVal lpFileName As String) As UInteger
    Public xmlFilePath As String = "C:\SARA2004\xml"

End Module
