' SKELETON: to be replaced by the range form work (issue 3)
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

        Public CntHP As New cntHP
        Public CntFP As New cntFP
        Public Fkey(24) As Boolean
        Public gudt項目Data() As udt項目Data
        Public gudtチェックボックス項目Data() As udtボックス項目Data
        Public gudtラジオボックス項目Data() As udtボックス項目Data
        Public gudtCommandData() As udtCommandData
        Public mstr画面定義_File As String
        Public mcnnMate As OracleClient.OracleConnection
        Public gobjCommDB As clsCommDB
        Public glngIni担当者 As Long = mdlSK5999.glngIni担当者
        Public mblnChk_Cancel As Boolean
        Public mblnERR_On As Boolean

        Public txt店舗From, txt店舗To, txt日付From, txt部門From, txt部門To, txtレポートFrom As New NnsTextBox.NnsTextBox
        Public txt季節From, txt季節To, txt年月日From, txt年月日To As New NnsTextBox.NnsTextBox
        Public rbn1_1, rbn1_2, rbn2_1, rbn2_2, rbn2_3, rbn3_1, rbn3_2 As New RadioButton

        Public gFrm店舗選択 As New mFrm店舗選択
        Public gFrm部門選択 As New mFrm部門選択
        Public gFrm季節選択 As New mFrm季節選択
        Public gFrmメーカー選択 As New mFrmメーカー選択
        Public gFrm仕入選択 As New mFrm仕入選択

        Public Sub subFkey_Function()
        End Sub
        Public Sub Sub店舗自由選択()
        End Sub
        Public Sub Sub部門自由選択()
        End Sub
        Public Sub Sub季節自由選択()
        End Sub
        Public Sub Subメーカー自由選択()
        End Sub
    End Class

    Public Class cntHP
        Inherits UserControl
        Public mcntHP_NAME(11) As String
        Public Sub mcntHP_Init()
        End Sub
        Public Sub mcntHP_Disp()
        End Sub
    End Class

    Public Class cntFP
        Inherits UserControl
        Public mcntFPintF_FUNC(24) As Boolean
        Public mcntFPstrL_NAME(24) As String
        Public mcntFPstrB_NAME(24) As String
        Public mcntFPcolBColor(24) As Color
        Public mcntFPcolFColor(24) As Color
        Public mcntFPstrMsg As String
        Public mcntFPintPbar(1) As Integer
        Public Sub mcntFP_Init()
        End Sub
        Public Sub cntsubFP_Disp(ByVal intNo As Integer)
        End Sub
    End Class

    Public Structure udt選択
        Dim blnTSEL As Boolean
        Dim blnBSEL As Boolean
        Dim blnSEL As Boolean
        Dim blnGSEL As Boolean
        Dim intCd As Integer
    End Structure
    Public Class mFrm店舗選択
        Inherits Form
        Public mintTenpo_Max As Integer
        Public mudtTENPO_SET() As udt選択 = {}
        Public mudtGROUP_SET() As udt選択 = {}
    End Class
    Public Class mFrm部門選択
        Inherits Form
        Public mintBumon_Max As Integer
        Public mudtBUMON_SET() As udt選択 = {}
    End Class
    Public Class mFrm季節選択
        Inherits Form
        Public mintKisetu_Max As Integer
        Public mudtKISETU_SET() As udt選択 = {}
    End Class
    Public Class mFrmメーカー選択
        Inherits Form
        Public mintmaker_Max As Integer
        Public mudtmaker_SET() As udt選択 = {}
    End Class
    Public Class mFrm仕入選択
        Inherits Form
        Public mintSiire_Max As Integer
        Public mudtSiire_SET() As udt選択 = {}
    End Class
End Namespace
