' Turns a comma-separated QSO log chosen by the user into a filtered CSV in the same folder,
' keeping only contacts whose QSL mark is accepted and whose station falls outside the Japanese
' prefix ranges, and adds entity, zone and name from a lookup file kept beside the executable.
' Load restores the last input path and mark list from appSettings. Start checks the inputs,
' builds the table with LoadLookupTable and checks the output with IsFileLocked. It then streams
' each row through GetPrefix and the filters, and saves the settings back after a completed run.
' The Explorer button opens a folder only once Start has set outFolder.
Imports System.IO
Imports System.Text.RegularExpressions
Imports Microsoft.VisualBasic.FileIO
Imports System.Windows
Imports System.Configuration
Imports System.Configuration.ConfigurationSettings
Imports System.Runtime.Intrinsics.X86
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Tab

Public Class frmMain
    ' 定数
    Private inpFileNameKey As String = "InFileName"
    Private qslMarkKey As String = "QslMark"

    ' グローバル変数
    Private outFolder As String

    '**************************************************************************
    '　メイン処理（起動時）
    '**************************************************************************
    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' 初期項目の設定

        Dim settings As Collections.Specialized.NameValueCollection = ConfigurationManager.AppSettings

        If settings.Item(inpFileNameKey) IsNot Nothing Then
            txtFileName.Text = settings(inpFileNameKey)
        End If

        If settings.Item(qslMarkKey) IsNot Nothing Then
            txtQslMark.Text = settings(qslMarkKey)
        End If

        ' A saved but empty mark list falls back to the default marks, because Start refuses to
        ' run with no marks.
        If txtQslMark.Text = "" Then
            txtQslMark.Text = "*,E,L"
        End If
    End Sub

    '**************************************************************************
    '　ファイル名テキストボックスのフォーカス離脱イベント
    '**************************************************************************
    Private Sub txtFileName_Leave(sender As Object, e As EventArgs) Handles txtFileName.Leave

    End Sub

    '**************************************************************************
    '　ファイルを開くボタン押下イベント
    '**************************************************************************
    Private Sub btnOpenFile_Click(sender As Object, e As EventArgs) Handles btnOpenFile.Click
        ' ファイルを開くダイアログボックスの表示
        Dim dialog As New OpenFileDialog

        dialog.ReadOnlyChecked = True
        dialog.Title = "HamLogのCSVファイルを指定"
        dialog.Filter = "csvファイル|*.csv"

        If dialog.ShowDialog = DialogResult.OK Then
            ' ファイル一覧画面の選択ファイル取得
            txtFileName.Text = dialog.FileName
        End If
    End Sub

    '**************************************************************************
    '　エクスブローラー表示ボタン押下イベント
    '**************************************************************************
    Private Sub btnExplorer_Click(sender As Object, e As EventArgs) Handles btnExplorer.Click
        ' Scans running Explorer processes for a window title containing the output folder's last
        ' name, so a second window is not opened; matching is by substring, so any title holding
        ' that name counts as open.
        Dim isOpen As Boolean = False

        ' explorer.exe の起動一覧を取得する
        For Each proc As Process In Process.GetProcessesByName("explorer")
            ' Swallows errors from processes whose title cannot be read, and the failure from
            ' Contains while outFolder is still Nothing.
            Try
                If Not String.IsNullOrEmpty(proc.MainWindowTitle) Then
                    If proc.MainWindowTitle.Contains(System.IO.Path.GetFileName(outFolder)) Then
                        isOpen = True
                        Exit For
                    End If
                End If
            Catch
            End Try
        Next

        ' Directory.Exists is False for Nothing, so nothing opens before a run.
        If Not isOpen AndAlso IO.Directory.Exists(outFolder) Then
            Process.Start("explorer.exe", outFolder)
        End If

        ' Stays set after the click, keeping the form above the Explorer window from then on.
        TopMost = True
    End Sub

    '**************************************************************************
    '　終了ボタン押下イベント
    '**************************************************************************
    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        Application.Exit()
    End Sub

    '**************************************************************************
    '　メッセージ追加処理
    '**************************************************************************
    Private Sub AddMessage(msg As String)
        lstMessage.Items.Add(msg)
        ' Scrolls so the newest message is visible.
        lstMessage.TopIndex = lstMessage.Items.Count - 1
    End Sub

    '**************************************************************************
    '　開始ボタン押下イベント
    '**************************************************************************
    Private Sub btnStart_Click(sender As Object, e As EventArgs) Handles btnStart.Click

        'QSL受領マークが未入力の場合
        If txtQslMark.Text = "" Then
            MessageBox.Show("QSL受領マークが空白です。", "エラー発生")
            Exit Sub
        End If
        MessageBox.Show(Environment.Is64BitProcess.ToString())
        MessageBox.Show(Environment.GetFolderPath(Environment.SpecialFolder.System))

        Dim inFile = txtFileName.Text
        MessageBox.Show($"[{inFile}]" & vbCrLf & $"Length={inFile.Length}")

        ' Lists each character of the path with its UTF-16 code, e.g. "C" appears as U+0043.
        Dim str As String = ""
        For i As Integer = 0 To inFile.Length - 1
            str &= $"{i}: {inFile(i)} (U+{AscW(inFile(i)).ToString("X4")})" & vbCrLf
        Next
        MessageBox.Show(str)

        '入力ファイルが存在しない場合
        If Not File.Exists(txtFileName.Text) Then
            MessageBox.Show("入力ファイルが見つかりません。", "エラー発生")
            Exit Sub
        End If

        ' 初期項目定義
        Dim CsvReadFileName = txtFileName.Text
        ' Set before the lookup and lock checks, so the Explorer button can use this folder even
        ' when those checks stop the run.
        outFolder = Path.GetDirectoryName(CsvReadFileName)
        Dim CsvWriteFileName = Path.Combine(outFolder, "HL_WW10k.csv")
        ' 「国設定」シートの旧コードから新コードへの対応を行うリストファイル名
        Dim LookupFileName = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CodeToZone.csv")

        ' The lookup file is looked up in the executable's folder, not the input folder.
        If Not File.Exists(LookupFileName) Then
            MessageBox.Show("CodeToZone.csvファイルが見つかりません。")
            Return
        End If

        Dim lookup As Dictionary(Of String, String) = LoadLookupTable(LookupFileName)

        ' プレフィックスパターン（数字始まり含む）
        Dim rePrefixBase As New Regex("^[A-Z0-9]{1,3}([0-9]{1,2})", RegexOptions.IgnoreCase)
        Dim rePrefixSplit As New Regex("^([A-Z0-9]{1,3})([0-9]{1,2})$", RegexOptions.IgnoreCase)
        Dim reDirectDX As New Regex("^[A-Z0-9]{1,3}[0-9]{1,2}$", RegexOptions.IgnoreCase)
        ' When the text after the last slash is one of these, GetPrefix keeps the home prefix.
        Dim ignorePortableSuffixes As String() = {"P", "M", "MM", "AM", "QRP", "QRPP"}
        Dim lineText As String

        ' Split on commas without trimming, so "*,E,L" gives "*", "E" and "L", and a space typed
        ' after a comma becomes part of a mark.
        Dim qslMark() = txtQslMark.Text.Split(",")

        ' Checked before the StreamWriter opens, so an output file held open elsewhere gives a
        ' message instead of an exception.
        If IsFileLocked(CsvWriteFileName) Then
            MessageBox.Show("出力ファイルが他のアプリで使われています。")

            Return
        End If

        ' メッセージ出力
        AddMessage("")
        AddMessage("処理を開始しました。")

        Dim inCnt As Integer = 0
        Dim outCnt As Integer = 0
        ' Spreadsheet formula that compares this row's third column (Callsign) with the row above,
        ' so duplicate calls stand out once the file is opened in a spreadsheet.
        Dim qsoCondition As String = "=IF(INDIRECT(ADDRESS(ROW(),3))=INDIRECT(ADDRESS(ROW()-1,3)),TRUE,FALSE)"


        ' CSVファイルの読込
        Using sw As New StreamWriter(CsvWriteFileName)

            ' 見出し行を書き込む
            Dim line(8) As String
            ' Nine headings, matching the nine slots of line; each kept row fills every slot, so
            ' no value carries over from the previous row.
            lineText = "Entity,Zone,Callsign,Date,Band,Mode,QSL,EntityName,Condtion"
            sw.WriteLine(lineText)

            ' データ行を書き込む
            Using sr As New StreamReader(CsvReadFileName)
                Do Until sr.EndOfStream
                    Dim readLine As String = sr.ReadLine
                    inCnt += 1

                    ' Fields are split on every comma and keep their quotes, which is why the QSL
                    ' field is unquoted below.
                    Dim values As String() = readLine.Split(",")
                    ' Needs at least ten fields; the code in the eighth field must be empty or not
                    ' sort below "5000" when compared as text.
                    If (values.Length >= 10) AndAlso ((values(7) = "") Or (values(7) >= "5000")) Then

                        ' QSL受領
                        Dim qsl As String = values(9)
                        qsl = qsl.Replace("""", "")

                        ' After unquoting, the QSL field must be exactly three characters, and its
                        ' third character must be one of the accepted marks; "ABE" passes with the
                        ' default marks.
                        If qsl.Length = 3 AndAlso qslMark.Contains(qsl.Substring(2, 1)) Then

                            ' プレフィックス取得（日本局は除外）
                            Dim prefix As String = GetPrefix(values(0), rePrefixBase, rePrefixSplit, reDirectDX, ignorePortableSuffixes)


                            ' Prefixes are compared as strings: "JA1", "JH3" and "JS9" fall inside
                            ' the first range and are dropped, while "JT1" sorts after "JS9" and
                            ' is kept. Calls ending in "/MM" or "/AM" are always dropped.
                            If ((prefix < "JA") OrElse (prefix > "JS9")) AndAlso            ' JA1-JS9
                               ((prefix < "7J") OrElse (prefix > "7N9")) AndAlso            ' 7J1-7N9
                               ((prefix < "8J") OrElse (prefix > "8N9")) AndAlso            ' 8J1-8N9
                               (Microsoft.VisualBasic.Right(values(0), 3) <> "/MM") AndAlso ' *MM
                               (Microsoft.VisualBasic.Right(values(0), 3) <> "/AM") Then    ' *AM

                                ' 旧コードから新コードへの対応
                                If lookup.ContainsKey(values(7)) Then
                                    ' Entity,Zone の生成
                                    Dim parts = lookup(values(7)).Split(",")
                                    line(0) = parts(0)              ' Entity
                                    line(1) = """" & parts(1) & """"                ' Zone（0パディング）
                                    ' Zones of three or more characters are blanked, so "05" is
                                    ' written as "05" in quotes and "105" as an empty field.
                                    If parts(1).Length >= 3 Then
                                        line(1) = ""
                                    End If
                                    line(7) = """" & parts(2) & """"
                                Else
                                    line(0) = ""
                                    line(1) = ""
                                    line(7) = ""
                                End If

                                ' Callsign
                                line(2) = values(0)

                                ' Date
                                line(3) = values(1)

                                ' バンド生成
                                Dim bnd As Single = Single.Parse(values(5))
                                ' Frequencies up to 1.99 map to 1.8 and up to 3.99 to 3.5; others
                                ' keep their whole part, so 14.074 becomes 14. A non-numeric field
                                ' makes Single.Parse throw, ending the run with the output partly
                                ' written and the settings left unsaved.
                                If bnd <= 1.99F Then
                                    line(4) = 1.8
                                ElseIf bnd <= 3.99F Then
                                    line(4) = 3.5
                                Else
                                    line(4) = Int(values(5))
                                End If

                                ' Mode
                                line(5) = values(6)

                                ' QSL
                                line(6) = qsl.Substring(2, 1)

                                ' Quoted so the formula's commas stay inside one CSV field.
                                line(8) = """" & qsoCondition & """"
                                ' 行の生成
                                lineText = Join(line, ",")

                                ' Counts data rows only; inCnt counts every input line, including
                                ' any header.
                                outCnt += 1
                                sw.WriteLine(lineText)
                            End If
                        End If
                    End If
                Loop
            End Using
        End Using

        ' Saves to the executable's configuration file; RefreshSection makes later AppSettings
        ' reads see the new values.
        Dim conf = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None)
        Dim AppColl As KeyValueConfigurationCollection = conf.AppSettings.Settings

        If AppColl.Item(inpFileNameKey) Is Nothing Then
            AppColl.Add(inpFileNameKey, txtFileName.Text)
        Else
            AppColl.Item(inpFileNameKey).Value = txtFileName.Text
        End If

        If AppColl.Item(qslMarkKey) Is Nothing Then
            AppColl.Add(qslMarkKey, txtQslMark.Text)
        Else
            AppColl.Item(qslMarkKey).Value = txtQslMark.Text
        End If
        conf.Save()
        ConfigurationManager.RefreshSection("appSettings")


        AddMessage("入力件数 ＝ " & inCnt)
        AddMessage("出力件数 ＝ " & outCnt)
        AddMessage("出力ファイル ＝ " & CsvWriteFileName)
        AddMessage("処理を完了しました。")
    End Sub

    ''' <summary>
    ''' Worked cases: "JA1ABC/3" has base "JA1", split "JA" and "1", and returns "JA3"; "K1ABC/VE"
    ''' returns "VE1"; "W1AW/KH6" returns "KH6"; "JA1ABC/P" returns "JA1". The ignore list is
    ''' checked first, so an all-letter suffix such as "QRP" keeps the home prefix.
    ''' </summary>
    Public Function GetPrefix(callsign As String, reBase As Regex, reSplit As Regex, reDX As Regex, ignoreList As String()) As String
        Dim result As String = callsign.Trim().ToUpper()

        ' The greedy class backtracks until a digit follows, so "W1AW" yields "W1". With no match,
        ' the whole call is used and the split below usually fails, leaving pre and leftNumber
        ' empty.
        Dim preMatch = reBase.Match(result)
        Dim preCall As String = If(preMatch.Success, preMatch.Value.ToUpper(), result)

        Dim m = reSplit.Match(preCall)
        Dim pre As String = If(m.Success, m.Groups(1).Value, "")
        Dim leftNumber As String = If(m.Success, m.Groups(2).Value, "")

        If result.Contains("/") Then
            Dim last = result.Split("/"c).Last().Trim().ToUpper()

            If ignoreList.Contains(last) Then Return preCall
            If last.Length = 1 AndAlso Char.IsDigit(last(0)) Then Return pre & last
            If last.Length >= 2 AndAlso last.All(Function(c) Char.IsLetter(c)) Then Return last & leftNumber
            If reDX.IsMatch(last) Then Return last

        End If

        Return preCall
    End Function


    ''' <summary>
    ''' TextFieldParser handles quoted fields. Rows with fewer than five fields or an empty third
    ''' field are skipped, and the first row for a code wins regardless of case. Each value is the
    ''' quoted entity, then the zone and the name, separated by commas, which Start splits back into
    ''' three parts.
    ''' </summary>
    Public Function LoadLookupTable(csvPath As String) As Dictionary(Of String, String)
        Dim lookup As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        Using parser As New TextFieldParser(csvPath, System.Text.Encoding.UTF8)
            parser.TextFieldType = FieldType.Delimited
            parser.SetDelimiters(",")

            While Not parser.EndOfData
                Dim fields As String() = parser.ReadFields()
                If fields.Length >= 5 Then
                    Dim oldCode = fields(2).Trim()
                    If oldCode <> "" Then
                        ' Entity, Zone, EntityName を結合して登録（重複はスルー）
                        Dim value = """" & fields(0).Trim() & """" & "," & Trim(fields(3)) & "," & Trim(fields(4))
                        If Not lookup.ContainsKey(oldCode) Then
                            lookup.Add(oldCode, value)
                        End If
                    End If

                End If
            End While

            ' Set after loading, overwriting any entry read from the file.
            lookup("JD1/M") = "45"
        End Using

        Return lookup
    End Function

    Public Function IsFileLocked(path As String) As Boolean
        ' 存在しないファイルはロックされていない
        If Not File.Exists(path) Then
            Return False
        End If

        Try
            ' Opening with FileShare.None fails with an IOException while another handle is open;
            ' other exceptions, such as denied access, are not caught here.
            Using fs As New FileStream(path, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
                'ロックされていない
                Return False
            End Using
        Catch ex As IOException
            ' アクセス不可（ロックされている）
            Return True
        End Try
    End Function
End Class
