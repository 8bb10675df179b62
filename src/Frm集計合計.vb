''' <summary>
''' 集計合計：ＰＯＳ合計（T_POSTOTAL）を店舗・日付ごとに集計して gudtOutTable_1 へ。
''' ShowDialog は小さな進行画面を出して集計を１回行い、終われば自ら閉じる。
''' 中止ボタン（Esc）か集計の失敗で gblnCancel = True。
''' </summary>
Public Class Frm集計合計
    Inherits Form

#Region "定数・変数定義"
    Public gcnnMate As NpgsqlConnection
    Public gintDataTableNo As Integer
    Public gintBaraType As Integer
    Public gblnFrmDisp As Boolean
    Public gblnCancel As Boolean
    ''' <summary>
    ''' Only index 1 (date range) and index 3 (store range) are read here.
    ''' </summary>
    Public gPara基本(10) As udtPara基本
    ''' <summary>
    ''' Indexes 1 to 40 choose kinds (SYUBETU). Index 41 adds the total column.
    ''' </summary>
    Public gPara取得(41) As udtPara取得
    Public gPara明細(20) As udtPara明細
    Public mblnTenpoFree As Boolean
    Public mudtTENPO_SET() As Integer
    Public mintTENPO_Free_MAX As Integer
    Public gudtOutTable_1 As New DataTable

    ' 明細番号ごとの集計項目（空は項目なし）
    Private mstr明細() As String = {"", "KSUU", "", "", "", "URKEI", "OTAX", "ITAX", "", "", "", "NEBKM", "", "", "", "", "", "APOINT", "KPOINT", "TPOINT", ""}

    Private mlbl As New Label
    Private mpbr As New ProgressBar
    Private mbtn中止 As New Button
    Private mcmd As NpgsqlCommand
    Private mblnRun As Boolean

    Public Structure udtPara基本
        Public blnWhereFlag As Boolean
        Public lngFrom As Long
        Public lngTo As Long
        Public intGroup As Integer
    End Structure

    Public Structure udtPara取得
        Public blnGetFlag As Boolean
        Public intTotal41 As Integer
    End Structure

    Public Structure udtPara明細
        Public blnGetFlag As Boolean
    End Structure
#End Region

#Region "画面"
    Public Sub New()

        Me.Text = "集計合計"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.ControlBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ClientSize = New Size(320, 110)

        mlbl.SetBounds(10, 10, 300, 20)
        mpbr.SetBounds(10, 36, 300, 20)
        mpbr.Style = ProgressBarStyle.Marquee
        mbtn中止.SetBounds(120, 70, 80, 28)
        mbtn中止.Text = "中止"
        ' Close passes through OnFormClosing, which during a run cancels instead of closing.
        AddHandler mbtn中止.Click, Sub() Me.Close()

        Me.Controls.AddRange(New Control() {mlbl, mpbr, mbtn中止})
        Me.CancelButton = mbtn中止
        ' With DialogResult None the button never closes the form by itself. Esc clicks it through
        ' CancelButton.
        mbtn中止.DialogResult = DialogResult.None

    End Sub

    ''' <summary>表示された時に集計を始める（閉じるのは集計の後）</summary>
    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)

        MyBase.OnVisibleChanged(e)

        ' Runs each time the form becomes visible, so every ShowDialog starts a fresh run.
        If Me.Visible Then
            gblnCancel = False
            mblnRun = True
            If gobjCommDB.FncGET_MSG(MSG_I_37, MSG_I_37) Then mlbl.Text = gobjCommDB.mstrMsg_1
            mcmd = New NpgsqlCommand("", gcnnMate)
            sub集計SQL作成(mcmd)
            ' The query runs on a pool thread, so the marquee and the stop button stay responsive.
            Threading.Tasks.Task.Run(AddressOf sub集計実行)
        End If

    End Sub

    ''' <summary>集計中に閉じる時は中止：問合せを取り消し、終わるのを待ってから閉じる</summary>
    Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)

        ' While running, closing is refused: the flag is set and the query is cancelled. The
        ' worker then clears mblnRun and closes the form, which this time passes.
        If mblnRun Then
            gblnCancel = True
            mcmd.Cancel()
            e.Cancel = True
        End If

        MyBase.OnFormClosing(e)

    End Sub
#End Region

#Region "集計"
    ''' <summary>パラメーターを全て初期値に戻す（自由選択の店舗も）</summary>
    Public Sub subPara_new()

        ' ReDim without Preserve gives fresh structures with every flag False.
        ReDim gPara基本(10)
        ReDim gPara取得(41)
        ReDim gPara明細(20)
        mblnTenpoFree = False
        ReDim mudtTENPO_SET(-1)
        mintTENPO_Free_MAX = 0
        gblnCancel = False
        ' A fresh table, so results from a previous run are not returned.
        gudtOutTable_1 = New DataTable

    End Sub

    ''' <summary>取得種別（SYUBETU）の列名の頭。41 は intTotal41 = 1 の種別の合計。</summary>
    Private Function fnc種別名(ByVal intI As Integer) As String

        Select Case intI
            Case 2 : Return "URI_H"
            ' Kinds 5 to 14 map to URI_T1 to URI_T10. For example, kind 7 gives URI_T3.
            Case 5 To 14 : Return "URI_T" & (intI - 4)
            Case 16 : Return "URI_P"
            Case 26 : Return "NYU"
            Case 27 : Return "HARAI"
            Case 41 : Return "TOT1"
        End Select

        Return ""

    End Function

    ''' <summary>SQL を作り、値をパラメーターとして cmd へ</summary>
    Private Sub sub集計SQL作成(ByVal cmd As NpgsqlCommand)

        Dim lst種別 As New List(Of Integer)
        Dim lst合計 As New List(Of Integer)
        Dim strSQL As String = "SELECT TENPO AS ""GTENPO"", HIZUKE AS ""GDATE"""

        For inti As Integer = 1 To 40
            If gPara取得(inti).blnGetFlag Then
                lst種別.Add(inti)
                If gPara取得(inti).intTotal41 = 1 Then lst合計.Add(inti)
                ' Each chosen kind gets its own parameter S<n> holding n. Kinds with intTotal41 =
                ' 1 also go into the S41 list.
                cmd.Parameters.AddWithValue("S" & inti, inti)
            End If
        Next

        ' The bound is the smaller of the two arrays' upper bounds.
        For intj As Integer = 1 To Math.Min(UBound(gPara明細), UBound(mstr明細))
            If gPara明細(intj).blnGetFlag And mstr明細(intj) <> "" Then
                For Each inti As Integer In lst種別
                    ' A chosen kind with no prefix still filters rows but gets no column.
                    If fnc種別名(inti) <> "" Then
                        ' Kind 2 with detail 5 gives SUM(CASE WHEN SYUBETU = @S2 THEN URKEI ELSE 0
                        ' END) AS "URI_H_URKEI". The quotes keep the name's case.
                        strSQL &= ", SUM(CASE WHEN SYUBETU = @S" & inti & " THEN " & mstr明細(intj) & " ELSE 0 END) AS """ & fnc種別名(inti) & "_" & mstr明細(intj) & """"
                    End If
                Next
                If gPara取得(41).blnGetFlag Then
                    ' TOT1 adds up every kind listed in S41.
                    strSQL &= ", SUM(CASE WHEN SYUBETU = ANY(@S41) THEN " & mstr明細(intj) & " ELSE 0 END) AS ""TOT1_" & mstr明細(intj) & """"
                End If
            End If
        Next

        strSQL &= " FROM T_POSTOTAL WHERE KAISYA = @KAISYA AND SYUBETU = ANY(@SYUBETU)"
        cmd.Parameters.AddWithValue("KAISYA", gintIni会社)
        ' Only the chosen kinds are read. An empty list matches no rows.
        cmd.Parameters.AddWithValue("SYUBETU", lst種別.ToArray)
        ' S41 is always bound, even when no TOT1 column uses it.
        cmd.Parameters.AddWithValue("S41", lst合計.ToArray)

        With gPara基本(1)
            If .blnWhereFlag Then
                strSQL &= " AND HIZUKE BETWEEN @DFROM AND @DTO"
                ' Dates are bound as Long values and compared with HIZUKE.
                cmd.Parameters.AddWithValue("DFROM", .lngFrom)
                cmd.Parameters.AddWithValue("DTO", .lngTo)
            End If
        End With

        With gPara基本(3)
            ' In free-selection mode the chosen code array replaces the From/To range.
            If .blnWhereFlag And mblnTenpoFree Then
                strSQL &= " AND TENPO = ANY(@TENPO)"
                cmd.Parameters.AddWithValue("TENPO", mudtTENPO_SET)
            ElseIf .blnWhereFlag Then
                strSQL &= " AND TENPO BETWEEN @TFROM AND @TTO"
                cmd.Parameters.AddWithValue("TFROM", .lngFrom)
                cmd.Parameters.AddWithValue("TTO", .lngTo)
            End If
        End With

        ' One row per store and date, in that order.
        cmd.CommandText = strSQL & " GROUP BY TENPO, HIZUKE ORDER BY TENPO, HIZUKE"

    End Sub

    ''' <summary>
    ''' 問合せを１回行い、結果を gudtOutTable_1 へ（画面を止めないよう別スレッドで）。失敗（中止を含む）は
    ''' gblnCancel。終われば画面のスレッドで閉じる。
    ''' </summary>
    Private Sub sub集計実行()

        Dim dtb As New DataTable

        Try
            Using dr As NpgsqlDataReader = mcmd.ExecuteReader()
                ' One buffer is reused for every row. Rows.Add copies its values into each new
                ' row.
                Dim obj(dr.FieldCount - 1) As Object
                For inti As Integer = 0 To dr.FieldCount - 1
                    dtb.Columns.Add(dr.GetName(inti), dr.GetFieldType(inti))
                Next
                While dr.Read()
                    dr.GetValues(obj)
                    dtb.Rows.Add(obj)
                End While
            End Using
            ' Replaced only on success. After a failure the table from before this run remains.
            gudtOutTable_1 = dtb
        Catch ex As Exception
            ' Any exception, including the one caused by mcmd.Cancel, marks the run as failed.
            gblnCancel = True
        End Try

        mcmd.Dispose()
        ' Cleared before Close so that OnFormClosing lets the form close.
        mblnRun = False
        ' BeginInvoke runs Close on the UI thread that owns the form.
        Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close))

    End Sub
#End Region

End Class
