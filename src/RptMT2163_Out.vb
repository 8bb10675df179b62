''' <summary>
''' Daily accounting report for one month, with one group per store and store code 99999 as the
''' total group. Detail rows come from gdtbMain, one for each FetchData call, and the group header
''' lists the conditions chosen on gFrmプリント範囲.
''' </summary>
Public Class RptMT2163_Out
    Inherits DataDynamics.ActiveReports.ActiveReport

#Region "フィールドエリア"
    ''' <summary>
    ''' Serves both as the count of rows already handed to the report and as the index of the next
    ''' gdtbMain row to read. It starts at 0, and FetchData is the only code shown that advances it,
    ''' by one per delivered row.
    ''' </summary>
    Private mintI As Integer = 0 '設定したデータまでの件数
    ''' <summary>
    ''' Shading counter that Detail_Format reads and advances and GrpHead_Format resets to 1.
    ''' </summary>
    Dim mintDetailCnt As Integer = 1

    Private mintGyo As Integer          '印字行の変数
    Private mintDataMax As Integer      '印字範囲

    ''' <summary>
    ''' A field initializer runs when the report object is constructed, so the row count is taken
    ''' from gdtbMain at that moment. gdtbMain must already exist then, and rows added to it later
    ''' are never fetched. FetchData uses this value as its end bound, and DataInitialize hands it
    ''' to the progress display as the maximum.
    ''' </summary>
    Private mintDetailMax As Integer = gdtbMain.Rows.Count '明細ループ用

    Private mintMaxPage As Integer      '総ページ数を保持

    Private mintPage As Integer          '印刷ページ数
    Private mbln1LinePrint As Boolean    '1行目の印字済みフラグ
    Private mintTenpo As Integer        '店舗
    ''' <summary>
    ''' Holds the gdtbMain row that the current FetchData call is copying into the fields. It is
    ''' replaced on every call.
    ''' </summary>
    Private Row As DataRow

#End Region

#Region "プロパティエリア"
    ''' <summary>
    ''' The sections are declared WithEvents, so assigning them in InitializeReport attaches the
    ''' methods with Handles GrpHead.Format and Handles Detail.Format. While a field is still
    ''' Nothing, no handler for that section is wired.
    ''' </summary>
    Public WithEvents PageHeader As DataDynamics.ActiveReports.PageHeader = Nothing
    Private WithEvents GrpHead As DataDynamics.ActiveReports.GroupHeader = Nothing
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail = Nothing
    Private WithEvents GrpFoot As DataDynamics.ActiveReports.GroupFooter = Nothing
    Private WithEvents PageFooter As DataDynamics.ActiveReports.PageFooter = Nothing
#End Region

#Region "プライベートコントロール宣言"

    ''' <summary>
    ''' Each control field below is assigned in InitializeReport by its position inside its section
    ''' of the loaded layout, not by its name.
    ''' </summary>
    Private txtHead As DataDynamics.ActiveReports.TextBox
    Private lblDATE As DataDynamics.ActiveReports.Label
    Private Label1 As DataDynamics.ActiveReports.Label
    Private Label3 As DataDynamics.ActiveReports.Label
    Private txtPGMID As DataDynamics.ActiveReports.TextBox
    Private txtVer As DataDynamics.ActiveReports.TextBox
    Private txtPage As DataDynamics.ActiveReports.TextBox
    Private txtTotalPage As DataDynamics.ActiveReports.TextBox
    Private Label5 As DataDynamics.ActiveReports.Label
    Private Label6 As DataDynamics.ActiveReports.Label
    Private Label4 As DataDynamics.ActiveReports.Label
    Private txtSEQ As DataDynamics.ActiveReports.TextBox
    Private Line1 As DataDynamics.ActiveReports.Line
    Private lblTenpo As DataDynamics.ActiveReports.Label
    Private lblTenpoCD As DataDynamics.ActiveReports.Label
    Private lblTenpoNM As DataDynamics.ActiveReports.Label
    Private lbl1 As DataDynamics.ActiveReports.Label
    Private lbl2 As DataDynamics.ActiveReports.Label
    Private lbl3 As DataDynamics.ActiveReports.Label
    Private lbl4 As DataDynamics.ActiveReports.Label
    Private lbl5 As DataDynamics.ActiveReports.Label
    Private lbl6 As DataDynamics.ActiveReports.Label
    Private lbl1Kara As DataDynamics.ActiveReports.Label
    Private lbl2Kara As DataDynamics.ActiveReports.Label
    Private lbl4Kara As DataDynamics.ActiveReports.Label
    Private lbl3Kara As DataDynamics.ActiveReports.Label
    Private lbl1From As DataDynamics.ActiveReports.Label
    Private lbl1To As DataDynamics.ActiveReports.Label
    Private lbl2From As DataDynamics.ActiveReports.Label
    Private lbl2To As DataDynamics.ActiveReports.Label
    Private lbl3From As DataDynamics.ActiveReports.Label
    Private lbl4From As DataDynamics.ActiveReports.Label
    Private lbl3To As DataDynamics.ActiveReports.Label
    Private lbl4To As DataDynamics.ActiveReports.Label
    Private lbl5Kara As DataDynamics.ActiveReports.Label
    Private lbl6Kara As DataDynamics.ActiveReports.Label
    Private lbl5From As DataDynamics.ActiveReports.Label
    Private lbl6From As DataDynamics.ActiveReports.Label
    Private lbl5To As DataDynamics.ActiveReports.Label
    Private lbl6To As DataDynamics.ActiveReports.Label
    Private lbl7 As DataDynamics.ActiveReports.Label
    Private lbl8 As DataDynamics.ActiveReports.Label
    Private lbl7Kara As DataDynamics.ActiveReports.Label
    Private lbl8Kara As DataDynamics.ActiveReports.Label
    Private lbl7From As DataDynamics.ActiveReports.Label
    Private lbl8From As DataDynamics.ActiveReports.Label
    Private lbl7To As DataDynamics.ActiveReports.Label
    Private lbl8To As DataDynamics.ActiveReports.Label
    Private lbl9 As DataDynamics.ActiveReports.Label
    Private lbl10 As DataDynamics.ActiveReports.Label
    Private lbl9Kara As DataDynamics.ActiveReports.Label
    Private lbl9From As DataDynamics.ActiveReports.Label
    Private lbl10From As DataDynamics.ActiveReports.Label
    Private lbl9To As DataDynamics.ActiveReports.Label
    Private lbl10To As DataDynamics.ActiveReports.Label
    Private lbl10Kara As DataDynamics.ActiveReports.Label
    Private LineHead As DataDynamics.ActiveReports.Line
    Private lbl12 As DataDynamics.ActiveReports.Label
    Private lbl11 As DataDynamics.ActiveReports.Label
    Private lbl13 As DataDynamics.ActiveReports.Label
    Private txtH01 As DataDynamics.ActiveReports.TextBox
    Private txtH02 As DataDynamics.ActiveReports.TextBox
    Private txtH03 As DataDynamics.ActiveReports.TextBox
    Private txtH04 As DataDynamics.ActiveReports.TextBox
    Private txtH05 As DataDynamics.ActiveReports.TextBox
    Private txtH06 As DataDynamics.ActiveReports.TextBox
    Private txtH07 As DataDynamics.ActiveReports.TextBox
    Private txtH08 As DataDynamics.ActiveReports.TextBox
    Private txtH09 As DataDynamics.ActiveReports.TextBox
    Private txtH10 As DataDynamics.ActiveReports.TextBox
    Private txtH11 As DataDynamics.ActiveReports.TextBox
    Private txtH12 As DataDynamics.ActiveReports.TextBox
    Private txtH13 As DataDynamics.ActiveReports.TextBox
    Private txtH14 As DataDynamics.ActiveReports.TextBox
    Private txtH15 As DataDynamics.ActiveReports.TextBox
    Private txtH16 As DataDynamics.ActiveReports.TextBox
    Private txtH17 As DataDynamics.ActiveReports.TextBox
    Private txtH18 As DataDynamics.ActiveReports.TextBox
    Private txtYYMM As DataDynamics.ActiveReports.TextBox
    Private txtYoubi As DataDynamics.ActiveReports.TextBox
    Private txttenki As DataDynamics.ActiveReports.TextBox
    Private TextBox1 As DataDynamics.ActiveReports.TextBox
    Private TextBox2 As DataDynamics.ActiveReports.TextBox
    Private TextBox3 As DataDynamics.ActiveReports.TextBox
    Private TextBox4 As DataDynamics.ActiveReports.TextBox
    Private TextBox5 As DataDynamics.ActiveReports.TextBox
    Private TextBox6 As DataDynamics.ActiveReports.TextBox
    Private TextBox7 As DataDynamics.ActiveReports.TextBox
    Private TextBox8 As DataDynamics.ActiveReports.TextBox
    Private TextBox9 As DataDynamics.ActiveReports.TextBox
    Private TextBox10 As DataDynamics.ActiveReports.TextBox
    Private TextBox11 As DataDynamics.ActiveReports.TextBox
    Private TextBox12 As DataDynamics.ActiveReports.TextBox
    Private TextBox13 As DataDynamics.ActiveReports.TextBox
    Private TextBox14 As DataDynamics.ActiveReports.TextBox
    Private TextBox15 As DataDynamics.ActiveReports.TextBox
    Private TextBox16 As DataDynamics.ActiveReports.TextBox
    Private TextBox17 As DataDynamics.ActiveReports.TextBox
    Private TextBox18 As DataDynamics.ActiveReports.TextBox
    Private TextBox As DataDynamics.ActiveReports.TextBox
    Private Line As DataDynamics.ActiveReports.Line
    Private TextBox20 As DataDynamics.ActiveReports.TextBox
    Private TextBox21 As DataDynamics.ActiveReports.TextBox
    Private TextBox22 As DataDynamics.ActiveReports.TextBox
    Private TextBox23 As DataDynamics.ActiveReports.TextBox
    Private TextBox24 As DataDynamics.ActiveReports.TextBox
    Private TextBox25 As DataDynamics.ActiveReports.TextBox
    Private TextBox26 As DataDynamics.ActiveReports.TextBox
    Private TextBox27 As DataDynamics.ActiveReports.TextBox
    Private TextBox28 As DataDynamics.ActiveReports.TextBox
    Private TextBox29 As DataDynamics.ActiveReports.TextBox
    Private TextBox30 As DataDynamics.ActiveReports.TextBox
    Private TextBox31 As DataDynamics.ActiveReports.TextBox
    Private TextBox32 As DataDynamics.ActiveReports.TextBox
    Private TextBox33 As DataDynamics.ActiveReports.TextBox
    Private TextBox34 As DataDynamics.ActiveReports.TextBox
    Private TextBox35 As DataDynamics.ActiveReports.TextBox
    Private TextBox36 As DataDynamics.ActiveReports.TextBox
    Private TextBox37 As DataDynamics.ActiveReports.TextBox
    Private txtH19 As DataDynamics.ActiveReports.TextBox
    Private txtH20 As DataDynamics.ActiveReports.TextBox
    Private txtH21 As DataDynamics.ActiveReports.TextBox
#End Region

#Region "初期処理"

    ''' <summary>
    ''' The layout is loaded and every section and control field is bound here, before any report
    ''' event can run. DataInitialize and the Format handlers all read these fields.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        InitializeReport()

    End Sub

#Region "ActiveReports デザイナで生成されたコード "

    Public Sub InitializeReport()

        ' Reads the layout from the embedded resource named here. The name has to match how the
        ' layout file is embedded, or there is no layout for the section and control lookups below
        ' to read.
        Me.LoadLayout(Me.GetType(), "MT2163.RptMT2163_Out.rpx")
        ' Sections are looked up by the names stored in the layout, so renaming a section in the
        ' layout breaks this lookup and leaves its WithEvents field, and with it the handler,
        ' unset.
        Me.PageHeader = CType(Me.Sections("PageHeader"), DataDynamics.ActiveReports.PageHeader)
        Me.GrpHead = CType(Me.Sections("GrpHead"), DataDynamics.ActiveReports.GroupHeader)
        Me.Detail = CType(Me.Sections("Detail"), DataDynamics.ActiveReports.Detail)
        Me.GrpFoot = CType(Me.Sections("GrpFoot"), DataDynamics.ActiveReports.GroupFooter)
        Me.PageFooter = CType(Me.Sections("PageFooter"), DataDynamics.ActiveReports.PageFooter)

        ' Controls are taken by index within each section, so these fields depend on the control
        ' order saved in the layout. Inserting, deleting or reordering a control there shifts
        ' every later index. The cast then fails where the types differ, or quietly binds a field
        ' to the wrong control where they match.
        Me.txtHead = CType(Me.PageHeader.Controls(0), DataDynamics.ActiveReports.TextBox)
        Me.lblDATE = CType(Me.PageHeader.Controls(1), DataDynamics.ActiveReports.Label)
        Me.Label1 = CType(Me.PageHeader.Controls(2), DataDynamics.ActiveReports.Label)
        Me.Label3 = CType(Me.PageHeader.Controls(3), DataDynamics.ActiveReports.Label)
        Me.txtPGMID = CType(Me.PageHeader.Controls(4), DataDynamics.ActiveReports.TextBox)
        Me.txtVer = CType(Me.PageHeader.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.txtPage = CType(Me.PageHeader.Controls(6), DataDynamics.ActiveReports.TextBox)
        Me.txtTotalPage = CType(Me.PageHeader.Controls(7), DataDynamics.ActiveReports.TextBox)
        Me.Label5 = CType(Me.PageHeader.Controls(8), DataDynamics.ActiveReports.Label)
        Me.Label6 = CType(Me.PageHeader.Controls(9), DataDynamics.ActiveReports.Label)
        Me.Label4 = CType(Me.PageHeader.Controls(10), DataDynamics.ActiveReports.Label)
        Me.txtSEQ = CType(Me.PageHeader.Controls(11), DataDynamics.ActiveReports.TextBox)
        ' Indexes start again at 0 here because each section keeps its own Controls collection.
        ' Group header indexes 0 to 65 cover the store caption labels, the ten condition slots
        ' (each with lblN, lblNKara, lblNFrom and lblNTo), the three option labels lbl11 to lbl13,
        ' and the column headings txtH01 to txtH18.
        Me.Line1 = CType(Me.GrpHead.Controls(0), DataDynamics.ActiveReports.Line)
        Me.lblTenpo = CType(Me.GrpHead.Controls(1), DataDynamics.ActiveReports.Label)
        Me.lblTenpoCD = CType(Me.GrpHead.Controls(2), DataDynamics.ActiveReports.Label)
        Me.lblTenpoNM = CType(Me.GrpHead.Controls(3), DataDynamics.ActiveReports.Label)
        Me.lbl1 = CType(Me.GrpHead.Controls(4), DataDynamics.ActiveReports.Label)
        Me.lbl2 = CType(Me.GrpHead.Controls(5), DataDynamics.ActiveReports.Label)
        Me.lbl3 = CType(Me.GrpHead.Controls(6), DataDynamics.ActiveReports.Label)
        Me.lbl4 = CType(Me.GrpHead.Controls(7), DataDynamics.ActiveReports.Label)
        Me.lbl5 = CType(Me.GrpHead.Controls(8), DataDynamics.ActiveReports.Label)
        Me.lbl6 = CType(Me.GrpHead.Controls(9), DataDynamics.ActiveReports.Label)
        Me.lbl1Kara = CType(Me.GrpHead.Controls(10), DataDynamics.ActiveReports.Label)
        Me.lbl2Kara = CType(Me.GrpHead.Controls(11), DataDynamics.ActiveReports.Label)
        Me.lbl4Kara = CType(Me.GrpHead.Controls(12), DataDynamics.ActiveReports.Label)
        Me.lbl3Kara = CType(Me.GrpHead.Controls(13), DataDynamics.ActiveReports.Label)
        Me.lbl1From = CType(Me.GrpHead.Controls(14), DataDynamics.ActiveReports.Label)
        Me.lbl1To = CType(Me.GrpHead.Controls(15), DataDynamics.ActiveReports.Label)
        Me.lbl2From = CType(Me.GrpHead.Controls(16), DataDynamics.ActiveReports.Label)
        Me.lbl2To = CType(Me.GrpHead.Controls(17), DataDynamics.ActiveReports.Label)
        Me.lbl3From = CType(Me.GrpHead.Controls(18), DataDynamics.ActiveReports.Label)
        Me.lbl4From = CType(Me.GrpHead.Controls(19), DataDynamics.ActiveReports.Label)
        Me.lbl3To = CType(Me.GrpHead.Controls(20), DataDynamics.ActiveReports.Label)
        Me.lbl4To = CType(Me.GrpHead.Controls(21), DataDynamics.ActiveReports.Label)
        Me.lbl5Kara = CType(Me.GrpHead.Controls(22), DataDynamics.ActiveReports.Label)
        Me.lbl6Kara = CType(Me.GrpHead.Controls(23), DataDynamics.ActiveReports.Label)
        Me.lbl5From = CType(Me.GrpHead.Controls(24), DataDynamics.ActiveReports.Label)
        Me.lbl6From = CType(Me.GrpHead.Controls(25), DataDynamics.ActiveReports.Label)
        Me.lbl5To = CType(Me.GrpHead.Controls(26), DataDynamics.ActiveReports.Label)
        Me.lbl6To = CType(Me.GrpHead.Controls(27), DataDynamics.ActiveReports.Label)
        Me.lbl7 = CType(Me.GrpHead.Controls(28), DataDynamics.ActiveReports.Label)
        Me.lbl8 = CType(Me.GrpHead.Controls(29), DataDynamics.ActiveReports.Label)
        Me.lbl7Kara = CType(Me.GrpHead.Controls(30), DataDynamics.ActiveReports.Label)
        Me.lbl8Kara = CType(Me.GrpHead.Controls(31), DataDynamics.ActiveReports.Label)
        Me.lbl7From = CType(Me.GrpHead.Controls(32), DataDynamics.ActiveReports.Label)
        Me.lbl8From = CType(Me.GrpHead.Controls(33), DataDynamics.ActiveReports.Label)
        Me.lbl7To = CType(Me.GrpHead.Controls(34), DataDynamics.ActiveReports.Label)
        Me.lbl8To = CType(Me.GrpHead.Controls(35), DataDynamics.ActiveReports.Label)
        Me.lbl9 = CType(Me.GrpHead.Controls(36), DataDynamics.ActiveReports.Label)
        Me.lbl10 = CType(Me.GrpHead.Controls(37), DataDynamics.ActiveReports.Label)
        Me.lbl9Kara = CType(Me.GrpHead.Controls(38), DataDynamics.ActiveReports.Label)
        Me.lbl9From = CType(Me.GrpHead.Controls(39), DataDynamics.ActiveReports.Label)
        Me.lbl10From = CType(Me.GrpHead.Controls(40), DataDynamics.ActiveReports.Label)
        Me.lbl9To = CType(Me.GrpHead.Controls(41), DataDynamics.ActiveReports.Label)
        Me.lbl10To = CType(Me.GrpHead.Controls(42), DataDynamics.ActiveReports.Label)
        Me.lbl10Kara = CType(Me.GrpHead.Controls(43), DataDynamics.ActiveReports.Label)
        Me.LineHead = CType(Me.GrpHead.Controls(44), DataDynamics.ActiveReports.Line)
        Me.lbl12 = CType(Me.GrpHead.Controls(45), DataDynamics.ActiveReports.Label)
        Me.lbl11 = CType(Me.GrpHead.Controls(46), DataDynamics.ActiveReports.Label)
        Me.lbl13 = CType(Me.GrpHead.Controls(47), DataDynamics.ActiveReports.Label)
        Me.txtH01 = CType(Me.GrpHead.Controls(48), DataDynamics.ActiveReports.TextBox)
        Me.txtH02 = CType(Me.GrpHead.Controls(49), DataDynamics.ActiveReports.TextBox)
        Me.txtH03 = CType(Me.GrpHead.Controls(50), DataDynamics.ActiveReports.TextBox)
        Me.txtH04 = CType(Me.GrpHead.Controls(51), DataDynamics.ActiveReports.TextBox)
        Me.txtH05 = CType(Me.GrpHead.Controls(52), DataDynamics.ActiveReports.TextBox)
        Me.txtH06 = CType(Me.GrpHead.Controls(53), DataDynamics.ActiveReports.TextBox)
        Me.txtH07 = CType(Me.GrpHead.Controls(54), DataDynamics.ActiveReports.TextBox)
        Me.txtH08 = CType(Me.GrpHead.Controls(55), DataDynamics.ActiveReports.TextBox)
        Me.txtH09 = CType(Me.GrpHead.Controls(56), DataDynamics.ActiveReports.TextBox)
        Me.txtH10 = CType(Me.GrpHead.Controls(57), DataDynamics.ActiveReports.TextBox)
        Me.txtH11 = CType(Me.GrpHead.Controls(58), DataDynamics.ActiveReports.TextBox)
        Me.txtH12 = CType(Me.GrpHead.Controls(59), DataDynamics.ActiveReports.TextBox)
        Me.txtH13 = CType(Me.GrpHead.Controls(60), DataDynamics.ActiveReports.TextBox)
        Me.txtH14 = CType(Me.GrpHead.Controls(61), DataDynamics.ActiveReports.TextBox)
        Me.txtH15 = CType(Me.GrpHead.Controls(62), DataDynamics.ActiveReports.TextBox)
        Me.txtH16 = CType(Me.GrpHead.Controls(63), DataDynamics.ActiveReports.TextBox)
        Me.txtH17 = CType(Me.GrpHead.Controls(64), DataDynamics.ActiveReports.TextBox)
        Me.txtH18 = CType(Me.GrpHead.Controls(65), DataDynamics.ActiveReports.TextBox)
        ' The detail section supplies 21 controls, at indexes 0 to 20. The group footer below
        ' supplies 23, at indexes 0 to 22, and the last three of those are the headings txtH19 to
        ' txtH21.
        Me.txtYYMM = CType(Me.Detail.Controls(0), DataDynamics.ActiveReports.TextBox)
        Me.txtYoubi = CType(Me.Detail.Controls(1), DataDynamics.ActiveReports.TextBox)
        Me.txttenki = CType(Me.Detail.Controls(2), DataDynamics.ActiveReports.TextBox)
        Me.TextBox1 = CType(Me.Detail.Controls(3), DataDynamics.ActiveReports.TextBox)
        Me.TextBox2 = CType(Me.Detail.Controls(4), DataDynamics.ActiveReports.TextBox)
        Me.TextBox3 = CType(Me.Detail.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.TextBox4 = CType(Me.Detail.Controls(6), DataDynamics.ActiveReports.TextBox)
        Me.TextBox5 = CType(Me.Detail.Controls(7), DataDynamics.ActiveReports.TextBox)
        Me.TextBox6 = CType(Me.Detail.Controls(8), DataDynamics.ActiveReports.TextBox)
        Me.TextBox7 = CType(Me.Detail.Controls(9), DataDynamics.ActiveReports.TextBox)
        ' TextBox8 to TextBox12, at detail indexes 10 to 14, are the detail boxes
        ' FncTENDER_Name_Get hides one by one when a name lookup fails.
        Me.TextBox8 = CType(Me.Detail.Controls(10), DataDynamics.ActiveReports.TextBox)
        Me.TextBox9 = CType(Me.Detail.Controls(11), DataDynamics.ActiveReports.TextBox)
        Me.TextBox10 = CType(Me.Detail.Controls(12), DataDynamics.ActiveReports.TextBox)
        Me.TextBox11 = CType(Me.Detail.Controls(13), DataDynamics.ActiveReports.TextBox)
        Me.TextBox12 = CType(Me.Detail.Controls(14), DataDynamics.ActiveReports.TextBox)
        Me.TextBox13 = CType(Me.Detail.Controls(15), DataDynamics.ActiveReports.TextBox)
        Me.TextBox14 = CType(Me.Detail.Controls(16), DataDynamics.ActiveReports.TextBox)
        Me.TextBox15 = CType(Me.Detail.Controls(17), DataDynamics.ActiveReports.TextBox)
        Me.TextBox16 = CType(Me.Detail.Controls(18), DataDynamics.ActiveReports.TextBox)
        Me.TextBox17 = CType(Me.Detail.Controls(19), DataDynamics.ActiveReports.TextBox)
        Me.TextBox18 = CType(Me.Detail.Controls(20), DataDynamics.ActiveReports.TextBox)
        Me.TextBox = CType(Me.GrpFoot.Controls(0), DataDynamics.ActiveReports.TextBox)
        Me.Line = CType(Me.GrpFoot.Controls(1), DataDynamics.ActiveReports.Line)
        Me.TextBox20 = CType(Me.GrpFoot.Controls(2), DataDynamics.ActiveReports.TextBox)
        Me.TextBox21 = CType(Me.GrpFoot.Controls(3), DataDynamics.ActiveReports.TextBox)
        Me.TextBox22 = CType(Me.GrpFoot.Controls(4), DataDynamics.ActiveReports.TextBox)
        Me.TextBox23 = CType(Me.GrpFoot.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.TextBox24 = CType(Me.GrpFoot.Controls(6), DataDynamics.ActiveReports.TextBox)
        Me.TextBox25 = CType(Me.GrpFoot.Controls(7), DataDynamics.ActiveReports.TextBox)
        Me.TextBox26 = CType(Me.GrpFoot.Controls(8), DataDynamics.ActiveReports.TextBox)
        ' TextBox27 to TextBox31, at footer indexes 9 to 13, are the footer boxes hidden together
        ' with detail boxes TextBox8 to TextBox12.
        Me.TextBox27 = CType(Me.GrpFoot.Controls(9), DataDynamics.ActiveReports.TextBox)
        Me.TextBox28 = CType(Me.GrpFoot.Controls(10), DataDynamics.ActiveReports.TextBox)
        Me.TextBox29 = CType(Me.GrpFoot.Controls(11), DataDynamics.ActiveReports.TextBox)
        Me.TextBox30 = CType(Me.GrpFoot.Controls(12), DataDynamics.ActiveReports.TextBox)
        Me.TextBox31 = CType(Me.GrpFoot.Controls(13), DataDynamics.ActiveReports.TextBox)
        Me.TextBox32 = CType(Me.GrpFoot.Controls(14), DataDynamics.ActiveReports.TextBox)
        Me.TextBox33 = CType(Me.GrpFoot.Controls(15), DataDynamics.ActiveReports.TextBox)
        Me.TextBox34 = CType(Me.GrpFoot.Controls(16), DataDynamics.ActiveReports.TextBox)
        Me.TextBox35 = CType(Me.GrpFoot.Controls(17), DataDynamics.ActiveReports.TextBox)
        Me.TextBox36 = CType(Me.GrpFoot.Controls(18), DataDynamics.ActiveReports.TextBox)
        Me.TextBox37 = CType(Me.GrpFoot.Controls(19), DataDynamics.ActiveReports.TextBox)
        Me.txtH19 = CType(Me.GrpFoot.Controls(20), DataDynamics.ActiveReports.TextBox)
        Me.txtH20 = CType(Me.GrpFoot.Controls(21), DataDynamics.ActiveReports.TextBox)
        Me.txtH21 = CType(Me.GrpFoot.Controls(22), DataDynamics.ActiveReports.TextBox)
    End Sub

#End Region

#End Region

#Region " 各種イベント"

    '-----------------------------------------------------------------------------------------------
    '  MT2163　売上月次推移分析表(店別・　月別)
    '-----------------------------------------------------------------------------------------------
    '
    '   機能：レイアウトのロード
    '
    '   返り値： なし
    '
    '   機能説明： なし
    '
    '   備考： なし
    '
    '
    '-----------------------------------------------------------------------------------------------

    Private Sub RptMT2163_Out_DataInitialize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DataInitialize

        '2012/11/22 --------------------ここから-----------------
        If gintIniTotalPage = 1 Then
            ' DataInitialize runs once, before the first FetchData call. It sets up the
            ' page-number controls, fills the condition labels, registers the fields and fills the
            ' header fields, in that order. This block runs only when gintIniTotalPage is 1: it
            ' moves Label6, makes txtTotalPage's running summary span the whole report and hides
            ' txtPage and Label5. With any other value the layout's own settings for these four
            ' controls stay as loaded.
            Label6.Left = 9.66
            Me.txtTotalPage.SummaryRunning = DataDynamics.ActiveReports.SummaryRunning.All
            Me.txtPage.Visible = False
            Me.Label5.Visible = False
        End If
        '2012/11/22 --------------------ここまで-----------------

        '印字条件記述
        Call sub検索条件設定処理()


        ' Registers the unbound field names that this method and FetchData write through
        ' Fields(name). A value can only be stored under a name added here, and a layout control
        ' bound to one of these names shows what FetchData last put there. The same spelling has
        ' to be kept in all three places: here, in the writes below, and in the layout.
        Me.Fields.Add("PGMID")
        Me.Fields.Add("VER")
        Me.Fields.Add("SEQ")
        Me.Fields.Add("DATE")
        Me.Fields.Add("TITLE")
        Me.Fields.Add("TENPO_CD")
        Me.Fields.Add("BUMON_CD")
        Me.Fields.Add("TENPOBUMON_KEY")
        Me.Fields.Add("YYMM")
        Me.Fields.Add("YOUBI")
        Me.Fields.Add("TENKI")
        Me.Fields.Add("KYAKU")
        Me.Fields.Add("ALLURI")
        Me.Fields.Add("NEBI")
        Me.Fields.Add("HEN")
        Me.Fields.Add("URI")
        Me.Fields.Add("TAX")
        Me.Fields.Add("TURI")
        Me.Fields.Add("TEN01")
        Me.Fields.Add("TEN02")
        Me.Fields.Add("TEN03")
        Me.Fields.Add("TEN04")
        Me.Fields.Add("TEN05")
        Me.Fields.Add("TEN99")
        Me.Fields.Add("NYU")
        Me.Fields.Add("SYU")
        Me.Fields.Add("PIN")
        Me.Fields.Add("POUT")
        Me.Fields.Add("PADJ")

        'カウンター初期化
        mintDetailCnt = 0
        ' Page count, line count and the first-line flag get their starting values here, before
        ' any row is fetched.
        mintPage = 0
        mintGyo = 0
        mbln1LinePrint = True

        'ヘッダー編集
        Fields("TITLE").Value = gHeaderTitle & "(" & gFrmプリント範囲.txt年月From.Text.Trim & ")"

        '発行日付・プログラムＩＤ・バージョン
        Fields("PGMID").Value = gstrPGMID
        ' PGMID and VER are copied from globals as they are. SEQ uses "#######0", which prints at
        ' least one digit and no thousands separator: 0 prints "0" and 1234 prints "1234".
        Fields("VER").Value = gstrVER
        Fields("SEQ").Value = Format(gobjCommDB.mintPrintSEQ_999, "#######0")

        ' Now is read once, while the report is initialized, so every page carries that same
        ' timestamp rather than the time the page itself was printed. The caption characters in
        ' the pattern are not format codes and print literally in front of the date and time.
        Me.Fields("DATE").Value = Format(Now, "印字日時 : yyyy年MM月dd日 HH:mm:ss")

        'プログレスバー入力されている場合のプログレスバー設定
        gcntFP.mcntFPintPbar(0) = mintDetailMax


    End Sub

#End Region

    '-----------------------------------------------------------------------------------------------
    '   機能：明細データの設定
    '   返り値： なし
    '   機能説明： なし
    '   備考： なし
    '-----------------------------------------------------------------------------------------------
    Private Sub RptMT2163_Out_FetchData(ByVal sender As Object, ByVal eArgs As DataDynamics.ActiveReports.ActiveReport.FetchEventArgs) Handles MyBase.FetchData

        'EOFならイベントを終了
        If Me.mintI > mintDetailMax - 1 Then
            ' FetchData is raised once per record until EOF is set. This test ends the data once
            ' mintI has passed the last index. With 3 rows, the calls with mintI 0, 1 and 2
            ' deliver rows and the fourth call sets EOF. With an empty gdtbMain, mintDetailMax is
            ' 0, so the very first call ends the data and no detail row prints.
            eArgs.EOF = True
            Exit Sub
        End If

        ' Rows are read in the order they stand in gdtbMain; nothing here sorts or filters them.
        ' TENPO_CD is formatted with "####0" on the next line, so 12 prints "12", 0 prints "0" and
        ' 99999 prints "99999", which is the text GrpHead_Format turns back into a number.
        Row = gdtbMain.Rows(mintI)

        'ワークテーブル⇒帳票
        Me.Fields("TENPO_CD").Value = Format(Row("TENPO"), "####0")
        ' The DATE column goes through CInt and only its last four digits are kept, printed as two
        ' pairs around a slash. 12345678 gives 5678 and prints "56/78", while 7 prints "00/07"
        ' because "00/00" pads with zeros. A DBNull or non-numeric value makes CInt throw.
        Me.Fields("YYMM").Value = Format(CInt(Row("DATE")) Mod 10000, "00/00")
        ' YOUBI and TENKI are passed through as text unchanged. CStr throws on DBNull, so both
        ' columns need a value in every row.
        Me.Fields("YOUBI").Value = CStr(Row("YOUBI"))
        Me.Fields("TENKI").Value = CStr(Row("TENKI"))
        ' Counts and amounts go through CLng, so each column must hold a number. The "#,##0"
        ' columns (KYAKU, ALLURI, URI, TURI) print 0 as "0", while the "#,###" columns print 0 as
        ' an empty cell. In both patterns 1234567 prints as "1,234,567".
        Me.Fields("KYAKU").Value = Format(CLng(Row("KYAKU")), "#,##0")
        Me.Fields("ALLURI").Value = Format(CLng(Row("ALLURI")), "#,##0")
        Me.Fields("NEBI").Value = Format(CLng(Row("NEBI")), "#,###")
        Me.Fields("HEN").Value = Format(CLng(Row("HEN")), "#,###")
        Me.Fields("URI").Value = Format(CLng(Row("URI")), "#,##0")
        Me.Fields("TAX").Value = Format(CLng(Row("TAX")), "#,###")
        Me.Fields("TURI").Value = Format(CLng(Row("TURI")), "#,##0")
        Me.Fields("TEN01").Value = Format(CLng(Row("TEN01")), "#,###")
        Me.Fields("TEN02").Value = Format(CLng(Row("TEN02")), "#,###")
        Me.Fields("TEN03").Value = Format(CLng(Row("TEN03")), "#,###")
        Me.Fields("TEN04").Value = Format(CLng(Row("TEN04")), "#,###")
        Me.Fields("TEN05").Value = Format(CLng(Row("TEN05")), "#,###")
        ' TEN99 has no column of its own: it is the sum of TEN06 to TEN10. For example 100, 0, 50,
        ' 0 and 0 print "150", and five zeros print nothing because of the "#,###" pattern.
        Me.Fields("TEN99").Value = Format(CLng(Row("TEN06")) + CLng(Row("TEN07")) + CLng(Row("TEN08")) + CLng(Row("TEN09")) + CLng(Row("TEN10")), "#,###")
        Me.Fields("NYU").Value = Format(CLng(Row("NYU")), "#,###")
        Me.Fields("SYU").Value = Format(CLng(Row("SYU")), "#,###")
        Me.Fields("PIN").Value = Format(CLng(Row("PIN")), "#,###")
        Me.Fields("POUT").Value = Format(CLng(Row("POUT")), "#,###")
        Me.Fields("PADJ").Value = Format(CLng(Row("PADJ")), "#,###")

        ' The index moves on only after every field has been filled, so a conversion error on a
        ' row leaves mintI still pointing at that row.
        mintI = mintI + 1
        'プログレスバー設定
        gcntFP.mcntFPintPbar(1) = mintI
        ' Progress slot 1 receives the number of rows done, against the maximum stored in slot 0
        ' by DataInitialize. The display routine is then called with argument 6 once for every row
        ' delivered.
        gcntFP.cntsubFP_Disp(6)
        ' Setting EOF to False tells the engine this call delivered a record, so it formats a
        ' detail row and raises FetchData again.
        eArgs.EOF = False
    End Sub

    Private Sub Detail_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail.Format
        ' Each detail row adds a bookmark built from the current group header's store code and
        ' name labels, which GrpHead_Format has already filled. For the total group the code label
        ' is hidden but its text still reads 99999, so the caption becomes "(店舗：99999)店舗合計".
        Detail.AddBookmark("(店舗：" & Me.lblTenpoCD.Text & ")" & Me.lblTenpoNM.Text)

        ' Shading follows the parity of mintDetailCnt. After GrpHead_Format sets it to 1, a
        ' group's rows print White, WhiteSmoke, White and so on, so each group starts with a white
        ' row.
        If (mintDetailCnt Mod 2 = 0) Then
            Me.Detail.BackColor = Color.WhiteSmoke()
        Else
            Me.Detail.BackColor = Color.White()
        End If

        ' The counter advances only after the colour is chosen, so the next row takes the other
        ' shade.
        mintDetailCnt = mintDetailCnt + 1

    End Sub

    Private Sub GrpHead_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrpHead.Format

        ' The store code is read back from the group header label's text, which must hold a whole
        ' number; CInt throws on empty or non-numeric text. The value 99999 marks the total group.
        Select Case CInt(lblTenpoCD.Text)
            Case 99999
                '店舗合計の時は、店舗コードを非表示にする
                lblTenpoCD.Visible = False
                ' For the total group the code is hidden and the name label shows a fixed caption
                ' instead of a looked-up name.
                lblTenpoNM.Text = "店舗合計"
            Case Else
                ' Visibility is set in both branches because a label keeps its state from one
                ' group to the next. Without this line, a store group printed after the total
                ' group would keep its code hidden.
                lblTenpoCD.Visible = True
                ' Any other code gets its name from FncTenpo_Nm_Get, called with the same integer
                ' code.
                lblTenpoNM.Text = FncTenpo_Nm_Get(CInt(lblTenpoCD.Text))
        End Select

        ' Restarts the shading sequence for the new group, as described in Detail_Format.
        mintDetailCnt = 1

    End Sub


    '-----------------------------------------------------------------------------------------------
    '-----------------------------------------------------------------------------------------------

    Private Sub sub検索条件設定処理()

        ' Builds the print-condition list in three steps: create the columns, add one row per
        ' active condition, then reorder the rows by POSY before writing them into the label
        ' slots. It also fills the option labels and column headings. It must run after
        ' InitializeReport, since it writes to layout controls.
        Dim dtbTitle As New DataTable
        Dim dtvView As DataView
        Dim drwdata As DataRowView
        Dim dtbData As DataTable
        ' j starts at -1 so that, after Sub検索条件格納 has added n rows, it equals n - 1, the upper
        ' bound Sub検索条件設定 loops to. With no rows it stays at -1, and no slot is touched.
        Dim j As Integer = -1
        ' The sort key puts rows in ascending POSY order, so slots follow each item's Y position
        ' rather than the item order 1 to 23 in which rows were added.
        Dim strSort As String = " POSY "   'チェック順に取得するように設定

        'dataView作成
        Call subdtbTitle_New_Set(dtbTitle)

        '帳票スタイル作成
        Call Sub検索条件格納(dtbTitle, j)

        'dataView作成　'印字順にソートしてビルド
        dtvView = dtbTitle.DefaultView
        ' Clone copies only the table's schema, so dtbData starts empty with the same columns.
        dtbData = dtbTitle.Clone

        ' The sort is applied to the view only; the rows in dtbTitle itself stay in the order they
        ' were added.
        dtvView.Sort = strSort

        ' Walking the sorted view yields rows in POSY order, and ImportRow copies each one into
        ' dtbData. dtbData therefore holds the sorted order physically, and index j in Sub検索条件設定
        ' follows it.
        For Each drwdata In dtvView
            dtbData.ImportRow(drwdata.Row)
        Next

        'ソート後のテーブル格納
        dtbTitle.Clear()
        ' After the clear, the local variable points at the sorted copy. The copy has the same row
        ' count, so j is still its last valid index.
        dtbTitle = dtbData

        '印字データ作成
        Call Sub検索条件設定(dtbTitle, j)

        ' Only the local reference is dropped; the labels already hold their text.
        dtbTitle = Nothing

        'ラジオボタン１
        Dim intRbn2 As Integer = 2
        ' Option entry 2 drives lbl11. When the entry's flag is 1, the label is shown and gets the
        ' group-box name, two spaces, then the choice name picked by gintRbn2_Type; type 3, for
        ' example, uses mstrchkNm3. A type outside 1 to 8 leaves the label visible with the text
        ' from the layout.
        If gudtラジオボックス項目Data(intRbn2).mintFlag = 1 Then
            Me.lbl11.Visible = True
            Select Case gintRbn2_Type
                Case 1
                    Me.lbl11.Text = gudtラジオボックス項目Data(intRbn2).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intRbn2).mstrchkNm1
                Case 2
                    Me.lbl11.Text = gudtラジオボックス項目Data(intRbn2).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intRbn2).mstrchkNm2
                Case 3
                    Me.lbl11.Text = gudtラジオボックス項目Data(intRbn2).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intRbn2).mstrchkNm3
                Case 4
                    Me.lbl11.Text = gudtラジオボックス項目Data(intRbn2).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intRbn2).mstrchkNm4
                Case 5
                    Me.lbl11.Text = gudtラジオボックス項目Data(intRbn2).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intRbn2).mstrchkNm5
                Case 6
                    Me.lbl11.Text = gudtラジオボックス項目Data(intRbn2).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intRbn2).mstrchkNm6
                Case 7
                    Me.lbl11.Text = gudtラジオボックス項目Data(intRbn2).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intRbn2).mstrchkNm7
                Case 8
                    Me.lbl11.Text = gudtラジオボックス項目Data(intRbn2).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intRbn2).mstrchkNm8
            End Select
        End If
        'ラジオボタン２
        Dim intRbn1 As Integer = 1
        ' Option entry 1 drives lbl12 the same way, with gintRbn1_Type picking the choice name.
        ' With any flag other than 1 the label keeps the visibility the layout gave it.
        If gudtラジオボックス項目Data(intRbn1).mintFlag = 1 Then
            Me.lbl12.Visible = True
            Select Case gintRbn1_Type
                Case 1
                    Me.lbl12.Text = gudtラジオボックス項目Data(intRbn1).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intRbn1).mstrchkNm1
                Case 2
                    Me.lbl12.Text = gudtラジオボックス項目Data(intRbn1).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intRbn1).mstrchkNm2
                Case 3
                    Me.lbl12.Text = gudtラジオボックス項目Data(intRbn1).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intRbn1).mstrchkNm3
                Case 4
                    Me.lbl12.Text = gudtラジオボックス項目Data(intRbn1).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intRbn1).mstrchkNm4
                Case 5
                    Me.lbl12.Text = gudtラジオボックス項目Data(intRbn1).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intRbn1).mstrchkNm5
                Case 6
                    Me.lbl12.Text = gudtラジオボックス項目Data(intRbn1).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intRbn1).mstrchkNm6
                Case 7
                    Me.lbl12.Text = gudtラジオボックス項目Data(intRbn1).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intRbn1).mstrchkNm7
                Case 8
                    Me.lbl12.Text = gudtラジオボックス項目Data(intRbn1).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intRbn1).mstrchkNm8
            End Select
        End If

        'ラジオボタン３
        Dim intRbn3 As Integer = 3
        ' Option entry 3 drives lbl13, with gintRbn3_Type picking the choice name under the same
        ' rules.
        If gudtラジオボックス項目Data(intRbn3).mintFlag = 1 Then
            Me.lbl13.Visible = True
            Select Case gintRbn3_Type
                Case 1
                    Me.lbl13.Text = gudtラジオボックス項目Data(intRbn3).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intRbn3).mstrchkNm1
                Case 2
                    Me.lbl13.Text = gudtラジオボックス項目Data(intRbn3).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intRbn3).mstrchkNm2
                Case 3
                    Me.lbl13.Text = gudtラジオボックス項目Data(intRbn3).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intRbn3).mstrchkNm3
                Case 4
                    Me.lbl13.Text = gudtラジオボックス項目Data(intRbn3).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intRbn3).mstrchkNm4
                Case 5
                    Me.lbl13.Text = gudtラジオボックス項目Data(intRbn3).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intRbn3).mstrchkNm5
                Case 6
                    Me.lbl13.Text = gudtラジオボックス項目Data(intRbn3).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intRbn3).mstrchkNm6
                Case 7
                    Me.lbl13.Text = gudtラジオボックス項目Data(intRbn3).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intRbn3).mstrchkNm7
                Case 8
                    Me.lbl13.Text = gudtラジオボックス項目Data(intRbn3).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intRbn3).mstrchkNm8
            End Select
        End If

        '明細ヘッダー部設定
        Dim intテナント項目 As Integer = 1
        ' Entry 1 of the header-name table supplies the store caption, and entry 2 supplies the
        ' column headings.
        Dim int帳票ヘッダー項目 As Integer = 2
        ' The store caption gets " :" appended, so a name "X" prints as "X :".
        lblTenpo.Text = gudt帳票ヘッダー項目Data(intテナント項目).mstrHeaderNm1 & " :"
        ' Headings 1 to 10 come straight from names 1 to 10 of entry 2.
        txtH01.Text = gudt帳票ヘッダー項目Data(int帳票ヘッダー項目).mstrHeaderNm1
        txtH02.Text = gudt帳票ヘッダー項目Data(int帳票ヘッダー項目).mstrHeaderNm2
        txtH03.Text = gudt帳票ヘッダー項目Data(int帳票ヘッダー項目).mstrHeaderNm3
        txtH04.Text = gudt帳票ヘッダー項目Data(int帳票ヘッダー項目).mstrHeaderNm4
        txtH05.Text = gudt帳票ヘッダー項目Data(int帳票ヘッダー項目).mstrHeaderNm5
        txtH06.Text = gudt帳票ヘッダー項目Data(int帳票ヘッダー項目).mstrHeaderNm6
        txtH07.Text = gudt帳票ヘッダー項目Data(int帳票ヘッダー項目).mstrHeaderNm7
        txtH08.Text = gudt帳票ヘッダー項目Data(int帳票ヘッダー項目).mstrHeaderNm8
        txtH09.Text = gudt帳票ヘッダー項目Data(int帳票ヘッダー項目).mstrHeaderNm9
        txtH10.Text = gudt帳票ヘッダー項目Data(int帳票ヘッダー項目).mstrHeaderNm10
        ' Headings 11 to 15 come from FncTENDER_Name_Get, which may also hide that column's detail
        ' and footer boxes. From txtH16 on, entry 2's names 11 to 16 are used, so the heading
        ' number runs five ahead of the name number.
        txtH11.Text = FncTENDER_Name_Get(1)
        txtH12.Text = FncTENDER_Name_Get(2)
        txtH13.Text = FncTENDER_Name_Get(3)
        txtH14.Text = FncTENDER_Name_Get(4)
        txtH15.Text = FncTENDER_Name_Get(5)
        txtH16.Text = gudt帳票ヘッダー項目Data(int帳票ヘッダー項目).mstrHeaderNm11
        txtH17.Text = gudt帳票ヘッダー項目Data(int帳票ヘッダー項目).mstrHeaderNm12
        txtH18.Text = gudt帳票ヘッダー項目Data(int帳票ヘッダー項目).mstrHeaderNm13
        ' txtH19 to txtH21 sit in the group footer, not the group header, but are filled from the
        ' same entry.
        txtH19.Text = gudt帳票ヘッダー項目Data(int帳票ヘッダー項目).mstrHeaderNm14
        txtH20.Text = gudt帳票ヘッダー項目Data(int帳票ヘッダー項目).mstrHeaderNm15
        txtH21.Text = gudt帳票ヘッダー項目Data(int帳票ヘッダー項目).mstrHeaderNm16

    End Sub

    ''' <summary>
    ''' Looks up one name for index intI through the shared gobjSName object: the company comes from
    ''' gintIni会社, the main key is 7 and the sub key is intI, then fncSname_Check decides. On
    ''' success the name is returned. Otherwise an empty string is returned and, for intI 1 to 5,
    ''' detail box TextBox(7+intI) and footer box TextBox(26+intI) are hidden, e.g. TextBox8 and
    ''' TextBox27 for index 1.
    ''' </summary>
    Private Function FncTENDER_Name_Get(ByVal intI As Integer) As String

        ' The empty default becomes the heading text whenever the lookup fails.
        Dim strName As String = ""

        ' gobjSName is shared state. These assignments overwrite whatever an earlier caller left
        ' on it, and the result is read from the same object right after the check, so the
        ' set-check-read order must stay together.
        With gobjSName
            .mintKaisya = gintIni会社
            .mintMain = 7
            .mlngSub = intI
            If .fncSname_Check = True Then
                strName = .mstrSname_Name
            Else
                ' Only indexes 1 to 5 hide controls; any other index with a failed lookup just
                ' returns "". For example, a failure for index 3 hides TextBox10 and TextBox29 and
                ' leaves txtH13 blank.
                Select Case intI
                    Case 1
                        TextBox8.Visible = False
                        TextBox27.Visible = False
                    Case 2
                        TextBox9.Visible = False
                        TextBox28.Visible = False
                    Case 3
                        TextBox10.Visible = False
                        TextBox29.Visible = False
                    Case 4
                        TextBox11.Visible = False
                        TextBox30.Visible = False
                    Case 5
                        TextBox12.Visible = False
                        TextBox31.Visible = False
                End Select
            End If
        End With

        Return strName

    End Function

    '-----------------------------------------------------------------------------------------------
    '-----------------------------------------------------------------------------------------------

    Private Sub subdtbTitle_New_Set(ByRef dtbTitle As DataTable)

        ' Clear removes rows only. The method expects a table that does not yet have these
        ' columns, because adding a column name that already exists raises an exception.
        dtbTitle.Clear()

        'テーブル項目作成
        dtbTitle.Columns.Add("NAME", GetType(String))             '項目名
        ' POSY is the sort key sub検索条件設定処理 uses to order the slots.
        dtbTitle.Columns.Add("POSY", GetType(Int32))              '印字年表示Ｙ座標
        dtbTitle.Columns.Add("FROM", GetType(String))             'From値
        dtbTitle.Columns.Add("TO", GetType(String))              'To値
        ' A TOFLAG of 1 makes Sub検索条件設定 show the To part of a slot; any other value leaves it as
        ' the layout set it.
        dtbTitle.Columns.Add("TOFLAG", GetType(Int32))            'To表示フラグ
        'デフォールト値設定
        dtbTitle.Columns("NAME").DefaultValue = ""             '項目名
        dtbTitle.Columns("POSY").DefaultValue = 0              '印字年表示Ｙ座標
        dtbTitle.Columns("FROM").DefaultValue = ""             'From値
        dtbTitle.Columns("TO").DefaultValue = ""              'To値
        dtbTitle.Columns("TOFLAG").DefaultValue = 0            'To表示フラグ
    End Sub

    '-----------------------------------------------------------------------------------------------
    '-----------------------------------------------------------------------------------------------

    Private Sub Sub検索条件格納(ByRef dtbTitle As DataTable, ByRef intJ As Integer)

        ' Walks condition items 1 to 23 of gFrmプリント範囲 and adds one row for each item that is
        ' switched on. Each row takes POSY from the item, the item name with every "*" removed
        ' ("*店舗" becomes "店舗"), the From and To text from that item's own text boxes, and TOFLAG
        ' from the item. intJ rises by one for each row added.
        Dim dtbRow As DataRow
        Dim objData As Frmプリント範囲.mFrmプリント範囲

        ' Each Case number is the item's index in gudt項目Data and pairs it with its own pair of
        ' text boxes on the form. Adding an item therefore takes both a new Case here and a
        ' matching entry in that array.
        For i As Integer = 1 To 23

            objData = gFrmプリント範囲

            Select Case i
                Case 1
                    ' Item 1 is added when its flag is 1 or when gintIni処理店舗 is not 99999, so a
                    ' run for a single store always lists the store. Only a 99999 run also stores
                    ' the To text and the item's TOFLAG. In any other run TO stays "" and TOFLAG
                    ' stays 0, and only the From store prints.
                    If objData.gudt項目Data(i).mintFlag = 1 Or Not (gintIni処理店舗 = 99999) Then
                        intJ = intJ + 1
                        dtbRow = dtbTitle.NewRow
                        dtbRow("POSY") = objData.gudt項目Data(i).mintPosY
                        dtbRow("NAME") = Replace(objData.gudt項目Data(i).mstrName, "*", "")
                        dtbRow("FROM") = gFrmプリント範囲.txt店舗From.Text
                        If gintIni処理店舗 = 99999 Then
                            dtbRow("TO") = gFrmプリント範囲.txt店舗To.Text
                            dtbRow("TOFLAG") = objData.gudt項目Data(i).mintToTxtFlag
                        End If
                        dtbTitle.Rows.Add(dtbRow)
                    End If
                    '2015/02/12 ADD BEGIN
                    '"自由選択"　Fromの表示を追加
                    If objData.gudt項目Data(i).mintFlag = 10 Or objData.gudt項目Data(i).mintFlag = 11 Then
                        ' Flags 10 and 11 add a row whose From is the fixed text 自由選択, with no To
                        ' part. This test is separate from the one above, so with flag 10 and a
                        ' store other than 99999, item 1 yields two rows with the same POSY.
                        intJ = intJ + 1
                        dtbRow = dtbTitle.NewRow
                        dtbRow("POSY") = objData.gudt項目Data(i).mintPosY
                        dtbRow("NAME") = Replace(objData.gudt項目Data(i).mstrName, "*", "")
                        dtbRow("FROM") = "自由選択"
                        dtbRow("TO") = ""
                        dtbRow("TOFLAG") = 0
                        dtbTitle.Rows.Add(dtbRow)
                    End If
                    '2015/02/12 ADD E N D
                Case 2
                    ' Item 2 depends on lbl年月 being visible on the form, not on the item's flag,
                    ' and it always stores both the From and the To text.
                    If gFrmプリント範囲.lbl年月.Visible = True Then
                        intJ = intJ + 1
                        dtbRow = dtbTitle.NewRow
                        dtbRow("POSY") = objData.gudt項目Data(i).mintPosY
                        dtbRow("NAME") = Replace(objData.gudt項目Data(i).mstrName, "*", "")
                        dtbRow("FROM") = gFrmプリント範囲.txt年月From.Text
                        dtbRow("TO") = gFrmプリント範囲.txt年月To.Text
                        dtbRow("TOFLAG") = objData.gudt項目Data(i).mintToTxtFlag
                        dtbTitle.Rows.Add(dtbRow)
                    End If
                Case 3
                    ' Item 3 stores TO and TOFLAG only while txt日付To is visible on the form.
                    ' Otherwise the column defaults keep the To part hidden.
                    If objData.gudt項目Data(i).mintFlag = 1 Then
                        intJ = intJ + 1
                        dtbRow = dtbTitle.NewRow
                        dtbRow("POSY") = objData.gudt項目Data(i).mintPosY
                        dtbRow("NAME") = Replace(objData.gudt項目Data(i).mstrName, "*", "")
                        dtbRow("FROM") = gFrmプリント範囲.txt日付From.Text
                        If gFrmプリント範囲.txt日付To.Visible = True Then
                            dtbRow("TO") = gFrmプリント範囲.txt日付To.Text
                            dtbRow("TOFLAG") = objData.gudt項目Data(i).mintToTxtFlag
                        End If
                        dtbTitle.Rows.Add(dtbRow)
                    End If
                Case 4
                    ' Items 4 to 23 follow one pattern: flag 1 adds a row with the item's own From
                    ' and To text and its TOFLAG. Any other flag adds nothing, apart from the 自由選択
                    ' rows some items add.
                    If objData.gudt項目Data(i).mintFlag = 1 Then
                        intJ = intJ + 1
                        dtbRow = dtbTitle.NewRow
                        dtbRow("POSY") = objData.gudt項目Data(i).mintPosY
                        dtbRow("NAME") = Replace(objData.gudt項目Data(i).mstrName, "*", "")
                        dtbRow("FROM") = gFrmプリント範囲.txt大分類From.Text
                        dtbRow("TO") = gFrmプリント範囲.txt大分類To.Text
                        dtbRow("TOFLAG") = objData.gudt項目Data(i).mintToTxtFlag
                        dtbTitle.Rows.Add(dtbRow)
                    End If
                Case 5
                    If objData.gudt項目Data(i).mintFlag = 1 Then
                        intJ = intJ + 1
                        dtbRow = dtbTitle.NewRow
                        dtbRow("POSY") = objData.gudt項目Data(i).mintPosY
                        dtbRow("NAME") = Replace(objData.gudt項目Data(i).mstrName, "*", "")
                        dtbRow("FROM") = gFrmプリント範囲.txt分類From.Text
                        dtbRow("TO") = gFrmプリント範囲.txt分類To.Text
                        dtbRow("TOFLAG") = objData.gudt項目Data(i).mintToTxtFlag
                        dtbTitle.Rows.Add(dtbRow)
                    End If
                Case 6
                    If objData.gudt項目Data(i).mintFlag = 1 Then
                        intJ = intJ + 1
                        dtbRow = dtbTitle.NewRow
                        dtbRow("POSY") = objData.gudt項目Data(i).mintPosY
                        dtbRow("NAME") = Replace(objData.gudt項目Data(i).mstrName, "*", "")
                        dtbRow("FROM") = gFrmプリント範囲.txt部門From.Text
                        dtbRow("TO") = gFrmプリント範囲.txt部門To.Text
                        dtbRow("TOFLAG") = objData.gudt項目Data(i).mintToTxtFlag
                        dtbTitle.Rows.Add(dtbRow)
                    End If
                    '2015/02/12 ADD BEGIN
                    If objData.gudt項目Data(i).mintFlag = 10 Or objData.gudt項目Data(i).mintFlag = 11 Then
                        ' Item 6, like items 1, 7, 8 and 19, also adds a 自由選択 row for flags 10 and
                        ' 11.
                        intJ = intJ + 1
                        dtbRow = dtbTitle.NewRow
                        dtbRow("POSY") = objData.gudt項目Data(i).mintPosY
                        dtbRow("NAME") = Replace(objData.gudt項目Data(i).mstrName, "*", "")
                        dtbRow("FROM") = "自由選択"
                        dtbRow("TO") = ""
                        dtbRow("TOFLAG") = 0
                        dtbTitle.Rows.Add(dtbRow)
                    End If
                    '2015/02/12 ADD E N D
                Case 7
                    If objData.gudt項目Data(i).mintFlag = 1 Then
                        intJ = intJ + 1
                        dtbRow = dtbTitle.NewRow
                        dtbRow("POSY") = objData.gudt項目Data(i).mintPosY
                        dtbRow("NAME") = Replace(objData.gudt項目Data(i).mstrName, "*", "")
                        dtbRow("FROM") = gFrmプリント範囲.txt仕入先From.Text
                        dtbRow("TO") = gFrmプリント範囲.txt仕入先To.Text
                        dtbRow("TOFLAG") = objData.gudt項目Data(i).mintToTxtFlag
                        dtbTitle.Rows.Add(dtbRow)
                    End If
                    '2015/02/12 ADD BEGIN
                    '"自由選択"　Fromの表示を追加
                    If objData.gudt項目Data(i).mintFlag = 10 Or objData.gudt項目Data(i).mintFlag = 11 Then
                        ' Same 自由選択 row as for items 1 and 6, added independently of the flag-1
                        ' test above.
                        intJ = intJ + 1
                        dtbRow = dtbTitle.NewRow
                        dtbRow("POSY") = objData.gudt項目Data(i).mintPosY
                        dtbRow("NAME") = Replace(objData.gudt項目Data(i).mstrName, "*", "")
                        dtbRow("FROM") = "自由選択"
                        dtbRow("TO") = ""
                        dtbRow("TOFLAG") = 0
                        dtbTitle.Rows.Add(dtbRow)
                    End If
                    '2015/02/12 ADD E N D
                Case 8
                    If objData.gudt項目Data(i).mintFlag = 1 Then
                        intJ = intJ + 1
                        dtbRow = dtbTitle.NewRow
                        dtbRow("POSY") = objData.gudt項目Data(i).mintPosY
                        dtbRow("NAME") = Replace(objData.gudt項目Data(i).mstrName, "*", "")
                        dtbRow("FROM") = gFrmプリント範囲.txtメーカーFrom.Text
                        dtbRow("TO") = gFrmプリント範囲.txtメーカーTo.Text
                        dtbRow("TOFLAG") = objData.gudt項目Data(i).mintToTxtFlag
                        dtbTitle.Rows.Add(dtbRow)
                    End If
                    '2015/02/12 ADD BEGIN
                    '"自由選択"　Fromの表示を追加
                    If objData.gudt項目Data(i).mintFlag = 10 Or objData.gudt項目Data(i).mintFlag = 11 Then
                        intJ = intJ + 1
                        dtbRow = dtbTitle.NewRow
                        dtbRow("POSY") = objData.gudt項目Data(i).mintPosY
                        dtbRow("NAME") = Replace(objData.gudt項目Data(i).mstrName, "*", "")
                        dtbRow("FROM") = "自由選択"
                        dtbRow("TO") = ""
                        dtbRow("TOFLAG") = 0
                        dtbTitle.Rows.Add(dtbRow)
                    End If
                    '2015/02/12 ADD E N D
                Case 9
                    ' Items 9 to 18 add no 自由選択 row; a flag of 10 or 11 on them leaves them out of
                    ' the list entirely.
                    If objData.gudt項目Data(i).mintFlag = 1 Then
                        intJ = intJ + 1
                        dtbRow = dtbTitle.NewRow
                        dtbRow("POSY") = objData.gudt項目Data(i).mintPosY
                        dtbRow("NAME") = Replace(objData.gudt項目Data(i).mstrName, "*", "")
                        dtbRow("FROM") = gFrmプリント範囲.txt商品From.Text
                        dtbRow("TO") = gFrmプリント範囲.txt商品To.Text
                        dtbRow("TOFLAG") = objData.gudt項目Data(i).mintToTxtFlag
                        dtbTitle.Rows.Add(dtbRow)
                    End If
                Case 10
                    If objData.gudt項目Data(i).mintFlag = 1 Then
                        intJ = intJ + 1
                        dtbRow = dtbTitle.NewRow
                        dtbRow("POSY") = objData.gudt項目Data(i).mintPosY
                        dtbRow("NAME") = Replace(objData.gudt項目Data(i).mstrName, "*", "")
                        dtbRow("FROM") = gFrmプリント範囲.txt得意先From.Text
                        dtbRow("TO") = gFrmプリント範囲.txt得意先To.Text
                        dtbRow("TOFLAG") = objData.gudt項目Data(i).mintToTxtFlag
                        dtbTitle.Rows.Add(dtbRow)
                    End If
                Case 11
                    If objData.gudt項目Data(i).mintFlag = 1 Then
                        intJ = intJ + 1
                        dtbRow = dtbTitle.NewRow
                        dtbRow("POSY") = objData.gudt項目Data(i).mintPosY
                        dtbRow("NAME") = Replace(objData.gudt項目Data(i).mstrName, "*", "")
                        dtbRow("FROM") = gFrmプリント範囲.txt担当者From.Text
                        dtbRow("TO") = gFrmプリント範囲.txt担当者To.Text
                        dtbRow("TOFLAG") = objData.gudt項目Data(i).mintToTxtFlag
                        dtbTitle.Rows.Add(dtbRow)
                    End If
                Case 12
                    If objData.gudt項目Data(i).mintFlag = 1 Then
                        intJ = intJ + 1
                        dtbRow = dtbTitle.NewRow
                        dtbRow("POSY") = objData.gudt項目Data(i).mintPosY
                        dtbRow("NAME") = Replace(objData.gudt項目Data(i).mstrName, "*", "")
                        dtbRow("FROM") = gFrmプリント範囲.txtクラスFrom.Text
                        dtbRow("TO") = gFrmプリント範囲.txtクラスTo.Text
                        dtbRow("TOFLAG") = objData.gudt項目Data(i).mintToTxtFlag
                        dtbTitle.Rows.Add(dtbRow)
                    End If
                Case 13
                    If objData.gudt項目Data(i).mintFlag = 1 Then
                        intJ = intJ + 1
                        dtbRow = dtbTitle.NewRow
                        dtbRow("POSY") = objData.gudt項目Data(i).mintPosY
                        dtbRow("NAME") = Replace(objData.gudt項目Data(i).mstrName, "*", "")
                        dtbRow("FROM") = gFrmプリント範囲.txt委託From.Text
                        dtbRow("TO") = gFrmプリント範囲.txt委託To.Text
                        dtbRow("TOFLAG") = objData.gudt項目Data(i).mintToTxtFlag
                        dtbTitle.Rows.Add(dtbRow)
                    End If
                Case 14
                    If objData.gudt項目Data(i).mintFlag = 1 Then
                        intJ = intJ + 1
                        dtbRow = dtbTitle.NewRow
                        dtbRow("POSY") = objData.gudt項目Data(i).mintPosY
                        dtbRow("NAME") = Replace(objData.gudt項目Data(i).mstrName, "*", "")
                        dtbRow("FROM") = gFrmプリント範囲.txtレポートFrom.Text
                        dtbRow("TO") = gFrmプリント範囲.txtレポートTo.Text
                        dtbRow("TOFLAG") = objData.gudt項目Data(i).mintToTxtFlag
                        dtbTitle.Rows.Add(dtbRow)
                    End If
                Case 15
                    If objData.gudt項目Data(i).mintFlag = 1 Then
                        intJ = intJ + 1
                        dtbRow = dtbTitle.NewRow
                        dtbRow("POSY") = objData.gudt項目Data(i).mintPosY
                        dtbRow("NAME") = Replace(objData.gudt項目Data(i).mstrName, "*", "")
                        dtbRow("FROM") = gFrmプリント範囲.txtレジFrom.Text
                        dtbRow("TO") = gFrmプリント範囲.txtレジTo.Text
                        dtbRow("TOFLAG") = objData.gudt項目Data(i).mintToTxtFlag
                        dtbTitle.Rows.Add(dtbRow)
                    End If
                Case 16
                    If objData.gudt項目Data(i).mintFlag = 1 Then
                        intJ = intJ + 1
                        dtbRow = dtbTitle.NewRow
                        dtbRow("POSY") = objData.gudt項目Data(i).mintPosY
                        dtbRow("NAME") = Replace(objData.gudt項目Data(i).mstrName, "*", "")
                        dtbRow("FROM") = gFrmプリント範囲.txt品番From.Text
                        dtbRow("TO") = gFrmプリント範囲.txt品番To.Text
                        dtbRow("TOFLAG") = objData.gudt項目Data(i).mintToTxtFlag
                        dtbTitle.Rows.Add(dtbRow)
                    End If
                Case 17
                    If objData.gudt項目Data(i).mintFlag = 1 Then
                        intJ = intJ + 1
                        dtbRow = dtbTitle.NewRow
                        dtbRow("POSY") = objData.gudt項目Data(i).mintPosY
                        dtbRow("NAME") = Replace(objData.gudt項目Data(i).mstrName, "*", "")
                        dtbRow("FROM") = gFrmプリント範囲.txtカラーFrom.Text
                        dtbRow("TO") = gFrmプリント範囲.txtカラーTo.Text
                        dtbRow("TOFLAG") = objData.gudt項目Data(i).mintToTxtFlag
                        dtbTitle.Rows.Add(dtbRow)
                    End If
                Case 18
                    If objData.gudt項目Data(i).mintFlag = 1 Then
                        intJ = intJ + 1
                        dtbRow = dtbTitle.NewRow
                        dtbRow("POSY") = objData.gudt項目Data(i).mintPosY
                        dtbRow("NAME") = Replace(objData.gudt項目Data(i).mstrName, "*", "")
                        dtbRow("FROM") = gFrmプリント範囲.txtサイズFrom.Text
                        dtbRow("TO") = gFrmプリント範囲.txtサイズTo.Text
                        dtbRow("TOFLAG") = objData.gudt項目Data(i).mintToTxtFlag
                        dtbTitle.Rows.Add(dtbRow)
                    End If
                Case 19
                    If objData.gudt項目Data(i).mintFlag = 1 Then
                        intJ = intJ + 1
                        dtbRow = dtbTitle.NewRow
                        dtbRow("POSY") = objData.gudt項目Data(i).mintPosY
                        dtbRow("NAME") = Replace(objData.gudt項目Data(i).mstrName, "*", "")
                        dtbRow("FROM") = gFrmプリント範囲.txt季節From.Text
                        dtbRow("TO") = gFrmプリント範囲.txt季節To.Text
                        dtbRow("TOFLAG") = objData.gudt項目Data(i).mintToTxtFlag
                        dtbTitle.Rows.Add(dtbRow)
                    End If
                    '2015/02/12 ADD BEGIN
                    '"自由選択"　Fromの表示を追加
                    If objData.gudt項目Data(i).mintFlag = 10 Or objData.gudt項目Data(i).mintFlag = 11 Then
                        ' Item 19 is the last item that adds a 自由選択 row for flags 10 and 11.
                        intJ = intJ + 1
                        dtbRow = dtbTitle.NewRow
                        dtbRow("POSY") = objData.gudt項目Data(i).mintPosY
                        dtbRow("NAME") = Replace(objData.gudt項目Data(i).mstrName, "*", "")
                        dtbRow("FROM") = "自由選択"
                        dtbRow("TO") = ""
                        dtbRow("TOFLAG") = 0
                        dtbTitle.Rows.Add(dtbRow)
                    End If
                    '2015/02/12 ADD E N D
                Case 20
                    If objData.gudt項目Data(i).mintFlag = 1 Then
                        intJ = intJ + 1
                        dtbRow = dtbTitle.NewRow
                        dtbRow("POSY") = objData.gudt項目Data(i).mintPosY
                        dtbRow("NAME") = Replace(objData.gudt項目Data(i).mstrName, "*", "")
                        ' Items 20 to 23 each read their own separate pair of From and To text
                        ' boxes, so they can show four independent ranges.
                        dtbRow("FROM") = gFrmプリント範囲.txt年月日From.Text
                        dtbRow("TO") = gFrmプリント範囲.txt年月日To.Text
                        dtbRow("TOFLAG") = objData.gudt項目Data(i).mintToTxtFlag
                        dtbTitle.Rows.Add(dtbRow)
                    End If
                Case 21
                    If objData.gudt項目Data(i).mintFlag = 1 Then
                        intJ = intJ + 1
                        dtbRow = dtbTitle.NewRow
                        dtbRow("POSY") = objData.gudt項目Data(i).mintPosY
                        dtbRow("NAME") = Replace(objData.gudt項目Data(i).mstrName, "*", "")
                        dtbRow("FROM") = gFrmプリント範囲.txt年月日２From.Text
                        dtbRow("TO") = gFrmプリント範囲.txt年月日２To.Text
                        dtbRow("TOFLAG") = objData.gudt項目Data(i).mintToTxtFlag
                        dtbTitle.Rows.Add(dtbRow)
                    End If
                Case 22
                    If objData.gudt項目Data(i).mintFlag = 1 Then
                        intJ = intJ + 1
                        dtbRow = dtbTitle.NewRow
                        dtbRow("POSY") = objData.gudt項目Data(i).mintPosY
                        dtbRow("NAME") = Replace(objData.gudt項目Data(i).mstrName, "*", "")
                        dtbRow("FROM") = gFrmプリント範囲.txt年月日３From.Text
                        dtbRow("TO") = gFrmプリント範囲.txt年月日３To.Text
                        dtbRow("TOFLAG") = objData.gudt項目Data(i).mintToTxtFlag
                        dtbTitle.Rows.Add(dtbRow)
                    End If
                Case 23
                    If objData.gudt項目Data(i).mintFlag = 1 Then
                        intJ = intJ + 1
                        dtbRow = dtbTitle.NewRow
                        dtbRow("POSY") = objData.gudt項目Data(i).mintPosY
                        dtbRow("NAME") = Replace(objData.gudt項目Data(i).mstrName, "*", "")
                        dtbRow("FROM") = gFrmプリント範囲.txt年月日４From.Text
                        dtbRow("TO") = gFrmプリント範囲.txt年月日４To.Text
                        dtbRow("TOFLAG") = objData.gudt項目Data(i).mintToTxtFlag
                        dtbTitle.Rows.Add(dtbRow)
                    End If

            End Select
        Next

    End Sub

    '-----------------------------------------------------------------------------------------------
    '-----------------------------------------------------------------------------------------------

    Private Sub Sub検索条件設定(ByVal dtbTitle As DataTable, ByVal intMax As Integer)

        Dim dtbRow As DataRow

        ' intMax is the last row index, so Rows(j) stays in range as long as it equals the row
        ' count minus one. Row j fills label slot j+1. Only indexes 0 to 9 have a slot, so a row
        ' from the eleventh on is read but not printed.
        For j As Integer = 0 To intMax

            ' Rows(j) follows the POSY order built by sub検索条件設定処理, so slot 1 receives the row with
            ' the smallest POSY.
            dtbRow = dtbTitle.Rows(j)

            Select Case j

                Case 0
                    ' The To label and its Kara label are shown only when TOFLAG is 1; otherwise
                    ' they keep their layout state. The name and From labels are always shown and
                    ' filled. For example, a row with NAME 店舗, FROM 1, TO 5 and TOFLAG 1 fills
                    ' lbl1, lbl1From and lbl1To, and shows lbl1Kara as well.
                    If CInt(dtbRow("TOFLAG")) = 1 Then
                        lbl1Kara.Visible = True
                        lbl1To.Visible = True
                        lbl1To.Text = CStr(dtbRow("TO"))
                    End If
                    lbl1.Visible = True
                    lbl1From.Visible = True
                    lbl1.Text = CStr(dtbRow("NAME"))
                    lbl1From.Text = CStr(dtbRow("FROM"))

                ' Cases 1 to 9 repeat the same steps for slots 2 to 10, each with its own four
                ' labels.
                Case 1
                    If CInt(dtbRow("TOFLAG")) = 1 Then
                        lbl2Kara.Visible = True
                        lbl2To.Visible = True
                        lbl2To.Text = CStr(dtbRow("TO"))
                    End If
                    lbl2.Visible = True
                    lbl2From.Visible = True
                    lbl2.Text = CStr(dtbRow("NAME"))
                    lbl2From.Text = CStr(dtbRow("FROM"))

                Case 2
                    If CInt(dtbRow("TOFLAG")) = 1 Then
                        lbl3Kara.Visible = True
                        lbl3To.Visible = True
                        lbl3To.Text = CStr(dtbRow("TO"))
                    End If
                    lbl3.Visible = True
                    lbl3From.Visible = True
                    lbl3.Text = CStr(dtbRow("NAME"))
                    lbl3From.Text = CStr(dtbRow("FROM"))

                Case 3
                    If CInt(dtbRow("TOFLAG")) = 1 Then
                        lbl4Kara.Visible = True
                        lbl4To.Visible = True
                        lbl4To.Text = CStr(dtbRow("TO"))
                    End If
                    lbl4.Visible = True
                    lbl4From.Visible = True
                    lbl4.Text = CStr(dtbRow("NAME"))
                    lbl4From.Text = CStr(dtbRow("FROM"))

                Case 4
                    If CInt(dtbRow("TOFLAG")) = 1 Then
                        lbl5Kara.Visible = True
                        lbl5To.Visible = True
                        lbl5To.Text = CStr(dtbRow("TO"))
                    End If
                    lbl5.Visible = True
                    lbl5From.Visible = True
                    lbl5.Text = CStr(dtbRow("NAME"))
                    lbl5From.Text = CStr(dtbRow("FROM"))

                Case 5
                    If CInt(dtbRow("TOFLAG")) = 1 Then
                        lbl6Kara.Visible = True
                        lbl6To.Visible = True
                        lbl6To.Text = CStr(dtbRow("TO"))
                    End If
                    lbl6.Visible = True
                    lbl6From.Visible = True
                    lbl6.Text = CStr(dtbRow("NAME"))
                    lbl6From.Text = CStr(dtbRow("FROM"))

                Case 6
                    If CInt(dtbRow("TOFLAG")) = 1 Then
                        lbl7Kara.Visible = True
                        lbl7To.Visible = True
                        lbl7To.Text = CStr(dtbRow("TO"))
                    End If
                    lbl7.Visible = True
                    lbl7From.Visible = True
                    lbl7.Text = CStr(dtbRow("NAME"))
                    lbl7From.Text = CStr(dtbRow("FROM"))

                Case 7
                    If CInt(dtbRow("TOFLAG")) = 1 Then
                        lbl8Kara.Visible = True
                        lbl8To.Visible = True
                        lbl8To.Text = CStr(dtbRow("TO"))
                    End If
                    lbl8.Visible = True
                    lbl8From.Visible = True
                    lbl8.Text = CStr(dtbRow("NAME"))
                    lbl8From.Text = CStr(dtbRow("FROM"))

                Case 8
                    If CInt(dtbRow("TOFLAG")) = 1 Then
                        lbl9Kara.Visible = True
                        lbl9To.Visible = True
                        lbl9To.Text = CStr(dtbRow("TO"))
                    End If
                    lbl9.Visible = True
                    lbl9From.Visible = True
                    lbl9.Text = CStr(dtbRow("NAME"))
                    lbl9From.Text = CStr(dtbRow("FROM"))

                ' Slot 10 is filled from index 9, the last index that has labels in the group
                ' header.
                Case 9
                    If CInt(dtbRow("TOFLAG")) = 1 Then
                        lbl10Kara.Visible = True
                        lbl10To.Visible = True
                        lbl10To.Text = CStr(dtbRow("TO"))
                    End If
                    lbl10.Visible = True
                    lbl10From.Visible = True
                    lbl10.Text = CStr(dtbRow("NAME"))
                    lbl10From.Text = CStr(dtbRow("FROM"))

            End Select

        Next

    End Sub

End Class
