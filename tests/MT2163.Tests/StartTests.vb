Imports System.IO

''' <summary>Issue "build": start, start faults and end of the program.</summary>
Public Class StartTests

    <Fact>
    Public Sub Start_ReadsSettingsAndSystemMaster_CreatesThenReadsDefinition_EndWritesSettingsBack()
        subDbReset(20)
        subIniWrite("担当者", "00001")

        Dim strTitle As String = ""
        subRunProgram(Sub(frm)
                          strTitle = frm.Text
                          Assert.Equal(ConnectionState.Open, gobjCommDB.mcnnMate.State)
                          Assert.Equal(1, gintIni会社)
                          Assert.Equal(20, gint締日)
                          Assert.Equal(4, gint期首)
                          gstrIniCSV_WRITE_PATHLast = "/tmp/last"
                          frm.glngIni担当者 = 7
                      End Sub)
        Assert.Equal("MT2163日別店舗月間会計表", strTitle)
        Assert.True(File.Exists(str画面定義File))

        ' End wrote the operator and the last CSV folder back to the settings file.
        Dim strIni As String = File.ReadAllText(strIniFile, Shift_JIS)
        Assert.Contains("<XmlCSV_WRITE_PATHLast>/tmp/last</XmlCSV_WRITE_PATHLast>", strIni)

        ' The second start reads the definition file that the first one wrote.
        Dim strDef As String = File.ReadAllText(str画面定義File, Shift_JIS).Replace("日別店舗月間会計表　", "日次会計表　")
        File.WriteAllText(str画面定義File, strDef, Shift_JIS)
        subRunProgram(Sub(frm) strTitle = frm.Text)
        Assert.Equal("MT2163日次会計表", strTitle)
    End Sub

    ''' <summary>
    ''' Runs the built program as its own process (a start fault ends it with End) under mono's
    ''' trace of MsgBox, and returns the first message it shows.
    ''' </summary>
    Private Function fncStartFault(ByVal subPrepare As Action(Of String)) As String
        Dim strDir As String = Path.Combine(Path.GetTempPath(), "mt2163-fault-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Path.Combine(strDir, "INI"))
        For Each strFile As String In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory, "*.*")
            If strFile.EndsWith(".dll") Or strFile.EndsWith(".exe") Then File.Copy(strFile, Path.Combine(strDir, Path.GetFileName(strFile)))
        Next
        File.Copy(strIniFile, Path.Combine(strDir, "INI", "MT2163_端末設定.xml"))
        subPrepare(strDir)

        Dim psi As New ProcessStartInfo("mono", "--trace=M:Microsoft.VisualBasic.Interaction:MsgBox MT2163.exe")
        psi.WorkingDirectory = strDir
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        psi.StandardOutputEncoding = Text.Encoding.UTF8
        Using proc As Process = Process.Start(psi)
            Dim strLine As String = proc.StandardOutput.ReadLine()
            Do While strLine IsNot Nothing AndAlso Not strLine.Contains("Interaction:MsgBox")
                strLine = proc.StandardOutput.ReadLine()
            Loop
            proc.Kill()
            Directory.Delete(strDir, True)
            If strLine Is Nothing Then Return ""
            Return Text.RegularExpressions.Regex.Match(strLine, "\[STRING:[^:]*:([^\]]*)\]").Groups(1).Value
        End Using
    End Function

    <Fact>
    Public Sub StartFaults_ShowTheirMessage()
        subDbReset()
        subIniWrite()

        Assert.Equal("プログラム開始できませんでした。強制終了いたします。",
                     fncStartFault(Sub(strDir) File.Delete(Path.Combine(strDir, "INI", "MT2163_端末設定.xml"))))

        Assert.Equal("データベースに接続できませんでした。強制終了いたします。",
                     fncStartFault(Sub(strDir)
                                       Dim strFile As String = Path.Combine(strDir, "INI", "MT2163_端末設定.xml")
                                       File.WriteAllText(strFile, Text.RegularExpressions.Regex.Replace(File.ReadAllText(strFile, Shift_JIS), "Port=\d+", "Port=1"), Shift_JIS)
                                   End Sub))

        Assert.Equal("画面定義ファイルが読み込めません。終了します。",
                     fncStartFault(Sub(strDir) File.WriteAllText(Path.Combine(strDir, "INI", "MT2163_日別店舗月間会計表.xml"), "<XmlData>", Shift_JIS)))
    End Sub

End Class
