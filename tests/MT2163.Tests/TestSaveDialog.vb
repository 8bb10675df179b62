''' <summary>
''' Answers the next file dialog (Mono's own dialog form: AcceptButton, CancelButton and an
''' editable file name box) from a Windows Forms timer, so a test never blocks on it.
''' </summary>
Public Module TestSaveDialog

    ''' <summary>True once the armed answer was given; the name box's text as the dialog proposed it.</summary>
    Public gblnSaveDialogAnswered As Boolean
    Public gstrSaveDialogProposed As String = ""

    Private mtmr As System.Windows.Forms.Timer

    ''' <summary>
    ''' Arms the answer: strFile Nothing cancels the dialog, "" accepts the proposed name, any
    ''' other text (a name in the dialog's folder, or a full path) is typed and accepted.
    ''' </summary>
    Public Sub subSaveDialogAnswer(ByVal strFile As String)
        If mtmr IsNot Nothing Then mtmr.Dispose()
        gblnSaveDialogAnswered = False
        gstrSaveDialogProposed = ""
        mtmr = New System.Windows.Forms.Timer With {.Interval = 200}
        AddHandler mtmr.Tick,
            Sub(sender, e)
                For Each frm As Form In Application.OpenForms
                    Dim cmbName As ComboBox = frm.Controls.OfType(Of ComboBox).FirstOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                    If frm.Visible AndAlso frm.AcceptButton IsNot Nothing AndAlso frm.CancelButton IsNot Nothing AndAlso cmbName IsNot Nothing Then
                        mtmr.Stop()
                        gstrSaveDialogProposed = cmbName.Text
                        gblnSaveDialogAnswered = True
                        If strFile Is Nothing Then
                            frm.CancelButton.PerformClick()
                        Else
                            If strFile <> "" Then cmbName.Text = strFile
                            frm.AcceptButton.PerformClick()
                        End If
                        Exit For
                    End If
                Next
            End Sub
        mtmr.Start()
    End Sub

End Module
