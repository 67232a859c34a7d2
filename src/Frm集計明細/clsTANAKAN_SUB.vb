'************************************************************************************************
'　機能　　　：作業表 tanakan（端末毎の 店舗×JAN）の作成
'************************************************************************************************
Namespace clsTANAKAN_SUB
    ''' <summary>
    ''' The rows belong to one terminal. They are keyed by the company, store and terminal numbers,
    ''' which must be set before the call.
    ''' </summary>
    Public Class mclsTANAKAN_SUB
        ''' <summary>
        ''' Bound as :tkaisya, :ttenpo and :ttnmtno in both statements.
        ''' </summary>
        Public mintKAISYA, mintTENPO, mintTNMTNO As Integer

        '*** 端末の行を消して（blnClear）syohn s ＋ strWhere の店舗×JAN を入れる。失敗は False
        Public Function fncTANAKAN_集計明細_SET(ByVal strWhere As String, ByVal blnClear As Boolean) As Boolean
            ' The delete and the insert share one transaction, so a failed insert also undoes the
            ' delete.
            Dim trn As OracleClient.OracleTransaction = gobjCommDB.mcnnMate.BeginTransaction()
            Dim strSQL As String = ""
            Try
                If blnClear Then
                    strSQL = "DELETE FROM tanakan WHERE kaisya = :tkaisya AND tenpo = :ttenpo AND tnmtno = :ttnmtno"
                    Call subSQL_Exec(strSQL, trn)
                End If
                ' strWhere must start with a space and use the alias s. Its parameter values come
                ' from gFrm集計明細.mdicSQL_Para.
                strSQL = "INSERT INTO tanakan (kaisya, tenpo, tnmtno, jtenpo, jan) SELECT :tkaisya, :ttenpo, :ttnmtno, s.tenpo, s.jan FROM syohn s" & strWhere
                Call subSQL_Exec(strSQL, trn)
                trn.Commit()
                Return True
            Catch ex As Exception
                trn.Rollback()
                ' The failing SQL text is written to the log.
                Call gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, ex)
                Return False
            End Try
        End Function

        '*** 実行（端末と集計明細のパラメーター値を付ける）
        Private Sub subSQL_Exec(ByVal strSQL As String, ByVal trn As OracleClient.OracleTransaction)
            Dim cmd As New OracleClient.OracleCommand(strSQL, gobjCommDB.mcnnMate)
            cmd.Transaction = trn
            cmd.Parameters.AddWithValue("tkaisya", mintKAISYA)
            cmd.Parameters.AddWithValue("ttenpo", mintTENPO)
            cmd.Parameters.AddWithValue("ttnmtno", mintTNMTNO)
            ' All collected parameters are added to both the delete and the insert.
            For Each p As KeyValuePair(Of String, Object) In gFrm集計明細.mdicSQL_Para
                cmd.Parameters.AddWithValue(p.Key, p.Value)
            Next
            cmd.ExecuteNonQuery()
        End Sub
    End Class
End Namespace
