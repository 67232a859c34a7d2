' SKELETON: to be replaced by the aggregate form work (issue 4)
Namespace Frm集計明細
    Public Class mFrm集計明細
        Inherits Form
        Public Structure udtPara
            Dim blnWhereFlag As Boolean
            Dim lngFrom As Long
            Dim lngTo As Long
            Dim intGroup As Integer
            Dim blnGetFlag As Boolean
            Dim intTotal41 As Integer
            Dim strHinto As String
        End Structure
        Public gcnnMate As OracleClient.OracleConnection
        Public gintDataTableNo, gintBaraType, gintTanaDate As Integer
        Public gblnFrmDisp, gblnTanaJanFlag, gblnCancel As Boolean
        Public mstrSQL_Where As String
        Public gudtOutTable_1 As New DataTable
        Public gPara基本(35), gPara取得(68), gPara明細(20), gParaヒント(10) As udtPara
        Public mudtTENPO_SET(), mudtBUMON_SET(), mudtSIIRE_SET(), mudtMAKER_SET(), mudtKISETU_SET() As Integer
        Public mintTENPO_Free_MAX, mintBUMON_Free_MAX, mintSIIRE_Free_MAX, mintMAKER_Free_MAX, mintKISETU_Free_MAX As Integer
        Public mblnTenpoFree, mblnBumonFree, mblnSiireFree, mblnMakerFree, mblnKisetuFree As Boolean
        Public Sub subPara_new()
        End Sub
    End Class
End Namespace
Namespace clsTANAKAN_SUB
    Public Class mclsTANAKAN_SUB
        Public mintKAISYA, mintTENPO, mintTNMTNO As Integer
        Public Function fncTANAKAN_集計明細_SET(ByVal strWhere As String, ByVal blnClear As Boolean) As Boolean
        End Function
    End Class
End Namespace
