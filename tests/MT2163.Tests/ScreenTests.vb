Imports System.IO
Imports System.Text.RegularExpressions

''' <summary>The print-range screen as the program sets it up, its keys, checks and pickers.</summary>
Public Class ScreenTests

    ''' <summary>Sets comma field intField of row Xml(strElem) in the screen definition file.</summary>
    Private Sub subDef(ByVal strElem As String, ByVal intField As Integer, ByVal strValue As String)
        ' Reads the whole definition file and replaces one comma-separated field inside the first
        ' <Xml…>…</Xml…> element. intField is zero-based, so subDef("年月日", 2, "0001") sets the
        ' third field. The element must exist on one line with more than intField fields. With no
        ' match the group is "", Split yields one empty field, and any intField above 0 throws
        ' IndexOutOfRangeException.
        Dim strXml As String = File.ReadAllText(str画面定義File, Shift_JIS)
        Dim m As Match = Regex.Match(strXml, "<Xml" & strElem & ">(.*?)</Xml" & strElem & ">")
        Dim strData() As String = m.Groups(1).Value.Split(","c)
        strData(intField) = strValue
        ' Replace swaps every occurrence of the matched element text, not only the first one. The
        ' file is written back in Shift_JIS, the same encoding it was read in.
        File.WriteAllText(str画面定義File, strXml.Replace(m.Value, "<Xml" & strElem & ">" & String.Join(",", strData) & "</Xml" & strElem & ">"), Shift_JIS)
    End Sub

    ''' <summary>
    ''' Joins with "|" the Text of every child that is both visible and enabled, in Controls order.
    ''' The tests use it for the header (CntHP) and the key bar (CntFP). An empty-text child still
    ''' adds its "|".
    ''' </summary>
    Private Function fncTexts(ByVal ctl As Control) As String
        Return String.Join("|", ctl.Controls.Cast(Of Control).Where(Function(c) c.Visible And c.Enabled).Select(Function(c) c.Text))
    End Function

    ''' <summary>
    ''' The guidance line is taken as the first Label on the key bar. Every message assertion in
    ''' these tests reads it through this function.
    ''' </summary>
    Private Function fncMsg(ByVal frm As Frmプリント範囲.mFrmプリント範囲) As String
        Return frm.CntFP.Controls.OfType(Of Label).First.Text
    End Function

    ''' <summary>Types strText into the box and leaves it for txtNext, as the user does.</summary>
    Private Sub subType(ByVal frm As Frmプリント範囲.mFrmプリント範囲, ByVal txt As TextBox, ByVal strText As String, ByVal txtNext As TextBox)
        ' Focus moves to txt before the text changes, then to txtNext. The screen therefore sees
        ' an edit of txt followed by leaving it, and the checks on mblnERR_On and BackColor that
        ' follow rely on that check having run.
        frm.ActiveControl = txt
        txt.Text = strText
        frm.ActiveControl = txtNext
    End Sub

    ''' <summary>
    ''' Items are checked by zero-based index in the dialog's first CheckedListBox, and its first
    ''' Button is clicked. subPick(dlg, 0, 2) checks the first and third rows.
    ''' </summary>
    Private Sub subPick(ByVal frm As Form, ParamArray intItem() As Integer)
        For Each inti As Integer In intItem
            frm.Controls.OfType(Of CheckedListBox).First.SetItemChecked(inti, True)
        Next
        frm.Controls.OfType(Of Button).First.PerformClick()
    End Sub

    <Fact>
    Public Sub Screen_OpensWithHeaderKeysFieldsAndPrintStores_SingleStoreHoldsItsStore()
        ' subIniWrite also deletes the definition file, so this start builds it afresh.
        subDbReset()
        subIniWrite()
        subRunProgram(Sub(frm)
                          Assert.Equal("MT2163日別店舗月間会計表", frm.Text)
                          ' Trailing separators from empty-text header controls are trimmed, so
                          ' the text ends at the operator code.
                          Assert.Equal("日別店舗月間会計表|本部|" & gstrVER & "|店舗番号:|1|端末番号:|1|担当者:|00001", fncTexts(frm.CntHP).TrimEnd("|"c))
                          ' Key captions may span two lines; CRLF becomes a space so "F1 終了" can
                          ' be found.
                          Dim strKeys As String = fncTexts(frm.CntFP).Replace(vbCrLf, " ")
                          For Each strKey As String In {"F1 終了", "F3 中止", "F5 表示", "F6 即印字", "F7 ＰＤＦ", "F8 ＣＳＶ", "Shift+F1 担当者", "Shift+F5 設定"}
                              Assert.Contains(strKey, strKeys)
                          Next
                          ' The defaults are the full store range 0 to 99999 and the current month
                          ' as yyyy/MM.
                          Assert.Equal({"0", "99999", Format(Today, "yyyy/MM")}, {frm.txt店舗From.Text, frm.txt店舗To.Text, frm.txt年月From.Text})
                          Assert.True(frm.txt店舗To.Visible And frm.lbl年月.Visible And Not frm.txt年月To.Visible)
                          Assert.Equal("プリント店舗", frm.chk1_1.Parent.Text)
                          Assert.True(frm.chk1_1.Checked And frm.chk1_2.Checked And frm.chk1_1.Text = "個別店舗" And frm.chk1_2.Text = "店舗合計")
                      End Sub)

        ' The processing store is changed from 99999 to 3. Per the assertions below, a single
        ' store fixes From and To to 3, disables From and leaves only 個別店舗 checked.
        File.WriteAllText(strIniFile, File.ReadAllText(strIniFile, Shift_JIS).Replace("<Xml処理店舗>99999<", "<Xml処理店舗>3<"), Shift_JIS)
        ' \s* allows a self-closing printer element with or without a space. After the change the
        ' header ends with the printer name.
        File.WriteAllText(str画面定義File, Regex.Replace(File.ReadAllText(str画面定義File, Shift_JIS), "<Xmlプリンター\s*/>", "<Xmlプリンター>PRN1</Xmlプリンター>"), Shift_JIS)
        subRunProgram(Sub(frm)
                          Assert.EndsWith("|PRN1", fncTexts(frm.CntHP))
                          Assert.Equal({"3", "3"}, {frm.txt店舗From.Text, frm.txt店舗To.Text})
                          Assert.False(frm.txt店舗From.Enabled)
                          Assert.True(frm.chk1_1.Checked And Not frm.chk1_2.Checked)
                      End Sub)
    End Sub

    <Fact>
    Public Sub FieldErrors_MarkShowGuidance_OutputKeyAnswersMsg17_OnTheKeyBar()
        subDbReset()
        subIniWrite()
        subRunProgram(Sub(frm)
                          ' 100000 is one above the upper bound 99999, so leaving the box raises
                          ' the error and shows the range guidance.
                          subType(frm, frm.txt店舗From, "100000", frm.txt店舗To)
                          Assert.True(frm.mblnERR_On)
                          Assert.Equal(Color.Pink, frm.txt店舗From.BackColor)
                          Assert.Equal("店舗を設定してください。　０－９９９９９", fncMsg(frm))

                          frm.ActiveControl = frm.txt店舗From
                          ' F5 is asked for while an error is marked. The screen answers with
                          ' message 17 instead of output, and the progress bar stays at 0 of 20.
                          frm.subFkey_Out(5)
                          Assert.Equal("入力エラーがあります。訂正してください。", fncMsg(frm))
                          Dim pbr As ProgressBar = frm.CntFP.Controls.OfType(Of ProgressBar).First
                          Assert.Equal({20, 0}, {pbr.Maximum, pbr.Value})
                      End Sub)
    End Sub

    <Fact>
    Public Sub FieldRules_Bounds_Order_RealMonthAndDate_ChkCancel_BaseDateFollowsMonth()
        subDbReset()
        subIniWrite()
        ' This first run only lets the start write the definition file, so subDef has an element
        ' to edit before the second start reads it.
        subRunProgram(Sub(frm) frm.Close())
        subDef("年月日", 2, "0001")
        subRunProgram(Sub(frm)
                          ' Types into a box, leaves it for txtNext, and returns the screen's
                          ' error flag.
                          Dim fncErr = Function(txt As TextBox, strText As String, txtNext As TextBox) As Boolean
                                           subType(frm, txt, strText, txtNext)
                                           Return frm.mblnERR_On
                                       End Function
                          ' bounds 0..99999
                          Assert.True(fncErr(frm.txt店舗From, "-1", frm.txt店舗To))
                          ' Text that is not a number fails like a value out of range.
                          Assert.True(fncErr(frm.txt店舗From, "x", frm.txt店舗To))
                          Assert.False(fncErr(frm.txt店舗From, "99999", frm.txt店舗To))
                          ' order: the box left is marked, mending the other clears both
                          Assert.True(fncErr(frm.txt店舗To, "5", frm.txt年月From))
                          Assert.Equal(Color.Pink, frm.txt店舗To.BackColor)
                          ' Lowering From to 5 restores order, which clears both the mark on To
                          ' and the message.
                          Assert.False(fncErr(frm.txt店舗From, "5", frm.txt店舗To))
                          Assert.Equal(SystemColors.Window, frm.txt店舗To.BackColor)
                          Assert.Equal("", fncMsg(frm))
                          ' real month, typed with or without "/"; the hidden base date is its first day
                          Assert.True(fncErr(frm.txt年月From, "2026/13", frm.txt店舗From))
                          Assert.Equal("年月を設定してください。", fncMsg(frm))
                          ' The month is accepted without "/" and shown as yyyy/MM. The hidden
                          ' txt日付From gets the month's first day, 2026/02/01.
                          Assert.False(fncErr(frm.txt年月From, "202602", frm.txt店舗From))
                          Assert.Equal({"2026/02", "2026/02/01"}, {frm.txt年月From.Text, frm.txt日付From.Text})
                          ' dates: From <= To
                          Assert.False(fncErr(frm.txt年月日From, "2026/02/15", frm.txt年月日To))
                          ' To (2026/02/14) is before From (2026/02/15), so it is an error. Equal
                          ' dates pass on the next line.
                          Assert.True(fncErr(frm.txt年月日To, "2026/02/14", frm.txt店舗From))
                          Assert.False(fncErr(frm.txt年月日To, "2026/02/15", frm.txt店舗From))
                          ' mblnChk_Cancel skips one check
                          frm.mblnChk_Cancel = True
                          Assert.False(fncErr(frm.txt店舗From, "-1", frm.txt店舗To))
                          Assert.True(fncErr(frm.txt店舗From, "-1", frm.txt店舗To))
                      End Sub)
    End Sub

    <Fact>
    Public Sub F3_PutsFieldsBackAndRaisesDispNewGo()
        subDbReset()
        subIniWrite()
        subRunProgram(Sub(frm)
                          ' An out-of-range To and another month are entered so F3 has something
                          ' to undo.
                          subType(frm, frm.txt店舗To, "200000", frm.txt店舗From)
                          subType(frm, frm.txt年月From, "2020/01", frm.txt店舗From)
                          ' Emptying 年月日From shows that F3 refills it through the host's handler.
                          frm.txt年月日From.Text = ""
                          frm.subFkey_Out(3)
                          Assert.Equal({"0", "99999", Format(Today, "yyyy/MM"), Format(Today, "yyyy/MM/01")},
                                       {frm.txt店舗From.Text, frm.txt店舗To.Text, frm.txt年月From.Text, frm.txt日付From.Text})
                          Assert.False(frm.mblnERR_On)
                          Assert.Equal(SystemColors.Window, frm.txt店舗To.BackColor)
                          ' the host's _Disp_New_Go put the month range back
                          Assert.Equal(Format(Today, "yyyy/MM/01"), frm.txt年月日From.Text)
                      End Sub)
    End Sub

    <Fact>
    Public Sub ShiftF1_ChangesTheOperatorFromTheMaster_F1SavesIt()
        subDbReset()
        ' Operator 2 exists only for company 1, which the settings use. Code 9 below has no row.
        subSql("INSERT INTO M_TANTO (KAISYA, TANTO, TANTO_NM) VALUES (1, 2, '山田')")
        subIniWrite()
        subRunProgram(Sub(frm)
                          ' Arms a timer that fills the "担当者入力" dialog with strCd and clicks its
                          ' second control. The timer exists before key 13 (Shift+F1) opens the
                          ' dialog, and Using stops it afterwards.
                          Dim subCode = Sub(strCd As String)
                                            Using fncOnDialog(Of Form)("担当者入力", Sub(dlg)
                                                                                    dlg.Controls(0).Text = strCd
                                                                                    CType(dlg.Controls(1), Button).PerformClick()
                                                                                End Sub)
                                                frm.subFkey_Out(13)
                                            End Using
                                        End Sub
                          subCode("2")
                          ' The header field shows the code padded to five digits, and the name
                          ' appears on the guidance line.
                          Assert.Equal({"00002", "担当者：山田"}, {frm.CntHP.mcntHP_NAME(8), fncMsg(frm)})
                          Assert.Equal(2, frm.glngIni担当者)
                          ' An unknown code only shows a message; the operator and header keep 2.
                          subCode("9")
                          Assert.Contains("登録されていません", fncMsg(frm))
                          Assert.Equal(2, frm.glngIni担当者)
                          Assert.Equal("00002", frm.CntHP.mcntHP_NAME(8))
                          ' F1 ends the program, and the end writes the operator to the settings
                          ' file checked below.
                          frm.subFkey_Out(1)
                      End Sub)
        Assert.Contains("<Xml担当者>00002</Xml担当者>", File.ReadAllText(strIniFile, Shift_JIS))
    End Sub

    <Fact>
    Public Sub Definition_Flag10_OpensStorePickerAtStart_SeasonPickerOnceOnItsField()
        subDbReset()
        ' Store 4 belongs to company 2, so the picker lists only the three stores of company 1.
        subSql("INSERT INTO M_TENPO (KAISYA, TENPO, TENPO_NM) VALUES (1, 1, '本店'), (1, 2, '駅前店'), (1, 3, '南店'), (2, 4, '他社店')")
        subSql("INSERT INTO M_KISETU (KAISYA, KISETU, KISETU_NM) VALUES (1, 1, '春'), (1, 2, '夏')")
        subIniWrite()
        subRunProgram(Sub(frm) frm.Close())
        ' "0010" in field 2 of both definition rows makes the store picker open at start and the
        ' season picker open on its field.
        subDef("店舗", 2, "0010")
        subDef("季節", 2, "0010")

        ' This timer must be armed before the start because the picker opens during it. It picks
        ' rows 0 and 2, giving stores 1 and 3, and is disposed only after the run.
        Dim tmr店舗 As Timer = fncOnDialog(Of Form)("店舗選択", Sub(dlg) subPick(dlg, 0, 2))
        subRunProgram(Sub(frm)
                          With frm.gFrm店舗選択
                              Assert.Equal(3, .mintTenpo_Max)
                              Assert.Equal({1, 2, 3}, .mudtTENPO_SET.Select(Function(u) u.intCd))
                              Assert.Equal({True, False, True}, .mudtTENPO_SET.Select(Function(u) u.blnTSEL))
                          End With

                          Dim intOpen As Integer = 0
                          Using fncOnDialog(Of Form)("シーズン選択", Sub(dlg)
                                                                      intOpen += 1
                                                                      subPick(dlg, 1)
                                                                  End Sub)
                              ' Entering the season box twice opens its picker only once, as the
                              ' intOpen count shows.
                              For inti As Integer = 1 To 2
                                  frm.ActiveControl = frm.txt季節From
                                  frm.ActiveControl = frm.txt店舗From
                              Next
                          End Using
                          Assert.Equal(1, intOpen)
                          ' Row 1 picked gives the second season, 夏.
                          Assert.Equal({False, True}, frm.gFrm季節選択.mudtTENPO_SET.Select(Function(u) u.blnTSEL))
                      End Sub)
        tmr店舗.Dispose()
    End Sub

    <Fact>
    Public Sub Definition_RadioGroup2_FirstCommandLineValuePicksItsOption()
        subDbReset()
        subIniWrite()
        subRunProgram(Sub(frm) frm.Close())
        ' Field 1 of the ラジオ2 row set to "1" makes the first command-line value choose the option.
        subDef("ラジオ2", 1, "1")
        ' In process the test host's command line is not a number: option 6.
        subRunProgram(Sub(frm) Assert.Equal(6, gintRbn2_Type))

        ' The program itself, started with "3": the host's Rbn2Chg handler gets option 3.
        Dim strDir As String = Path.Combine(Path.GetTempPath(), "mt2163-screen-" & Guid.NewGuid.ToString("N"))
        ' The program runs as its own process from a temp folder holding copies of the built
        ' assemblies and both INI files.
        Directory.CreateDirectory(Path.Combine(strDir, "INI"))
        For Each strFile As String In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory)
            If strFile.EndsWith(".dll") Or strFile.EndsWith(".exe") Then File.Copy(strFile, Path.Combine(strDir, Path.GetFileName(strFile)))
        Next
        For Each strFile As String In {strIniFile, str画面定義File}
            File.Copy(strFile, Path.Combine(strDir, "INI", Path.GetFileName(strFile)))
        Next
        ' mono's trace prints an ENTER line, with arguments, for each method of the host form
        ' type. "3" is the command-line value under test.
        Dim psi As New ProcessStartInfo("mono", "--trace=T:MT2163.mFrmMT2163 MT2163.exe 3") With {
            .WorkingDirectory = strDir, .UseShellExecute = False, .RedirectStandardOutput = True, .StandardOutputEncoding = Text.Encoding.UTF8}
        ' After 60 seconds the timer kills the process so a hung run cannot block the test. Kill
        ' on an exited process is ignored.
        Using proc As Process = Process.Start(psi), tmrKill As New Threading.Timer(Sub()
                                                                                   Try : proc.Kill() : Catch : End Try
                                                                               End Sub, Nothing, 60000, Threading.Timeout.Infinite)
            Dim strLine As String = proc.StandardOutput.ReadLine()
            ' Reading stops at the Rbn2Chg entry or at the end of the output (Nothing).
            Do Until strLine Is Nothing OrElse strLine.Contains("ENTER: MT2163.mFrmMT2163:gFrmプリント範囲_Rbn2Chg")
                strLine = proc.StandardOutput.ReadLine()
            Loop
            proc.Kill()
            Directory.Delete(strDir, True)
            ' The traced argument list ends with the option passed, 3.
            Assert.EndsWith(", 3)", strLine)
        End Using
    End Sub

End Class
