''' <summary>
''' 共通変数・共通関数 (MT2163 日別店舗月間会計表)
''' </summary>
Public Module modMT2163

#Region "共通オブジェクト"
    ''' <summary>
    ''' Both shared lookups below query through this object's mcnnMate, so pfcDBOpen must have
    ''' opened it before FncTenpo_Nm_Get or FncTenki_Get runs.
    ''' </summary>
    Public gobjCommDB As New clsCommDB
    ''' <summary>
    ''' A separate object from gobjCommDB.mcnnMate; opening one does not open the other.
    ''' </summary>
    Public mcnnMate As New NpgsqlConnection

    ''' <summary>
    ''' The helpers from gobjTenpo through gobjSName each hold an mcnnMate field that starts as
    ''' Nothing, so an open connection has to be assigned before their queries run.
    ''' </summary>
    Public gobjTenpo As New clsTenpo
    Public gobjBumon As New clsBumon
    Public gobjTanto As New clsTanto
    Public gobjSystm As New clsSystm
    Public gobjSyohn As New clsSyohn
    Public gobjEigyo As New clsEigyo
    Public gobjSName As New clsSName
    Public gobj日付管理 As New cls日付管理

    Public gFrmMs_Get As New FrmMs_Get
    Public gFrm集計合計 As New Frm集計合計
    ''' <summary>
    ''' Module fields are initialised in declaration order, so this form exists before gcntFP below
    ''' reads its CntFP; that declaration has to stay after this one.
    ''' </summary>
    Public gFrmプリント範囲 As New Frmプリント範囲.mFrmプリント範囲
    ' 帳票のプログレスバーは画面のキー表示部を使う
    Public gcntFP As CntFP = gFrmプリント範囲.CntFP
#End Region

#Region "メッセージ番号"
    Public Const MSG_I_15 As Integer = 15
    Public Const MSG_I_17 As Integer = 17
    Public Const MSG_I_20 As Integer = 20
    Public Const MSG_I_21 As Integer = 21
    Public Const MSG_I_22 As Integer = 22
    Public Const MSG_I_23 As Integer = 23
    Public Const MSG_I_24 As Integer = 24
    Public Const MSG_I_25 As Integer = 25
    Public Const MSG_I_26 As Integer = 26
    Public Const MSG_I_27 As Integer = 27
    Public Const MSG_I_28 As Integer = 28
    Public Const MSG_I_29 As Integer = 29
    Public Const MSG_I_37 As Integer = 37
    Public Const MSG_I_90 As Integer = 90
#End Region

#Region "ＩＮＩ設定値"
    ''' <summary>
    ''' Typed counterparts of the string fields of clsCommDB.XmlIni, under matching names.
    ''' </summary>
    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gstrIni名称 As String = ""
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String = ""
    Public glngIni担当者 As Long
    Public gintIni複数起動 As Integer
    ''' <summary>
    ''' Its XmlIni counterpart Xmlオラクル is what pfcDBOpen uses as the connection string.
    ''' </summary>
    Public gstrIniオラクル As String = ""
    Public gstrIniCSV_READ_PATH As String = ""
    Public gstrIniCSV_READ_PATHLast As String = ""
    Public gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH As String = ""
    Public gstrIniCSV_WRITE_PATHLast As String = ""
    Public gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH As String = ""
    Public gstrIniPDF_PATH As String = ""
    Public gstrIniLOG_PATH As String = ""
    Public gstrIniLOG As String = ""
    Public gintIni端末Level As Integer
    Public gintIni担当Level As Integer
    Public gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord As Integer
    Public gintIniPrintNo As Integer
    Public gintIni検索 As Integer
    Public gintIni処理店舗 As Integer
    ''' <summary>
    ''' mFrmRptPrint falls back to this printer when gstrPrinterNm is blank; with both blank the
    ''' default printer is used.
    ''' </summary>
    Public gstrIniプリンター As String = ""
    Public gintIni週開始曜日 As Integer
    Public gintIni下代表示 As Integer
    Public gintIniTotalPage As Integer
#End Region

#Region "処理変数"
    Public gintSTART_Date As Integer
    Public gintSTART_Time As Integer
    Public gint期首 As Integer
    Public gint締日 As Integer

    ''' <summary>
    ''' mFrmRptPrint begins the viewer window title with this value.
    ''' </summary>
    Public Const gstrPGMID As String = "MT2163"
    Public gstrName As String = ""
    Public gstrVER As String = ""
    Public gstrAPL_PATH As String = ""
    ''' <summary>
    ''' Its full-width and half-width spaces are removed before it is joined to the viewer title.
    ''' </summary>
    Public gHeaderTitle As String = ""
    Public gstrPrinterNm As String = ""
    ''' <summary>
    ''' 1 viewer, 2 direct print, 3 PDF to gobjCommDB.mstrCSV_Write_File_Name; with any other value
    ''' mFrmRptPrint still runs the report but shows an empty window that stays open.
    ''' </summary>
    Public gintPrintType As Integer
    Public gintRbnFlag2 As Integer
    Public gintRbn1_Type As Integer
    Public gintRbn2_Type As Integer
    Public gintRbn3_Type As Integer

    Public gblnItemTenpo As Boolean
    Public gblnAllTenpo As Boolean
    Public gItemData As udtItemData

    ''' <summary>
    ''' The report reads this table when mFrmRptPrint creates it, so it must be filled before that
    ''' form loads.
    ''' </summary>
    Public gdtbMain As New DataTable
    Public gdtbkyaku As New DataTable
    Public gdtbTenpoTotal As New DataTable
    Public gdtbTenpo_Sub As New DataTable

    ' 項目番号：店舗
    Public Const gCstrTenpo As Integer = 1

    Public gcolB表示 As Color = Color.LightSkyBlue
    Public gcolF表示 As Color = Color.Black
    Public gcolB即印字 As Color = Color.LightGreen
    Public gcolF即印字 As Color = Color.Black
    Public gcolBＰＤＦ As Color = Color.Khaki
    Public gcolFＰＤＦ As Color = Color.Black
    Public gcolBＣＳＶ As Color = Color.Plum
    Public gcolFＣＳＶ As Color = Color.Black
#End Region

#Region "画面定義"
    ''' <summary>
    ''' VB array bounds are upper indices: (23) holds 24 elements, 0 to 23; likewise the arrays
    ''' below hold 6, 3, 4 and 5.
    ''' </summary>
    Public gudt項目Data(23) As udt項目Data
    Public gudtCommandData(5) As udtCommandData
    Public gudtチェックボックス項目Data(2) As udtボックス項目Data
    Public gudtラジオボックス項目Data(3) As udtボックス項目Data
    Public gudt帳票ヘッダー項目Data(4) As udt帳票ヘッダー項目Data

    Public Structure udtItemData
        Public intTenpo As Integer
        Public intDate As Integer
    End Structure

    Public Structure udt項目Data
        ''' <summary>
        ''' String fields of a Structure start as Nothing, not "", unlike the module's string fields
        ''' that are initialised to "".
        ''' </summary>
        Public mstrName As String
        Public mintFlag As Integer
        Public mintKey As Integer
        Public mintPosX As Integer
        Public mintPosY As Integer
        Public mintIndex As Integer
        Public mintTabStop As Integer
        Public mintHome As Integer
        Public mintOrder As Integer
        Public mintNoteFlag As Integer
        Public mstrNoteContents As String
        Public mintToTxtFlag As Integer
        Public mlngInitFrom As Long
        Public mlngInitTo As Long
        Public mstrInitFrom As String
        Public mstrInitTo As String
        Public mintNnsMaxByte As Integer
        Public mintCopyFlag As Integer
        Public mstrMemo1 As String
        Public mstrMemo2 As String
    End Structure

    Public Structure udtCommandData
        Public mstrCommand As String
    End Structure

    ''' <summary>チェックボックス・ラジオボックスの定義（グループと８つの選択肢）</summary>
    Public Structure udtボックス項目Data
        Public mintFlag As Integer
        Public mstrGbxNm As String
        Public mintLocationX As Integer
        Public mintLocationY As Integer
        Public mintSizeWidth As Integer
        Public mintSizeHeight As Integer
        ''' <summary>
        ''' Each of the eight numbered options carries a flag, an X and Y position, a caption and a
        ''' checked state.
        ''' </summary>
        Public mblnchkNm1Flag, mblnchkNm2Flag, mblnchkNm3Flag, mblnchkNm4Flag As Boolean
        Public mblnchkNm5Flag, mblnchkNm6Flag, mblnchkNm7Flag, mblnchkNm8Flag As Boolean
        Public mintchkNm1_X, mintchkNm2_X, mintchkNm3_X, mintchkNm4_X As Integer
        Public mintchkNm5_X, mintchkNm6_X, mintchkNm7_X, mintchkNm8_X As Integer
        Public mintchkNm1_Y, mintchkNm2_Y, mintchkNm3_Y, mintchkNm4_Y As Integer
        Public mintchkNm5_Y, mintchkNm6_Y, mintchkNm7_Y, mintchkNm8_Y As Integer
        Public mstrchkNm1, mstrchkNm2, mstrchkNm3, mstrchkNm4 As String
        Public mstrchkNm5, mstrchkNm6, mstrchkNm7, mstrchkNm8 As String
        Public mblnchkNm1_Chk, mblnchkNm2_Chk, mblnchkNm3_Chk, mblnchkNm4_Chk As Boolean
        Public mblnchkNm5_Chk, mblnchkNm6_Chk, mblnchkNm7_Chk, mblnchkNm8_Chk As Boolean
    End Structure

    Public Structure udt帳票ヘッダー項目Data
        Public mstrHeaderNm1, mstrHeaderNm2, mstrHeaderNm3, mstrHeaderNm4, mstrHeaderNm5 As String
        Public mstrHeaderNm6, mstrHeaderNm7, mstrHeaderNm8, mstrHeaderNm9, mstrHeaderNm10 As String
        Public mstrHeaderNm11, mstrHeaderNm12, mstrHeaderNm13, mstrHeaderNm14, mstrHeaderNm15 As String
        Public mstrHeaderNm16, mstrHeaderNm17, mstrHeaderNm18, mstrHeaderNm19, mstrHeaderNm20 As String
        Public mstrHeaderNm21, mstrHeaderNm22, mstrHeaderNm23, mstrHeaderNm24, mstrHeaderNm25 As String
        Public mstrHeaderNm26, mstrHeaderNm27, mstrHeaderNm28, mstrHeaderNm29, mstrHeaderNm30 As String
    End Structure
#End Region

#Region "共通関数"
    ''' <summary>店舗マスターの店舗名（無い時は ""）</summary>
    Public Function FncTenpo_Nm_Get(ByVal intTenpo As Integer) As String

        ' Returns "" for an unknown store and for a null TENPO_NM alike, so the result cannot tell
        ' the two apart.
        FncTenpo_Nm_Get = ""

        Using cmd As New NpgsqlCommand("SELECT TENPO_NM FROM M_TENPO WHERE KAISYA = @KAISYA AND TENPO = @TENPO", gobjCommDB.mcnnMate)
            ' The company comes from gintIni会社, not from gobjTenpo.mintKAISYA.
            cmd.Parameters.AddWithValue("KAISYA", gintIni会社)
            cmd.Parameters.AddWithValue("TENPO", intTenpo)
            Dim objData As Object = cmd.ExecuteScalar()
            If objData IsNot Nothing AndAlso Not IsDBNull(objData) Then FncTenpo_Nm_Get = CStr(objData)
        End Using

    End Function

    ''' <summary>店舗・日付（yyyyMMdd）の天候（無い時は ""）</summary>
    Public Function FncTenki_Get(ByVal intTenpo As Integer, ByVal intDate As Integer) As String

        FncTenki_Get = ""

        Using cmd As New NpgsqlCommand("SELECT TENKI FROM T_TENKI WHERE KAISYA = @KAISYA AND TENPO = @TENPO AND HIZUKE = @HIZUKE", gobjCommDB.mcnnMate)
            cmd.Parameters.AddWithValue("KAISYA", gintIni会社)
            cmd.Parameters.AddWithValue("TENPO", intTenpo)
            ' HIZUKE is matched against the yyyyMMdd integer as given, with no check that it is a
            ' real date.
            cmd.Parameters.AddWithValue("HIZUKE", intDate)
            Dim objData As Object = cmd.ExecuteScalar()
            ' No row and a null TENKI both give "".
            If objData IsNot Nothing AndAlso Not IsDBNull(objData) Then FncTenki_Get = CStr(objData)
        End Using

    End Function
#End Region

End Module
