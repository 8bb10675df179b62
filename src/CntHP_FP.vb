''' <summary>
''' ヘッダー部：０ タイトル、１ 名称、２ バージョン、３～１１ 店舗・端末・担当者・プリンターの枠
''' </summary>
Public Class CntHP
    Inherits UserControl

    Public mcntHP_NAME(11) As String
    Private mlblHP(11) As Label

    Public Sub New()

        ' Callers write mcntHP_NAME and then call mcntHP_Disp, because assigning an element does
        ' not change its label. The form writes the operator code to index 8 and the printer name
        ' to index 11.
        Me.Height = 66
        Me.BackColor = Color.FromArgb(0, 64, 128)
        Me.ForeColor = Color.White

        ' Index 0 is a large bold title. Indexes 1 and 2 sit at the top right, and indexes 3 to 11
        ' form a second row at y 40.
        For inti As Integer = 0 To 11
            mlblHP(inti) = New Label
            With mlblHP(inti)
                Select Case inti
                    Case 0
                        .SetBounds(8, 6, 560, 28)
                        .Font = New Font(Me.Font.FontFamily, 14, FontStyle.Bold)
                    Case 1
                        .SetBounds(580, 10, 220, 22)
                    Case 2
                        .SetBounds(810, 10, 200, 22)
                    Case Else
                        ' Each slot in the second row starts 106 pixels after the previous one:
                        ' index 3 starts at x 8, index 4 at x 114, and index 11 at 8 + 8*106 =
                        ' 856. Index 11 is 160 wide instead of 104, so it ends at 1016.
                        .SetBounds(8 + (inti - 3) * 106, 40, If(inti = 11, 160, 104), 22)
                End Select
            End With
            Me.Controls.Add(mlblHP(inti))
        Next

        ' The labels start empty. Init clears the names and then displays them.
        mcntHP_Init()

    End Sub

    Public Sub mcntHP_Init()

        For inti As Integer = 0 To 11
            mcntHP_NAME(inti) = ""
        Next
        mcntHP_Disp()

    End Sub

    ''' <summary>１２枠を表示する</summary>
    Public Sub mcntHP_Disp()

        ' Copies all twelve names to their labels. Nothing shows on screen until this runs.
        For inti As Integer = 0 To 11
            mlblHP(inti).Text = mcntHP_NAME(inti)
        Next

    End Sub
End Class

''' <summary>
''' キー表示部：メッセージ行とプログレスバー、Shift+F1～F12（上段 13～24）と F1～F12（下段 1～12）のボタン
''' </summary>
Public Class CntFP
    Inherits UserControl

    ''' <summary>
    ''' The per-key arrays are indexed 1 to 24. Index 0 is initialised but never drawn. F_FUNC
    ''' enables a button, L_NAME is the key label and B_NAME is the caption.
    ''' </summary>
    Public mcntFPintF_FUNC(24) As Boolean
    Public mcntFPstrL_NAME(24) As String
    Public mcntFPstrB_NAME(24) As String
    Public mcntFPcolBColor(24) As Color
    Public mcntFPcolFColor(24) As Color
    ''' <summary>
    ''' The message is shown only when cntsubFP_Disp(5) is called.
    ''' </summary>
    Public mcntFPstrMsg As String = ""
    ' 0:最大値 1:現在値
    Public mcntFPintPbar(1) As Integer

    Private mbtnFP(24) As Button
    Private mlblMsg As New Label
    Private mpbrFP As New ProgressBar

    Public Sub New()

        Me.Height = 122

        mlblMsg.SetBounds(4, 4, 760, 24)
        mlblMsg.BorderStyle = BorderStyle.Fixed3D
        mlblMsg.ForeColor = Color.Red
        mpbrFP.SetBounds(772, 4, 248, 24)
        Me.Controls.Add(mlblMsg)
        Me.Controls.Add(mpbrFP)

        ' Buttons 1 to 12 (F1 to F12) form the lower row at y 76, and buttons 13 to 24 (Shift)
        ' form the upper row at y 32. For example, button 14 gets x = 4 + (13 Mod 12)*85 = 89 and
        ' y 32.
        For inti As Integer = 1 To 24
            mbtnFP(inti) = New Button
            With mbtnFP(inti)
                .SetBounds(4 + ((inti - 1) Mod 12) * 85, If(inti > 12, 32, 76), 83, 42)
                ' btnFP_Click reads the key number back from Tag.
                .Tag = inti
                .TabStop = False
                ' A button stays hidden until cntsubFP_Disp(1) finds a caption for it.
                .Visible = False
                AddHandler .Click, AddressOf btnFP_Click
            End With
            Me.Controls.Add(mbtnFP(inti))
        Next

        ' Init only resets the arrays. Callers must call cntsubFP_Disp to redraw.
        mcntFP_Init()

    End Sub

    Public Sub mcntFP_Init()

        For inti As Integer = 0 To 24
            mcntFPintF_FUNC(inti) = False
            mcntFPstrL_NAME(inti) = ""
            mcntFPstrB_NAME(inti) = ""
            mcntFPcolBColor(inti) = SystemColors.Control
            mcntFPcolFColor(inti) = Color.Black
        Next
        mcntFPstrMsg = ""
        mcntFPintPbar(0) = 0
        mcntFPintPbar(1) = 0

    End Sub

    ''' <summary>1:キー 5:メッセージ 6:プログレスバー</summary>
    Public Sub cntsubFP_Disp(ByVal intType As Integer)

        ' intType selects the part to redraw: 1 the keys, 5 the message, 6 the progress bar. Any
        ' other value does nothing.
        Select Case intType
            Case 1
                For inti As Integer = 1 To 24
                    With mbtnFP(inti)
                        ' For key 13 with L_NAME "F1", the text becomes "Shift+F1", a line break,
                        ' then the caption.
                        .Text = If(inti > 12, "Shift+", "") & Trim(mcntFPstrL_NAME(inti)) & vbCrLf & mcntFPstrB_NAME(inti)
                        ' Visibility depends only on the caption and Enabled depends only on
                        ' F_FUNC, so a button can be visible but disabled.
                        .Visible = Len(mcntFPstrB_NAME(inti)) > 0
                        .Enabled = mcntFPintF_FUNC(inti)
                        .BackColor = mcntFPcolBColor(inti)
                        .ForeColor = mcntFPcolFColor(inti)
                    End With
                Next
            Case 5
                mlblMsg.Text = mcntFPstrMsg
                ' Refresh repaints at once, so the message appears even while the UI thread stays
                ' busy.
                mlblMsg.Refresh()
            Case 6
                ' Value is set to 0 first so that it lies inside the new range while Maximum
                ' changes.
                mpbrFP.Value = 0
                mpbrFP.Maximum = Math.Max(mcntFPintPbar(0), 0)
                ' Clamps the current value to the range 0 to Maximum. With a maximum of 100, a
                ' value of 150 shows as 100 and -5 shows as 0.
                mpbrFP.Value = Math.Min(Math.Max(mcntFPintPbar(1), 0), mpbrFP.Maximum)
                mpbrFP.Refresh()
        End Select

    End Sub

    Private Sub btnFP_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Clicks go through the same subFkey_Out path as function keys, so the same Fkey enable
        ' check applies. The hosting form must be an mFrmプリント範囲.
        CType(Me.FindForm, Frmプリント範囲.mFrmプリント範囲).subFkey_Out(CInt(sender.Tag))
    End Sub
End Class
