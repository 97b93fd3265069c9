''' <summary>初期設定値クラス</summary>
Public Class InitialValues

    ''' <summary>SARA2004初期設定値を返します。</summary>
    ''' <value><para>以下の項目をINI値から取得します。</para></value>
    ''' <remarks><para>KeiriFileName ： 経理データデータベース</para>
    ''' <para>そのほか、iniファイルに追加した機能ごとのデータベース</para>
    ''' </remarks>
    Public Shared Function IniSara_InitialValues(ByVal IniName As String)

        ' Receives the character count that GetPrivateProfileString copied into the buffer.
        Dim lResult As UInteger
        ' Every lookup reads this single ini file, whose path is fixed in code.
        Dim cIniFile As Object = "C:\SARA2004\sara2004.ini"
        Dim cResult As String = ""

        ' The capacity of 256 is passed as nSize, so a value longer than 255 characters comes back
        ' truncated, because the API keeps room for the terminating null.
        Dim stBuffer As New System.Text.StringBuilder(256)

        ' Each recognised IniName is read from the key of the same name in the Startup section and
        ' returned as a String. The function is declared without a return type, so callers receive
        ' it as Object.
        Select Case IniName

            Case "KeiriAFileName"
                '経理データデータベース
                lResult = GetPrivateProfileString("Startup", "KeiriAFileName", "c:\sara2004\SaraKeiriA.mdb", stBuffer, stBuffer.Capacity, cIniFile)
                cResult = stBuffer.ToString()

                Return cResult

            Case "KeiriBFileName"
                '経理データデータベース
                lResult = GetPrivateProfileString("Startup", "KeiriBFileName", "c:\sara2004\SaraKeiriB.mdb", stBuffer, stBuffer.Capacity, cIniFile)
                cResult = stBuffer.ToString()

                Return cResult

            ' KeiriFileName is the key CommandDataSet falls back to for any database name it does
            ' not recognise.
            Case "KeiriFileName"
                '経理データデータベース
                lResult = GetPrivateProfileString("Startup", "KeiriFileName", "c:\sara2004\SaraKeiri.mdb", stBuffer, stBuffer.Capacity, cIniFile)
                cResult = stBuffer.ToString()

                Return cResult

            Case "IEFileName"
                'インターネットエクスプローラー月例データベース
                lResult = GetPrivateProfileString("Startup", "IEFileName", "c:\sara2004\IE.mdb", stBuffer, stBuffer.Capacity, cIniFile)
                cResult = stBuffer.ToString()

                Return cResult

            Case "CSVFileName"
                '住民税等用CSVデータベース
                lResult = GetPrivateProfileString("Startup", "CSVFileName", "c:\sara2004\csv.mdb", stBuffer, stBuffer.Capacity, cIniFile)
                cResult = stBuffer.ToString()

                Return cResult

            ' DataDir yields a directory rather than a database file.
            Case "DataDir"
                'データ格納ディレクトリ
                lResult = GetPrivateProfileString("Startup", "DataDir", "c:\sara2004", stBuffer, stBuffer.Capacity, cIniFile)
                cResult = stBuffer.ToString()

                Return cResult

            Case "KeiriCFileName"
                '経理データデータベース
                lResult = GetPrivateProfileString("Startup", "KeiriCFileName", "c:\sara2004\SaraKeiriC.mdb", stBuffer, stBuffer.Capacity, cIniFile)
                cResult = stBuffer.ToString()

                Return cResult

            Case "KeiriDFileName"
                '経理データデータベース
                lResult = GetPrivateProfileString("Startup", "KeiriDFileName", "c:\sara2004\SaraKeiriD.mdb", stBuffer, stBuffer.Capacity, cIniFile)
                cResult = stBuffer.ToString()

                Return cResult

            Case "KeiriEFileName"
                '経理データデータベース
                lResult = GetPrivateProfileString("Startup", "KeiriEFileName", "c:\sara2004\SaraKeiriE.mdb", stBuffer, stBuffer.Capacity, cIniFile)
                cResult = stBuffer.ToString()

                Return cResult

            Case "KeiriFFileName"
                '経理データデータベース
                lResult = GetPrivateProfileString("Startup", "KeiriFFileName", "c:\sara2004\SaraKeiriF.mdb", stBuffer, stBuffer.Capacity, cIniFile)
                cResult = stBuffer.ToString()

                Return cResult

            Case "KeiriGFileName"
                '経理データデータベース
                lResult = GetPrivateProfileString("Startup", "KeiriGFileName", "c:\sara2004\SaraKeiriG.mdb", stBuffer, stBuffer.Capacity, cIniFile)
                cResult = stBuffer.ToString()

                Return cResult

            Case "KeiriHFileName"
                '経理データデータベース
                lResult = GetPrivateProfileString("Startup", "KeiriHFileName", "c:\sara2004\SaraKeiriH.mdb", stBuffer, stBuffer.Capacity, cIniFile)
                cResult = stBuffer.ToString()

                Return cResult

            Case "KeiriIFileName"
                '経理データデータベース
                lResult = GetPrivateProfileString("Startup", "KeiriIFileName", "c:\sara2004\SaraKeiriI.mdb", stBuffer, stBuffer.Capacity, cIniFile)
                cResult = stBuffer.ToString()

                Return cResult

            ' An unrecognised name reads nothing from the ini file and reaches End Function
            ' without a Return, so the call yields Nothing.
            Case Else

                '文字列用メモリバッファ開放
                stBuffer = Nothing

                lResult = 0

        End Select
    End Function

End Class
