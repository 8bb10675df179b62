' Builds a daily per-store accounting report for one period, driven from a print-range dialog
' whose function keys start data collection and output. Load puts every master object on one
' database connection, copies the ini settings, parses each comma-separated screen-definition
' record into the global item, checkbox, radio and report-header arrays, and creates the empty
' gdtbMain table keyed on TENPO and DATE. Shown wires the dialog's events to this form's handlers,
' shows the dialog modally and closes the program when it returns. For display, print, PDF or CSV
' output, Fncデータ取得実行 seeds one row per store and day, adds four aggregation passes from gFrm集計合計
' into those rows and sorts them by store and date. FormClosed writes operator and path settings
' back and releases the shared objects, and Load and Shown test those objects for Nothing. Option
' Strict Off lets Format's string results convert implicitly to Integer and Date, which Load and
' SubMain_Date_set rely on.
Option Strict Off
Option Explicit On

Imports System.Xml.Serialization

Partial Public Class mFrmMT2163

#Region "定数・変数定義"
    ''' <summary>
    ''' True only when Load opened the connection itself through pfcDBOpen; when an already open
    ''' mcnnMate was reused it stays False, so FormClosed leaves that connection open.
    ''' </summary>
    Private mblnDBOpen As Boolean

    ''' <summary>
    ''' Relative path of the screen definition; subXml_画面定義_Read prefixes it with the startup
    ''' folder, and Shown hands the same relative path to the dialog.
    ''' </summary>
    Private mstr画面定義_File As String = "\INI\MT2163_日別店舗月間会計表.xml"
    Private mstrXml画面定義_File As String
    ''' <summary>
    ''' The definition file is both read and written with this encoding, which matches the Japanese
    ''' labels in the default records.
    ''' </summary>
    Private Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' Holds the deserialized definition; subXML_NoFile fills it with default records when no file
    ''' exists, and a non-blank Xmlプリンター here replaces header slot 11 in Shown.
    ''' </summary>
    Public mXml画面定義 As New XmlData
    ''' <summary>
    ''' One serializer for XmlData serves both reading the file and writing the defaults, so the
    ''' element names on disk are the field names of XmlData.
    ''' </summary>
    Private serializer As New XmlSerializer(GetType(XmlData))

    ''' <summary>
    ''' Row count of gdtbMain after the last fetch; zero makes Fncデータ取得実行 show its no-data message
    ''' and return False.
    ''' </summary>
    Private mdecRec_Cnt As Decimal = 0
    Private mdecRec_Cnt_M As Decimal = 0
    Private mdecRec_Cnt_T As Decimal = 0

    Private mTxtBox As NnsTextBox.NnsTextBox
    Private mintTag As Integer
    ''' <summary>
    ''' Raw argument string captured in Load before the definition is parsed, because
    ''' subXml_to_項目Data splits it into gudtCommandData.
    ''' </summary>
    Private mstrCommand As String
    ''' <summary>
    ''' Identifier of the last control that reported Got; gFrmプリント範囲_Got ignores a repeat of the
    ''' same identifier.
    ''' </summary>
    Private mintBakGot_e As Integer

    ''' <summary>
    ''' One-shot flags for loading free-selection lists; mblnkisetFree_Get is set once the season
    ''' list has been opened for identifier 105 and is not cleared anywhere in this class.
    ''' </summary>
    Private mblnBumonFree_Get As Boolean = False
    Private mblnMakerFree_Get As Boolean = False
    Private mblnkisetFree_Get As Boolean = False

    Private mRow As DataRow
    Private mstrData As String
#End Region

    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment for its dialogs; Application.Run returns,
    ''' ending the program, once this form closes.
    ''' </summary>
    <System.STAThread()> _
    Public Shared Sub Main()
        Application.Run(New mFrmMT2163)
    End Sub

#Region "終了処理 ＦｏｒｍＣｌｏｓｅｄ"
    '********************************************************************************
    '*  機能     : 終了処理
    '********************************************************************************
    Private Sub mFrmMT2163_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        ' The operator number is stored as five digits, e.g. 42 becomes 00042. These three values
        ' are set before psb共通終了 runs; glngIni担当者 may have been refreshed from the dialog by F1,
        ' and the last CSV path by a successful CSV export.
        gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast

        gobjCommDB.psb共通終了()

        ' Close the connection only when Load opened it; a connection found already open was
        ' reused and is left alone.
        If mblnDBOpen Then
            gobjCommDB.mcnnMate.Close()
        End If

        ' Clearing the shared objects is what lets Load and Shown detect that the form was closed
        ' during start-up.
        gobjCommDB = Nothing

        gobjTenpo = Nothing
        gobjBumon = Nothing
        gobjTanto = Nothing
        gobjSystm = Nothing
        gobjSyohn = Nothing
        gobjEigyo = Nothing
        gobjSName = Nothing

        gFrmMs_Get = Nothing

        gFrm集計合計 = Nothing

        gFrmプリント範囲 = Nothing

    End Sub

#End Region

#Region "起動時処理 ＦｏｒｍＬｏａｄ"
    '********************************************************************************
    '*  機能     : 起動時処理
    '********************************************************************************
    Private Sub mFrmMT2163_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The order of Load matters: common start-up and the connection come first, then every
        ' shared object gets that connection, then ini values are copied, then the definition is
        ' parsed (it needs gstrAPL_PATH and mstrCommand), and only then are the system master and
        ' main table set up.
        gstrVER = "Ver " & Me.ProductVersion

        gstrAPL_PATH = Application.StartupPath

        gobjCommDB.mstrPATH = gstrAPL_PATH

        ' A start-up failure ends the process at once with End, which runs no further Visual Basic
        ' code, so FormClosed does not run.
        If gobjCommDB.pfc共通開始(Nothing) = False Then
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End
        End If

        ' If mcnnMate is closed, the common object opens its own connection and this form records
        ' that it owns it; if mcnnMate is already open, the common object is pointed at it
        ' instead.
        If mcnnMate.State = ConnectionState.Closed Then
            'オラクルＯＰＥＮ処理
            If gobjCommDB.pfcDBOpen = False Then
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                End
            Else
                mcnnMate = gobjCommDB.mcnnMate
                mblnDBOpen = True
            End If
        Else
            gobjCommDB.mcnnMate = mcnnMate
            mblnDBOpen = False
        End If

        ' Every master object and both sub-dialogs share the one connection; gFrm集計合計 receives it
        ' through its gcnnMate field rather than mcnnMate.
        gobjTenpo.mcnnMate = gobjCommDB.mcnnMate
        gobjBumon.mcnnMate = gobjCommDB.mcnnMate
        gobjTanto.mcnnMate = gobjCommDB.mcnnMate
        gobjSystm.mcnnMate = gobjCommDB.mcnnMate
        gobjSyohn.mcnnMate = gobjCommDB.mcnnMate
        gobjEigyo.mcnnMate = gobjCommDB.mcnnMate
        gobjSName.mcnnMate = gobjCommDB.mcnnMate

        gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate

        gFrm集計合計.gcnnMate = gobjCommDB.mcnnMate

        gFrmプリント範囲.mcnnMate = gobjCommDB.mcnnMate

        gobjTenpo.mobjcommDB = gobjCommDB
        gobjBumon.mobjcommDB = gobjCommDB
        gobjTanto.mobjcommDB = gobjCommDB
        gobjSyohn.mobjcommDB = gobjCommDB
        gobjEigyo.mobjcommDB = gobjCommDB
        gobjSName.mobjcommDB = gobjCommDB

        gFrmプリント範囲.gobjCommDB = gobjCommDB

        'システム日付取得
        gobjCommDB.pfcGetSysdate()

        'システム日付時刻取得
        gintSTART_Date = gobjCommDB.mintSYSDATE
        ' These database date and time values are overwritten by the local clock near the end of
        ' Load, so later code sees the local time.
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time

        'ini ﾌｧｲﾙ取得
        gintIni会社 = CInt(gobjCommDB.Xml初期設定.Xml会社)
        ' Each CInt, CLng or CBool below throws InvalidCastException when the ini value is not a
        ' valid number or boolean, which leaves Load with an unhandled exception.
        gintIni店舗 = CInt(gobjCommDB.Xml初期設定.Xml店舗)
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gstrName = gstrIni名称
        gintIni端末 = CInt(gobjCommDB.Xml初期設定.Xml端末)
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = CLng(gobjCommDB.Xml初期設定.Xml担当者)
        gintIni複数起動 = CInt(gobjCommDB.Xml初期設定.Xml複数起動)

        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル
        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        gintIniCSV_READ_Last = CInt(gobjCommDB.Xml初期設定.XmlCSV_READ_Last)
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
        gintIniCSV_WRITE_Last = CInt(gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last)
        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG
        gintIni端末Level = CInt(gobjCommDB.Xml初期設定.Xml端末Level)
        gintIni担当Level = CInt(gobjCommDB.Xml初期設定.Xml担当Level)

        gintIniメンテMode = CInt(gobjCommDB.Xml初期設定.XmlメンテMode)
        gblnIni実行chk = CBool(gobjCommDB.Xml初期設定.Xml実行チェック)
        gintIniSuperPassWord = CInt(gobjCommDB.Xml初期設定.XmlSuperPassWord)
        gintIniPrintNo = CInt(gobjCommDB.Xml初期設定.XmlPrintNo)
        gintIni検索 = CInt(gobjCommDB.Xml初期設定.Xml検索)
        gintIni処理店舗 = CInt(gobjCommDB.Xml初期設定.Xml処理店舗)

        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
        gintIni週開始曜日 = CInt(gobjCommDB.Xml初期設定.Xml週開始曜日)
        gintIni下代表示 = CInt(gobjCommDB.Xml初期設定.Xml下代表示)
        gintIniTotalPage = CInt(gobjCommDB.Xml初期設定.XmlTotalPage)

        ' Command() returns everything after the program name as one string, or an empty string
        ' when no arguments were given.
        mstrCommand = Command()

        '画面定義変数の設定
        subXml_画面定義_Read()

        ' A definition file that could not be read has closed the form, and FormClosed has cleared
        ' the objects below.
        If gobjCommDB Is Nothing Then Exit Sub

        'システムマスター読込み
        gobjSystm.subシステム_Clear_All()
        ' All system master slots are cleared and the ini company selects which row is read into
        ' slot 0; its HAJIME and SIME values become the fiscal-start and closing-day settings of
        ' the date manager.
        gobjSystm.mudtSYSTM(0).mintKAISYA = gintIni会社

        gobjSystm.fncシステム_get()

        gint期首 = gobjSystm.mudtSYSTM(0).mintHAJIME
        gint締日 = gobjSystm.mudtSYSTM(0).mintSIME

        ' gobj日付管理 carries these three settings into every range calculation, and Fncデータ取得実行
        ' assigns them again before each fetch.
        gobj日付管理.mint週開始 = gintIni週開始曜日
        gobj日付管理.mint期首 = gint期首
        gobj日付管理.mint締日 = gint締日

        ' Format yields an eight-digit yyyyMMdd and a six-digit HHmmss string, converted
        ' implicitly to Integer; gFrmプリント範囲_Disp_New_Go later presets the period from this date.
        gintSTART_Date = Format(Now(), "yyyyMMdd")
        gintSTART_Time = Format(Now(), "HHmmss")

        ' Adds the columns of gdtbMain; it runs once per table object, since adding a column name
        ' that already exists throws.
        subMainDataTable_Set()

    End Sub
#End Region

    ''' <summary>
    ''' The dialog is driven entirely from here: its events are wired to this form's handlers, the
    ''' parsed definition arrays are handed over, header and function keys are prepared, defaults
    ''' are applied, and the dialog is shown modally; when it returns the program closes.
    ''' </summary>
    Private Sub FrmMT2163_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        ' Mono raises Shown even after Load closed the form; FormClosed has then cleared the dialog.
        If gFrmプリント範囲 Is Nothing Then Exit Sub

        With gFrmプリント範囲

            ' Shown is raised only the first time a form is displayed, so each dialog event gets
            ' exactly one subscription.
            AddHandler .Frmプリント範囲_ShownGo, AddressOf gFrmプリント範囲_ShownGo
            AddHandler .Frmプリント範囲_Disp_New_Go, AddressOf gFrmプリント範囲_Disp_New_Go

            AddHandler .Frmプリント範囲_Out, AddressOf gFrmプリント範囲_Out

            AddHandler .Frmプリント範囲_TxtIn, AddressOf gFrmプリント範囲_TxtIn
            AddHandler .Frmプリント範囲_Lost, AddressOf gFrmプリント範囲_Lost
            AddHandler .Frmプリント範囲_Got, AddressOf gFrmプリント範囲_Got
            AddHandler .Frmプリント範囲_TxtChg, AddressOf gFrmプリント範囲_TxtChg

            AddHandler .Frmプリント範囲_Rbn1Chg, AddressOf gFrmプリント範囲_Rbn1Chg
            AddHandler .Frmプリント範囲_Rbn2Chg, AddressOf gFrmプリント範囲_Rbn2Chg
            AddHandler .Frmプリント範囲_Rbn3Chg, AddressOf gFrmプリント範囲_Rbn3Chg

            AddHandler .Frmプリント範囲_Chk1Chg, AddressOf gFrmプリント範囲_Chk1Chg
            AddHandler .Frmプリント範囲_Chk2Chg, AddressOf gFrmプリント範囲_Chk2Chg

            .mstr画面定義_File = mstr画面定義_File

            ' After each ReDim, the next assignment makes the dialog's field refer to this form's
            ' array object itself, so both share one array; the radio choice written by
            ' subCommand_処理 and the checkbox defaults set below land in the same entries the
            ' globals hold.
            ReDim .gudtCommandData(UBound(gudtCommandData) + 1)
            .gudtCommandData = gudtCommandData

            ReDim .gudtチェックボックス項目Data(UBound(gudtチェックボックス項目Data) + 1)
            .gudtチェックボックス項目Data = gudtチェックボックス項目Data

            ReDim .gudtラジオボックス項目Data(UBound(gudtラジオボックス項目Data) + 1)
            .gudtラジオボックス項目Data = gudtラジオボックス項目Data

            ReDim .gudt項目Data(UBound(gudt項目Data) + 1)
            .gudt項目Data = gudt項目Data
            ' The report title is the title record's Memo1 with trailing spaces removed; the
            ' caption also strips every full-width and half-width space, giving the program ID
            ' followed by the bare title.
            gHeaderTitle = gudt項目Data(0).mstrMemo1.TrimEnd

            .Text = gstrPGMID & Replace(Replace(gHeaderTitle, "　", ""), " ", "")

            ' Header slots 0 to 8 carry the title, the ini name, the version, and labelled store,
            ' terminal and operator numbers; slot 11 is replaced only when the definition names a
            ' printer.
            .CntHP.mcntHP_Init()
            .CntHP.mcntHP_NAME(0) = gHeaderTitle
            .CntHP.mcntHP_NAME(1) = gstrName
            .CntHP.mcntHP_NAME(2) = gstrVER
            .CntHP.mcntHP_NAME(3) = "店舗番号:"
            .CntHP.mcntHP_NAME(4) = Format(gintIni店舗, "####0")
            .CntHP.mcntHP_NAME(5) = "端末番号:"
            .CntHP.mcntHP_NAME(6) = Format(gintIni端末, "####0")
            .CntHP.mcntHP_NAME(7) = "担当者:"
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0")

            If Len(mXml画面定義.Xmlプリンター.Trim) > 0 Then
                .CntHP.mcntHP_NAME(11) = mXml画面定義.Xmlプリンター
            End If

            .CntHP.mcntHP_Disp()

            ' mcntFPintF_FUNC marks the initially enabled keys and is copied into Fkey for keys 1
            ' to 24; individual Fkey entries are then overridden further down, so in the end keys
            ' 3, 13 and 17 are enabled and key 12 is disabled despite these flags.
            .CntFP.mcntFP_Init()

            .CntFP.mcntFPintF_FUNC(0) = True
            .CntFP.mcntFPintF_FUNC(1) = True
            .CntFP.mcntFPstrL_NAME(1) = "F1"
            .CntFP.mcntFPstrB_NAME(1) = "終了"
            .CntFP.mcntFPcolBColor(1) = Color.LightCoral
            .CntFP.mcntFPcolFColor(1) = Color.Black

            .CntFP.mcntFPintF_FUNC(3) = False
            .CntFP.mcntFPstrL_NAME(3) = "F3"
            .CntFP.mcntFPstrB_NAME(3) = "中止"
            .CntFP.mcntFPcolBColor(3) = Color.LightPink
            .CntFP.mcntFPcolFColor(3) = Color.Red

            .CntFP.mcntFPintF_FUNC(5) = True
            .CntFP.mcntFPstrL_NAME(5) = "F5"
            .CntFP.mcntFPstrB_NAME(5) = "表示"
            .CntFP.mcntFPcolBColor(5) = gcolB表示
            .CntFP.mcntFPcolFColor(5) = gcolF表示

            .CntFP.mcntFPintF_FUNC(6) = True
            .CntFP.mcntFPstrL_NAME(6) = "F6"
            .CntFP.mcntFPstrB_NAME(6) = "即印字"
            .CntFP.mcntFPcolBColor(6) = gcolB即印字
            .CntFP.mcntFPcolFColor(6) = gcolF即印字

            .CntFP.mcntFPintF_FUNC(7) = True
            .CntFP.mcntFPstrL_NAME(7) = "F7"
            .CntFP.mcntFPstrB_NAME(7) = "ＰＤＦ"
            .CntFP.mcntFPcolBColor(7) = gcolBＰＤＦ
            .CntFP.mcntFPcolFColor(7) = gcolFＰＤＦ

            .CntFP.mcntFPintF_FUNC(8) = True
            .CntFP.mcntFPstrL_NAME(8) = "F8"
            .CntFP.mcntFPstrB_NAME(8) = "ＣＳＶ"
            .CntFP.mcntFPcolBColor(8) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(8) = gcolFＣＳＶ

            .CntFP.mcntFPintF_FUNC(9) = False
            .CntFP.mcntFPstrL_NAME(9) = "F9"
            .CntFP.mcntFPstrB_NAME(9) = "再分析"
            .CntFP.mcntFPcolBColor(9) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(9) = gcolFＣＳＶ

            .CntFP.mcntFPintF_FUNC(12) = False
            .CntFP.mcntFPstrL_NAME(12) = "F12"
            .CntFP.mcntFPstrB_NAME(12) = "実行"
            .CntFP.mcntFPcolBColor(12) = System.Drawing.Color.White
            .CntFP.mcntFPcolFColor(12) = System.Drawing.Color.Black

            .CntFP.mcntFPintF_FUNC(13) = False
            .CntFP.mcntFPstrL_NAME(13) = "F1 "
            .CntFP.mcntFPstrB_NAME(13) = "担当者"
            .CntFP.mcntFPcolBColor(13) = System.Drawing.Color.LightGray
            .CntFP.mcntFPcolFColor(13) = System.Drawing.Color.Black

            .CntFP.mcntFPintF_FUNC(17) = False
            .CntFP.mcntFPstrL_NAME(17) = "F5 "
            .CntFP.mcntFPstrB_NAME(17) = "設定"
            .CntFP.mcntFPcolBColor(17) = System.Drawing.Color.LightGray
            .CntFP.mcntFPcolFColor(17) = System.Drawing.Color.Black

            Dim inti As Integer
            For inti = 1 To 24
                .Fkey(inti) = .CntFP.mcntFPintF_FUNC(inti)
            Next

            .CntFP.cntsubFP_Disp(1)

            .mblnChk_Cancel = False

            ' The operator is redisplayed zero-padded, replacing the ####0 form set above, e.g. 42
            ' shows as 00042.
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
            .CntHP.mcntHP_Disp()

            .Fkey(1) = True
            .Fkey(3) = True
            .Fkey(5) = True
            .Fkey(6) = True
            .Fkey(7) = True
            .Fkey(8) = True
            .Fkey(12) = False
            .Fkey(13) = True
            .Fkey(17) = True
            .subFkey_Function()

            ' Runs after the definition arrays are shared with the dialog, since it sets the
            ' period radio choice through the dialog's array.
            subCommand_処理()

            ' When the processing store is 99999, both labelled boxes of check group 1 (individual
            ' stores and store total in the default definition) start checked; for a single
            ' configured store only the first does.
            If gintIni処理店舗 = 99999 Then
                .gudtチェックボックス項目Data(1).mblnchkNm1_Chk = True
                .gudtチェックボックス項目Data(1).mblnchkNm2_Chk = True
            Else
                .gudtチェックボックス項目Data(1).mblnchkNm1_Chk = True
                .gudtチェックボックス項目Data(1).mblnchkNm2_Chk = False
            End If

            ' ShowDialog blocks until the dialog closes; all work happens in the handlers wired
            ' above while it is open.
            .ShowDialog()

            ' Mono ignores Close on a disabled form.
            Me.Enabled = True

            ' Closing the main form makes Application.Run in Main return, which ends the program.
            Me.Close()
        End With

    End Sub

    ''' <summary>
    ''' Applies the first command-line argument to radio group 2 only when that group's Flag is 1. A
    ''' missing, empty, non-numeric, zero or out-of-range argument selects option 6, and 1 to 6
    ''' select that option. CInt rounds ties to even, so 2.5 selects 2 and 3.5 selects 4. The
    ''' default definition gives group 2 Flag 0, so then nothing changes.
    ''' </summary>
    Private Sub subCommand_処理()

        Dim inti As Integer

        With gFrmプリント範囲

            inti = 2

            If .gudtラジオボックス項目Data(inti).mintFlag = 1 Then
                'プリント案内
                If gudtCommandData(1).mstrCommand = Nothing Then
                    .gudtラジオボックス項目Data(inti).mblnchkNm6_Chk = True
                Else

                    If Not IsNumeric(gudtCommandData(1).mstrCommand) Then
                        .gudtラジオボックス項目Data(inti).mblnchkNm6_Chk = True
                    Else
                        If CInt(gudtCommandData(1).mstrCommand) = 0 Then
                            .gudtラジオボックス項目Data(inti).mblnchkNm6_Chk = True
                        Else

                            Select Case CInt(gudtCommandData(1).mstrCommand)
                                Case 1
                                    .gudtラジオボックス項目Data(inti).mblnchkNm1_Chk = True
                                Case 2
                                    .gudtラジオボックス項目Data(inti).mblnchkNm2_Chk = True
                                Case 3
                                    .gudtラジオボックス項目Data(inti).mblnchkNm3_Chk = True
                                Case 4
                                    .gudtラジオボックス項目Data(inti).mblnchkNm4_Chk = True
                                Case 5
                                    .gudtラジオボックス項目Data(inti).mblnchkNm5_Chk = True
                                Case 6
                                    .gudtラジオボックス項目Data(inti).mblnchkNm6_Chk = True
                                Case Else
                                    .gudtラジオボックス項目Data(inti).mblnchkNm6_Chk = True
                            End Select

                        End If
                    End If

                End If
            End If

        End With

    End Sub

#Region "ＸＭＬ 処理系"
    ''' <summary>
    ''' An existing file is deserialized and parsed; any exception in either step shows MSG_I_90,
    ''' closes the reader and closes the form, which makes FormClosed clear the shared objects. A
    ''' missing file is first written with default records, so later starts read it from disk.
    ''' </summary>
    Private Sub subXml_画面定義_Read()


        mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File

        If System.IO.File.Exists(mstrXml画面定義_File) = True Then
            Dim objStreamReader As New System.IO.StreamReader(mstrXml画面定義_File, Shift_JIS)

            'XMLファイルから読み込み、逆シリアル化する
            Try
                ' XmlSerializer leaves a field whose element is absent as Nothing; a record field
                ' left Nothing then fails in its parser and is caught below.
                mXml画面定義 = CType(serializer.Deserialize(objStreamReader), XmlData)
                objStreamReader.Close()

                'データベースから読み込み
                subXml_to_項目Data()

            Catch ex As Exception
                With gobjCommDB

                    If .FncGET_MSG(MSG_I_90, MSG_I_90) Then
                        MsgBox(.mstrMsg_1)
                    End If

                End With
                objStreamReader.Close()
                Me.Enabled = True
                Me.Close()
                Exit Sub
            End Try
        Else
            subXML_NoFile()
            subXml_to_項目Data()
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Every default record is a comma list whose element 0 is the placeholder Dummy, which each
    ''' parser skips by starting at index 1. The Xml名称 record lists the item field names in the
    ''' order sub各項目定義変換処理 reads them and is itself never parsed.
    ''' </summary>
    Private Sub subXML_NoFile()

        mXml画面定義.Xml名称 = "Dummy,Name           ,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents          ,ToTxtFlag,InitFrom,     InitTo       ,NnsMaxByte,CopyFlag,Memo1                                                      ,Meno2             ,"
        mXml画面定義.Xmlタイトル = "Dummy,           ,0002,000,0000,0000,0000,0000,0999,00000,0000,                      ,000000000,0000000000000,0000000000000,0000000000,00000000,日別店舗月間会計表　　　　　　             　       　   ,                  ,"
        ' For item records, elements 13 and 14 are the InitFrom and InitTo bounds: 0000000000000
        ' and 0000000099999 give a store range of 0 to 99999, and element 15 allows five bytes of
        ' input.
        mXml画面定義.Xml店舗 = "Dummy,店舗コード*:   ,0001,003,0220,0124,0001,0001,0003,00001,0000,店舗                  ,000000001,0000000000000,0000000099999,0000000005,00000001,店舗を設定してください。　０－９９９９９                   ,                  ,"
        mXml画面定義.Xml年月 = "Dummy,基準年月*:     ,0001,000,0220,0174,0002,0001,0900,00000,0002,年月                  ,000000000,0000000000000,0000000999999,0000000007,00000000,年月を設定してください。                                   ,                  ,"
        mXml画面定義.Xml日付 = "Dummy,基準日付*:     ,0000,001,0220,0202,0000,0000,0900,00000,0002,日付                  ,000000000,0000000000000,0000088888888,0000000010,00000000,基準日付を設定してください。                                   ,                  ,"

        mXml画面定義.Xml大分類 = "Dummy,大分類*:     ,0000,004,0220,0224,0003,0001,0007,00000,0000,大分類                ,000000001,0000000000000,0000000009999,0000000004,00000001,大分類を設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml分類 = "Dummy,分類*:         ,0000,005,0220,0224,0004,0001,0006,00000,0000,分類                  ,000000001,0000000000000,0000000009999,0000000004,00000001,分類を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml部門 = "Dummy,部門*:      　 ,0000,006,0220,0274,0005,0001,0005,00001,0000,部門                  ,000000001,0000000000000,0000000009999,0000000004,00000001,部門を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml仕入先 = "Dummy,仕入先*:     ,0000,007,0220,0386,0000,0000,0008,00001,0000,仕入先                ,000000001,0000000000000,0000000999999,0000000006,00000001,仕入先を設定してください。　０－９９９９９９               ,                  ,"
        mXml画面定義.Xmlメーカー = "Dummy,メーカー*: ,0000,008,0220,0365,0000,0000,0009,00001,0000,メーカー              ,000000001,0000000000000,0000999999999,0000000009,00000001,メーカーを設定してください。　０－９９９９９９９９９       ,                  ,"
        mXml画面定義.Xml商品 = "Dummy,商品*:         ,0000,010,0220,0415,0000,0000,0101,00001,0000,商品　　              ,000000001,0000000000000,9999999999999,0000000013,00000001,商品を設定してください。　０－９９９９９９９９９           ,                  ,"
        mXml画面定義.Xml得意先 = "Dummy,得意先*:     ,0000,012,0220,0554,0000,0000,0022,00001,0000,得意先　              ,000000001,0000000000000,0000000999999,0000000005,00000001,得意先を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xml担当者 = "Dummy,担当者*:   　,0000,011,0220,0234,0000,0000,0014,00001,0000,担当者　　            ,000000001,0000000000000,0000000099999,0000000005,00000001,担当者を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xmlクラス = "Dummy,クラス*:   　,0000,009,0270,0256,0000,0000,0023,00001,0000,クラス　　            ,000000001,0000000000000,0000000009999,0000000004,00000001,クラスを設定してください。　０－９９９９                   ,                  ,"

        mXml画面定義.Xml委託 = "Dummy,ランク設定 :   ,0000,019,0220,0480,0000,0000,0999,00001,0001,　　                  ,000000001,0000000000070,0000000000090,0000000002,00000000,ＡＢランクの累積構成比を設定してください。　             　　　,                  ,"

        mXml画面定義.Xmlレポート = "Dummy,レポート : ,0000,015,0270,0256,0000,0000,0999,00001,0000,レポート　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レポート番号を設定してください。　０－９９９９  　　       ,                  ,"
        mXml画面定義.Xmlレジ = "Dummy,レジ番号 :     ,0000,020,0220,0430,0000,0000,0999,00001,0000,レジ番号　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レジ番号を設定してください。　０－９９９９  　　      　　 ,                  ,"

        ' Only the 品番 record holds a blank InitFrom and a non-numeric InitTo, which is why
        ' sub各項目定義変換処理 keeps slot 16 as text rather than using CLng.
        mXml画面定義.Xml品番 = "Dummy,品番*: 　　　　,0000,021,0220,0436,0000,0000,0030,00001,0000,品番番号　            ,000000001,           ,zzzzzzzzzzzzzzz,0000000015,00000001,品番を設定してください。　　　　　　　　　　　　     　　  ,                  ,"
        mXml画面定義.Xmlカラー = "Dummy,カラー*: 　　,0000,021,0220,0436,0000,0000,1308,00001,0000,カラー　　            ,000000001,0000000000000,0000000000999,0000000003,00000001,カラー番号を設定してください。　　　　　　　　　　　　     ,                  ,"
        mXml画面定義.Xmlサイズ = "Dummy,サイズ*: 　　,0000,021,0220,0486,0000,0000,1306,00001,0000,サイズ                ,000000001,0000000000000,0000000000099,0000000003,00000001,サイズ番号を設定してください。　　　　　　　　　　　　     ,                  ,"
        mXml画面定義.Xml季節 = "Dummy,シーズン*: 　　,0000,021,0220,0160,0000,0000,1303,00001,0000,シーズン              ,000000001,0000000000000,0000000000009,0000000001,00000001,シーズン番号を設定してください。　　　　　　　　　　　　   ,                  ,"

        mXml画面定義.Xml年月日 = "Dummy,  仕入期間*: ,0000,001,0220,0215,0000,0000,0900,00001,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,仕入対象期間を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日２ = "Dummy,売上期間*: ,0000,001,0220,0265,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,売上対象期間を設定してください。                                 ,                  ,"

        mXml画面定義.Xml年月日３ = "Dummy,年月日３*: ,0000,001,0220,0486,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日４ = "Dummy,年月日４*: ,0000,001,0220,0536,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"


        ' Checkbox and radio records use another layout: Flag, group title, X, Y, width, height,
        ' then eight blocks of enabled flag, X, Y and label.
        mXml画面定義.Xmlチェック1 = "Dummy,1,プリント店舗,220,410,590,062,1,152,024,個別店舗,1,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6            ,0,588,014,box7,0,588,014,box8,"
        mXml画面定義.Xmlチェック2 = "Dummy,0,０を印字する,220,500,590,062,1,152,024,数量０を印字する,0,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,0,588,014,box7,0,588,014,box8,"

        mXml画面定義.Xmlラジオ1 = "　Dummy,0,縦軸項目　　,820,100,180,250,1,040,030,売上数  ,1,040,055,売上額  ,1,040,080,仕入数  ,1,040,105,仕入額  ,1,040,130,在庫数　,1,040,155,在庫額　        ,1,040,180,粗利益率,1,040,205,粗利益額,"
        ' Radio group 2 has Flag 0 here, so subCommand_処理 leaves it unchanged unless a definition
        ' file sets Flag 1.
        mXml画面定義.Xmlラジオ2 = "　Dummy,0,期間指定    ,030,114,220,300,1,060,040,日 次   ,1,060,080,週      ,1,060,120,月　次  ,1,060,160,４半期  ,1,060,200,年　次  ,1,060,240,期間指定        ,0,588,014,box7,0,588,014,box8,"
        mXml画面定義.Xmlラジオ3 = "　Dummy,0,横軸項目    ,820,360,180,250,1,040,030,売上数  ,1,040,055,売上額  ,1,040,080,仕入数  ,1,040,105,仕入額  ,1,040,130,在庫数　,1,040,155,在庫額　        ,1,040,180,粗利益率,1,040,205,粗利益額,"

        mXml画面定義.Xml帳票ヘッダーA = "Dummy,店舗,部門,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        ' Header B supplies CSV column titles: fncCSV_Write_Title_Sub uses elements 1 to 10 and 12
        ' to 16, and replaces element 11 with ten tender names.
        mXml画面定義.Xml帳票ヘッダーB = "Dummy,日付,曜日,天候,客数,総売上,値引,返品,売上金額,消費税,税込売上,その他,入金,支払,加算Ｐ:,還元Ｐ:,調整Ｐ:,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーC = "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーD = "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xmlプリンター = ""

        ' The file is overwritten (append False) in Shift_JIS; an I/O failure here is not inside a
        ' Try and propagates out of Load.
        Dim sw As New System.IO.StreamWriter(mstrXml画面定義_File, False, Shift_JIS)
        'シリアル化し、XMLファイルに保存する
        serializer.Serialize(sw, mXml画面定義)
        sw.Close()

    End Sub

    ''' <summary>
    ''' Parses every definition record into fixed positions: items 0 to 23, checkbox groups 1 and 2,
    ''' radio groups 1 to 3 and report headers 1 to 4, then the printer name and command arguments.
    ''' The rest of the program indexes these positions, e.g. the title must be item 0 because Shown
    ''' reads gudt項目Data(0).mstrMemo1.
    ''' </summary>
    Private Sub subXml_to_項目Data()

        Dim stcStr() As String

        '初期値設定
        gudt項目Data(0).mintHome = 14
        '-------------------------------------------------
        'タイトル
        stcStr = Split(mXml画面定義.Xmlタイトル, ",")
        ' The title record's own Home field is parsed into the same mintHome, replacing the 14 set
        ' just before.
        sub各項目定義変換処理(stcStr, 0)
        '-------------------------------------------------
        '店舗
        stcStr = Split(mXml画面定義.Xml店舗, ",")
        sub各項目定義変換処理(stcStr, 1)
        '-------------------------------------------------
        '年月
        stcStr = Split(mXml画面定義.Xml年月, ",")
        sub各項目定義変換処理(stcStr, 2)
        '-------------------------------------------------
        '日付
        stcStr = Split(mXml画面定義.Xml日付, ",")
        sub各項目定義変換処理(stcStr, 3)
        '-------------------------------------------------
        '大分類
        stcStr = Split(mXml画面定義.Xml大分類, ",")
        sub各項目定義変換処理(stcStr, 4)
        '-------------------------------------------------
        '分類
        stcStr = Split(mXml画面定義.Xml分類, ",")
        sub各項目定義変換処理(stcStr, 5)
        '-------------------------------------------------
        '部門
        stcStr = Split(mXml画面定義.Xml部門, ",")
        sub各項目定義変換処理(stcStr, 6)
        '-------------------------------------------------
        '仕入先

        stcStr = Split(mXml画面定義.Xml仕入先, ",")
        sub各項目定義変換処理(stcStr, 7)
        '-------------------------------------------------
        'メーカー

        stcStr = Split(mXml画面定義.Xmlメーカー, ",")
        sub各項目定義変換処理(stcStr, 8)
        '-------------------------------------------------
        '商品

        stcStr = Split(mXml画面定義.Xml商品, ",")
        sub各項目定義変換処理(stcStr, 9)
        '-------------------------------------------------
        '得意先

        stcStr = Split(mXml画面定義.Xml得意先, ",")
        sub各項目定義変換処理(stcStr, 10)
        '-------------------------------------------------
        '担当者
        stcStr = Split(mXml画面定義.Xml担当者, ",")
        sub各項目定義変換処理(stcStr, 11)
        '-------------------------------------------------
        'クラス
        stcStr = Split(mXml画面定義.Xmlクラス, ",")
        sub各項目定義変換処理(stcStr, 12)
        '-------------------------------------------------
        '委託
        stcStr = Split(mXml画面定義.Xml委託, ",")
        sub各項目定義変換処理(stcStr, 13)
        '-------------------------------------------------
        'レポート
        stcStr = Split(mXml画面定義.Xmlレポート, ",")
        sub各項目定義変換処理(stcStr, 14)
        '-------------------------------------------------
        'レジ
        stcStr = Split(mXml画面定義.Xmlレジ, ",")
        sub各項目定義変換処理(stcStr, 15)
        '-------------------------------------------------
        '品番

        stcStr = Split(mXml画面定義.Xml品番, ",")
        sub各項目定義変換処理(stcStr, 16)
        '-------------------------------------------------
        'カラー

        stcStr = Split(mXml画面定義.Xmlカラー, ",")
        sub各項目定義変換処理(stcStr, 17)
        '-------------------------------------------------
        'サイズ
        stcStr = Split(mXml画面定義.Xmlサイズ, ",")
        sub各項目定義変換処理(stcStr, 18)
        '-------------------------------------------------
        'シーズン
        stcStr = Split(mXml画面定義.Xml季節, ",")
        sub各項目定義変換処理(stcStr, 19)

        '-------------------------------------------------
        '年月日
        stcStr = Split(mXml画面定義.Xml年月日, ",")
        sub各項目定義変換処理(stcStr, 20)
        '-------------------------------------------------
        '年月日
        stcStr = Split(mXml画面定義.Xml年月日２, ",")
        sub各項目定義変換処理(stcStr, 21)

        '-------------------------------------------------
        '年月日
        stcStr = Split(mXml画面定義.Xml年月日３, ",")
        sub各項目定義変換処理(stcStr, 22)
        '-------------------------------------------------
        '年月日
        stcStr = Split(mXml画面定義.Xml年月日４, ",")
        sub各項目定義変換処理(stcStr, 23)

        '-------------------------------------------------
        stcStr = Split(mXml画面定義.Xmlチェック1, ",")
        subチェックボックス定義変換処理(stcStr, 1)
        '-------------------------------------------------
        stcStr = Split(mXml画面定義.Xmlチェック2, ",")
        subチェックボックス定義変換処理(stcStr, 2)
        '-------------------------------------------------

        '-------------------------------------------------
        'ラジオボックス項目
        stcStr = Split(mXml画面定義.Xmlラジオ1, ",")
        subラジオボックス定義変換処理(stcStr, 1)
        '-------------------------------------------------
        stcStr = Split(mXml画面定義.Xmlラジオ2, ",")
        subラジオボックス定義変換処理(stcStr, 2)
        '-------------------------------------------------
        stcStr = Split(mXml画面定義.Xmlラジオ3, ",")
        subラジオボックス定義変換処理(stcStr, 3)
        '-------------------------------------------------
        '帳票ヘッダー

        stcStr = Split(mXml画面定義.Xml帳票ヘッダーA, ",")
        sub帳票ヘッダー項目定義変換処理(stcStr, 1)

        stcStr = Split(mXml画面定義.Xml帳票ヘッダーB, ",")
        sub帳票ヘッダー項目定義変換処理(stcStr, 2)

        stcStr = Split(mXml画面定義.Xml帳票ヘッダーC, ",")
        sub帳票ヘッダー項目定義変換処理(stcStr, 3)

        stcStr = Split(mXml画面定義.Xml帳票ヘッダーD, ",")
        sub帳票ヘッダー項目定義変換処理(stcStr, 4)

        ' gstrPrinterNm takes the definition's printer name unchanged, including an empty string.
        gstrPrinterNm = mXml画面定義.Xmlプリンター

        'Command処理
        stcStr = Split(mstrCommand, ",")
        ' An empty command line still splits into one empty element, so gudtCommandData(1) becomes
        ' an empty string.
        subＣｏｍｍａｎｄ項目定義変換処理(stcStr)

    End Sub

    ''' <summary>
    ''' Needs at least 39 elements (indices 0 to 38); fewer raise IndexOutOfRangeException and a
    ''' non-numeric position raises InvalidCastException, both caught by the read path for a file
    ''' from disk. Flags pass through CBool, so 1 gives True and 0 gives False, and labels are
    ''' trimmed.
    ''' </summary>
    Private Sub subチェックボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        With gudtチェックボックス項目Data(intI)

            .mintFlag = CInt(strData(1))
            .mstrGbxNm = strData(2)
            .mintLocationX = CInt(strData(3))
            .mintLocationY = CInt(strData(4))
            .mintSizeWidth = CInt(strData(5))

            .mintSizeHeight = CInt(strData(6))
            .mblnchkNm1Flag = CBool(strData(7))
            .mintchkNm1_X = CInt(strData(8))
            .mintchkNm1_Y = CInt(strData(9))
            .mstrchkNm1 = strData(10).Trim

            .mblnchkNm2Flag = CBool(strData(11))
            .mintchkNm2_X = CInt(strData(12))
            .mintchkNm2_Y = CInt(strData(13))
            .mstrchkNm2 = strData(14).Trim

            .mblnchkNm3Flag = CBool(strData(15))
            .mintchkNm3_X = CInt(strData(16))
            .mintchkNm3_Y = CInt(strData(17))
            .mstrchkNm3 = strData(18).Trim

            .mblnchkNm4Flag = CBool(strData(19))
            .mintchkNm4_X = CInt(strData(20))
            .mintchkNm4_Y = CInt(strData(21))
            .mstrchkNm4 = strData(22).Trim

            .mblnchkNm5Flag = CBool(strData(23))
            .mintchkNm5_X = CInt(strData(24))
            .mintchkNm5_Y = CInt(strData(25))
            .mstrchkNm5 = strData(26).Trim

            .mblnchkNm6Flag = CBool(strData(27))
            .mintchkNm6_X = CInt(strData(28))
            .mintchkNm6_Y = CInt(strData(29))
            .mstrchkNm6 = strData(30).Trim

            .mblnchkNm7Flag = CBool(strData(31))
            .mintchkNm7_X = CInt(strData(32))
            .mintchkNm7_Y = CInt(strData(33))
            .mstrchkNm7 = strData(34).Trim

            .mblnchkNm8Flag = CBool(strData(35))
            .mintchkNm8_X = CInt(strData(36))
            .mintchkNm8_Y = CInt(strData(37))
            .mstrchkNm8 = strData(38).Trim

        End With

    End Sub

    ''' <summary>
    ''' Same 39-element layout and conversions as the checkbox parser, writing into
    ''' gudtラジオボックス項目Data; the full-width space before Dummy in the default radio records does no
    ''' harm because element 0 is never read.
    ''' </summary>
    Private Sub subラジオボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        With gudtラジオボックス項目Data(intI)

            .mintFlag = CInt(strData(1))
            .mstrGbxNm = strData(2)
            .mintLocationX = CInt(strData(3))
            .mintLocationY = CInt(strData(4))
            .mintSizeWidth = CInt(strData(5))

            .mintSizeHeight = CInt(strData(6))
            .mblnchkNm1Flag = CBool(strData(7))
            .mintchkNm1_X = CInt(strData(8))
            .mintchkNm1_Y = CInt(strData(9))
            .mstrchkNm1 = strData(10).Trim

            .mblnchkNm2Flag = CBool(strData(11))
            .mintchkNm2_X = CInt(strData(12))
            .mintchkNm2_Y = CInt(strData(13))
            .mstrchkNm2 = strData(14).Trim

            .mblnchkNm3Flag = CBool(strData(15))
            .mintchkNm3_X = CInt(strData(16))
            .mintchkNm3_Y = CInt(strData(17))
            .mstrchkNm3 = strData(18).Trim

            .mblnchkNm4Flag = CBool(strData(19))
            .mintchkNm4_X = CInt(strData(20))
            .mintchkNm4_Y = CInt(strData(21))
            .mstrchkNm4 = strData(22).Trim

            .mblnchkNm5Flag = CBool(strData(23))
            .mintchkNm5_X = CInt(strData(24))
            .mintchkNm5_Y = CInt(strData(25))
            .mstrchkNm5 = strData(26).Trim

            .mblnchkNm6Flag = CBool(strData(27))
            .mintchkNm6_X = CInt(strData(28))
            .mintchkNm6_Y = CInt(strData(29))
            .mstrchkNm6 = strData(30).Trim

            .mblnchkNm7Flag = CBool(strData(31))
            .mintchkNm7_X = CInt(strData(32))
            .mintchkNm7_Y = CInt(strData(33))
            .mstrchkNm7 = strData(34).Trim

            .mblnchkNm8Flag = CBool(strData(35))
            .mintchkNm8_X = CInt(strData(36))
            .mintchkNm8_Y = CInt(strData(37))
            .mstrchkNm8 = strData(38).Trim

        End With

    End Sub

    ''' <summary>
    ''' Maps one item record by position: 1 name, 2 Flag, 3 Key, 4 and 5 position, 6 index, 7 tab
    ''' stop, 8 Home, 9 Order, 10 note flag, 11 note text, 12 ToTxtFlag, 13 and 14 bounds, 15
    ''' maximum bytes, 16 copy flag, 17 and 18 memos. Name, note text and memos are kept untrimmed.
    ''' </summary>
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        'ITEM名称
        With gudt項目Data(intI)

            .mstrName = strData(1)
            .mintFlag = CInt(strData(2))
            .mintKey = CInt(strData(3))
            .mintPosX = CInt(strData(4))
            .mintPosY = CInt(strData(5))
            .mintIndex = CInt(strData(6))
            .mintTabStop = CInt(strData(7))
            .mintHome = CInt(strData(8))
            .mintOrder = CInt(strData(9))
            .mintNoteFlag = CInt(strData(10))
            .mstrNoteContents = strData(11)

            ' ToTxtFlag is kept only for items whose Flag is 1: the default 店舗 record has Flag 1
            ' and keeps 000000001 as 1, while 大分類 has Flag 0 and gets 0.
            If .mintFlag = 1 Then
                .mintToTxtFlag = CInt(strData(12))
            Else
                .mintToTxtFlag = 0
            End If

            ' Slot 16 keeps its bounds as text with InitTo trimmed; every other slot converts with
            ' CLng, so its bounds must be numeric, e.g. 0000000009999 becomes 9999.
            If intI = 16 Then
                .mstrInitFrom = strData(13)
                .mstrInitTo = strData(14).Trim
            Else
                .mlngInitFrom = CLng(strData(13))
                .mlngInitTo = CLng(strData(14))
            End If

            .mintNnsMaxByte = CInt(strData(15))
            .mintCopyFlag = CInt(strData(16))
            .mstrMemo1 = strData(17)
            .mstrMemo2 = strData(18)

        End With
    End Sub

    ''' <summary>
    ''' Copies at most the first five comma parts of the command line into gudtCommandData(1) to
    ''' (5); further parts are ignored, and slots beyond the parts given keep their earlier value.
    ''' E.g. 3,abc sets slot 1 to 3 and slot 2 to abc.
    ''' </summary>
    Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)

        'ITEM名称
        Dim inti As Integer
        Dim intj As Integer

        intj = strData.GetUpperBound(0)

        For inti = 0 To intj

            Select Case inti
                Case 0
                    gudtCommandData(1).mstrCommand = strData(0)
                Case 1
                    gudtCommandData(2).mstrCommand = strData(1)
                Case 2
                    gudtCommandData(3).mstrCommand = strData(2)
                Case 3
                    gudtCommandData(4).mstrCommand = strData(3)
                Case 4
                    gudtCommandData(5).mstrCommand = strData(4)
            End Select

        Next

    End Sub

    ''' <summary>
    ''' Copies elements 1 to 30 of a header record, untrimmed, into HeaderNm1 to HeaderNm30; the
    ''' record needs at least 31 elements, which the trailing commas of the default records provide.
    ''' </summary>
    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        'ITEM名称
        With gudt帳票ヘッダー項目Data(intI)

            .mstrHeaderNm1 = strData(1)
            .mstrHeaderNm2 = strData(2)
            .mstrHeaderNm3 = strData(3)
            .mstrHeaderNm4 = strData(4)
            .mstrHeaderNm5 = strData(5)

            .mstrHeaderNm6 = strData(6)
            .mstrHeaderNm7 = strData(7)
            .mstrHeaderNm8 = strData(8)
            .mstrHeaderNm9 = strData(9)
            .mstrHeaderNm10 = strData(10)

            .mstrHeaderNm11 = strData(11)
            .mstrHeaderNm12 = strData(12)
            .mstrHeaderNm13 = strData(13)
            .mstrHeaderNm14 = strData(14)
            .mstrHeaderNm15 = strData(15)

            .mstrHeaderNm16 = strData(16)
            .mstrHeaderNm17 = strData(17)
            .mstrHeaderNm18 = strData(18)
            .mstrHeaderNm19 = strData(19)
            .mstrHeaderNm20 = strData(20)

            .mstrHeaderNm21 = strData(21)
            .mstrHeaderNm22 = strData(22)
            .mstrHeaderNm23 = strData(23)
            .mstrHeaderNm24 = strData(24)
            .mstrHeaderNm25 = strData(25)

            .mstrHeaderNm26 = strData(26)
            .mstrHeaderNm27 = strData(27)
            .mstrHeaderNm28 = strData(28)
            .mstrHeaderNm29 = strData(29)
            .mstrHeaderNm30 = strData(30)

        End With
    End Sub

#End Region

    Public Sub gFrmプリント範囲_TxtIn(ByVal e As Integer)

        Select Case e
        End Select

    End Sub

    ''' <summary>
    ''' Raised by the dialog once it is shown; redisplays the header title and puts focus on the
    ''' first store box.
    ''' </summary>
    Public Sub gFrmプリント範囲_ShownGo()

        With gFrmプリント範囲

            .CntHP.mcntHP_NAME(0) = gHeaderTitle
            .CntHP.mcntHP_Disp()

            .txt店舗From.Focus()

        End With

    End Sub

    ''' <summary>
    ''' Start and end are both set to gintSTART_Date, and the two range methods derive mintStart月日付
    ''' and mintEnd月日付 from it; both date pairs then show those bounds through the mask 0000/00/00,
    ''' e.g. 12345678 displays as 1234/56/78.
    ''' </summary>
    Public Sub gFrmプリント範囲_Disp_New_Go()


        With gobj日付管理
            .mintStartDate = gintSTART_Date
            .mintEndDate = gintSTART_Date
            .Fnc日付範囲取得()
            .Fnc年月範囲取得()

            gFrmプリント範囲.txt年月日From.Text = Format(.mintStart月日付, "0000/00/00")
            gFrmプリント範囲.txt年月日２From.Text = Format(.mintStart月日付, "0000/00/00")

            gFrmプリント範囲.txt年月日To.Text = Format(.mintEnd月日付, "0000/00/00")
            gFrmプリント範囲.txt年月日２To.Text = Format(.mintEnd月日付, "0000/00/00")
        End With

        With gFrmプリント範囲
            ' With processing store 99999 and store Flag 1 the store box gets focus; with another
            ' store Flag the date box gets focus and free store selection opens; with a single
            ' configured store txt日付From gets focus.
            If gintIni処理店舗 = 99999 Then
                If .gudt項目Data(gCstrTenpo).mintFlag = 1 Then
                    .txt店舗From.Focus()
                Else
                    .txt年月日From.Focus()
                    .Sub店舗自由選択()
                End If
            Else
                .txt日付From.Focus()
            End If
        End With

    End Sub

    Public Sub gFrmプリント範囲_TxtChg(ByVal e As Integer)
        With gFrmプリント範囲

            Select Case e
            End Select
        End With

    End Sub

    ''' <summary>
    ''' mblnChk_Cancel suppresses exactly one lost-focus check: the first Lost after it is set only
    ''' clears the flag. The Nothing check covers events arriving after FormClosed has released the
    ''' dialog.
    ''' </summary>
    Public Sub gFrmプリント範囲_Lost(ByVal e As Integer)


        If gFrmプリント範囲 Is Nothing Then Exit Sub

        With gFrmプリント範囲
            If .mblnChk_Cancel = True Then
                .mblnChk_Cancel = False
            Else

                Select Case e
                End Select

            End If
        End With

    End Sub

    Public Sub gFrmプリント範囲_Rbn1Chg(ByVal e As Integer)

        ' Each radio handler records the selected option number in its global (gintRbn1_Type,
        ' gintRbn2_Type, gintRbn3_Type); none of the cases below takes further action.
        gintRbn1_Type = e

        Select Case e
            Case 1

            Case 2

            Case 3

            Case 4

            Case 5

        End Select

    End Sub

    Public Sub gFrmプリント範囲_Rbn2Chg(ByVal e As Integer)

        gintRbn2_Type = e

        Select Case e
            Case 1

            Case 2

            Case 3

            Case 4

            Case 5

        End Select
    End Sub

    Public Sub gFrmプリント範囲_Rbn3Chg(ByVal e As Integer)

        gintRbn3_Type = e

        Select Case e
            Case 1

            Case 2

            Case 3

            Case 4

            Case 5

        End Select
    End Sub

    Public Sub gFrmプリント範囲_Chk1Chg(ByVal e As Integer)

        Select Case e
            Case 1        'プリント店舗

            Case 2

            Case 3

            Case 4

            Case 5

        End Select
    End Sub

    Public Sub gFrmプリント範囲_Chk2Chg(ByVal e As Integer)

        Select Case e
            Case 1

            Case 2

            Case 3

            Case 4

            Case 5

        End Select
    End Sub

    Public Sub gFrmプリント範囲_Got(ByVal e As Integer)


        ' Repeated Got events for the same identifier are ignored; identifier 105 opens the season
        ' free selection only on its first focus, because mblnkisetFree_Get then stays set.
        If mintBakGot_e = e Then Exit Sub

        mintBakGot_e = e

        With gFrmプリント範囲

            Select Case e
                Case 105
                    If mblnkisetFree_Get = False Then
                        .Sub季節自由選択()
                        mblnkisetFree_Get = True
                    End If

            End Select

        End With
    End Sub

    '-------------------------------------------------------------------------------
    '　ＣＳＶデータの書き出し処理
    '-------------------------------------------------------------------------------
    Private Sub subＣＳＶ書出処理()
        ' Called for F8 after a successful fetch. pfcCSV_Write_Main chooses the target; on status
        ' 0 the header and data lines are written, and only when both succeed are MSG_I_27 shown
        ' and the chosen path kept in gstrIniCSV_WRITE_PATHLast, which FormClosed saves. Status 1
        ' shows MSG_I_21, 2 shows MSG_I_22 and any other value MSG_I_20.
        Dim intCSV_Status As Integer

        With gobjCommDB
            If .FncGET_MSG(MSG_I_26, MSG_I_26) Then gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
        End With

        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"

        ' With the ini's last-path option at 1 the target dialog starts in the previously used
        ' folder, otherwise in the configured CSV folder.
        If gintIniCSV_WRITE_Last = 1 Then
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
        End If

        ' The file name is the space-stripped title, an underscore, the program ID and .csv.
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"
        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"

        gobjCommDB.pfcCSV_Write_Main()

        intCSV_Status = gobjCommDB.mintCSV_Write_Status

        Select Case intCSV_Status

            Case 0

                If fncCSV_Write_Head() Then

                    If fncCSV_Write_Item() Then

                        With gobjCommDB
                            If .FncGET_MSG(MSG_I_27, MSG_I_27) Then gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                        End With
                        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

                        gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path

                    End If

                End If

            Case 1
                With gobjCommDB
                    If .FncGET_MSG(MSG_I_21, MSG_I_21) Then gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                End With
            Case 2
                With gobjCommDB
                    If .FncGET_MSG(MSG_I_22, MSG_I_22) Then gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                End With
            Case Else
                With gobjCommDB
                    If .FncGET_MSG(MSG_I_20, MSG_I_20) Then gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                End With
        End Select

    End Sub

    '-------------------------------------------------------------------------------
    '   ＣＳＶヘッダー作成
    '-------------------------------------------------------------------------------
    Private Function fncCSV_Write_Head() As Boolean
        ' Writes the title line and then, through fncCSV_Write_Title, the period line and column
        ' titles; True only when every write succeeded. This first write passes False as the
        ' second argument, while every later write passes True.
        Dim strData As String

        fncCSV_Write_Head = False

        strData = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(" & gstrPGMID & ")" & vbCrLf

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strData) Then
        Else

            With gobjCommDB
                If .FncGET_MSG(MSG_I_20, MSG_I_20) Then MsgBox(.mstrMsg_1)
            End With

            Exit Function
        End If

        If fncCSV_Write_Title() Then

        Else
            Exit Function
        End If

        fncCSV_Write_Head = True

    End Function

    '-------------------------------------------------------------------------------
    '   ＣＳＶタイトル作成
    '-------------------------------------------------------------------------------
    Private Function fncCSV_Write_Title() As Boolean
        ' The period line repeats the title with the text of txt年月From and the program ID in
        ' brackets; a failed write shows MSG_I_20 and returns False before the column titles.
        Dim strData As String

        fncCSV_Write_Title = False

        strData = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(" & gFrmプリント範囲.txt年月From.Text.Trim & ")(" & gstrPGMID & ")" & vbCrLf

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strData) Then
        Else

            With gobjCommDB
                If .FncGET_MSG(MSG_I_20, MSG_I_20) Then MsgBox(.mstrMsg_1)
            End With

            Exit Function
        End If


        If fncCSV_Write_Title_Sub() Then
        Else
            Exit Function
        End If

        fncCSV_Write_Title = True

    End Function

    '-------------------------------------------------------------------------------
    '   ＣＳＶタイトル作成
    '-------------------------------------------------------------------------------
    Private Function fncCSV_Write_Title_Sub() As Boolean
        ' Builds 27 column titles in the order fncCSV_Write_Item writes values: header A element 1
        ' twice (店舗 and 店舗名称 by default), header B elements 1 to 10, ten tender names, then header
        ' B elements 12 to 16. Unlike its callers it shows no message on a failed write and only
        ' returns the result.
        Dim strData As String
        Dim intColumnCNT As Integer

        fncCSV_Write_Title_Sub = True

        strData = ""

        intColumnCNT = 1
        strData = strData & gudt帳票ヘッダー項目Data(intColumnCNT).mstrHeaderNm1 & ","
        strData = strData & gudt帳票ヘッダー項目Data(intColumnCNT).mstrHeaderNm1 & "名称,"

        intColumnCNT = 2
        strData = strData & gudt帳票ヘッダー項目Data(intColumnCNT).mstrHeaderNm1 & ","
        strData = strData & gudt帳票ヘッダー項目Data(intColumnCNT).mstrHeaderNm2 & ","
        strData = strData & gudt帳票ヘッダー項目Data(intColumnCNT).mstrHeaderNm3 & ","
        strData = strData & gudt帳票ヘッダー項目Data(intColumnCNT).mstrHeaderNm4 & ","
        strData = strData & gudt帳票ヘッダー項目Data(intColumnCNT).mstrHeaderNm5 & ","

        strData = strData & gudt帳票ヘッダー項目Data(intColumnCNT).mstrHeaderNm6 & ","
        strData = strData & gudt帳票ヘッダー項目Data(intColumnCNT).mstrHeaderNm7 & ","
        strData = strData & gudt帳票ヘッダー項目Data(intColumnCNT).mstrHeaderNm8 & ","
        strData = strData & gudt帳票ヘッダー項目Data(intColumnCNT).mstrHeaderNm9 & ","
        strData = strData & gudt帳票ヘッダー項目Data(intColumnCNT).mstrHeaderNm10 & ","

        ' The ten tender names take the place of header B element 11 and line up with TEN01 to
        ' TEN10 in the data lines.
        strData = strData & FncTENDER_Name_Get(1) & ","
        strData = strData & FncTENDER_Name_Get(2) & ","
        strData = strData & FncTENDER_Name_Get(3) & ","
        strData = strData & FncTENDER_Name_Get(4) & ","
        strData = strData & FncTENDER_Name_Get(5) & ","
        strData = strData & FncTENDER_Name_Get(6) & ","
        strData = strData & FncTENDER_Name_Get(7) & ","
        strData = strData & FncTENDER_Name_Get(8) & ","
        strData = strData & FncTENDER_Name_Get(9) & ","
        strData = strData & FncTENDER_Name_Get(10) & ","

        strData = strData & gudt帳票ヘッダー項目Data(intColumnCNT).mstrHeaderNm12 & ","
        strData = strData & gudt帳票ヘッダー項目Data(intColumnCNT).mstrHeaderNm13 & ","
        strData = strData & gudt帳票ヘッダー項目Data(intColumnCNT).mstrHeaderNm14 & ","
        strData = strData & gudt帳票ヘッダー項目Data(intColumnCNT).mstrHeaderNm15 & ","
        strData = strData & gudt帳票ヘッダー項目Data(intColumnCNT).mstrHeaderNm16 & ","

        fncCSV_Write_Title_Sub = gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strData)

    End Function

    ''' <summary>
    ''' Looks up a name in gobjSName by company, main key 7 and sub key intI; when fncSname_Check
    ''' finds nothing the title is an empty string, which still keeps its column in place.
    ''' </summary>
    Private Function FncTENDER_Name_Get(ByVal intI As Integer) As String

        FncTENDER_Name_Get = ""

        With gobjSName

            .mintKaisya = gintIni会社
            .mintMain = 7
            .mlngSub = intI

            If .fncSname_Check Then
                FncTENDER_Name_Get = .mstrSname_Name
            End If

        End With

    End Function

    '-------------------------------------------------------------------------------
    '   ＣＳＶアイテム作成
    '-------------------------------------------------------------------------------
    Private Function fncCSV_Write_Item() As Boolean

        ' Writes one line per gdtbMain row in table order, which Fncデータ取得実行 has sorted by store
        ' and date. An empty table gives intMAX -1, so nothing is written and the result stays
        ' True. The first failed write shows MSG_I_20 and stops with False.
        Dim inti As Integer
        Dim intMAX As Integer
        Dim drROW As DataRow
        Dim strData As String

        fncCSV_Write_Item = True

        intMAX = gdtbMain.Rows.Count - 1

        ' The progress maximum is the last row index, and the bar value is moved to each index
        ' before its line is written.
        gFrmプリント範囲.CntFP.mcntFPintPbar(0) = intMAX
        gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 0

        For inti = 0 To intMAX

            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = inti
            gFrmプリント範囲.CntFP.cntsubFP_Disp(6)

            drROW = gdtbMain.Rows(inti)

            strData = ""

            ' Rows with store 99999 are the all-store totals added by subRow_Syori and get the
            ' fixed name 店舗合計; other stores are named through FncTenpo_Nm_Get.
            strData = strData & Format(CInt(drROW.Item("TENPO")), "###0") & ","
            If CInt(drROW.Item("TENPO")) = 99999 Then
                strData = strData & "店舗合計,"
            Else
                strData = strData & FncTenpo_Nm_Get(CInt(drROW.Item("TENPO"))) & ","
            End If
            ' DATE is the yyyyMMdd integer written as plain digits.
            strData = strData & Format(CInt(drROW.Item("DATE")), "#0") & ","
            strData = strData & CStr(drROW.Item("YOUBI")) & ","
            strData = strData & CStr(drROW.Item("TENKI")) & ","
            ' Amounts are Decimal in the table; CLng rounds them to whole numbers with ties to
            ' even, e.g. 12.5 gives 12 and 13.5 gives 14, and #0 prints them without separators.
            strData = strData & Format(CLng(drROW.Item("KYAKU")), "#0") & ","
            strData = strData & Format(CLng(drROW.Item("ALLURI")), "#0") & ","
            strData = strData & Format(CLng(drROW.Item("NEBI")), "#0") & ","
            strData = strData & Format(CLng(drROW.Item("HEN")), "#0") & ","
            strData = strData & Format(CLng(drROW.Item("URI")), "#0") & ","
            strData = strData & Format(CLng(drROW.Item("TAX")), "#0") & ","
            strData = strData & Format(CLng(drROW.Item("TURI")), "#0") & ","

            strData = strData & Format(CLng(drROW.Item("TEN01")), "#0") & ","
            strData = strData & Format(CLng(drROW.Item("TEN02")), "#0") & ","
            strData = strData & Format(CLng(drROW.Item("TEN03")), "#0") & ","
            strData = strData & Format(CLng(drROW.Item("TEN04")), "#0") & ","
            strData = strData & Format(CLng(drROW.Item("TEN05")), "#0") & ","
            strData = strData & Format(CLng(drROW.Item("TEN06")), "#0") & ","
            strData = strData & Format(CLng(drROW.Item("TEN07")), "#0") & ","
            strData = strData & Format(CLng(drROW.Item("TEN08")), "#0") & ","
            strData = strData & Format(CLng(drROW.Item("TEN09")), "#0") & ","
            strData = strData & Format(CLng(drROW.Item("TEN10")), "#0") & ","

            strData = strData & Format(CLng(drROW.Item("NYU")), "#0") & ","
            strData = strData & Format(CLng(drROW.Item("SYU")), "#0") & ","

            strData = strData & Format(CLng(drROW.Item("PIN")), "#0") & ","
            strData = strData & Format(CLng(drROW.Item("POUT")), "#0") & ","
            strData = strData & Format(CLng(drROW.Item("PADJ")), "#0") & ","

            If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strData) Then

            Else

                With gobjCommDB
                    If .FncGET_MSG(MSG_I_20, MSG_I_20) Then MsgBox(.mstrMsg_1)
                End With

                fncCSV_Write_Item = False

                Exit Function
            End If

        Next

    End Function

    ''' <summary>
    ''' Writes one line with the second argument True, shows MSG_I_20 on failure and returns the
    ''' write result.
    ''' </summary>
    Private Function FncCSV_Write(ByVal strData As String) As Boolean
        FncCSV_Write = True

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strData) Then


        Else
            With gobjCommDB
                If .FncGET_MSG(MSG_I_20, MSG_I_20) Then MsgBox(.mstrMsg_1)
            End With
            FncCSV_Write = False
            Exit Function

        End If

    End Function

    ''' <summary>
    ''' Feeds every row of gFrm集計合計's gudtOutTable_1 into gdtbMain; types 1 to 5 are accepted and
    ''' any other type does nothing. The passes in Fncﾃﾞｰﾀ取得 use types 2 to 5.
    ''' </summary>
    Private Sub subdtbData_To_dtbMain_Syori(ByVal intType As Integer)

        Dim inti As Integer
        Dim intj As Integer
        Dim drROW As DataRow


        With gFrm集計合計

            Select Case intType

                Case 1 To 5

                    intj = .gudtOutTable_1.Rows.Count

                    For inti = 0 To intj - 1
                        drROW = .gudtOutTable_1.Rows(inti)
                        subRow_Syori(intType, drROW)
                    Next

            End Select

        End With

    End Sub

    Private Sub subRow_Syori(ByVal intType As Integer, ByVal dROW As DataRow)

        ' Adds one aggregated source row, identified by GTENPO and GDATE, to its store's row and,
        ' when gblnAllTenpo is set, also to the 99999 total row for that date. Both flags come
        ' from the dialog's check boxes in Fncデータ取得実行 before any pass runs. The key holds store
        ' then date, the order of gdtbMain's primary key. A miss makes SubMain_Date_set add that
        ' store's date range and the lookup is retried; if it still misses, the source row is not
        ' added.
        Dim Key(1) As Object
        Dim drFIND As DataRow

        gItemData.intTenpo = dROW.Item("GTENPO")
        gItemData.intDate = dROW.Item("GDATE")

        If gblnItemTenpo = True Then
            Key(0) = gItemData.intTenpo
            Key(1) = gItemData.intDate

            drFIND = gdtbMain.Rows.Find(Key)

            If drFIND Is Nothing Then

                SubMain_Date_set(gItemData.intTenpo)

                drFIND = gdtbMain.Rows.Find(Key)
                If drFIND Is Nothing Then
                Else
                    subMain_Update(intType, drFIND, dROW)
                End If

            Else
                subMain_Update(intType, drFIND, dROW)
            End If

        End If

        If gblnAllTenpo = True Then
            ' 99999 is the store key of the all-store total rows; gItemData.intTenpo itself is
            ' overwritten with it.
            gItemData.intTenpo = 99999
            Key(0) = gItemData.intTenpo
            Key(1) = gItemData.intDate

            drFIND = gdtbMain.Rows.Find(Key)

            If drFIND Is Nothing Then

                SubMain_Date_set(gItemData.intTenpo)

                drFIND = gdtbMain.Rows.Find(Key)
                If drFIND Is Nothing Then
                Else
                    subMain_Update(intType, drFIND, dROW)
                End If

            Else
                subMain_Update(intType, drFIND, dROW)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Accumulates a source row by pass type: 2 the sales totals, 3 the ten tender amounts, 4 NYU
    ''' and SYU, 5 the three point columns; type 1 matches no case and adds nothing. Every column
    ''' starts at 0 from its DefaultValue, which lets CDec read the current value on the first
    ''' addition, as CDec of DBNull would throw.
    ''' </summary>
    Private Sub subMain_Update(ByVal intType As Integer, ByVal rowFind As DataRow, ByVal dROW As DataRow)

        Select Case intType
            Case 2

                rowFind.Item("KYAKU") = CDec(rowFind.Item("KYAKU")) + CDec(dROW.Item("TOT1_KSUU"))

                rowFind.Item("NEBI") = CDec(rowFind.Item("NEBI")) + CDec(dROW.Item("TOT1_NEBKM"))

                ' HEN adds three source columns at once: the URKEI, OTAX and ITAX values of the
                ' URI_H group.
                rowFind.Item("HEN") = CDec(rowFind.Item("HEN")) + CDec(dROW.Item("URI_H_URKEI")) + CDec(dROW.Item("URI_H_OTAX")) + CDec(dROW.Item("URI_H_ITAX"))

                rowFind.Item("URI") = CDec(rowFind.Item("URI")) + CDec(dROW.Item("TOT1_URKEI"))

                rowFind.Item("TAX") = CDec(rowFind.Item("TAX")) + (CDec(dROW.Item("TOT1_OTAX")) + CDec(dROW.Item("TOT1_ITAX")))

                ' TURI and ALLURI are recomputed from the running totals rather than accumulated,
                ' so they stay consistent after any number of source rows: URI 1000, TAX 100 and
                ' HEN 50 give TURI 1100 and ALLURI 1050.
                rowFind.Item("TURI") = CDec(rowFind.Item("URI")) + CDec(rowFind.Item("TAX"))

                rowFind.Item("ALLURI") = CDec(rowFind.Item("TURI")) - CDec(rowFind.Item("HEN"))

            Case 3

                rowFind.Item("TEN01") = CDec(rowFind.Item("TEN01")) + CDec(dROW.Item("URI_T1_URKEI"))
                rowFind.Item("TEN02") = CDec(rowFind.Item("TEN02")) + CDec(dROW.Item("URI_T2_URKEI"))
                rowFind.Item("TEN03") = CDec(rowFind.Item("TEN03")) + CDec(dROW.Item("URI_T3_URKEI"))
                rowFind.Item("TEN04") = CDec(rowFind.Item("TEN04")) + CDec(dROW.Item("URI_T4_URKEI"))
                rowFind.Item("TEN05") = CDec(rowFind.Item("TEN05")) + CDec(dROW.Item("URI_T5_URKEI"))
                rowFind.Item("TEN06") = CDec(rowFind.Item("TEN06")) + CDec(dROW.Item("URI_T6_URKEI"))
                rowFind.Item("TEN07") = CDec(rowFind.Item("TEN07")) + CDec(dROW.Item("URI_T7_URKEI"))
                rowFind.Item("TEN08") = CDec(rowFind.Item("TEN08")) + CDec(dROW.Item("URI_T8_URKEI"))
                rowFind.Item("TEN09") = CDec(rowFind.Item("TEN09")) + CDec(dROW.Item("URI_T9_URKEI"))
                rowFind.Item("TEN10") = CDec(rowFind.Item("TEN10")) + CDec(dROW.Item("URI_T10_URKEI"))

            Case 4
                rowFind.Item("NYU") = CDec(rowFind.Item("NYU")) + CDec(dROW.Item("NYU_URKEI"))
                rowFind.Item("SYU") = CDec(rowFind.Item("SYU")) + CDec(dROW.Item("HARAI_URKEI"))

            Case 5
                rowFind.Item("PIN") = CDec(rowFind.Item("PIN")) + CDec(dROW.Item("URI_P_APOINT"))
                rowFind.Item("POUT") = CDec(rowFind.Item("POUT")) + CDec(dROW.Item("URI_P_KPOINT"))
                rowFind.Item("PADJ") = CDec(rowFind.Item("PADJ")) + CDec(dROW.Item("URI_P_TPOINT"))

        End Select

    End Sub

    ''' <summary>
    ''' Clear removes rows only, so calling this again on the same table would add existing column
    ''' names and throw DuplicateNameException; Load calls it once.
    ''' </summary>
    Private Sub subMainDataTable_Set()

        gdtbMain.Clear()

        Dim Column(1) As DataColumn

        Column(0) = gdtbMain.Columns.Add("TENPO", GetType(Integer))
        Column(1) = gdtbMain.Columns.Add("DATE", GetType(Integer))

        gdtbMain.Columns("TENPO").DefaultValue = 0
        gdtbMain.Columns("DATE").DefaultValue = 0
        ' The key order TENPO, DATE is the order subRow_Syori fills its Find array, and it makes
        ' Rows.Add throw ConstraintException for a second row with the same store and date.
        gdtbMain.PrimaryKey = Column

        gdtbMain.Columns.Add("YOUBI", GetType(String))
        gdtbMain.Columns("YOUBI").DefaultValue = ""

        gdtbMain.Columns.Add("TENKI", GetType(String))
        gdtbMain.Columns("TENKI").DefaultValue = ""

        gdtbMain.Columns.Add("KYAKU", GetType(Decimal))
        gdtbMain.Columns("KYAKU").DefaultValue = 0

        gdtbMain.Columns.Add("ALLURI", GetType(Decimal))
        gdtbMain.Columns("ALLURI").DefaultValue = 0

        gdtbMain.Columns.Add("NEBI", GetType(Decimal))
        gdtbMain.Columns("NEBI").DefaultValue = 0

        gdtbMain.Columns.Add("HEN", GetType(Decimal))
        gdtbMain.Columns("HEN").DefaultValue = 0

        gdtbMain.Columns.Add("URI", GetType(Decimal))
        gdtbMain.Columns("URI").DefaultValue = 0

        gdtbMain.Columns.Add("TAX", GetType(Decimal))
        gdtbMain.Columns("TAX").DefaultValue = 0

        gdtbMain.Columns.Add("TURI", GetType(Decimal))
        gdtbMain.Columns("TURI").DefaultValue = 0


        gdtbMain.Columns.Add("TEN01", GetType(Decimal))
        gdtbMain.Columns("TEN01").DefaultValue = 0

        gdtbMain.Columns.Add("TEN02", GetType(Decimal))
        gdtbMain.Columns("TEN02").DefaultValue = 0

        gdtbMain.Columns.Add("TEN03", GetType(Decimal))
        gdtbMain.Columns("TEN03").DefaultValue = 0

        gdtbMain.Columns.Add("TEN04", GetType(Decimal))
        gdtbMain.Columns("TEN04").DefaultValue = 0

        gdtbMain.Columns.Add("TEN05", GetType(Decimal))
        gdtbMain.Columns("TEN05").DefaultValue = 0

        gdtbMain.Columns.Add("TEN06", GetType(Decimal))
        gdtbMain.Columns("TEN06").DefaultValue = 0

        gdtbMain.Columns.Add("TEN07", GetType(Decimal))
        gdtbMain.Columns("TEN07").DefaultValue = 0

        gdtbMain.Columns.Add("TEN08", GetType(Decimal))
        gdtbMain.Columns("TEN08").DefaultValue = 0

        gdtbMain.Columns.Add("TEN09", GetType(Decimal))
        gdtbMain.Columns("TEN09").DefaultValue = 0

        gdtbMain.Columns.Add("TEN10", GetType(Decimal))
        gdtbMain.Columns("TEN10").DefaultValue = 0


        gdtbMain.Columns.Add("NYU", GetType(Decimal))
        gdtbMain.Columns("NYU").DefaultValue = 0


        gdtbMain.Columns.Add("SYU", GetType(Decimal))
        gdtbMain.Columns("SYU").DefaultValue = 0

        gdtbMain.Columns.Add("PIN", GetType(Decimal))
        gdtbMain.Columns("PIN").DefaultValue = 0


        gdtbMain.Columns.Add("POUT", GetType(Decimal))
        gdtbMain.Columns("POUT").DefaultValue = 0


        gdtbMain.Columns.Add("PADJ", GetType(Decimal))
        gdtbMain.Columns("PADJ").DefaultValue = 0


    End Sub

    '-------------------------------------------------------------------------------
    '　データ取得処理
    '-------------------------------------------------------------------------------
    Private Function Fncﾃﾞｰﾀ取得() As Boolean
        ' Runs four aggregation passes through gFrm集計合計, each starting from fresh parameters, the
        ' common store filter and the period mintStart月日付 to mintEnd月日付, then ticking its own
        ' gPara取得 and gPara明細 entries. A pass whose dialog reports gblnCancel makes the result
        ' False and skips the later passes; rows already added stay in gdtbMain. Progress steps 2
        ' to 5 mark the passes.
        Fncﾃﾞｰﾀ取得 = True

        With gFrmプリント範囲
            If Fncﾃﾞｰﾀ取得 Then

                .CntFP.mcntFPintPbar(1) = 2
                .CntFP.cntsubFP_Disp(6)

                With gFrm集計合計
                    .subPara_new()
                    .gintDataTableNo = 1
                    .gintBaraType = 0
                    .gblnFrmDisp = True
                    ' The store filter is applied after subPara_new in every pass, so it lands on
                    ' the fresh parameter set.
                    sub集計明細_共通項目作成()

                    .gPara基本(1).blnWhereFlag = True
                    .gPara基本(1).lngFrom = gobj日付管理.mintStart月日付
                    .gPara基本(1).lngTo = gobj日付管理.mintEnd月日付

                    .gPara基本(3).intGroup = 0
                    .gPara基本(1).intGroup = 1

                    .gPara取得(1).blnGetFlag = True
                    .gPara取得(1).intTotal41 = 1

                    .gPara取得(2).blnGetFlag = True
                    .gPara取得(2).intTotal41 = 1

                    .gPara取得(41).blnGetFlag = True

                    .gPara明細(1).blnGetFlag = True
                    .gPara明細(5).blnGetFlag = True
                    .gPara明細(6).blnGetFlag = True
                    .gPara明細(7).blnGetFlag = True

                    .gPara明細(11).blnGetFlag = True
                    .gPara明細(12).blnGetFlag = True


                    ' ShowDialog runs the aggregation; its result table gudtOutTable_1 is read
                    ' only when gblnCancel is False.
                    .ShowDialog()

                    If .gblnCancel = False Then
                        ' Type 2 adds customers, discounts, returns, sales and tax.
                        subdtbData_To_dtbMain_Syori(2)
                    Else
                        Fncﾃﾞｰﾀ取得 = False
                    End If

                End With

            End If

            If Fncﾃﾞｰﾀ取得 Then

                .CntFP.mcntFPintPbar(1) = 3
                .CntFP.cntsubFP_Disp(6)

                With gFrm集計合計
                    .subPara_new()
                    .gintDataTableNo = 1
                    .gintBaraType = 0
                    .gblnFrmDisp = True
                    sub集計明細_共通項目作成()

                    .gPara基本(1).blnWhereFlag = True
                    .gPara基本(1).lngFrom = gobj日付管理.mintStart月日付
                    .gPara基本(1).lngTo = gobj日付管理.mintEnd月日付

                    .gPara基本(3).intGroup = 0
                    .gPara基本(1).intGroup = 1

                    .gPara取得(5).blnGetFlag = True
                    .gPara取得(6).blnGetFlag = True
                    .gPara取得(7).blnGetFlag = True
                    .gPara取得(8).blnGetFlag = True
                    .gPara取得(9).blnGetFlag = True
                    .gPara取得(10).blnGetFlag = True
                    .gPara取得(11).blnGetFlag = True
                    .gPara取得(12).blnGetFlag = True
                    .gPara取得(13).blnGetFlag = True
                    .gPara取得(14).blnGetFlag = True

                    .gPara明細(5).blnGetFlag = True

                    .ShowDialog()

                    If .gblnCancel = False Then
                        ' Type 3 adds the ten tender amounts.
                        subdtbData_To_dtbMain_Syori(3)
                    Else
                        Fncﾃﾞｰﾀ取得 = False
                    End If

                End With

            End If

            If Fncﾃﾞｰﾀ取得 Then

                .CntFP.mcntFPintPbar(1) = 4
                .CntFP.cntsubFP_Disp(6)

                With gFrm集計合計
                    .subPara_new()
                    .gintDataTableNo = 1
                    .gintBaraType = 0
                    .gblnFrmDisp = True
                    sub集計明細_共通項目作成()

                    .gPara基本(1).blnWhereFlag = True
                    .gPara基本(1).lngFrom = gobj日付管理.mintStart月日付
                    .gPara基本(1).lngTo = gobj日付管理.mintEnd月日付

                    .gPara基本(3).intGroup = 0
                    .gPara基本(1).intGroup = 1

                    .gPara取得(26).blnGetFlag = True
                    .gPara取得(27).blnGetFlag = True

                    .gPara明細(5).blnGetFlag = True

                    .ShowDialog()

                    If .gblnCancel = False Then
                        ' Type 4 adds NYU and SYU.
                        subdtbData_To_dtbMain_Syori(4)
                    Else
                        Fncﾃﾞｰﾀ取得 = False
                    End If

                End With

            End If

            If Fncﾃﾞｰﾀ取得 Then

                .CntFP.mcntFPintPbar(1) = 5
                .CntFP.cntsubFP_Disp(6)

                With gFrm集計合計
                    .subPara_new()
                    .gintDataTableNo = 1
                    .gintBaraType = 0
                    .gblnFrmDisp = True
                    sub集計明細_共通項目作成()

                    .gPara基本(1).blnWhereFlag = True
                    .gPara基本(1).lngFrom = gobj日付管理.mintStart月日付
                    .gPara基本(1).lngTo = gobj日付管理.mintEnd月日付

                    .gPara基本(3).intGroup = 0
                    .gPara基本(1).intGroup = 1

                    .gPara取得(16).blnGetFlag = True

                    .gPara明細(17).blnGetFlag = True
                    .gPara明細(18).blnGetFlag = True
                    .gPara明細(19).blnGetFlag = True

                    .ShowDialog()

                    If .gblnCancel = False Then
                        ' Type 5 adds the three point columns.
                        subdtbData_To_dtbMain_Syori(5)
                    Else
                        Fncﾃﾞｰﾀ取得 = False
                    End If

                End With

            End If

        End With

    End Function

    '-------------------------------------------------------------------------------
    '　データ取得実行処理
    '-------------------------------------------------------------------------------
    Private Function Fncデータ取得実行() As Boolean
        ' Reads the store check boxes, sets the range from txt日付From, seeds one row per store and
        ' day when the store item's Flag is 1 or 2, runs Fncﾃﾞｰﾀ取得 and, on success, replaces
        ' gdtbMain with a copy sorted by store and date. Progress runs 1 to 7 on a maximum of 7.
        ' An empty result shows MSG_I_15, refocuses the store or date box, resets progress and
        ' returns False; callers output only on True.
        Dim strSORT_Key As String
        Dim dtbWORK As DataTable
        Dim dvMain As DataView
        Dim drvFIND As DataRowView

        Fncデータ取得実行 = True
        strSORT_Key = "TENPO , DATE  "

        With gFrmプリント範囲

            .CntFP.mcntFPintPbar(0) = 7
            .CntFP.mcntFPintPbar(1) = 1
            .CntFP.cntsubFP_Disp(6)

            With gobjCommDB
                If .FncGET_MSG(MSG_I_37, MSG_I_37) Then gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            End With

            ' These flags decide in subRow_Syori whether per-store rows, 99999 total rows or both
            ' receive data, and are also passed to FncTENPO_DataTable_Get.
            gblnItemTenpo = gFrmプリント範囲.chk1_1.Checked
            gblnAllTenpo = gFrmプリント範囲.chk1_2.Checked

            gdtbMain.Clear()

            gdtbkyaku.Clear()

            gdtbTenpoTotal.Clear()
            gobj日付管理.mint週開始 = gintIni週開始曜日
            gobj日付管理.mint期首 = gint期首
            gobj日付管理.mint締日 = gint締日

            ' Both ends come from txt日付From with its slashes removed, e.g. 1234/56/78 becomes
            ' 12345678; the range methods then derive mintStart月日付 and mintEnd月日付, which seeding
            ' and every pass use.
            gobj日付管理.mintStartDate = Replace(.txt日付From.Text, "/", "")
            gobj日付管理.mintEndDate = Replace(.txt日付From.Text, "/", "")

            gobj日付管理.Fnc日付範囲取得()
            gobj日付管理.Fnc年月範囲取得()

            mdecRec_Cnt = 0

            gdtbTenpo_Sub.Clear()
            gdtbMain.Clear()

            ' With store Flag 1 the list is all stores 0 to 99999 for processing store 99999,
            ' otherwise the one store in txt店舗From; with Flag 2 it is the From-To range, or
            ' txt店舗From alone for a single processing store. Listed stores get their rows before
            ' any data arrives; with other Flags rows are created as data arrives in subRow_Syori.
            If gudt項目Data(gCstrTenpo).mintFlag = 1 Then
                gobjTenpo.mintKAISYA = gintIni会社

                If gintIni処理店舗 = 99999 Then
                    gobjTenpo.FncTENPO_DataTable_Get(gdtbTenpo_Sub, gblnItemTenpo, gblnAllTenpo, 0, 99999)
                Else
                    gobjTenpo.FncTENPO_DataTable_Get(gdtbTenpo_Sub, gblnItemTenpo, gblnAllTenpo, .txt店舗From.Text, .txt店舗From.Text)
                End If

                subTenpoSub_To_Main()

            End If

            If gudt項目Data(gCstrTenpo).mintFlag = 2 Then
                gobjTenpo.mintKAISYA = gintIni会社
                If gintIni処理店舗 = 99999 Then
                    gobjTenpo.FncTENPO_DataTable_Get(gdtbTenpo_Sub, gblnItemTenpo, gblnAllTenpo, .txt店舗From.Text, .txt店舗To.Text)
                Else
                    gobjTenpo.FncTENPO_DataTable_Get(gdtbTenpo_Sub, gblnItemTenpo, gblnAllTenpo, .txt店舗From.Text, .txt店舗From.Text)
                End If

                subTenpoSub_To_Main()
            End If

            Fncデータ取得実行 = Fncﾃﾞｰﾀ取得()

            If Fncデータ取得実行 Then

                .CntFP.mcntFPintPbar(1) = 6
                .CntFP.cntsubFP_Disp(6)

                ' Copying through the sorted DefaultView into a Clone gives a table with the same
                ' columns and key but rows stored in TENPO then DATE order, which the report and
                ' CSV writer read in row order. Clearing the old table before the swap also
                ' empties it for anything still holding that object.
                dvMain = gdtbMain.DefaultView

                dtbWORK = gdtbMain.Clone

                dvMain.Sort = strSORT_Key

                For Each drvFIND In dvMain
                    dtbWORK.ImportRow(drvFIND.Row)
                Next

                gdtbMain.Clear()

                gdtbMain = dtbWORK

            End If

            .CntFP.mcntFPintPbar(1) = 7
            .CntFP.cntsubFP_Disp(6)

            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)

            ' The count is taken after the sort, on the table the outputs will use.
            mdecRec_Cnt = gdtbMain.Rows.Count

            If mdecRec_Cnt = 0 Then
                With gobjCommDB
                    If .FncGET_MSG(MSG_I_15, MSG_I_15) Then MsgBox(.mstrMsg_1)
                End With

                If .txt店舗From.Enabled = True Then
                    .txt店舗From.Focus()
                Else
                    .txt日付From.Focus()
                End If

                .CntFP.mcntFPintPbar(1) = 0
                .CntFP.cntsubFP_Disp(6)

                Fncデータ取得実行 = False
                Exit Function

            End If
        End With
    End Function

    ''' <summary>
    ''' Seeds the full date range for each store in gdtbTenpo_Sub; a store listed twice would repeat
    ''' store-date keys, which Rows.Add rejects.
    ''' </summary>
    Private Sub subTenpoSub_To_Main()
        Dim inti As Integer
        Dim intj As Integer
        Dim intTenpo As Integer
        Dim drwork As DataRow

        intj = gdtbTenpo_Sub.Rows.Count - 1

        For inti = 0 To intj
            drwork = gdtbTenpo_Sub.Rows(inti)
            intTenpo = drwork.Item("TENPO")
            SubMain_Date_set(intTenpo)
        Next

    End Sub

    ''' <summary>
    ''' Adds one row per day from mintStart月日付 to mintEnd月日付 for a store, with DATE as yyyyMMdd, the
    ''' bracketed first character of the culture's weekday name and weather from FncTenki_Get.
    ''' Offsets run 0 to 31, so at most 32 rows are added and a longer range stops after 32 days; a
    ''' shorter one ends at the first day past EndDate. The store must have no rows yet, or Rows.Add
    ''' throws ConstraintException.
    ''' </summary>
    Private Sub SubMain_Date_set(ByVal intTenpo As Integer)

        ' The integers are shaped as 0000/00/00 and converted to Date implicitly, so parsing
        ' follows the current culture's date rules.
        Dim StartDate As Date = Format(gobj日付管理.mintStart月日付, "0000/00/00")
        Dim EndDate As Date = Format(gobj日付管理.mintEnd月日付, "0000/00/00")

        Dim NowDate As Date
        Dim intNowDate As Integer
        Dim intStartDate As Integer
        Dim intEndDate As Integer
        Dim inti As Integer

        Dim drNEW As DataRow

        intStartDate = gobj日付管理.mintStart月日付
        intEndDate = gobj日付管理.mintEnd月日付

        For inti = 0 To 31
            intNowDate = Format(StartDate.AddDays(inti), "yyyyMMdd")
            NowDate = Format(intNowDate, "0000/00/00")
            If NowDate > EndDate Then Exit Sub
            drNEW = gdtbMain.NewRow

            drNEW.Item("TENPO") = intTenpo

            drNEW.Item("DATE") = intNowDate

            ' Under a Japanese culture the weekday name begins with one kanji, so the column holds
            ' that kanji in brackets; under English it would be a letter such as (M).
            drNEW.Item("YOUBI") = "(" & NowDate.ToString("dddd").Substring(0, 1) & ")"

            drNEW.Item("TENKI") = FncTenki_Get(intTenpo, intNowDate)

            gdtbMain.Rows.Add(drNEW)

        Next

    End Sub

    ''' <summary>
    ''' Handles function keys reported by the dialog, e being the key number: 17 opens the settings
    ''' dialog, 1 copies the operator back and closes both forms, 5 displays, 6 prints immediately,
    ''' 7 writes a PDF and 8 writes a CSV. Keys 5 to 8 first need fnc実行条件チェック and a successful
    ''' Fncデータ取得実行; gintPrintType is set to 1, 2 or 3 for keys 5, 6 and 7 before mFrmRptPrint is
    ''' shown.
    ''' </summary>
    Private Sub gFrmプリント範囲_Out(ByVal e As Integer)
        Dim inti As Integer

        ' A new report form is created on every call, whether or not it is shown.
        Dim frmwork As New mFrmRptPrint
        Dim Frm設定 As FrmMT2163_設定


        With gFrmプリント範囲

            .CntFP.mcntFPintPbar(0) = 20
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)
            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)

            gintRbnFlag2 = 3

            Select Case e

                Case 17
                    Frm設定 = New FrmMT2163_設定
                    Frm設定.ShowDialog()
                    Frm設定 = Nothing

                    .CntFP.cntsubFP_Disp(1)

                Case 1
                    ' The dialog's operator number is copied back so FormClosed saves it to the
                    ' ini.
                    glngIni担当者 = .glngIni担当者

                    ' Closing the dialog returns its ShowDialog in Shown, and closing this form
                    ' ends the program.
                    .Close()
                    Me.Close()

                Case 5
                    If fnc実行条件チェック() Then
                        If Fncデータ取得実行() = False Then
                        Else
                            gintPrintType = 1
                            frmwork.ShowDialog()
                            frmwork = Nothing
                        End If
                    End If

                Case 6
                    If fnc実行条件チェック() Then
                        If Fncデータ取得実行() = False Then
                        Else
                            gintPrintType = 2
                            With gobjCommDB
                                If .FncGET_MSG(MSG_I_24, MSG_I_24) Then gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                            End With
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

                            ' Refresh paints MSG_I_24 before the modal report form takes over.
                            gFrmプリント範囲.CntFP.Refresh()

                            frmwork.ShowDialog()
                            frmwork = Nothing

                            With gobjCommDB
                                If .FncGET_MSG(MSG_I_25, MSG_I_25) Then gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                            End With
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

                        End If

                    End If

                Case 7

                    If fnc実行条件チェック() Then

                        If Fncデータ取得実行() Then

                            With gobjCommDB
                                If .FncGET_MSG(MSG_I_28, MSG_I_28) Then gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                            End With

                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

                            ' The PDF is produced only when the file dialog returns status 0;
                            ' other statuses have already shown their message in fncPDFFile_Out.
                            inti = fncPDFFile_Out()

                            If inti = 0 Then
                                gintPrintType = 3
                                frmwork.ShowDialog()
                                frmwork = Nothing
                            End If

                        Else

                            With gobjCommDB
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = ""
                            End With
                            .CntFP.cntsubFP_Disp(5)

                        End If

                    End If


                Case 8

                    If fnc実行条件チェック() Then
                        ' A failed fetch has already shown its message, so the CSV step is
                        ' skipped.
                        If Fncデータ取得実行() = False Then
                            Exit Sub
                        End If
                        subＣＳＶ書出処理()

                        .CntFP.mcntFPstrMsg = ""
                        .CntFP.cntsubFP_Disp(5)

                    End If

            End Select

        End With

    End Sub

    ''' <summary>
    ''' Returns False after showing MSG_I_17 when the dialog flags an input error through
    ''' mblnERR_On; the output is then not started.
    ''' </summary>
    Private Function fnc実行条件チェック() As Boolean

        fnc実行条件チェック = True

        With gFrmプリント範囲
            If .mblnERR_On Then
                'エラーデータあり
                With gobjCommDB
                    If .FncGET_MSG(MSG_I_17, MSG_I_17) Then gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End With
                .CntFP.cntsubFP_Disp(5)
                fnc実行条件チェック = False

            End If


        End With
    End Function

    ''' <summary>
    ''' Sets the store filter gPara基本(3); store Flag 0 leaves it untouched. For processing store
    ''' 99999, Flag 10 or 11 uses the free-selection list, a range from 0 up to 99999 or more turns
    ''' the filter off, and any other range filters From to To, e.g. 3 to 7. A single processing
    ''' store filters that store alone. CLng needs numeric text in both store boxes, otherwise
    ''' InvalidCastException.
    ''' </summary>
    Private Sub sub集計明細_共通項目作成()

        With gFrm集計合計
            '共通項目
            'txtToTen 店舗
            If gudt項目Data(gCstrTenpo).mintFlag <> 0 Then
                If gintIni処理店舗 = 99999 Then
                    If gudt項目Data(gCstrTenpo).mintFlag = 10 Or gudt項目Data(gCstrTenpo).mintFlag = 11 Then
                        sub店舗_範囲_To_集計()
                    Else
                        If CLng(gFrmプリント範囲.txt店舗From.Text) = 0 And CLng(gFrmプリント範囲.txt店舗To.Text) >= 99999 Then
                            .gPara基本(3).blnWhereFlag = False
                        Else
                            .gPara基本(3).blnWhereFlag = True
                            .gPara基本(3).lngFrom = CLng(gFrmプリント範囲.txt店舗From.Text)
                            .gPara基本(3).lngTo = CLng(gFrmプリント範囲.txt店舗To.Text)
                        End If
                    End If
                Else
                    .gPara基本(3).blnWhereFlag = True
                    .gPara基本(3).lngFrom = gintIni処理店舗
                    .gPara基本(3).lngTo = gintIni処理店舗
                End If
            End If

        End With

    End Sub

    ''' <summary>
    ''' Copies the codes of the stores ticked in the dialog's store selection into mudtTENPO_SET,
    ''' growing it one slot per selected store, and sets mintTENPO_Free_MAX to their count: with
    ''' five stores and the second and fourth ticked, it holds those two codes and the count is 2;
    ''' with none ticked it stays empty and the count 0.
    ''' </summary>
    Private Sub sub店舗_範囲_To_集計()
        Dim inti As Integer
        Dim intCNT As Integer
        Dim intMax As Integer

        intMax = gFrmプリント範囲.gFrm店舗選択.mintTenpo_Max

        With gFrm集計合計
            intCNT = -1
            .gPara基本(3).blnWhereFlag = True

            ' ReDim with upper bound -1 makes an empty array.
            ReDim .mudtTENPO_SET(-1)
            .mintTENPO_Free_MAX = 0
            .mblnTenpoFree = True

            For inti = 0 To intMax - 1
                If gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(inti).blnTSEL = True Then
                    intCNT = intCNT + 1
                    .mintTENPO_Free_MAX = intCNT + 1
                    ReDim Preserve .mudtTENPO_SET(intCNT)
                    .mudtTENPO_SET(intCNT) = gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(inti).intCd
                End If
            Next

        End With

    End Sub

    ''' <summary>
    ''' Reuses the common CSV target dialog with the PDF folder, name and filter to choose the file,
    ''' and returns its status; only 0 shows MSG_I_29 and lets the caller produce the PDF. Status 1
    ''' shows MSG_I_22, 2 shows MSG_I_23 and any other value MSG_I_20, a different mapping from the
    ''' CSV path.
    ''' </summary>
    Private Function fncPDFFile_Out() As Integer
        With gobjCommDB

            .mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し"
            ' Unlike the CSV path, this always starts in the ini's PDF folder and does not record
            ' the chosen folder.
            .mstrCSV_Write_Path = gstrIniPDF_PATH
            .mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".PDF"
            .mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"
            .mstrCSV_Write_Filter_Chk = ".PDF"

            .pfcCSV_Write_Main()
        End With
        Dim intRESULT As Integer

        intRESULT = gobjCommDB.mintCSV_Write_Status

        Select Case intRESULT

            Case 0

                With gobjCommDB
                    If .FncGET_MSG(MSG_I_29, MSG_I_29) Then gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

            Case 1
                With gobjCommDB
                    If .FncGET_MSG(MSG_I_22, MSG_I_22) Then gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                End With

            Case 2
                With gobjCommDB
                    If .FncGET_MSG(MSG_I_23, MSG_I_23) Then gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                End With

            Case Else
                With gobjCommDB
                    If .FncGET_MSG(MSG_I_20, MSG_I_20) Then gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                End With

        End Select

        Return intRESULT

    End Function

    ''' <summary>
    ''' Each public field is one element of the definition file, named after the field and holding
    ''' one comma-separated record. XmlSerializer ignores unknown elements and leaves missing ones
    ''' Nothing, so renaming a field stops existing files from supplying it.
    ''' </summary>
    Public Structure XmlData
        Public Xml名称 As String
        Public Xmlタイトル As String
        Public Xml店舗 As String
        Public Xml年月 As String
        Public Xml日付 As String
        Public Xml大分類 As String
        Public Xml分類 As String
        Public Xml部門 As String
        Public Xml仕入先 As String
        Public Xmlメーカー As String
        Public Xml商品 As String
        Public Xml得意先 As String
        Public Xml担当者 As String
        Public Xmlクラス As String
        Public Xml委託 As String
        Public Xmlレポート As String
        Public Xmlレジ As String
        Public Xml品番 As String
        Public Xmlカラー As String
        Public Xmlサイズ As String
        Public Xml季節 As String
        Public Xml年月日 As String
        Public Xml年月日２ As String
        Public Xml年月日３ As String
        Public Xml年月日４ As String
        Public Xmlチェック1 As String
        Public Xmlチェック2 As String
        Public Xmlラジオ1 As String
        Public Xmlラジオ2 As String
        Public Xmlラジオ3 As String
        Public Xml帳票ヘッダーA As String
        Public Xml帳票ヘッダーB As String
        Public Xml帳票ヘッダーC As String
        Public Xml帳票ヘッダーD As String
        Public Xmlプリンター As String
    End Structure

End Class
