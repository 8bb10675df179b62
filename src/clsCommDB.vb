Imports System.Xml.Serialization

''' <summary>
''' 共通クラス：端末設定ファイル、データベース接続、メッセージ、ＣＳＶ書出し
''' </summary>
Public Class clsCommDB

#Region "定数・変数定義"
    ''' <summary>
    ''' The settings file path is mstrPATH &amp; mstrIni_File in both pfc共通開始 and psb共通終了, so this
    ''' must be set before either is called.
    ''' </summary>
    Public mstrPATH As String = ""
    ''' <summary>
    ''' Replaced by the object pfc共通開始 reads, and written back as it then stands by psb共通終了.
    ''' </summary>
    Public Xml初期設定 As New XmlIni
    ''' <summary>
    ''' pfcDBOpen opens it with Xmlオラクル, so pfc共通開始 must have succeeded first; every query in this
    ''' class needs it open.
    ''' </summary>
    Public mcnnMate As New NpgsqlConnection

    Public mintSYSDATE As Integer
    Public mintSYSDATE_Time As Integer
    Public mstrMsg_1 As String = ""
    Public mintPrintSEQ_999 As Integer

    Public mstrCSV_Write_Title As String = ""
    Public mstrCSV_Write_Path As String = ""
    Public mstrCSV_Write_Name As String = ""
    Public mstrCSV_Write_Filter As String = ""
    Public mstrCSV_Write_Filter_Chk As String = ""
    Public mstrCSV_Write_File_Name As String = ""
    Public mintCSV_Write_Status As Integer

    Private mstrIni_File As String = "\INI\MT2163_端末設定.xml"
    Private Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    Private serializer As New XmlSerializer(GetType(XmlIni))

    ''' <summary>端末設定ファイルの項目（要素名＝フィールド名）</summary>
    Public Class XmlIni
        Public Xml会社, Xml店舗, Xml名称, Xml端末, Xml端末名称, Xml担当者, Xml複数起動, Xmlオラクル As String
        Public XmlCSV_READ_PATH, XmlCSV_READ_PATHLast, XmlCSV_READ_Last As String
        Public XmlCSV_WRITE_PATH, XmlCSV_WRITE_PATHLast, XmlCSV_WRITE_Last As String
        Public XmlEXCEL_PATH, XmlPDF_PATH, XmlLOG_PATH, XmlLOG, Xml端末Level, Xml担当Level As String
        Public XmlメンテMode, Xml実行チェック, XmlSuperPassWord, XmlPrintNo, Xml検索, Xml処理店舗 As String
        Public Xmlプリンター, Xml週開始曜日, Xml下代表示, XmlTotalPage As String
    End Class
#End Region

#Region "開始・終了"
    ''' <summary>端末設定ファイルを読み込む。読めない時は False。</summary>
    Public Function pfc共通開始(ByVal objPara As Object) As Boolean

        ' Stays False on a missing file or on XML that does not fit XmlIni; the exception is
        ' dropped and Xml初期設定 keeps its old object.
        pfc共通開始 = False

        Try
            Using objStreamReader As New System.IO.StreamReader(mstrPATH & mstrIni_File, Shift_JIS)
                Xml初期設定 = CType(serializer.Deserialize(objStreamReader), XmlIni)
            End Using
            pfc共通開始 = True
        Catch ex As Exception
        End Try

    End Function

    ''' <summary>端末設定を設定ファイルへ書き戻す</summary>
    Public Sub psb共通終了()

        ' No Try here, so a path that cannot be written throws to the caller; False as the second
        ' argument replaces the whole file.
        Using sw As New System.IO.StreamWriter(mstrPATH & mstrIni_File, False, Shift_JIS)
            serializer.Serialize(sw, Xml初期設定)
        End Using

    End Sub

    Public Function pfcDBOpen() As Boolean

        pfcDBOpen = False

        ' Unread settings, a bad connection string or an unreachable server all leave the result
        ' False.
        Try
            mcnnMate.ConnectionString = Xml初期設定.Xmlオラクル
            mcnnMate.Open()
            pfcDBOpen = True
        Catch ex As Exception
        End Try

    End Function

    ''' <summary>サーバーの日付（yyyyMMdd）と時刻（HHmmss）</summary>
    Public Sub pfcGetSysdate()

        Using cmd As New NpgsqlCommand("SELECT TO_CHAR(LOCALTIMESTAMP, 'YYYYMMDD'), TO_CHAR(LOCALTIMESTAMP, 'HH24MISS')", mcnnMate)
            Using dr As NpgsqlDataReader = cmd.ExecuteReader()
                dr.Read()
                mintSYSDATE = CInt(dr.GetString(0))
                ' CInt drops the leading zero that TO_CHAR gives: 09:30:05 becomes "093005" and
                ' then 93005, so times compare correctly only as numbers.
                mintSYSDATE_Time = CInt(dr.GetString(1))
            End Using
        End Using

    End Sub
#End Region

#Region "メッセージ"
    ''' <summary>メッセージマスターの文言を mstrMsg_1 へ。無い時は False。</summary>
    Public Function FncGET_MSG(ByVal intMsgNo As Integer, ByVal intMsgSub As Integer) As Boolean

        FncGET_MSG = False
        mstrMsg_1 = ""

        Using cmd As New NpgsqlCommand("SELECT MSG1 FROM M_MSG WHERE MSGNO = @MSGNO AND MSGSUB = @MSGSUB", mcnnMate)
            cmd.Parameters.AddWithValue("MSGNO", intMsgNo)
            cmd.Parameters.AddWithValue("MSGSUB", intMsgSub)
            Dim objData As Object = cmd.ExecuteScalar()
            ' ExecuteScalar gives Nothing when no row matches and DBNull when MSG1 is null; both
            ' return False with mstrMsg_1 left "".
            If objData IsNot Nothing AndAlso Not IsDBNull(objData) Then
                mstrMsg_1 = CStr(objData)
                FncGET_MSG = True
            End If
        End Using

    End Function
#End Region

#Region "ＣＳＶ書出し"
    ''' <summary>
    ''' 保存ダイアログ。mintCSV_Write_Status 0:選択 1:取消 2:拡張子が違う 9:エラー
    ''' </summary>
    Public Sub pfcCSV_Write_Main()

        ' Cleared so that a cancelled or rejected dialog leaves no earlier file name;
        ' pfcCSV_Write_Item then fails instead of writing to the old file.
        mstrCSV_Write_File_Name = ""

        Try
            Using dlg As New SaveFileDialog
                With dlg
                    .Title = mstrCSV_Write_Title
                    .InitialDirectory = mstrCSV_Write_Path
                    .FileName = mstrCSV_Write_Name
                    .Filter = mstrCSV_Write_Filter
                    .AddExtension = False
                    ' An existing file is taken without asking; pfcCSV_Write_Item with blnAppend
                    ' False then replaces it.
                    .OverwritePrompt = False

                    If .ShowDialog() <> DialogResult.OK Then
                        mintCSV_Write_Status = 1
                    ElseIf Not .FileName.ToUpper.EndsWith(mstrCSV_Write_Filter_Chk.ToUpper) Then
                        mintCSV_Write_Status = 2
                    Else
                        mstrCSV_Write_File_Name = .FileName
                        mstrCSV_Write_Path = System.IO.Path.GetDirectoryName(.FileName)
                        mintCSV_Write_Status = 0
                    End If
                End With
            End Using
        Catch ex As Exception
            mintCSV_Write_Status = 9
        End Try

    End Sub

    ''' <summary>１行書出し（Shift_JIS）。blnAppend False はファイルを作り直す。</summary>
    Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnAppend As Boolean, ByVal strData As String) As Boolean

        pfcCSV_Write_Item = False

        Try
            ' blnAppend False empties or creates the file, so only the first line of a multi-line
            ' file should pass False.
            Using sw As New System.IO.StreamWriter(mstrCSV_Write_File_Name, blnAppend, Shift_JIS)
                ' Trailing CR and LF are trimmed before one CRLF is added, so "A,B" and "A,B" &
                ' vbCrLf both write the single line A,B.
                sw.Write(strData.TrimEnd(ControlChars.Cr, ControlChars.Lf) & vbCrLf)
            End Using
            pfcCSV_Write_Item = True
        Catch ex As Exception
        End Try

    End Function
#End Region

End Class
