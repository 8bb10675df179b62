''' <summary>
''' マスター読込みクラス（システム・店舗・名称・担当者）と接続だけを持つクラス
''' </summary>
Public Class clsSystm
    ''' <summary>
    ''' Not created here; it must hold an open connection before fncシステム_get runs.
    ''' </summary>
    Public mcnnMate As NpgsqlConnection
    ''' <summary>
    ''' One element; the shown code reads and writes only index 0.
    ''' </summary>
    Public mudtSYSTM(0) As udtSYSTM

    Public Structure udtSYSTM
        Public mintKAISYA As Integer
        Public mintHAJIME As Integer
        Public mintSIME As Integer
    End Structure

    Public Sub subシステム_Clear_All()
        ' ReDim without Preserve makes a new zeroed element, so mintKAISYA must be set again
        ' before fncシステム_get.
        ReDim mudtSYSTM(0)
    End Sub

    ''' <summary>mudtSYSTM(0).mintKAISYA の期首月と締日を読む。無い時は False。</summary>
    Public Function fncシステム_get() As Boolean

        fncシステム_get = False

        Using cmd As New NpgsqlCommand("SELECT HAJIME, SIME FROM M_SYSTM WHERE KAISYA = @KAISYA", mcnnMate)
            cmd.Parameters.AddWithValue("KAISYA", mudtSYSTM(0).mintKAISYA)
            Using dr As NpgsqlDataReader = cmd.ExecuteReader()
                ' Only the first row is read; with no row HAJIME and SIME keep their earlier
                ' values and the result is False.
                If dr.Read() Then
                    mudtSYSTM(0).mintHAJIME = CInt(dr("HAJIME"))
                    mudtSYSTM(0).mintSIME = CInt(dr("SIME"))
                    fncシステム_get = True
                End If
            End Using
        End Using

    End Function
End Class

Public Class clsTenpo
    Public mcnnMate As NpgsqlConnection
    Public mobjcommDB As clsCommDB
    Public mintKAISYA As Integer

    ''' <summary>
    ''' dtbTenpo の TENPO 列へ、blnItem の時は会社の店舗（From～To）を、blnAll の時は 99999（店舗合計）を１件ずつ。
    ''' </summary>
    Public Sub FncTENPO_DataTable_Get(ByVal dtbTenpo As DataTable, ByVal blnItem As Boolean, ByVal blnAll As Boolean, ByVal lngFrom As Long, ByVal lngTo As Long)

        ' The column is added only when missing, and rows are only appended, never cleared, so
        ' calling twice on one table lists every store twice.
        If Not dtbTenpo.Columns.Contains("TENPO") Then dtbTenpo.Columns.Add("TENPO", GetType(Integer))

        If blnItem Then
            ' Both bounds are inclusive; 99999 is left out here, so it appears only through
            ' blnAll, after the stores.
            Using cmd As New NpgsqlCommand("SELECT TENPO FROM M_TENPO WHERE KAISYA = @KAISYA AND TENPO BETWEEN @FROM AND @TO AND TENPO <> 99999 ORDER BY TENPO", mcnnMate)
                cmd.Parameters.AddWithValue("KAISYA", mintKAISYA)
                ' CInt throws OverflowException when a bound lies outside the Integer range.
                cmd.Parameters.AddWithValue("FROM", CInt(lngFrom))
                cmd.Parameters.AddWithValue("TO", CInt(lngTo))
                Using dr As NpgsqlDataReader = cmd.ExecuteReader()
                    While dr.Read()
                        ' Rows.Add with one value fills the table's first column, which is TENPO
                        ' only when the table had no other columns before it.
                        dtbTenpo.Rows.Add(CInt(dr("TENPO")))
                    End While
                End Using
            End Using
        End If

        ' Example: From 1, To 10, stores 3 and 5, blnAll True gives rows 3, 5, 99999; with blnItem
        ' False only 99999.
        If blnAll Then dtbTenpo.Rows.Add(99999)

    End Sub
End Class

Public Class clsSName
    Public mcnnMate As NpgsqlConnection
    Public mobjcommDB As clsCommDB
    Public mintKaisya As Integer
    Public mintMain As Integer
    Public mlngSub As Long
    Public mstrSname_Name As String = ""

    ''' <summary>名称マスター（会社・主・副）の名称を mstrSname_Name へ。無い時は False。</summary>
    Public Function fncSname_Check() As Boolean

        fncSname_Check = False
        ' Cleared first so a missing entry leaves "" rather than an earlier name.
        mstrSname_Name = ""

        Using cmd As New NpgsqlCommand("SELECT SNAME FROM M_SNAME WHERE KAISYA = @KAISYA AND SMAIN = @SMAIN AND SSUB = @SSUB", mcnnMate)
            cmd.Parameters.AddWithValue("KAISYA", mintKaisya)
            cmd.Parameters.AddWithValue("SMAIN", mintMain)
            cmd.Parameters.AddWithValue("SSUB", mlngSub)
            Dim objData As Object = cmd.ExecuteScalar()
            ' No row (Nothing) and a null SNAME (DBNull) both count as missing and return False.
            If objData IsNot Nothing AndAlso Not IsDBNull(objData) Then
                mstrSname_Name = CStr(objData)
                fncSname_Check = True
            End If
        End Using

    End Function
End Class

Public Class clsTanto
    Public mcnnMate As NpgsqlConnection
    Public mobjcommDB As clsCommDB
    Public mintKAISYA As Integer
    Public mlngTANTO As Long
    Public mstrTanto_Name As String = ""

    ''' <summary>担当者マスター（会社・担当者）の名前を mstrTanto_Name へ。無い時は False。</summary>
    Public Function fncTanto_Check() As Boolean

        fncTanto_Check = False
        ' Cleared first, as in clsSName, so a failed lookup leaves "".
        mstrTanto_Name = ""

        Using cmd As New NpgsqlCommand("SELECT TANTO_NM FROM M_TANTO WHERE KAISYA = @KAISYA AND TANTO = @TANTO", mcnnMate)
            cmd.Parameters.AddWithValue("KAISYA", mintKAISYA)
            cmd.Parameters.AddWithValue("TANTO", mlngTANTO)
            Dim objData As Object = cmd.ExecuteScalar()
            ' ExecuteScalar gives Nothing for no row and DBNull for a null TANTO_NM; both return
            ' False.
            If objData IsNot Nothing AndAlso Not IsDBNull(objData) Then
                mstrTanto_Name = CStr(objData)
                fncTanto_Check = True
            End If
        End Using

    End Function
End Class

Public Class clsBumon
    Public mcnnMate As NpgsqlConnection
    Public mobjcommDB As clsCommDB
End Class

Public Class clsSyohn
    Public mcnnMate As NpgsqlConnection
    Public mobjcommDB As clsCommDB
End Class

Public Class clsEigyo
    Public mcnnMate As NpgsqlConnection
    Public mobjcommDB As clsCommDB
End Class

Public Class FrmMs_Get
    Public mcnnMate As NpgsqlConnection
End Class
