' SKELETON: declarations only, so that the build compiles. Behaviour: issue "data".
Public Class Frm集計合計
    Inherits Form

    Public gcnnMate As NpgsqlConnection
    Public gintDataTableNo As Integer
    Public gintBaraType As Integer
    Public gblnFrmDisp As Boolean
    Public gblnCancel As Boolean
    Public gPara基本(10) As udtPara基本
    Public gPara取得(41) As udtPara取得
    Public gPara明細(20) As udtPara明細
    Public mblnTenpoFree As Boolean
    Public mudtTENPO_SET() As Integer
    Public mintTENPO_Free_MAX As Integer
    Public gudtOutTable_1 As New DataTable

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

    Public Sub subPara_new()
    End Sub
End Class
