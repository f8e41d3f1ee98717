''' <summary>
''' Drives frmMain end to end through the Ui helpers: each test writes a HamLog export to a fresh
''' temp folder, presses 変換開始 via Convert and checks the result, namely HL_WW10k.csv beside the
''' input, the message counts, the saved settings or the folder handed to explorer. NextStart must
''' run between a conversion and a new form so that the new form rereads the config file.
''' </summary>
Public Class ConvertTests
    ''' <summary>
    ''' Each expected output row ends with this same quoted formula, so the expected lines append it
    ''' rather than repeat it.
    ''' </summary>
    Private Const Condition As String = """=IF(INDIRECT(ADDRESS(ROW(),3))=INDIRECT(ADDRESS(ROW()-1,3)),TRUE,FALSE)"""

    <Fact>
    Public Sub ConvertWritesKeptRowsWithEntityZoneAndBand()
        ' Thirteen rows go in and five are expected out; kept rows show the QSL mark from the
        ' quoted column ("J *" gives *, "J L" gives L) and the frequency as a band, for example
        ' 3.7 as 3.5 and 1.9 as 1.8.
        Dim input = WriteInput(
            "DL1ABC,24/05/01,1200U,599,599,14.025,CW,DL,JO62,""J *"",Hans",
            "W1AW,24/05/02,1300U,59,59,3.7,SSB,k,FN31,""J L"",",
            "ZS6ABC,24/05/03,1400U,599,599,1.9,CW,ZS,KG33,""J E"",",
            "JT1CO,24/05/04,1500U,599,599,7.01,CW,JT,ON47,""J *"",",
            "JA1ABC/VK,24/05/05,1600U,599,599,7.01,CW,VK,QF56,""J *"",",
            "JH1XYZ,24/05/06,1700U,599,599,7.01,CW,DL,,""J *"",",
            "7K1XYZ,24/05/07,1800U,599,599,7.01,CW,DL,,""J *"",",
            "8J1RL,24/05/08,1900U,599,599,7.01,CW,DL,,""J *"",",
            "W1AW/MM,24/05/09,2000U,599,599,7.01,CW,K,,""J *"",",
            "K1ABC/AM,24/05/10,2100U,599,599,7.01,CW,K,,""J *"",",
            "F5ABC,24/05/11,2200U,599,599,7.01,CW,100110,,""J *"",",
            "G4ABC,24/05/12,2300U,599,599,7.01,CW,G,,""J N"",",
            "I2ABC,24/05/13,0000U,599,599,7.01,CW,I,,""J*"",")
        Using form = Convert(input)
            Assert.Equal({
                "Entity,Zone,Callsign,Date,Band,Mode,QSL,EntityName,Condtion",
                """DL"",""14"",DL1ABC,24/05/01,14,CW,*,""Fed. Rep. of Germany""," & Condition,
                """K"",,W1AW,24/05/02,3.5,SSB,L,""United States of America""," & Condition,
                ",,ZS6ABC,24/05/03,1.8,CW,E,," & Condition,
                ",,JT1CO,24/05/04,7,CW,*,," & Condition,
                """VK"",,JA1ABC/VK,24/05/05,7,CW,*,""Australia""," & Condition
            }, File.ReadAllLines(Path.Combine(Path.GetDirectoryName(input), "HL_WW10k.csv")))
            Assert.Contains("入力件数 ＝ 13", form.lstMessage.Items.Cast(Of String)())
            Assert.Contains("出力件数 ＝ 5", form.lstMessage.Items.Cast(Of String)())
        End Using
    End Sub

    <Fact>
    Public Sub ConvertSavesFileNameAndMarksForNextStart()
        Dim input = WriteInput("")
        Convert(input, "*,L").Dispose()
        NextStart()
        Using again As New frmMain()
            again.Show()
            Assert.Equal(input, again.txtFileName.Text)
            Assert.Equal("*,L", again.txtQslMark.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ShowOutputFolderStartsExplorerOnlyAfterConversion()
        ' The script writes its first argument to the file shown, and putting its folder first on
        ' PATH makes it the explorer that gets started.
        Dim stub = Path.GetDirectoryName(WriteInput())
        Dim record = Path.Combine(stub, "shown")
        File.WriteAllText(Path.Combine(stub, "explorer.exe"), "#!/bin/sh" & vbLf & "echo ""$1"" > " & record & vbLf)
        Process.Start("chmod", "+x " & Path.Combine(stub, "explorer.exe")).WaitForExit()
        Dim oldPath = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", stub & ":" & oldPath)
        Try
            Using form As New frmMain()
                form.Show()
                form.btnExplorer.PerformClick()
                ' Before any conversion nothing may start; the wait gives a wrongly started script
                ' time to write its record.
                Threading.Thread.Sleep(500)
                Assert.False(File.Exists(record))
                Assert.True(form.TopMost)
            End Using

            Dim input = WriteInput("")
            Using form = Convert(input)
                form.btnExplorer.PerformClick()
                ' Polls for up to five seconds, because the script runs in its own process.
                For i = 1 To 50
                    If File.Exists(record) Then Exit For
                    Threading.Thread.Sleep(100)
                Next
                Assert.Equal(Path.GetDirectoryName(input), File.ReadAllText(record).Trim())
                Assert.True(form.TopMost)
            End Using
        Finally
            ' PATH is process-wide, so it is restored even after a failed assertion.
            Environment.SetEnvironmentVariable("PATH", oldPath)
        End Try
    End Sub
End Class
