''' <summary>
''' 設定（Shift+F5）：帳票のプリンターを導入済みのプリンターから選び、画面定義ファイルの
''' Xmlプリンター（Shift_JIS、他の要素はそのまま）と gstrPrinterNm へ保存する。
''' </summary>
Public Class FrmMT2163_設定
    Inherits Form

#Region "定数・変数定義"
    Public lstPrinter As New ListBox With {.Location = New Point(12, 12), .Size = New Size(360, 160)}
    Public WithEvents btnOK As New Button With {.Text = "設定", .Location = New Point(216, 184)}
    Public WithEvents btnCancel As New Button With {.Text = "取消", .Location = New Point(297, 184), .DialogResult = DialogResult.Cancel}
    ''' <summary>
    ''' The same encoding is used for reading and writing, so the definition file stays in
    ''' Shift_JIS.
    ''' </summary>
    Private Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
#End Region

    Public Sub New()
        Me.Text = gstrPGMID & " プリンター設定"
        Me.ClientSize = New Size(384, 220)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterParent
        Me.CancelButton = btnCancel
        Me.Controls.AddRange(New Control() {lstPrinter, btnOK, btnCancel})

        For Each strName As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters
            lstPrinter.Items.Add(strName)
        Next
        ' If gstrPrinterNm does not match an installed printer name, nothing is preselected.
        lstPrinter.SelectedItem = gstrPrinterNm
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click

        Dim strFile As String = gstrAPL_PATH & gFrmプリント範囲.mstr画面定義_File
        Dim objSerializer As New System.Xml.Serialization.XmlSerializer(GetType(mFrmMT2163.XmlData))
        Dim objData As mFrmMT2163.XmlData

        ' With no selection, nothing is written and the dialog stays open.
        If lstPrinter.SelectedItem Is Nothing Then Exit Sub

        ' The whole file is deserialized and only the printer element is replaced. All other
        ' elements round-trip through XmlData unchanged.
        Using objReader As New System.IO.StreamReader(strFile, Shift_JIS)
            objData = CType(objSerializer.Deserialize(objReader), mFrmMT2163.XmlData)
        End Using
        objData.Xmlプリンター = CStr(lstPrinter.SelectedItem)
        ' False overwrites the file rather than appending.
        Using objWriter As New System.IO.StreamWriter(strFile, False, Shift_JIS)
            objSerializer.Serialize(objWriter, objData)
        End Using

        ' The global value and header frame 11 are updated only after the file write has finished.
        gstrPrinterNm = objData.Xmlプリンター
        gFrmプリント範囲.CntHP.mcntHP_NAME(11) = gstrPrinterNm
        gFrmプリント範囲.CntHP.mcntHP_Disp()

        ' Setting DialogResult closes the modal dialog.
        Me.DialogResult = DialogResult.OK

    End Sub

End Class
