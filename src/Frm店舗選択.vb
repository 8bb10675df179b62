Namespace Frmプリント範囲
    ''' <summary>
    ''' 自由選択：会社の店舗（季節）をチェック付きで一覧し、閉じた時のチェックを mudtTENPO_SET へ
    ''' </summary>
    Public Class Frm店舗選択
        Inherits Form

        ''' <summary>
        ''' The number of rows from the last closed listing. It is 0 before the first call.
        ''' </summary>
        Public mintTenpo_Max As Integer
        ''' <summary>
        ''' One entry per listed row, in query order.
        ''' </summary>
        Public mudtTENPO_SET() As udtTENPO_SET

        Private lst選択 As New CheckedListBox
        Private btn決定 As New Button

        Public Structure udtTENPO_SET
            Public intCd As Integer
            Public blnTSEL As Boolean
        End Structure

        Public Sub New()

            Me.ClientSize = New Size(320, 400)
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.MaximizeBox = False
            Me.MinimizeBox = False

            lst選択.SetBounds(10, 10, 300, 340)
            lst選択.CheckOnClick = True
            btn決定.SetBounds(220, 360, 90, 30)
            btn決定.Text = "決定"
            btn決定.DialogResult = DialogResult.OK
            Me.AcceptButton = btn決定

            Me.Controls.Add(lst選択)
            Me.Controls.Add(btn決定)

        End Sub

        ''' <summary>strSql（@KAISYA で会社、列はコード・名称）の一覧を出す。前回のチェックは残す。</summary>
        Public Sub sub自由選択(ByVal strTitle As String, ByVal strSql As String, ByVal cnnMate As NpgsqlConnection)

            Dim colCd As New List(Of Integer)

            Me.Text = strTitle
            ' The list is rebuilt on every call.
            lst選択.Items.Clear()

            Using cmd As New NpgsqlCommand(strSql, cnnMate)
                ' The parameter name without @ binds to @KAISYA in the SQL.
                cmd.Parameters.AddWithValue("KAISYA", gintIni会社)
                Using dr As NpgsqlDataReader = cmd.ExecuteReader()
                    While dr.Read()
                        colCd.Add(CInt(dr(0)))
                        ' Code 7 shows as "00007 name". The earlier check for the same code is
                        ' carried over.
                        lst選択.Items.Add(Format(CInt(dr(0)), "00000") & " " & CStr(dr(1)), fnc選択済(CInt(dr(0))))
                    End While
                End Using
            End Using

            ' Modal. However the dialog closes, its checks are recorded afterwards.
            Me.ShowDialog()

            mintTenpo_Max = colCd.Count
            ' Rebuilt so each entry matches its list index. Zero rows give ReDim(-1), an empty
            ' array.
            ReDim mudtTENPO_SET(mintTenpo_Max - 1)
            For inti As Integer = 0 To mintTenpo_Max - 1
                mudtTENPO_SET(inti).intCd = colCd(inti)
                mudtTENPO_SET(inti).blnTSEL = lst選択.GetItemChecked(inti)
            Next

        End Sub

        Private Function fnc選択済(ByVal intCd As Integer) As Boolean

            fnc選択済 = False
            For inti As Integer = 0 To mintTenpo_Max - 1
                ' The last matching entry wins. Before any listing the loop never runs, so the
                ' result is False.
                If mudtTENPO_SET(inti).intCd = intCd Then fnc選択済 = mudtTENPO_SET(inti).blnTSEL
            Next

        End Function
    End Class
End Namespace
