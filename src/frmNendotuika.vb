' Adds era-year rows to two year master tables in an Access-style database, run once by the user
' as a standalone utility. The Load handler reads the database file path from a fixed INI file and
' asks for confirmation. On Yes it runs two stages over one OLE DB connection. The first stage
' rebuilds MasterYear2 from scratch, and the second replaces every MasterYear row above code 2019.
' A failure in the first stage ends the process before the second stage runs, and the handler
' always terminates the application when it finishes.
Imports System.Data.OleDb
Imports System.Text

''' <summary>
''' The form has no user interaction of its own. Its Load handler does all the work and ends the
''' process, so the form only hosts the progress bar and the message boxes.
''' </summary>
Public Class frmNendotuika

#Region " Windows フォーム デザイナで生成されたコード "

    ''' <summary>
    ''' InitializeComponent must run before Load fires, because the handler writes to ProgressBar1,
    ''' which the designer code creates.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化処理を追加します。

    End Sub

#End Region


    Shared i As Integer


    ''' <summary>
    ''' Entry point of the utility. Application.Run blocks while the form's message loop runs, but
    ''' in practice the loop ends through the End statements inside the Load handler.
    ''' </summary>
    <STAThread()> Shared Sub Main()

        Application.Run(New frmNendotuika)


    End Sub

    ''' <summary>
    ''' Runs the whole job as soon as the form loads. The order is: resolve the database path,
    ''' confirm with the user, rebuild MasterYear2, then rewrite the upper part of MasterYear. The
    ''' two stages share the connection opened in the first Try block.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load




        '****************************************
        '沙羅コンフィグ情報読み込み
        '****************************************

        Dim target As Object

        ' Fixed location of the INI file that holds the database file path. It is passed as the
        ' file-name argument to the profile-string read below.
        target = "c:\sara2004\sara2004.ini"

        Dim iniEntry As String = ""

        Dim CnvPath As String
        Dim MaxLength As Integer = 0
        Dim blnSaraInst As Boolean = False

        '**************************
        '年度マスターデータ変更
        '**************************

        Dim s As String
        Dim r As UInteger
        ' A 256-character buffer limits the path that can be read. GetPrivateProfileString
        ' truncates anything longer, and the connection would then point at the wrong file.
        Dim sb As New StringBuilder(256)  ' メモリ割り当て数
        ' Reads key saraFileName from section Startup into sb. The buffer size is passed as its
        ' Capacity so the API cannot write past it. The returned character count in r is not used
        ' afterwards.
        r = GetPrivateProfileString("Startup", "saraFileName", True, sb, Convert.ToUInt32(sb.Capacity), target)
        ' The path read from the INI file becomes the Data Source of the connection below. If the
        ' key or the file is missing, the open or the first statement fails and the first Catch
        ' handles it.
        s = sb.ToString()  ' 文字列として取得


        Dim strCode As String
        Dim strSeireki As String
        Dim strJpn As String
        Dim strFri As String


        ' Confirmation text shown before anything is changed. Answering No skips both stages and
        ' goes straight to the End at the bottom of the handler.
        Const Msg2 = "対象年度和暦を追加します。よろしいですか？" & vbCr & vbCr & "※令和が表示されていない場合に実行してください。"
        strCode = "MasterYear2"
        ' All database work is inside this branch, so no table is touched unless the user answers
        ' Yes.
        If MessageBox.Show(Msg2, "対象年度追加", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            Me.Cursor = Cursors.WaitCursor
            ' The progress values set through the handler are fixed milestones, not measured
            ' progress. They move from 3 to 100 as each stage is reached.
            ProgressBar1.Value = 3


            'SaraDataFolder決定
            Try

                ' Builds a Jet 4.0 OLE DB connection to the file path read from the INI file. The
                ' path is wrapped in single quotes in the connection string.
                objOleDbconnection = New OleDbConnection("Provider =Microsoft.Jet.Oledb.4.0;" & _
                                                         "Data Source='" & s & "';")
                ' The connection stays open through both stages. It is closed only in the first
                ' Catch or in the second block's Finally.
                objOleDbconnection.Open()


                Dim sqlComText As String
                ' Every row of MasterYear2 is deleted before the fixed list is inserted. This
                ' keeps a repeated run from creating duplicate years. No transaction wraps the
                ' delete and the inserts, so a failure midway leaves whatever rows were already
                ' written.
                sqlComText = "DELETE FROM MasterYear2;"
                ''注意　宗派マスタはyearマスタを介した外部キー制約がつけられている。
                Dim Comm As New OleDbCommand(sqlComText, objOleDbconnection)

                ' ExecuteNonQuery commits the delete immediately, before any insert runs.
                Comm.ExecuteNonQuery()


                ProgressBar1.Value = 17

                ProgressBar1.Value = 37
                '**************************************
                'マスターの一部であるが昔からの伝統
                sqlComText = "INSERT INTO MasterYear2(seireki,jpn) VALUES ('2010', '平成22年')"
                ' Each year gets its own command object and round trip. The seireki column takes
                ' the Western year as text, and jpn takes the era label with Arabic digits.
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()

                sqlComText = "INSERT INTO MasterYear2(seireki,jpn) VALUES ('2011', '平成23年')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()


                sqlComText = "INSERT INTO MasterYear2(seireki,jpn) VALUES ('2012', '平成24年')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()


                sqlComText = "INSERT INTO MasterYear2(seireki,jpn) VALUES ('2013', '平成25年')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()

                sqlComText = "INSERT INTO MasterYear2(seireki,jpn) VALUES ('2014', '平成26年')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()

                sqlComText = "INSERT INTO MasterYear2(seireki,jpn) VALUES ('2015', '平成27年')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()


                sqlComText = "INSERT INTO MasterYear2(seireki,jpn) VALUES ('2016', '平成28年')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()

                sqlComText = "INSERT INTO MasterYear2(seireki,jpn) VALUES ('2017', '平成29年')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()

                sqlComText = "INSERT INTO MasterYear2(seireki,jpn) VALUES ('2018', '平成30年')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()

                ' 2019 is stored with the first-year form of the new era rather than a number.
                sqlComText = "INSERT INTO MasterYear2(seireki,jpn) VALUES ('2019', '令和元年')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()

                ' From here the era year is the Western year minus 2018. For example, 2020 − 2018
                ' = 2 and 2022 − 2018 = 4, which match the labels inserted. The list stops at
                ' 2022, giving 13 rows from 2010.
                sqlComText = "INSERT INTO MasterYear2(seireki,jpn) VALUES ('2020', '令和2年')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()

                sqlComText = "INSERT INTO MasterYear2(seireki,jpn) VALUES ('2021', '令和3年')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()

                sqlComText = "INSERT INTO MasterYear2(seireki,jpn) VALUES ('2022', '令和4年')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()

                ' Reached only if the delete and all 13 inserts succeeded.
                ProgressBar1.Value = 75

            Catch Ex As Exception
                ' Any exception in the first stage lands here with one fixed message, whatever the
                ' actual cause was: a bad path, a missing file or an SQL error. The exception text
                ' itself is not shown.
                MessageBox.Show("沙羅がインストールされているPCで実行してください。" & vbCrLf & vbCrLf & _
                     "ネットワーク版の方はお手数ですが（000）000-0000までお電話ください。", "対象年度追加", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' The connection may still be Nothing if the failure happened before or during its
                ' construction, hence the check before closing.
                If Not (objOleDbconnection Is Nothing) Then
                    objOleDbconnection.Close()
                    objOleDbconnection.Dispose()
                End If
                End
            End Try

            ' Reaching this point means the first stage succeeded, because its Catch ends the
            ' process. The second stage can therefore rely on the connection being open.
            ProgressBar1.Value = 86


            '2ケタ 令和元年～令和50年まで追加に対応
            Try

                ProgressBar1.Value = 92

                Dim sqlComText As String
                ' Only rows with code above 2019 are removed. Rows up to and including 2019 are
                ' kept as they are, and 2019 is neither deleted nor re-inserted here, so the
                ' existing 2019 row remains in use.
                sqlComText = "DELETE FROM MasterYear where code > 2019;"
                Dim Comm As OleDbCommand
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()

                ''新年号追加年度
                sqlComText = "INSERT INTO MasterYear(code,Name,furigana) VALUES ('2020', '令和二年','れいわ')"
                ' Each MasterYear row carries the Western year as code, the era year in kanji
                ' numerals as Name, and the same reading for every row as furigana. For code 2021,
                ' 2021 − 2018 = 3 gives the name with 三.
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()

                ''新年号追加年度
                sqlComText = "INSERT INTO MasterYear(code,Name,furigana) VALUES ('2021', '令和三年','れいわ')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()


                sqlComText = "INSERT INTO MasterYear(code,Name,furigana) VALUES ('2022', '令和四年','れいわ')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()

                sqlComText = "INSERT INTO MasterYear(code,Name,furigana) VALUES ('2023', '令和五年','れいわ')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()

                sqlComText = "INSERT INTO MasterYear(code,Name,furigana) VALUES ('2024', '令和六年','れいわ')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()

                sqlComText = "INSERT INTO MasterYear(code,Name,furigana) VALUES ('2025', '令和七年','れいわ')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()

                sqlComText = "INSERT INTO MasterYear(code,Name,furigana) VALUES ('2026', '令和八年','れいわ')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()

                sqlComText = "INSERT INTO MasterYear(code,Name,furigana) VALUES ('2027', '令和九年','れいわ')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()

                sqlComText = "INSERT INTO MasterYear(code,Name,furigana) VALUES ('2028', '令和十年','れいわ')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()

                sqlComText = "INSERT INTO MasterYear(code,Name,furigana) VALUES ('2029', '令和十一年','れいわ')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()

                sqlComText = "INSERT INTO MasterYear(code,Name,furigana) VALUES ('2030', '令和十二年','れいわ')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()

                sqlComText = "INSERT INTO MasterYear(code,Name,furigana) VALUES ('2031', '令和十三年','れいわ')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()

                sqlComText = "INSERT INTO MasterYear(code,Name,furigana) VALUES ('2032', '令和十四年','れいわ')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()


                sqlComText = "INSERT INTO MasterYear(code,Name,furigana) VALUES ('2033', '令和十五年','れいわ')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()
                sqlComText = "INSERT INTO MasterYear(code,Name,furigana) VALUES ('2034', '令和十六年','れいわ')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()

                sqlComText = "INSERT INTO MasterYear(code,Name,furigana) VALUES ('2035', '令和十七年','れいわ')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()
                sqlComText = "INSERT INTO MasterYear(code,Name,furigana) VALUES ('2036', '令和十八年','れいわ')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()


                sqlComText = "INSERT INTO MasterYear(code,Name,furigana) VALUES ('2037', '令和十九年','れいわ')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()
                sqlComText = "INSERT INTO MasterYear(code,Name,furigana) VALUES ('2038', '令和二十年','れいわ')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()

                sqlComText = "INSERT INTO MasterYear(code,Name,furigana) VALUES ('2039', '令和二十一年','れいわ')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()
                sqlComText = "INSERT INTO MasterYear(code,Name,furigana) VALUES ('2040', '令和二十二年','れいわ')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()

                sqlComText = "INSERT INTO MasterYear(code,Name,furigana) VALUES ('2041', '令和二十三年','れいわ')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()
                sqlComText = "INSERT INTO MasterYear(code,Name,furigana) VALUES ('2042', '令和二十四年','れいわ')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()


                sqlComText = "INSERT INTO MasterYear(code,Name,furigana) VALUES ('2043', '令和二十五年','れいわ')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()
                sqlComText = "INSERT INTO MasterYear(code,Name,furigana) VALUES ('2044', '令和二十六年','れいわ')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()

                sqlComText = "INSERT INTO MasterYear(code,Name,furigana) VALUES ('2045', '令和二十七年','れいわ')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()
                sqlComText = "INSERT INTO MasterYear(code,Name,furigana) VALUES ('2046', '令和二十八年','れいわ')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()


                sqlComText = "INSERT INTO MasterYear(code,Name,furigana) VALUES ('2047', '令和二十九年','れいわ')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()
                sqlComText = "INSERT INTO MasterYear(code,Name,furigana) VALUES ('2048', '令和三十年','れいわ')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()

                sqlComText = "INSERT INTO MasterYear(code,Name,furigana) VALUES ('2049', '令和三十一年','れいわ')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()
                sqlComText = "INSERT INTO MasterYear(code,Name,furigana) VALUES ('2050', '令和三十二年','れいわ')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()


                sqlComText = "INSERT INTO MasterYear(code,Name,furigana) VALUES ('2051', '令和三十三年','れいわ')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()
                sqlComText = "INSERT INTO MasterYear(code,Name,furigana) VALUES ('2052', '令和三十四年','れいわ')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()


                sqlComText = "INSERT INTO MasterYear(code,Name,furigana) VALUES ('2053', '令和三十五年','れいわ')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()
                sqlComText = "INSERT INTO MasterYear(code,Name,furigana) VALUES ('2054', '令和三十六年','れいわ')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()

                sqlComText = "INSERT INTO MasterYear(code,Name,furigana) VALUES ('2055', '令和三十七年','れいわ')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()
                sqlComText = "INSERT INTO MasterYear(code,Name,furigana) VALUES ('2056', '令和三十八年','れいわ')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()

                sqlComText = "INSERT INTO MasterYear(code,Name,furigana) VALUES ('2057', '令和三十九年','れいわ')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()
                sqlComText = "INSERT INTO MasterYear(code,Name,furigana) VALUES ('2058', '令和四十年','れいわ')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()

                sqlComText = "INSERT INTO MasterYear(code,Name,furigana) VALUES ('2059', '令和四十一年','れいわ')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()
                sqlComText = "INSERT INTO MasterYear(code,Name,furigana) VALUES ('2060', '令和四十二年','れいわ')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()

                sqlComText = "INSERT INTO MasterYear(code,Name,furigana) VALUES ('2061', '令和四十三年','れいわ')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()
                sqlComText = "INSERT INTO MasterYear(code,Name,furigana) VALUES ('2062', '令和四十四年','れいわ')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()

                sqlComText = "INSERT INTO MasterYear(code,Name,furigana) VALUES ('2063', '令和四十五年','れいわ')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()
                sqlComText = "INSERT INTO MasterYear(code,Name,furigana) VALUES ('2064', '令和四十六年','れいわ')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()

                sqlComText = "INSERT INTO MasterYear(code,Name,furigana) VALUES ('2065', '令和四十七年','れいわ')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()
                sqlComText = "INSERT INTO MasterYear(code,Name,furigana) VALUES ('2066', '令和四十八年','れいわ')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()


                sqlComText = "INSERT INTO MasterYear(code,Name,furigana) VALUES ('2067', '令和四十九年','れいわ')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()
                ' Last row. 2068 − 2018 = 50 gives the name with 五十, so this stage inserts 49
                ' rows, from 2020 to 2068.
                sqlComText = "INSERT INTO MasterYear(code,Name,furigana) VALUES ('2068', '令和五十年','れいわ')"
                Comm = New OleDbCommand(sqlComText, objOleDbconnection)
                Comm.ExecuteNonQuery()

                ' Set only when every insert in the second stage succeeded.
                ProgressBar1.Value = 100


            Catch Ex As Exception
                ' Unlike the first stage, a failure here shows the exception message and does not
                ' end the process. Rows inserted before the failure stay in the table.
                MessageBox.Show(Ex.Message, "対象年度追加", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                ' Runs on both success and failure, so the connection opened in the first stage is
                ' always closed before the final message.
                If Not (objOleDbconnection Is Nothing) Then
                    objOleDbconnection.Close()
                    objOleDbconnection.Dispose()
                End If
            End Try

            ' Restores the default pointer before the closing message box. The wait cursor was set
            ' at the start of the Yes branch.
            Cursor.Current = System.Windows.Forms.Cursors.Default

            ' This completion message appears after the second stage's Try block whether or not
            ' that stage raised an error. The handler then reaches the End below, which terminates
            ' the application, exactly as the No path does.
            MessageBox.Show("終了しました。沙羅を起動して「年忌法要資料」の対象年度に令和が表示されているかご確認ください。", "対象年度追加", MessageBoxButtons.OK, MessageBoxIcon.Information)

        End If

        End


    End Sub
End Class
