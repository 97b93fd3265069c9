' Runs SQL against one of several Jet database files chosen by name: UpdateSearchCreate runs a
' select and then one command, and reports success as a Boolean, while FormInitRMaxID reads a
' TotalCount column and returns the next number after it. Both methods map the MDBName argument to
' an ini key, get the file path from InitialValues.IniSara_InitialValues, and build a Jet OLE DB
' connection string from it. Each call creates its own connection and closes and disposes it in
' Finally, so no connection outlives a call.
Imports System.Windows.Forms
Imports System.Data.OleDb

Public Class CommandDataSet

    Public Shared Function UpdateSearchCreate(ByVal RegisterText As String,
                                              ByVal SelectText As String,
                                              ByVal SearchTableName As String,
                                              ByVal MDBName As String) As Boolean

        '経理ファイル接続
        Dim objKeiriConnection As OleDb.OleDbConnection

        ' KeiriA through KeiriI each pick the ini key with the same letter, such as KeiriC to
        ' KeiriCFileName; any other value, including an empty name, uses KeiriFileName.
        Select Case MDBName
            Case "KeiriA"
                '経理接続
                objKeiriConnection = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & InitialValues.IniSara_InitialValues("KeiriAFileName") & ";")

            Case "KeiriB"
                '経理接続
                objKeiriConnection = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & InitialValues.IniSara_InitialValues("KeiriBFileName") & ";")

            Case "KeiriC"
                '経理接続
                objKeiriConnection = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & InitialValues.IniSara_InitialValues("KeiriCFileName") & ";")

            Case "KeiriD"
                '経理接続
                objKeiriConnection = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & InitialValues.IniSara_InitialValues("KeiriDFileName") & ";")

            Case "KeiriE"
                '経理接続
                objKeiriConnection = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & InitialValues.IniSara_InitialValues("KeiriEFileName") & ";")

            Case "KeiriF"
                '経理接続
                objKeiriConnection = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & InitialValues.IniSara_InitialValues("KeiriFFileName") & ";")

            Case "KeiriG"
                '経理接続
                objKeiriConnection = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & InitialValues.IniSara_InitialValues("KeiriGFileName") & ";")

            Case "KeiriH"
                '経理接続
                objKeiriConnection = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & InitialValues.IniSara_InitialValues("KeiriHFileName") & ";")

            Case "KeiriI"
                '経理接続
                objKeiriConnection = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & InitialValues.IniSara_InitialValues("KeiriIFileName") & ";")

            Case Else
                '経理接続
                objKeiriConnection = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & InitialValues.IniSara_InitialValues("KeiriFileName") & ";")
        End Select

        ' The Catch below is empty, so on any exception the function returns its default value
        ' False; True is set only after the command has run.
        Try

            '経理接続データセット
            Dim objKeiriDataSet As New DataSet

            Dim objKeiriDataAdapter As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter(SelectText, objKeiriConnection)

            ' The command is attached to the adapter but not passed to Update; ExecuteNonQuery
            ' runs it directly below, so RegisterText runs once per call.
            objKeiriDataAdapter.UpdateCommand = New OleDbCommand(RegisterText, objKeiriConnection)
            objKeiriDataAdapter.UpdateCommand.CommandType = CommandType.Text

            '経理テーブルオープン
            objKeiriConnection.Open()

            ' The connection was opened explicitly above, so Fill leaves it open afterwards; the
            ' ExecuteNonQuery that follows needs an open connection, so the select runs before
            ' RegisterText on the same connection.
            objKeiriDataAdapter.Fill(objKeiriDataSet, SearchTableName)

            objKeiriDataAdapter.UpdateCommand.ExecuteNonQuery()
            UpdateSearchCreate = True

        Catch ex As Exception

        Finally
            '経理テーブルクローズ
            If Not (objKeiriConnection Is Nothing) Then
                ' This runs whether or not the command succeeded, and Close on a connection that
                ' never opened does nothing.
                objKeiriConnection.Close()
                objKeiriConnection.Dispose()
            End If

        End Try

    End Function

    Public Shared Function FormInitRMaxID(ByVal SQLText As String, ByVal MasterName As String, ByVal MDBName As String) As Long
        '経理ファイル接続
        Dim objKeiriConnection As OleDb.OleDbConnection

        ' Same name-to-ini-key mapping as UpdateSearchCreate; unknown names fall back to
        ' KeiriFileName.
        Select Case MDBName
            Case "KeiriA"
                '経理接続
                objKeiriConnection = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & InitialValues.IniSara_InitialValues("KeiriAFileName") & ";")

            Case "KeiriB"
                '経理接続
                objKeiriConnection = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & InitialValues.IniSara_InitialValues("KeiriBFileName") & ";")

            Case "KeiriC"
                '経理接続
                objKeiriConnection = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & InitialValues.IniSara_InitialValues("KeiriCFileName") & ";")

            Case "KeiriD"
                '経理接続
                objKeiriConnection = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & InitialValues.IniSara_InitialValues("KeiriDFileName") & ";")

            Case "KeiriE"
                '経理接続
                objKeiriConnection = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & InitialValues.IniSara_InitialValues("KeiriEFileName") & ";")

            Case "KeiriF"
                '経理接続
                objKeiriConnection = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & InitialValues.IniSara_InitialValues("KeiriFFileName") & ";")

            Case "KeiriG"
                '経理接続
                objKeiriConnection = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & InitialValues.IniSara_InitialValues("KeiriGFileName") & ";")

            Case "KeiriH"
                '経理接続
                objKeiriConnection = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & InitialValues.IniSara_InitialValues("KeiriHFileName") & ";")

            Case "KeiriI"
                '経理接続
                objKeiriConnection = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & InitialValues.IniSara_InitialValues("KeiriIFileName") & ";")

            Case Else
                '経理接続
                objKeiriConnection = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & InitialValues.IniSara_InitialValues("KeiriFileName") & ";")
        End Select

        Try

            Dim objOleDbDataAdapter As New OleDb.OleDbDataAdapter(SQLText, objKeiriConnection)
            Dim ds As New DataSet

            ' The connection is never opened here, so Fill opens it for the query and closes it
            ' again; the rows go into a table named MasterName, which the lines below look up by
            ' that name.
            objOleDbDataAdapter.Fill(ds, MasterName)

            ' No rows means numbering starts at 1; Exit Function still runs the Finally block, so
            ' the connection is closed on this path too.
            If ds.Tables(MasterName).DefaultView.Count = 0 Then
                FormInitRMaxID = 1
                Exit Function
            End If

            Try

                ' The first row's TotalCount plus one is returned, so a TotalCount of 41 gives 42.
                ' IIf evaluates both branches, so a DBNull value makes CLng throw even though
                ' ToString gives "", and the inner Catch supplies 1; a missing column or
                ' non-numeric value also ends there with 1.
                FormInitRMaxID = IIf(ds.Tables(MasterName).DefaultView.Item(0)("TotalCount").ToString = "", 1, CLng(ds.Tables(MasterName).DefaultView.Item(0)("TotalCount")) + 1)

            Catch ex As Exception
                FormInitRMaxID = 1
            End Try

        Catch ex As Exception
            ' Errors from the adapter or from Fill are shown in a message box, and the function
            ' then returns its default value 0 instead of a number of 1 or more.
            System.Windows.Forms.MessageBox.Show(ex.Message, "DataSet", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If Not (objKeiriConnection Is Nothing) Then
                objKeiriConnection.Close()
                objKeiriConnection.Dispose()
            End If
        End Try


    End Function
End Class
