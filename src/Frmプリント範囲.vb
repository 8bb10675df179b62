' SKELETON: declarations only, so that the build compiles. Behaviour: issue "screen".
Namespace Frmプリント範囲
    Public Class mFrmプリント範囲
        Inherits Form

        Public Event Frmプリント範囲_ShownGo()
        Public Event Frmプリント範囲_Disp_New_Go()
        Public Event Frmプリント範囲_Out(ByVal e As Integer)
        Public Event Frmプリント範囲_TxtIn(ByVal e As Integer)
        Public Event Frmプリント範囲_Got(ByVal e As Integer)
        Public Event Frmプリント範囲_Lost(ByVal e As Integer)
        Public Event Frmプリント範囲_Txtchg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn1Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn2Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn3Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Chk1Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Chk2chg(ByVal e As Integer)

        Public gudt項目Data() As udt項目Data
        Public gudtCommandData() As udtCommandData
        Public gudtチェックボックス項目Data() As udtボックス項目Data
        Public gudtラジオボックス項目Data() As udtボックス項目Data
        Public mstr画面定義_File As String = ""
        Public gobjCommDB As clsCommDB
        Public mcnnMate As NpgsqlConnection
        Public glngIni担当者 As Long = modMT2163.glngIni担当者
        Public mblnChk_Cancel As Boolean
        Public mblnERR_On As Boolean
        Public Fkey(24) As Boolean
        Public CntHP As New CntHP
        Public CntFP As New CntFP
        Public chk1_1 As New CheckBox
        Public chk1_2 As New CheckBox
        Public lbl年月 As New Label
        Public gFrm店舗選択 As New Frm店舗選択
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

        Public Sub subFkey_Function()
        End Sub

        ''' <summary>キー（1..12 = F1..F12、13..24 = Shift+F1..F12）の処理：有効なキーは Frmプリント範囲_Out</summary>
        Public Sub subFkey_Out(ByVal intKey As Integer)
            If Fkey(intKey) Then RaiseEvent Frmプリント範囲_Out(intKey)
        End Sub

        Public Sub Sub店舗自由選択()
        End Sub

        Public Sub Sub季節自由選択()
        End Sub
    End Class

    Public Class Frm店舗選択
        Inherits Form
        Public mintTenpo_Max As Integer
        Public mudtTENPO_SET() As udtTENPO_SET

        Public Structure udtTENPO_SET
            Public intCd As Integer
            Public blnTSEL As Boolean
        End Structure
    End Class
End Namespace

Namespace NnsTextBox
    Public Class NnsTextBox
        Inherits TextBox
        Public MaxByte As Integer
    End Class
End Namespace

Public Class CntHP
    Inherits UserControl
    Public mcntHP_NAME(11) As String

    Public Sub mcntHP_Init()
    End Sub

    Public Sub mcntHP_Disp()
    End Sub
End Class

Public Class CntFP
    Inherits UserControl
    Public mcntFPintF_FUNC(24) As Boolean
    Public mcntFPstrL_NAME(24) As String
    Public mcntFPstrB_NAME(24) As String
    Public mcntFPcolBColor(24) As Color
    Public mcntFPcolFColor(24) As Color
    Public mcntFPstrMsg As String = ""
    Public mcntFPintPbar(1) As Integer

    Public Sub mcntFP_Init()
    End Sub

    Public Sub cntsubFP_Disp(ByVal intType As Integer)
    End Sub
End Class
