''' <summary>
''' 帳票出力：gdtbMain から RptMT2163_Out を作成し、gintPrintType 1 は画面表示、2 は即印字
''' （画面定義のプリンター、無ければ端末設定のプリンター、無ければ既定のプリンター）、3 は
''' gobjCommDB.mstrCSV_Write_File_Name へＰＤＦ書出し。2 と 3 は出力後に閉じる。
''' </summary>
Public Class mFrmRptPrint
    Inherits Form

#Region "定数・変数定義"
    Public mobjRpt As RptMT2163_Out
    Public Viewer1 As New DataDynamics.ActiveReports.Viewer
#End Region

#Region "起動時処理 ＦｏｒｍＬｏａｄ"
    Private Sub mFrmRptPrint_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim strPrinter As String

        ' The report reads gdtbMain when it is created, so it is made here and not in New.
        mobjRpt = New RptMT2163_Out
        mobjRpt.Run()

        Select Case gintPrintType
            Case 1
                '画面表示
                Me.Text = gstrPGMID & Replace(Replace(gHeaderTitle, "　", ""), " ", "")
                Me.StartPosition = FormStartPosition.Manual
                Me.Bounds = Screen.PrimaryScreen.WorkingArea
                Me.KeyPreview = True
                Viewer1.Dock = DockStyle.Fill
                Me.Controls.Add(Viewer1)
                Viewer1.Document = mobjRpt.Document

            Case 2
                '即印字
                strPrinter = Trim(gstrPrinterNm)
                If strPrinter = "" Then strPrinter = Trim(gstrIniプリンター)
                Try
                    mobjRpt.Document.Print(strPrinter)
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
                Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close))

            Case 3
                'ＰＤＦ書出し
                mobjRpt.Document.ExportPdf(gobjCommDB.mstrCSV_Write_File_Name)
                Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close))

        End Select

    End Sub

    Private Sub mFrmRptPrint_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' 表示画面は Esc で閉じる
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

#End Region

End Class
