Imports System.IO
Imports System.Text

''' <summary>
''' Test helpers: the test database (MT2163_TEST_DB, made by tests/run-tests.sh), the settings file
''' beside the program, and a run of the program's own start in this process.
''' </summary>
Public Module TestProgram

    Public ReadOnly Shift_JIS As Encoding = Encoding.GetEncoding("Shift_JIS")
    Public ReadOnly strConn As String = If(Environment.GetEnvironmentVariable("MT2163_TEST_DB"), "Host=localhost;Port=54329;Database=mt2163;Username=mt2163;Password=mt2163")

    ''' <summary>The folder the program takes as gstrAPL_PATH (Application.StartupPath: the test host's folder).</summary>
    Public ReadOnly Property strAplPath As String
        Get
            Return Application.StartupPath
        End Get
    End Property

    Public ReadOnly Property strIniFile As String
        Get
            Return Path.Combine(strAplPath, "INI", "MT2163_端末設定.xml")
        End Get
    End Property

    Public ReadOnly Property str画面定義File As String
        Get
            Return Path.Combine(strAplPath, "INI", "MT2163_日別店舗月間会計表.xml")
        End Get
    End Property

    Public Sub subSql(ByVal strSql As String, ParamArray objPara() As Object)
        Using cnn As New NpgsqlConnection(strConn)
            cnn.Open()
            Using cmd As New NpgsqlCommand(strSql, cnn)
                For inti As Integer = 0 To objPara.Length - 1
                    cmd.Parameters.AddWithValue("p" & inti, objPara(inti))
                Next
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>Empties the customer tables and puts back company 1 (closing day intSime) and operator 1.</summary>
    Public Sub subDbReset(Optional ByVal intSime As Integer = 0)
        subSql("TRUNCATE M_SYSTM, M_TENPO, M_SNAME, M_TANTO, M_KISETU, T_POSTOTAL, T_TENKI")
        subSql("INSERT INTO M_SYSTM (KAISYA, HAJIME, SIME) VALUES (1, 4, @p0)", intSime)
        subSql("INSERT INTO M_TANTO (KAISYA, TANTO, TANTO_NM) VALUES (1, 1, '本部担当')")
    End Sub

    ''' <summary>
    ''' Writes the shipped settings file beside the program with the test database and the given
    ''' element values (name without Xml, value), and removes the screen definition file.
    ''' </summary>
    Public Sub subIniWrite(ParamArray strSet() As String)
        Dim strShipped As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "src", "INI", "MT2163_端末設定.xml")
        Dim strXml As String = File.ReadAllText(strShipped, Shift_JIS)
        strXml = Text.RegularExpressions.Regex.Replace(strXml, "<Xmlオラクル>.*</Xmlオラクル>", "<Xmlオラクル>" & strConn & "</Xmlオラクル>")
        For inti As Integer = 0 To strSet.Length - 2 Step 2
            strXml = Text.RegularExpressions.Regex.Replace(strXml, "<Xml" & strSet(inti) & ">.*</Xml" & strSet(inti) & ">", "<Xml" & strSet(inti) & ">" & strSet(inti + 1) & "</Xml" & strSet(inti) & ">")
        Next
        Directory.CreateDirectory(Path.GetDirectoryName(strIniFile))
        File.WriteAllText(strIniFile, strXml, Shift_JIS)
        If File.Exists(str画面定義File) Then File.Delete(str画面定義File)
    End Sub

    ''' <summary>The module's objects as a fresh start has them (FormClosed sets them to Nothing).</summary>
    Public Sub subGlobalReset()
        gobjCommDB = New clsCommDB
        mcnnMate = New NpgsqlConnection
        gobjTenpo = New clsTenpo
        gobjBumon = New clsBumon
        gobjTanto = New clsTanto
        gobjSystm = New clsSystm
        gobjSyohn = New clsSyohn
        gobjEigyo = New clsEigyo
        gobjSName = New clsSName
        gobj日付管理 = New cls日付管理
        gFrmMs_Get = New FrmMs_Get
        gFrm集計合計 = New Frm集計合計
        gFrmプリント範囲 = New Frmプリント範囲.mFrmプリント範囲
        gcntFP = gFrmプリント範囲.CntFP
        gdtbMain = New DataTable
        gdtbkyaku = New DataTable
        gdtbTenpoTotal = New DataTable
        gdtbTenpo_Sub = New DataTable
        ReDim gudt項目Data(23)
        ReDim gudtCommandData(5)
        ReDim gudtチェックボックス項目Data(2)
        ReDim gudtラジオボックス項目Data(3)
        ReDim gudt帳票ヘッダー項目Data(4)
    End Sub

    ''' <summary>
    ''' Runs the program as Sub Main does (the hidden host form and its modal print-range screen)
    ''' and calls subAction with the screen once it is shown; the screen is then closed with F1
    ''' unless subAction closed it. Exceptions in subAction are raised here.
    ''' </summary>
    Public Sub subRunProgram(ByVal subAction As Action(Of Frmプリント範囲.mFrmプリント範囲))
        Dim exErr As Exception = Nothing
        subGlobalReset()
        Dim frmScreen As Frmプリント範囲.mFrmプリント範囲 = gFrmプリント範囲
        AddHandler frmScreen.Shown,
            Sub(sender, e)
                frmScreen.BeginInvoke(New MethodInvoker(
                    Sub()
                        Try
                            subAction(frmScreen)
                        Catch ex As Exception
                            exErr = ex
                        End Try
                        If frmScreen.Visible Then frmScreen.Close()
                    End Sub))
            End Sub
        Application.Run(New mFrmMT2163)
        If exErr IsNot Nothing Then Throw New Exception("in the program run: " & exErr.Message, exErr)
    End Sub

    ''' <summary>
    ''' Runs subAction, from a timer, on each shown form of type T titled strTitle ("" any title: the
    ''' window a key opens) until the timer is disposed; subAction closes the form.
    ''' </summary>
    Public Function fncOnDialog(Of T As Form)(ByVal strTitle As String, ByVal subAction As Action(Of T)) As Timer
        fncOnDialog = New Timer With {.Interval = 100}
        AddHandler fncOnDialog.Tick, Sub()
                                         Dim frm As T = Application.OpenForms.OfType(Of T).FirstOrDefault(Function(f) f.Visible And (strTitle = "" Or f.Text = strTitle))
                                         If frm IsNot Nothing Then subAction(frm)
                                     End Sub
        fncOnDialog.Start()
    End Function

End Module
