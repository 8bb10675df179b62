' 作業画面：プリント範囲。画面定義（gudt項目Data、チェック・ラジオボックス）から項目を並べ、
' 入力チェック・キー・自由選択を受け持つ。mFrmMT2163 がイベントを受けて処理する。
Namespace Frmプリント範囲
    Public Class mFrmプリント範囲
        Inherits Form

        Public Event Frmプリント範囲_ShownGo()
        Public Event Frmプリント範囲_Disp_New_Go()
        Public Event Frmプリント範囲_Out(ByVal e As Integer)
        Public Event Frmプリント範囲_TxtIn(ByVal e As Integer)
        Public Event Frmプリント範囲_Got(ByVal e As Integer)
        Public Event Frmプリント範囲_Lost(ByVal e As Integer)
        Public Event Frmプリント範囲_TxtChg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn1Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn2Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn3Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Chk1Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Chk2Chg(ByVal e As Integer)

        ''' <summary>
        ''' Indexed by item number 1 to 23. This data must be filled before OnLoad, because sub項目配置
        ''' reads every entry.
        ''' </summary>
        Public gudt項目Data() As udt項目Data
        Public gudtCommandData() As udtCommandData
        ''' <summary>
        ''' OnLoad reads indexes 1 to 2 of the check box data and 1 to 3 of the radio box data.
        ''' </summary>
        Public gudtチェックボックス項目Data() As udtボックス項目Data
        Public gudtラジオボックス項目Data() As udtボックス項目Data
        ''' <summary>
        ''' A file name relative to gstrAPL_PATH. The printer setting dialog rewrites this file.
        ''' </summary>
        Public mstr画面定義_File As String = ""
        Public gobjCommDB As clsCommDB
        Public mcnnMate As NpgsqlConnection
        Public glngIni担当者 As Long = modMT2163.glngIni担当者
        ''' <summary>
        ''' When True, the next Leave skips the item check, and subFkey_Out skips checking the
        ''' active box. txt_Leave resets the flag.
        ''' </summary>
        Public mblnChk_Cancel As Boolean
        ''' <summary>
        ''' Mirrors whether mcolERR is non-empty. subエラー keeps it in step.
        ''' </summary>
        Public mblnERR_On As Boolean
        ''' <summary>
        ''' Indexed 1 to 24 by key number. subFkey_Out ignores keys whose flag is False, and
        ''' subFkey_Function copies the flags to CntFP.
        ''' </summary>
        Public Fkey(24) As Boolean
        Public CntHP As New CntHP
        Public CntFP As New CntFP
        ''' <summary>
        ''' subボックス配置 places these as the first two choices of check group 1, so other code can
        ''' reach them directly.
        ''' </summary>
        Public chk1_1 As New CheckBox
        Public chk1_2 As New CheckBox
        ''' <summary>
        ''' Used as the name label of item 2.
        ''' </summary>
        Public lbl年月 As New Label
        ''' <summary>
        ''' Two separate instances so that stores and seasons each keep their own earlier checks.
        ''' </summary>
        Public gFrm店舗選択 As New Frm店舗選択
        Public gFrm季節選択 As New Frm店舗選択
        Public txt店舗From As New NnsTextBox.NnsTextBox
        Public txt店舗To As New NnsTextBox.NnsTextBox
        Public txt年月From As New NnsTextBox.NnsTextBox
        Public txt年月To As New NnsTextBox.NnsTextBox
        Public txt日付From As New NnsTextBox.NnsTextBox
        Public txt日付To As New NnsTextBox.NnsTextBox
        Public txt大分類From As New NnsTextBox.NnsTextBox
        Public txt大分類To As New NnsTextBox.NnsTextBox
        Public txt分類From As New NnsTextBox.NnsTextBox
        Public txt分類To As New NnsTextBox.NnsTextBox
        Public txt部門From As New NnsTextBox.NnsTextBox
        Public txt部門To As New NnsTextBox.NnsTextBox
        Public txt仕入先From As New NnsTextBox.NnsTextBox
        Public txt仕入先To As New NnsTextBox.NnsTextBox
        Public txtメーカーFrom As New NnsTextBox.NnsTextBox
        Public txtメーカーTo As New NnsTextBox.NnsTextBox
        Public txt商品From As New NnsTextBox.NnsTextBox
        Public txt商品To As New NnsTextBox.NnsTextBox
        Public txt得意先From As New NnsTextBox.NnsTextBox
        Public txt得意先To As New NnsTextBox.NnsTextBox
        Public txt担当者From As New NnsTextBox.NnsTextBox
        Public txt担当者To As New NnsTextBox.NnsTextBox
        Public txtクラスFrom As New NnsTextBox.NnsTextBox
        Public txtクラスTo As New NnsTextBox.NnsTextBox
        Public txt委託From As New NnsTextBox.NnsTextBox
        Public txt委託To As New NnsTextBox.NnsTextBox
        Public txtレポートFrom As New NnsTextBox.NnsTextBox
        Public txtレポートTo As New NnsTextBox.NnsTextBox
        Public txtレジFrom As New NnsTextBox.NnsTextBox
        Public txtレジTo As New NnsTextBox.NnsTextBox
        Public txt品番From As New NnsTextBox.NnsTextBox
        Public txt品番To As New NnsTextBox.NnsTextBox
        Public txtカラーFrom As New NnsTextBox.NnsTextBox
        Public txtカラーTo As New NnsTextBox.NnsTextBox
        Public txtサイズFrom As New NnsTextBox.NnsTextBox
        Public txtサイズTo As New NnsTextBox.NnsTextBox
        Public txt季節From As New NnsTextBox.NnsTextBox
        Public txt季節To As New NnsTextBox.NnsTextBox
        Public txt年月日From As New NnsTextBox.NnsTextBox
        Public txt年月日To As New NnsTextBox.NnsTextBox
        Public txt年月日２From As New NnsTextBox.NnsTextBox
        Public txt年月日２To As New NnsTextBox.NnsTextBox
        Public txt年月日３From As New NnsTextBox.NnsTextBox
        Public txt年月日３To As New NnsTextBox.NnsTextBox
        Public txt年月日４From As New NnsTextBox.NnsTextBox
        Public txt年月日４To As New NnsTextBox.NnsTextBox

#Region "変数定義"
        Private mtxtFrom() As NnsTextBox.NnsTextBox
        Private mtxtTo() As NnsTextBox.NnsTextBox
        ' 項目の最初の値（0:From 1:To）
        Private mstr初期値(23, 1) As String
        ' 入力エラーの項目
        Private mcolERR As New List(Of TextBox)
        Private mInvariant As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
#End Region

        Public Sub New()

            ' Both arrays are indexed by item number. Element 0 is Nothing so that index n is item
            ' n. The order must match the item numbers that fnc型 and fnc番号 assume: 2 is 年月, 3 and
            ' 20 to 23 are dates, 16 is 品番, 19 is 季節.
            mtxtFrom = {Nothing, txt店舗From, txt年月From, txt日付From, txt大分類From, txt分類From, txt部門From, txt仕入先From,
                txtメーカーFrom, txt商品From, txt得意先From, txt担当者From, txtクラスFrom, txt委託From, txtレポートFrom, txtレジFrom,
                txt品番From, txtカラーFrom, txtサイズFrom, txt季節From, txt年月日From, txt年月日２From, txt年月日３From, txt年月日４From}
            mtxtTo = {Nothing, txt店舗To, txt年月To, txt日付To, txt大分類To, txt分類To, txt部門To, txt仕入先To,
                txtメーカーTo, txt商品To, txt得意先To, txt担当者To, txtクラスTo, txt委託To, txtレポートTo, txtレジTo,
                txt品番To, txtカラーTo, txtサイズTo, txt季節To, txt年月日To, txt年月日２To, txt年月日３To, txt年月日４To}

            ' KeyPreview lets OnKeyDown see function keys and Enter before the focused text box
            ' does.
            Me.KeyPreview = True
            Me.FormBorderStyle = FormBorderStyle.FixedSingle
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.ClientSize = New Size(1024, 720)

            CntHP.Dock = DockStyle.Top
            CntFP.Dock = DockStyle.Bottom
            Me.Controls.Add(CntHP)
            Me.Controls.Add(CntFP)

        End Sub

#Region "画面作成"
        Protected Overrides Sub OnLoad(ByVal e As EventArgs)

            glngIni担当者 = modMT2163.glngIni担当者

            ' Items are placed first. The group boxes come after them and are brought to the
            ' front.
            sub項目配置()

            For inti As Integer = 1 To 2
                subボックス配置(False, inti, gudtチェックボックス項目Data(inti))
            Next
            For inti As Integer = 1 To 3
                subボックス配置(True, inti, gudtラジオボックス項目Data(inti))
            Next

            MyBase.OnLoad(e)

        End Sub

        Protected Overrides Sub OnShown(ByVal e As EventArgs)

            ' Disp_New_Go is the same event that F3 raises after resetting the screen.
            RaiseEvent Frmプリント範囲_ShownGo()
            RaiseEvent Frmプリント範囲_Disp_New_Go()

            MyBase.OnShown(e)

        End Sub

        ''' <summary>
        ''' 項目 1～23：フラグが 0 でない項目の名前・From（ToTxtFlag = 1 の時は To も）を (PosX, PosY) へ。
        ''' </summary>
        Private Sub sub項目配置()

            Dim intW As Integer
            Dim lbl名称 As Label
            Dim lblから As Label
            Dim txt As NnsTextBox.NnsTextBox

            For inti As Integer = 1 To 23
                With gudt項目Data(inti)

                    ' Width is bytes*9 + 12, with date items counted as at least 10 bytes. A
                    ' numeric item with MaxByte 5 gets 57. A date item with MaxByte 8 uses 10 and
                    ' gets 102.
                    intW = Math.Max(.mintNnsMaxByte, If(fnc型(inti) = 2, 10, 0)) * 9 + 12

                    lbl名称 = If(inti = 2, lbl年月, New Label)
                    ' Removes asterisks and trims half-width and full-width spaces.
                    lbl名称.Text = Replace(.mstrName, "*", "").Trim(" "c, "　"c)
                    lbl名称.SetBounds(.mintPosX, .mintPosY + 4, 150, 20)
                    lbl名称.Visible = .mintFlag <> 0

                    lblから = New Label
                    lblから.Text = "～"
                    ' The From box spans PosX+150 to PosX+150+intW, so the tilde starts 4 pixels
                    ' after it. The To box starts at PosX+180+intW.
                    lblから.SetBounds(.mintPosX + 154 + intW, .mintPosY + 4, 22, 20)
                    lblから.Visible = .mintFlag <> 0 And .mintToTxtFlag = 1

                    For intj As Integer = 0 To 1
                        txt = If(intj = 0, mtxtFrom(inti), mtxtTo(inti))
                        txt.MaxByte = .mintNnsMaxByte
                        ' From gets the item number and To gets 50 plus the item number, so item
                        ' 7's To box has Tag 57. fnc項目チェック recovers the item with Mod 50 and the
                        ' side with > 50.
                        txt.Tag = inti + intj * 50
                        ' From is 2n and To is 2n+1, so Enter moves focus from From to To and then
                        ' to the next item.
                        txt.TabIndex = inti * 2 + intj
                        txt.SetBounds(.mintPosX + 150 + intj * (intW + 30), .mintPosY, intW, 24)
                        ' Hidden items still get boxes, handlers and initial values. The To box
                        ' shows only when ToTxtFlag = 1.
                        txt.Visible = .mintFlag <> 0 And (intj = 0 Or .mintToTxtFlag = 1)
                        AddHandler txt.Enter, AddressOf txt_Enter
                        AddHandler txt.Leave, AddressOf txt_Leave
                        AddHandler txt.TextChanged, AddressOf txt_TextChanged
                        Me.Controls.Add(txt)
                    Next

                    Me.Controls.Add(lbl名称)
                    Me.Controls.Add(lblから)

                    ' 最初の値：範囲の値、日付の項目は今日（年月は yyyy/MM）
                    Select Case fnc型(inti)
                        Case 0
                            ' The default for a numeric item is the whole allowed range, because
                            ' fnc値 checks against these same limits.
                            mstr初期値(inti, 0) = CStr(.mlngInitFrom)
                            mstr初期値(inti, 1) = CStr(.mlngInitTo)
                        Case 3
                            mstr初期値(inti, 0) = Trim(.mstrInitFrom)
                            mstr初期値(inti, 1) = Trim(.mstrInitTo)
                        Case Else
                            ' Types 1 and 2 (年月 and dates) start at today in the item's format,
                            ' with From and To equal.
                            mstr初期値(inti, 0) = Today.ToString(fnc書式(inti), mInvariant)
                            mstr初期値(inti, 1) = mstr初期値(inti, 0)
                    End Select
                End With
            Next

            ' 単独店舗の端末はその店舗だけ
            If gintIni処理店舗 <> 99999 Then
                ' Any value other than 99999 pins both ends to that store and disables the boxes.
                ' Because the pinned value is stored in mstr初期値, an F3 reset keeps it.
                mstr初期値(gCstrTenpo, 0) = CStr(gintIni処理店舗)
                mstr初期値(gCstrTenpo, 1) = CStr(gintIni処理店舗)
                txt店舗From.Enabled = False
                txt店舗To.Enabled = False
            End If

            ' Setting each Text raises TxtChg for every item during load, before the form is
            ' shown.
            sub初期表示()

        End Sub

        ''' <summary>チェック（blnRadio False）・ラジオボックスのグループ intG：フラグ 1 の時に表示、最初の状態は mblnchkNm*_Chk</summary>
        Private Sub subボックス配置(ByVal blnRadio As Boolean, ByVal intG As Integer, ByVal udtBox As Object)

            Dim gbx As New GroupBox
            Dim ctl As Object

            ' Every fncBox result is an Object, converted by late binding where it is used.
            gbx.Text = Trim(fncBox(udtBox, "mstrGbxNm")).Trim("　"c)
            gbx.SetBounds(fncBox(udtBox, "mintLocationX"), fncBox(udtBox, "mintLocationY"), fncBox(udtBox, "mintSizeWidth"), fncBox(udtBox, "mintSizeHeight"))
            gbx.Visible = fncBox(udtBox, "mintFlag") = 1
            Me.Controls.Add(gbx)
            gbx.BringToFront()

            ' Each group has eight choices, each shown according to its own flag.
            For intN As Integer = 1 To 8
                If blnRadio Then
                    ctl = New RadioButton
                ElseIf intG = 1 And intN <= 2 Then
                    ctl = If(intN = 1, chk1_1, chk1_2)
                Else
                    ctl = New CheckBox
                End If
                ctl.Text = fncBox(udtBox, "mstrchkNm" & intN)
                ctl.Location = New Point(fncBox(udtBox, "mintchkNm" & intN & "_X"), fncBox(udtBox, "mintchkNm" & intN & "_Y"))
                ctl.AutoSize = True
                ctl.Visible = fncBox(udtBox, "mblnchkNm" & intN & "Flag")
                gbx.Controls.Add(ctl)

                ' The loop value is copied to a local so each handler captures its own choice
                ' number.
                Dim intNo As Integer = intN
                Dim hdl As EventHandler = Sub(sender As Object, e As EventArgs) subボックス変更(blnRadio, intG, intNo, sender.Checked)
                If blnRadio Then AddHandler CType(ctl, RadioButton).CheckedChanged, hdl Else AddHandler CType(ctl, CheckBox).CheckedChanged, hdl
                ' Checked is set after the handler is attached, so initial True states already
                ' raise the group's events during load.
                ctl.Checked = fncBox(udtBox, "mblnchkNm" & intN & "_Chk")
            Next

        End Sub

        Private Function fncBox(ByVal udtBox As Object, ByVal strName As String) As Object
            ' Reads a public field by name through reflection. The name must exactly match a field
            ' of udtボックス項目Data.
            Return GetType(udtボックス項目Data).GetField(strName).GetValue(udtBox)
        End Function

        ''' <summary>ラジオは選ばれた時に Rbn?Chg、チェックは変わる度に Chk?Chg（選択肢の番号）</summary>
        Private Sub subボックス変更(ByVal blnRadio As Boolean, ByVal intG As Integer, ByVal intN As Integer, ByVal blnChecked As Boolean)

            If blnRadio Then
                ' Checking one radio button also fires CheckedChanged on the sibling it unchecks.
                ' Ignoring unchecks means only the new choice is reported.
                If Not blnChecked Then Exit Sub
                Select Case intG
                    Case 1 : RaiseEvent Frmプリント範囲_Rbn1Chg(intN)
                    Case 2 : RaiseEvent Frmプリント範囲_Rbn2Chg(intN)
                    Case 3 : RaiseEvent Frmプリント範囲_Rbn3Chg(intN)
                End Select
            ElseIf intG = 1 Then
                RaiseEvent Frmプリント範囲_Chk1Chg(intN)
            Else
                RaiseEvent Frmプリント範囲_Chk2Chg(intN)
            End If

        End Sub

        ''' <summary>全項目を最初の値へ戻し、エラーを消す</summary>
        Private Sub sub初期表示()

            ' Resets every item, including hidden ones, and clears all error marks.
            For inti As Integer = 1 To 23
                mtxtFrom(inti).Text = mstr初期値(inti, 0)
                mtxtTo(inti).Text = mstr初期値(inti, 1)
                subエラー(mtxtFrom(inti), False)
                subエラー(mtxtTo(inti), False)
            Next
            ' Sets the hidden base date from the reset 年月From.
            sub基準日付()

            CntFP.mcntFPstrMsg = ""
            CntFP.cntsubFP_Disp(5)

        End Sub
#End Region

#Region "項目チェック"
        ''' <summary>項目の型 0:数値 1:年月 2:日付 3:文字（品番）</summary>
        Private Function fnc型(ByVal inti As Integer) As Integer
            ' Items 3 and 20 to 23 are dates, 2 is a year-month, 16 is text, and all others are
            ' numeric.
            Select Case inti
                Case 2 : Return 1
                Case 3, 20 To 23 : Return 2
                Case 16 : Return 3
                Case Else : Return 0
            End Select
        End Function

        Private Function fnc書式(ByVal inti As Integer) As String
            Return If(fnc型(inti) = 1, "yyyy/MM", "yyyy/MM/dd")
        End Function

        ''' <summary>イベントの項目番号：From は項目番号、To は 50＋項目番号、季節の From は 105</summary>
        Private Function fnc番号(ByVal txt As Object) As Integer
            ' Only 季節's From (Tag 19) is reported as 105. Its To keeps 69.
            Return If(CInt(txt.Tag) = 19, 105, CInt(txt.Tag))
        End Function

        ''' <summary>値の確認：数値は範囲内、年月・日付は実在（yyyyMM・yyyyMMdd の入力は / 付きへ直す）</summary>
        Private Function fnc値(ByVal inti As Integer, ByVal txt As TextBox) As Boolean

            Dim lng値 As Long
            Dim dtb値 As Date

            Select Case fnc型(inti)
                Case 0
                    ' Valid only for an integer inside mlngInitFrom..mlngInitTo. Empty or
                    ' non-numeric text fails.
                    Return Long.TryParse(txt.Text.Trim, lng値) AndAlso lng値 >= gudt項目Data(inti).mlngInitFrom AndAlso lng値 <= gudt項目Data(inti).mlngInitTo
                Case 1, 2
                    ' Accepts the slashed format or the same digits without slashes. Either way
                    ' the date must exist.
                    If Not Date.TryParseExact(txt.Text.Trim, {fnc書式(inti), fnc書式(inti).Replace("/", "")}, mInvariant, Globalization.DateTimeStyles.None, dtb値) Then Return False
                    ' Rewrites unslashed input into the slashed form. The rewrite raises
                    ' TextChanged again.
                    If txt.Text <> dtb値.ToString(fnc書式(inti), mInvariant) Then txt.Text = dtb値.ToString(fnc書式(inti), mInvariant)
                    Return True
                Case Else
                    Return True
            End Select

        End Function

        ''' <summary>
        ''' 離れる項目のチェック：値と From &lt;= To。エラーは項目に印を付け、案内（mstrMemo1）をメッセージ行へ。
        ''' </summary>
        Private Function fnc項目チェック(ByVal txt As NnsTextBox.NnsTextBox) As Boolean

            ' For example, Tag 57 gives item 7 with the From box as its partner.
            Dim inti As Integer = CInt(txt.Tag) Mod 50
            Dim txt相手 As TextBox = If(CInt(txt.Tag) > 50, mtxtFrom(inti), mtxtTo(inti))
            ' Records whether errors existed before this check, so the message is cleared only
            ' when this check removes the last one.
            Dim blnエラー As Boolean = mcolERR.Count > 0

            fnc項目チェック = fnc値(inti, txt)

            ' The range is compared only when the To box is used and the partner also holds a
            ' valid value. Checking the partner may also normalise its text.
            If fnc項目チェック And gudt項目Data(inti).mintToTxtFlag = 1 AndAlso fnc値(inti, txt相手) Then
                If fnc型(inti) = 0 Then
                    ' Numbers compare numerically, so 9 is before 10. Other types compare
                    ' ordinally, which orders the zero-padded normalised dates correctly.
                    fnc項目チェック = CLng(mtxtFrom(inti).Text) <= CLng(mtxtTo(inti).Text)
                Else
                    fnc項目チェック = String.CompareOrdinal(mtxtFrom(inti).Text.Trim, mtxtTo(inti).Text.Trim) <= 0
                End If
                ' A valid pair also clears the partner's mark, so correcting one end removes a
                ' range error left on the other.
                If fnc項目チェック Then subエラー(txt相手, False)
            End If

            subエラー(txt, Not fnc項目チェック)

            If Not fnc項目チェック Then
                ' The item's memo becomes the message line.
                CntFP.mcntFPstrMsg = Trim(gudt項目Data(inti).mstrMemo1)
                CntFP.cntsubFP_Disp(5)
            ElseIf blnエラー And mcolERR.Count = 0 Then
                CntFP.mcntFPstrMsg = ""
                CntFP.cntsubFP_Disp(5)
            End If

        End Function

        Private Sub subエラー(ByVal txt As TextBox, ByVal blnエラー As Boolean)

            ' Remove then Add keeps at most one entry per box. Removing a box that is not in the
            ' list changes nothing.
            mcolERR.Remove(txt)
            If blnエラー Then mcolERR.Add(txt)
            txt.BackColor = If(blnエラー, Color.Pink, SystemColors.Window)
            mblnERR_On = mcolERR.Count > 0

        End Sub

        ''' <summary>隠れた基準日付（txt日付From）は基準年月の１日</summary>
        Private Sub sub基準日付()

            Dim dtb年月 As Date
            ' Only a valid year-month updates the date, which becomes its first day. Otherwise
            ' txt日付From keeps its old value.
            If Date.TryParseExact(txt年月From.Text.Trim, "yyyy/MM", mInvariant, Globalization.DateTimeStyles.None, dtb年月) Then
                txt日付From.Text = dtb年月.ToString("yyyy/MM/dd", mInvariant)
            End If

        End Sub

        Private Sub txt_Enter(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent Frmプリント範囲_Got(fnc番号(sender))
        End Sub

        ''' <summary>mblnChk_Cancel は１回だけチェックを飛ばす</summary>
        Private Sub txt_Leave(ByVal sender As Object, ByVal e As EventArgs)

            ' The flag skips exactly one check. The Lost event is raised either way.
            If mblnChk_Cancel Then
                mblnChk_Cancel = False
            Else
                fnc項目チェック(sender)
            End If
            RaiseEvent Frmプリント範囲_Lost(fnc番号(sender))

        End Sub

        Private Sub txt_TextChanged(ByVal sender As Object, ByVal e As EventArgs)

            If sender Is txt年月From Then sub基準日付()
            RaiseEvent Frmプリント範囲_TxtChg(fnc番号(sender))

        End Sub
#End Region

#Region "キー"
        ''' <summary>Fkey() の有効・無効をキー表示部へ</summary>
        Public Sub subFkey_Function()

            For inti As Integer = 1 To 24
                CntFP.mcntFPintF_FUNC(inti) = Fkey(inti)
            Next
            CntFP.cntsubFP_Disp(1)

        End Sub

        ''' <summary>F1～F12 は 1～12、Shift+F1～F12 は 13～24。Enter は次の項目へ。</summary>
        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)

            ' F1 to F12 are consecutive key codes. Shift+F5 gives 4 + 1 + 12 = 17.
            If e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F12 Then
                ' Marked as handled so the focused control does not also act on the key.
                e.Handled = True
                subFkey_Out(e.KeyCode - Keys.F1 + 1 + If(e.Shift, 12, 0))
            ElseIf e.KeyCode = Keys.Enter AndAlso TypeOf Me.ActiveControl Is NnsTextBox.NnsTextBox Then
                e.Handled = True
                ' SuppressKeyPress stops the Enter character reaching the box.
                e.SuppressKeyPress = True
                RaiseEvent Frmプリント範囲_TxtIn(fnc番号(Me.ActiveControl))
                ' The focus move fires Leave, which runs the item check.
                Me.SelectNextControl(Me.ActiveControl, True, True, False, True)
            End If
            MyBase.OnKeyDown(e)

        End Sub

        ''' <summary>キー（1..12 = F1..F12、13..24 = Shift+F1..F12）の処理：3 中止、13 担当者、他の有効なキーは Frmプリント範囲_Out</summary>
        Public Sub subFkey_Out(ByVal intKey As Integer)

            ' Disabled keys are ignored, whether they come from the keyboard or a button.
            If Not Fkey(intKey) Then Exit Sub

            ' 入力中の項目も確かめる
            If intKey <> 3 AndAlso Not mblnChk_Cancel AndAlso TypeOf Me.ActiveControl Is NnsTextBox.NnsTextBox Then fnc項目チェック(Me.ActiveControl)

            ' For every key except 3, the active box is checked first, so Out listeners see an
            ' up-to-date mblnERR_On.
            Select Case intKey
                Case 3
                    ' F3 restores the initial values and then lets the listeners redisplay.
                    sub初期表示()
                    RaiseEvent Frmプリント範囲_Disp_New_Go()
                Case 13
                    ' Shift+F1 changes the operator here and is not passed on to Out.
                    sub担当者変更()
                Case Else
                    RaiseEvent Frmプリント範囲_Out(intKey)
            End Select

        End Sub

        ''' <summary>担当者コードを聞き、担当者マスターにある時だけ glngIni担当者 とヘッダーの枠 8 へ</summary>
        Private Sub sub担当者変更()

            Dim strCd As String = fnc担当者入力()
            ' Both Cancel and blank input return an empty string, which leaves everything
            ' unchanged.
            If strCd = "" Then Exit Sub

            gobjTanto.mintKAISYA = gintIni会社
            ' TryParse writes the code straight into gobjTanto.mlngTANTO. Non-numeric input gets
            ' the not-registered message.
            If Long.TryParse(strCd, gobjTanto.mlngTANTO) AndAlso gobjTanto.fncTanto_Check() Then
                glngIni担当者 = gobjTanto.mlngTANTO
                ' Code 42 shows as 00042.
                CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
                CntHP.mcntHP_Disp()
                CntFP.mcntFPstrMsg = "担当者：" & gobjTanto.mstrTanto_Name
            Else
                CntFP.mcntFPstrMsg = "担当者コード " & strCd & " は登録されていません。"
            End If
            CntFP.cntsubFP_Disp(5)

        End Sub

        ''' <summary>担当者コードの入力（取消は ""）</summary>
        Private Function fnc担当者入力() As String

            fnc担当者入力 = ""

            ' Using disposes the temporary dialog and its controls after it closes.
            Using frm As New Form, txt As New NnsTextBox.NnsTextBox, btnOK As New Button, btn取消 As New Button, lbl As New Label
                frm.Text = "担当者入力"
                frm.FormBorderStyle = FormBorderStyle.FixedDialog
                frm.StartPosition = FormStartPosition.CenterParent
                frm.ClientSize = New Size(280, 84)
                txt.MaxByte = 5
                txt.SetBounds(100, 12, 80, 24)
                lbl.Text = "担当者コード:"
                lbl.SetBounds(12, 16, 88, 20)
                ' Prefilled with the current operator code.
                txt.Text = Format(glngIni担当者, "00000")
                btnOK.Text = "OK"
                btnOK.DialogResult = DialogResult.OK
                btnOK.SetBounds(100, 46, 80, 28)
                btn取消.Text = "取消"
                btn取消.DialogResult = DialogResult.Cancel
                btn取消.SetBounds(188, 46, 80, 28)
                frm.AcceptButton = btnOK
                frm.CancelButton = btn取消
                frm.Controls.AddRange({txt, btnOK, btn取消, lbl})

                ' Only OK returns the trimmed text.
                If frm.ShowDialog(Me) = DialogResult.OK Then fnc担当者入力 = txt.Text.Trim
            End Using

        End Function
#End Region

#Region "自由選択"
        Public Sub Sub店舗自由選択()
            ' Store 99999 is excluded from the list. sub自由選択 supplies @KAISYA, and mcnnMate must
            ' be open.
            gFrm店舗選択.sub自由選択("店舗選択", "SELECT TENPO, TENPO_NM FROM M_TENPO WHERE KAISYA = @KAISYA AND TENPO <> 99999 ORDER BY TENPO", mcnnMate)
        End Sub

        Public Sub Sub季節自由選択()
            gFrm季節選択.sub自由選択("シーズン選択", "SELECT KISETU, KISETU_NM FROM M_KISETU WHERE KAISYA = @KAISYA ORDER BY KISETU", mcnnMate)
        End Sub
#End Region

    End Class
End Namespace
