''' <summary>Display (F5), print (F6), PDF (F7), the printer setting (Shift+F5) and the report's rules.</summary>
Public Class ReportTests

    ''' <summary>Stores 1 and 2 with tender names 1 to 3 only, their sales of January 2026 and a day's weather.</summary>
    Private Sub subMasters()
        subDbReset()
        subSql("INSERT INTO M_TENPO (KAISYA, TENPO, TENPO_NM) VALUES (1, 1, '本店'), (1, 2, '駅前店')")
        subSql("INSERT INTO M_SNAME (KAISYA, SMAIN, SSUB, SNAME) VALUES (1, 7, 1, '現金'), (1, 7, 2, 'クレジット'), (1, 7, 3, '商品券')")
        subSql("INSERT INTO T_POSTOTAL (KAISYA, TENPO, HIZUKE, REGI, SYUBETU, KSUU, URKEI) VALUES (1, 1, 20260101, 1, 1, 10, 1000), (1, 1, 20260131, 1, 1, 300, 5000), (1, 2, 20260102, 1, 1, 620, 2000)")
        subSql("INSERT INTO T_TENKI (KAISYA, TENPO, HIZUKE, TENKI) VALUES (1, 1, 20260101, '晴')")
    End Sub

    ''' <summary>Puts 2026/01 and stores 1 to 2 in the screen's fields, as the operator does, and presses the key.</summary>
    Private Sub subKey(ByVal frm As Frmプリント範囲.mFrmプリント範囲, ByVal intKey As Integer)
        frm.txt年月From.Text = "2026/01"
        frm.txt日付From.Text = "2026/01/01"
        frm.txt店舗From.Text = "1"
        frm.txt店舗To.Text = "2"
        frm.subFkey_Out(intKey)
    End Sub

    ''' <summary>gdtbMain as the data passes leave it: stores 1, 2 and 99999, intDays days from 2026/01/01.</summary>
    Private Sub subMain(ByVal frm As Frmプリント範囲.mFrmプリント範囲, Optional ByVal intDays As Integer = 31)
        frm.txt年月From.Text = "2026/01"
        frm.txt店舗From.Text = "1"
        frm.txt店舗To.Text = "2"
        gdtbMain.Clear()
        For Each intTenpo As Integer In {1, 2, 99999}
            For inti As Integer = 0 To intDays - 1
                Dim datDay As Date = New Date(2026, 1, 1).AddDays(inti)
                Dim objRow As DataRow = gdtbMain.NewRow
                objRow("TENPO") = intTenpo
                objRow("DATE") = CInt(datDay.ToString("yyyyMMdd"))
                objRow("YOUBI") = "(" & datDay.ToString("dddd").Substring(0, 1) & ")"
                objRow("TENKI") = "晴"
                objRow("KYAKU") = If(intTenpo = 99999, 30, intTenpo * 10)
                objRow("URI") = 1000
                objRow("TEN01") = 700
                objRow("TEN04") = 55555
                objRow("PIN") = 3
                gdtbMain.Rows.Add(objRow)
            Next
        Next
    End Sub

    Private Function fncTexts(ByVal objPage As DataDynamics.ActiveReports.Page) As List(Of String)
        Return objPage.Items.Where(Function(x) x.Kind = 0).Select(Function(x) x.Text.Trim).ToList()
    End Function

    ''' <summary>The page-number texts of a page: txtPage (if shown) then txtTotalPage.</summary>
    Private Function fncPageNo(ByVal objPage As DataDynamics.ActiveReports.Page) As String
        Return String.Join("/", objPage.Items.Where(Function(x) x.PageNumber).Select(Function(x) x.Text))
    End Function

    <Fact>
    Public Sub F5_Display_ViewerShowsAGroupPerStoreAndTheStoreTotal()
        subMasters()
        subIniWrite()
        Dim objDoc As DataDynamics.ActiveReports.Document = Nothing
        subRunProgram(Sub(frm)
                          Using fncOnDialog("", Sub(frmRpt As mFrmRptPrint)
                                                    objDoc = frmRpt.mobjRpt.Document
                                                    frmRpt.Close()
                                                End Sub)
                              subKey(frm, 5)
                          End Using
                      End Sub)
        Assert.Equal(3, objDoc.Pages.Count)
        Dim lstText As List(Of String) = fncTexts(objDoc.Pages(0))
        Assert.Contains("日別店舗月間会計表(2026/01)", lstText)
        Assert.Contains("MT2163", lstText)
        Assert.Contains(gstrVER, lstText)
        Assert.Contains("本店", lstText)
        Assert.Contains("01/01", lstText)
        Assert.Contains("(木)", lstText)
        Assert.Contains("晴", lstText)
        Assert.Contains("税込売上", lstText)
        Assert.Contains("現金", lstText)
        Assert.Contains("310", lstText)
        Assert.StartsWith("印字日時 : ", lstText(1))
        Assert.Equal("1/1", fncPageNo(objDoc.Pages(0)))
        ' Alternate rows are shaded.
        Assert.Equal(15, objDoc.Pages(0).Items.Where(Function(x) x.Kind = 1).Count)
        lstText = fncTexts(objDoc.Pages(2))
        Assert.Contains("店舗合計", lstText)
        Assert.DoesNotContain("99999", lstText)
        Assert.Contains("930", lstText)
    End Sub

    ''' <summary>What the CUPS queue MT2163PRN (made by tests/run-tests.sh) writes.</summary>
    Private ReadOnly strPrintFile As String = "/tmp/mt2163-print/MT2163PRN.out"

    <Fact>
    Public Sub ShiftF5_SavesThePrinter_F6_PrintsToIt()
        subMasters()
        subIniWrite()
        If IO.File.Exists(strPrintFile) Then IO.File.Delete(strPrintFile)
        Dim strMsg As String = ""
        subRunProgram(Sub(frm)
                          Using fncOnDialog("", Sub(frm設定 As FrmMT2163_設定)
                                                    frm設定.lstPrinter.SelectedItem = "MT2163PRN"
                                                    If frm設定.lstPrinter.SelectedItem Is Nothing Then frm設定.btnCancel.PerformClick() Else frm設定.btnOK.PerformClick()
                                                End Sub)
                              frm.subFkey_Out(17)
                          End Using
                          Assert.Equal("MT2163PRN", gstrPrinterNm)
                          subKey(frm, 6)
                          strMsg = frm.CntFP.mcntFPstrMsg
                      End Sub)
        Assert.Equal("印字が終了しました。", strMsg)
        Dim strDef As String = IO.File.ReadAllText(str画面定義File, Shift_JIS)
        Assert.Contains("<Xmlプリンター>MT2163PRN</Xmlプリンター>", strDef)
        Assert.Contains("<Xml帳票ヘッダーB>Dummy,日付,", strDef)

        ' CUPS writes the job once it has passed its filters: a page for each store and the total.
        Dim strOut As String = ""
        Dim dtbEnd As Date = Now.AddSeconds(60)
        Do Until strOut.Contains("%%EOF") Or Now > dtbEnd
            Threading.Thread.Sleep(500)
            If IO.File.Exists(strPrintFile) Then strOut = IO.File.ReadAllText(strPrintFile)
        Loop
        Assert.Equal(3, Text.RegularExpressions.Regex.Matches(strOut, "^%%Page:", Text.RegularExpressions.RegexOptions.Multiline).Count)
    End Sub

    <Fact>
    Public Sub F7_Pdf_SaveDialogInThePdfFolder_PdfHoldsEveryPage_CancelWritesNothing()
        subMasters()
        Dim strDir As String = IO.Path.Combine(IO.Path.GetTempPath(), "mt2163-report-pdf")
        If IO.Directory.Exists(strDir) Then IO.Directory.Delete(strDir, True)
        IO.Directory.CreateDirectory(strDir)
        subIniWrite("PDF_PATH", strDir)
        Dim strMsg As String = ""
        subRunProgram(Sub(frm)
                          subSaveDialogAnswer("")
                          subKey(frm, 7)
                          Assert.Equal("日別店舗月間会計表_MT2163.PDF", gstrSaveDialogProposed)
                          IO.File.Move(IO.Path.Combine(strDir, gstrSaveDialogProposed), IO.Path.Combine(strDir, "1.PDF"))
                          subSaveDialogAnswer(Nothing)
                          frm.subFkey_Out(7)
                          strMsg = frm.CntFP.mcntFPstrMsg
                      End Sub)
        Assert.Equal("ファイルは書き出しませんでした。", strMsg)
        Assert.Equal({IO.Path.Combine(strDir, "1.PDF")}, IO.Directory.GetFiles(strDir))
        Using objPdf As PdfSharp.Pdf.PdfDocument = PdfSharp.Pdf.IO.PdfReader.Open(IO.Path.Combine(strDir, "1.PDF"), PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import)
            Assert.Equal(3, objPdf.PageCount)
        End Using
        IO.Directory.Delete(strDir, True)
    End Sub

    <Fact>
    Public Sub Groups_Sums_HiddenTenders_Conditions_PageNumbers()
        subMasters()
        subIniWrite()
        subRunProgram(Sub(frm)
                          ' 40 days: each store takes two pages.
                          subMain(frm, 40)
                          Dim objRpt As New RptMT2163_Out
                          objRpt.Run()
                          Dim objDoc As DataDynamics.ActiveReports.Document = objRpt.Document
                          Assert.Equal(6, objDoc.Pages.Count)
                          Assert.Equal({"1/2", "2/2", "1/2", "2/2", "1/2", "2/2"}, objDoc.Pages.Select(Function(p) fncPageNo(p)).ToArray())
                          Dim lstText As List(Of String) = fncTexts(objDoc.Pages(1))
                          ' Footer sums on the group's last page, the page header and the captions repeated.
                          Assert.Contains("400", lstText)
                          Assert.Contains("40,000", lstText)
                          Assert.Contains("28,000", lstText)
                          Assert.Contains("120", lstText)
                          Assert.Contains("加算Ｐ:", lstText)
                          Assert.Contains("現金", lstText)
                          ' Tenders 4 and 5 have no name: blank caption, column hidden.
                          Assert.DoesNotContain("55,555", lstText)
                          Assert.DoesNotContain("2,222,200", lstText)
                          ' Store range with its end (TOFLAG 1).
                          Assert.Contains("店舗コード:", lstText)
                          Assert.Contains("～", lstText)
                          Assert.Contains("基準年月:", lstText)

                          ' TotalPage 1: one number over the whole report; store range without its
                          ' end; free selection (11) prints 自由選択.
                          gintIniTotalPage = 1
                          frm.gudt項目Data(1).mintToTxtFlag = 0
                          objRpt = New RptMT2163_Out
                          objRpt.Run()
                          Assert.Equal({"1", "2", "3", "4", "5", "6"}, objRpt.Document.Pages.Select(Function(p) fncPageNo(p)).ToArray())
                          Assert.DoesNotContain("～", fncTexts(objRpt.Document.Pages(0)))
                          frm.gudt項目Data(1).mintFlag = 11
                          objRpt = New RptMT2163_Out
                          objRpt.Run()
                          Assert.Contains("自由選択", fncTexts(objRpt.Document.Pages(0)))
                      End Sub)
    End Sub

End Class
