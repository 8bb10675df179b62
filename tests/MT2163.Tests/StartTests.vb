Imports System.IO

''' <summary>Start, start faults and end of the program.</summary>
Public Class StartTests

    <Fact>
    Public Sub Start_ReadsSettingsAndSystemMaster_CreatesThenReadsDefinition_EndWritesSettingsBack()
        ' Closing day 20 goes into M_SYSTM together with operator 00001 in the settings.
        subDbReset(20)
        subIniWrite("担当者", "00001")

        Dim strTitle As String = ""
        subRunProgram(Sub(frm)
                          strTitle = frm.Text
                          Assert.Equal(ConnectionState.Open, gobjCommDB.mcnnMate.State)
                          Assert.Equal(1, gintIni会社)
                          ' gint締日 comes from SIME, and gint期首 from HAJIME, which subDbReset sets
                          ' to 4.
                          Assert.Equal(20, gint締日)
                          Assert.Equal(4, gint期首)
                          ' Both values are changed inside the run so the end has something new to
                          ' write back.
                          gstrIniCSV_WRITE_PATHLast = "/tmp/last"
                          frm.glngIni担当者 = 7
                          frm.subFkey_Out(1)
                      End Sub)
        Assert.Equal("MT2163日別店舗月間会計表", strTitle)
        ' subIniWrite deleted the definition file, so its presence shows that the start created
        ' it.
        Assert.True(File.Exists(str画面定義File))

        ' F1 ended the program, and the end wrote the operator and the last CSV folder back to the settings file.
        Dim strIni As String = File.ReadAllText(strIniFile, Shift_JIS)
        Assert.Contains("<Xml担当者>00007</Xml担当者>", strIni)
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
        ' Each fault runs in a separate temp folder so a broken copy never touches the shared
        ' settings.
        Dim strDir As String = Path.Combine(Path.GetTempPath(), "mt2163-fault-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Path.Combine(strDir, "INI"))
        For Each strFile As String In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory, "*.*")
            If strFile.EndsWith(".dll") Or strFile.EndsWith(".exe") Then File.Copy(strFile, Path.Combine(strDir, Path.GetFileName(strFile)))
        Next
        ' The settings are copied under the name the program looks for in its INI folder.
        File.Copy(strIniFile, Path.Combine(strDir, "INI", "MT2163_端末設定.xml"))
        subPrepare(strDir)

        ' mono traces each MsgBox call, printing its string arguments on standard output.
        Dim psi As New ProcessStartInfo("mono", "--trace=M:Microsoft.VisualBasic.Interaction:MsgBox MT2163.exe")
        psi.WorkingDirectory = strDir
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        psi.StandardOutputEncoding = Text.Encoding.UTF8
        Using proc As Process = Process.Start(psi)
            Dim strLine As String = proc.StandardOutput.ReadLine()
            ' Reading stops at the first MsgBox line or at the end of the output.
            Do While strLine IsNot Nothing AndAlso Not strLine.Contains("Interaction:MsgBox")
                strLine = proc.StandardOutput.ReadLine()
            Loop
            proc.Kill()
            Directory.Delete(strDir, True)
            ' A run that shows no message returns "".
            If strLine Is Nothing Then Return ""
            ' The capture holds the text after the second colon of the first [STRING:…:…] group,
            ' up to "]".
            Return Text.RegularExpressions.Regex.Match(strLine, "\[STRING:[^:]*:([^\]]*)\]").Groups(1).Value
        End Using
    End Function

    <Fact>
    Public Sub StartFaults_ShowTheirMessage()
        subDbReset()
        subIniWrite()

        ' A missing settings file is the first fault.
        Assert.Equal("プログラム開始できませんでした。強制終了いたします。",
                     fncStartFault(Sub(strDir) File.Delete(Path.Combine(strDir, "INI", "MT2163_端末設定.xml"))))

        Assert.Equal("データベースに接続できませんでした。強制終了いたします。",
                     fncStartFault(Sub(strDir)
                                       Dim strFile As String = Path.Combine(strDir, "INI", "MT2163_端末設定.xml")
                                       ' Pointing the connection string at port 1 makes the
                                       ' database connection fail.
                                       File.WriteAllText(strFile, Text.RegularExpressions.Regex.Replace(File.ReadAllText(strFile, Shift_JIS), "Port=\d+", "Port=1"), Shift_JIS)
                                   End Sub))

        Assert.Equal("画面定義ファイルが読み込めません。終了します。",
                     fncStartFault(Sub(strDir) File.WriteAllText(Path.Combine(strDir, "INI", "MT2163_日別店舗月間会計表.xml"), "<XmlData>", Shift_JIS)))

        ' After that message the start ends without running on into the objects that the close cleared.
        File.WriteAllText(str画面定義File, "<XmlData>", Shift_JIS)
        Dim exLoad As Exception = Nothing
        Dim subErr As New Threading.ThreadExceptionEventHandler(Sub(sender, e) exLoad = e.Exception)
        AddHandler Application.ThreadException, subErr
        ' The timer closes the message box titled "MT2163". Reaching the screen fails the test.
        Using tmrMsg As Timer = fncOnDialog(Of Form)("MT2163", Sub(frm) frm.Close())
            subRunProgram(Sub(frm) Assert.Fail("the screen opened"))
        End Using
        RemoveHandler Application.ThreadException, subErr
        ' No exception reached the UI thread after the message.
        Assert.Null(exLoad)
    End Sub

    <Fact>
    Public Sub 締日_AccountingMonthOfADate()
        Dim obj日付 As New cls日付管理
        ' Sets the closing day and date, then reads the yyyymmdd range of the accounting month
        ' holding that date.
        Dim fnc月 = Function(int締日 As Integer, intDate As Integer) As String
                       obj日付.mint締日 = int締日
                       obj日付.mintStartDate = intDate
                       obj日付.Fnc年月範囲取得()
                       Return obj日付.mintStart月日付 & "-" & obj日付.mintEnd月日付
                   End Function
        ' Closing day 0 gives the calendar month.
        Assert.Equal("20261101-20261130", fnc月(0, 20261115))
        ' With closing day 20, November 20 closes its month, which started October 21.
        Assert.Equal("20261021-20261120", fnc月(20, 20261120))
        Assert.Equal("20261121-20261220", fnc月(20, 20261121))
        ' Closing day 31 follows calendar months, so February ends on the 28th.
        Assert.Equal("20260201-20260228", fnc月(31, 20260210))
        ' February 5 with closing day 20 falls in January 21 to February 20.
        Assert.Equal("20260121-20260220", fnc月(20, 20260205))
        ' Closing day 30: February ends on its last day, and January 31 belongs to February.
        Assert.Equal("20261231-20270130", fnc月(30, 20270101))
        Assert.Equal("20270131-20270228", fnc月(30, 20270131))
        Assert.Equal("20270131-20270228", fnc月(30, 20270201))
        ' The month after February starts on March 1 and closes on the 30th.
        Assert.Equal("20270301-20270330", fnc月(30, 20270301))
    End Sub

    <Fact>
    Public Sub Masters_StoresMessagesNamesWeather()
        subDbReset()
        subSql("INSERT INTO M_TENPO (KAISYA, TENPO, TENPO_NM) VALUES (1, 1, '渋谷店'), (1, 2, '新宿店'), (1, 3, '池袋店'), (2, 1, '他社店')")
        subSql("INSERT INTO T_TENKI (KAISYA, TENPO, HIZUKE, TENKI) VALUES (1, 2, 20261103, '晴れ')")
        ' The globals are reset and opened by hand, because these master calls run without a
        ' program start.
        subGlobalReset()
        gintIni会社 = 1
        gobjCommDB.mcnnMate = New NpgsqlConnection(strConn)
        gobjCommDB.mcnnMate.Open()
        Try
            Dim fnc店舗 = Function(blnItem As Boolean, blnAll As Boolean) As String
                             Dim dtb As New DataTable
                             gobjTenpo.mcnnMate = gobjCommDB.mcnnMate
                             gobjTenpo.mintKAISYA = 1
                             ' Store bounds 2 to 99999 for company 1.
                             gobjTenpo.FncTENPO_DataTable_Get(dtb, blnItem, blnAll, 2, 99999)
                             Return String.Join(",", dtb.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("TENPO"))))
                         End Function
            ' blnItem gives the stores in range, and blnAll appends a 99999 row, as the four cases
            ' show.
            Assert.Equal("2,3,99999", fnc店舗(True, True))
            Assert.Equal("2,3", fnc店舗(True, False))
            Assert.Equal("99999", fnc店舗(False, True))
            Assert.Equal("", fnc店舗(False, False))

            ' A known message number returns True and fills mstrMsg_1.
            Assert.True(gobjCommDB.FncGET_MSG(MSG_I_17, MSG_I_17))
            Assert.Equal("入力エラーがあります。訂正してください。", gobjCommDB.mstrMsg_1)
            ' An unknown number returns False and empties mstrMsg_1.
            Assert.False(gobjCommDB.FncGET_MSG(99, 99))
            Assert.Equal("", gobjCommDB.mstrMsg_1)

            Assert.Equal("新宿店", FncTenpo_Nm_Get(2))
            ' Store 4 belongs to company 2, so its name comes back empty.
            Assert.Equal("", FncTenpo_Nm_Get(4))
            Assert.Equal("晴れ", FncTenki_Get(2, 20261103))
            ' A date with no weather row gives "".
            Assert.Equal("", FncTenki_Get(2, 20261104))
        Finally
            ' Finally closes the connection even when an assertion fails.
            gobjCommDB.mcnnMate.Close()
        End Try
    End Sub

End Class
