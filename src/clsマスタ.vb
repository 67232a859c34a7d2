Imports System.Data.OracleClient
'************************************************************************************************
'　機能　　　：マスタクラス（コード・名称インデックスの取得）
'************************************************************************************************
Public Class clsマスタ
    Public mcnnMate As OracleConnection
    Public mobjcommDB As clsCommDB
    Public mintKAISYA As Integer
    ''' <summary>
    ''' SQL is fixed at construction. A "kaisya" parameter is always bound, so the statement is
    ''' expected to use :kaisya.
    ''' </summary>
    Dim mstrSQL As String

    Public Sub New(Optional ByVal strSQL As String = "")
        mstrSQL = strSQL
    End Sub

    '************************************************************************************************
    '　機能　　　：会社のマスタ行を呼出し元のテーブルへ格納（列の並びは SELECT の順）
    '************************************************************************************************
    Public Function fncSQL_DataTable_Index_Get(ByVal dtb As DataTable) As Boolean
        Try
            Dim cmd As New OracleCommand(mstrSQL, mcnnMate)
            cmd.Parameters.AddWithValue("kaisya", mintKAISYA)
            Dim drd As OracleDataReader = cmd.ExecuteReader()
            Try
                While drd.Read()
                    ' Values are copied by column position, so dtb must already have at least as
                    ' many columns as the SELECT, in the same order. Rows are appended to whatever
                    ' the table already holds.
                    Dim dRow As DataRow = dtb.NewRow()
                    For I As Integer = 0 To drd.FieldCount - 1
                        dRow(I) = drd.GetValue(I)
                    Next
                    dtb.Rows.Add(dRow)
                End While
            Finally
                ' The reader is closed even when filling a row throws. The exception then reaches
                ' the outer Catch and is logged, and rows added before the failure stay in the
                ' table.
                drd.Close()
            End Try
            Return True
        Catch ex As Exception
            ' The SQL text is logged with the exception message under the global program id.
            Call mobjcommDB.psbログ出力ERR(gstrPGMID, mstrSQL, ex)
            Return False
        End Try
    End Function
End Class

'************************************************************************************************
'　機能　　　：システムマスタ（期首月・締日）
'************************************************************************************************
Public Class clsシステム
    Inherits clsマスタ

    Public Structure udtSYSTM
        Dim mintKAISYA As Integer
        Dim mintHAJIME As Integer       ' 期首月
        Dim mintSIME As Integer         ' 締日
    End Structure
    ''' <summary>
    ''' This holds a single element. subシステム_Clear_All must run before fncシステム_get, or the array is
    ''' Nothing.
    ''' </summary>
    Public mudtSYSTM() As udtSYSTM

    Public Sub subシステム_Clear_All()
        ' ReDim to index 0 leaves one element with all fields zeroed, including the company.
        ' mintKAISYA must be set after clearing.
        ReDim mudtSYSTM(0)
    End Sub

    Public Function fncシステム_get() As Boolean
        Dim cmd As New OracleCommand(" SELECT hajime, sime FROM systm WHERE kaisya = :kaisya ", mcnnMate)
        ' The company comes from the array element, not from the inherited mintKAISYA field.
        cmd.Parameters.AddWithValue("kaisya", mudtSYSTM(0).mintKAISYA)
        Dim drd As OracleDataReader = cmd.ExecuteReader()
        ' The result is whether a row exists. Only the first row is used, and fields are filled
        ' only on a hit.
        fncシステム_get = drd.Read()
        If fncシステム_get Then
            mudtSYSTM(0).mintHAJIME = CInt(drd.GetValue(0))
            mudtSYSTM(0).mintSIME = CInt(drd.GetValue(1))
        End If
        drd.Close()
    End Function
End Class

'************************************************************************************************
'　機能　　　：商品マスタ問合せ（接続のみ保持）
'************************************************************************************************
Public Class mFrmMs_Get
    Public mcnnMate As OracleConnection
End Class
