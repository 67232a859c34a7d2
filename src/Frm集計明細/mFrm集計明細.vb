'************************************************************************************************
'　機能　　　：集計明細　パラメーターから SELECT を組み、gudtOutTable_1 へ取得して閉じる
'************************************************************************************************
Namespace Frm集計明細
    Public Class mFrm集計明細
        Inherits Form
        ''' <summary>
        ''' One parameter slot: a From/To range with its WHERE flag, a key group order, a get flag,
        ''' a total factor and optimizer hint text.
        ''' </summary>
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
        Public mdicSQL_Para As New Dictionary(Of String, Object)     ' mstrSQL_Where 等のパラメーター値
        Public gudtOutTable_1 As New DataTable
        ''' <summary>
        ''' Indexed by item number: 基本 1 to 35, 取得 1 to 68, 明細 1 to 20. ヒント uses slots 0, 4, 6, 8
        ''' and 10, one per source table.
        ''' </summary>
        Public gPara基本(35), gPara取得(68), gPara明細(20), gParaヒント(10) As udtPara
        ''' <summary>
        ''' Freely chosen codes. They become an IN list in place of the range when the matching Free
        ''' flag is set.
        ''' </summary>
        Public mudtTENPO_SET(), mudtBUMON_SET(), mudtSIIRE_SET(), mudtMAKER_SET(), mudtKISETU_SET() As Integer
        Public mintTENPO_Free_MAX, mintBUMON_Free_MAX, mintSIIRE_Free_MAX, mintMAKER_Free_MAX, mintKISETU_Free_MAX As Integer
        Public mblnTenpoFree, mblnBumonFree, mblnSiireFree, mblnMakerFree, mblnKisetuFree As Boolean

        ' 基本項目（番号・キー名・列 x:元表 s:syohn @:元表の日付列）
        Dim mint基本No() As Integer = {1, 3, 6, 8, 10, 26, 29, 35}
        Dim mstr基本Nm() As String = {"DATE", "TENPO", "BUMON", "MAKER", "JAN", "HINBAN", "KISETU", "SSDATE"}
        Dim mstr基本Col() As String = {"x.@", "x.tenpo", "s.bumon", "s.maker", "x.jan", "s.hinban", "s.kisetu", "s.ssdate"}
        ' 明細項目
        Dim mint明細No() As Integer = {1, 2, 3, 4, 11, 15, 15}
        Dim mstr明細Nm() As String = {"KAISYA", "TENPO", "BUMON", "MAKER", "BUNRUI", "HINBAN", "NAME"}
        Dim mstr明細Col() As String = {"x.kaisya", "x.tenpo", "s.bumon", "s.maker", "s.bunrui", "s.hinban", "s.name"}
        ' 元表（ヒント番号・日付列）
        Dim mstrTbl() As String = {"syohn", "urtzm", "sitzm", "idotz", "zaitz"}
        Dim mintTblHint() As Integer = {0, 4, 6, 8, 10}
        Dim mstrTblDate() As String = {"", "udate", "sdate", "idate", ""}
        Dim mlblMsg As New Label

        Public Sub New()
            Text = "集計明細"
            FormBorderStyle = FormBorderStyle.FixedDialog
            ControlBox = False
            ShowInTaskbar = False
            StartPosition = FormStartPosition.CenterScreen
            ClientSize = New Size(320, 60)
            mlblMsg.SetBounds(10, 20, 300, 20)
            Controls.Add(mlblMsg)
            ' Called here so the arrays exist before callers fill them. Callers can call it again
            ' to reset between runs.
            Call subPara_new()
        End Sub

        '*** パラメーター・自由選択・中止の初期化
        Public Sub subPara_new()
            ReDim gPara基本(35), gPara取得(68), gPara明細(20), gParaヒント(10)
            For I As Integer = 0 To 35
                ' -1 means the item is not a key. Groups 0 to 35 set the key order.
                gPara基本(I).intGroup = -1
            Next
            mudtTENPO_SET = New Integer() {} : mudtBUMON_SET = New Integer() {} : mudtSIIRE_SET = New Integer() {}
            mudtMAKER_SET = New Integer() {} : mudtKISETU_SET = New Integer() {}
            mintTENPO_Free_MAX = 0 : mintBUMON_Free_MAX = 0 : mintSIIRE_Free_MAX = 0 : mintMAKER_Free_MAX = 0 : mintKISETU_Free_MAX = 0
            mblnTenpoFree = False : mblnBumonFree = False : mblnSiireFree = False : mblnMakerFree = False : mblnKisetuFree = False
            gintDataTableNo = 0 : gintBaraType = 0 : gintTanaDate = 0
            gblnFrmDisp = False : gblnTanaJanFlag = False : gblnCancel = False
        End Sub

        '*** 表示の度に集計（Shown は初回だけのため VisibleChanged から）
        Private Sub mFrm集計明細_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
            ' BeginInvoke defers the query until after the visibility change finishes, so the
            ' message can paint first. This runs on every show, not only the first.
            If Visible Then BeginInvoke(New MethodInvoker(AddressOf sub集計実行))
        End Sub

        '*** 集計して閉じる
        Private Sub sub集計実行()
            ' The message appears only when gblnFrmDisp is set.
            mlblMsg.Text = If(gblnFrmDisp, "データーを集計中です。", "")
            Refresh()
            Dim strSQL As String = ""
            ' A fresh table each run. After a failure callers get an empty table and gblnCancel is
            ' True.
            gudtOutTable_1 = New DataTable
            Try
                strSQL = fncSQL_Make()
                Dim cmd As New OracleClient.OracleCommand(strSQL, gcnnMate)
                For Each p As KeyValuePair(Of String, Object) In mdicSQL_Para
                    cmd.Parameters.AddWithValue(p.Key, p.Value)
                Next
                Call New OracleClient.OracleDataAdapter(cmd).Fill(gudtOutTable_1)
            Catch ex As Exception
                Call gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, ex)
                gudtOutTable_1 = New DataTable
                gblnCancel = True
            End Try
            ' Set after success and failure alike, so the caller's ShowDialog always returns, and
            ' the caller then checks gblnCancel.
            DialogResult = DialogResult.Cancel      ' Close は他のモーダル画面がアクティブの間（ウィンドウマネージャーの切替前）は閉じないため
        End Sub

        '*** SELECT 作成（元表毎の副問合せを UNION ALL し、キーで合計）
        Private Function fncSQL_Make() As String
            Dim lstVal As New List(Of String)                   ' 取得列名
            Dim dicCol(4) As Dictionary(Of String, String)      ' 元表毎の取得列式
            Dim lstKey As New List(Of String())                 ' キー {列名, 列}
            Dim lstSub As New List(Of String)
            Dim strKey As String = ""
            Dim strOrder As String = ""
            mdicSQL_Para.Clear()
            mstrSQL_Where = ""
            ' For each requested 取得 item, splits its "table;name=expr;..." definition and
            ' registers each output column under its source table.
            For N As Integer = 1 To 68
                If gPara取得(N).blnGetFlag AndAlso fnc取得項目(N) <> "" Then
                    Dim strDef() As String = Split(fnc取得項目(N), ";")
                    ' The table name gives T, so "urtzm" becomes 1.
                    Dim T As Integer = Array.IndexOf(mstrTbl, strDef(0))
                    If dicCol(T) Is Nothing Then dicCol(T) = New Dictionary(Of String, String)
                    For J As Integer = 1 To strDef.Length - 1
                        ' Splits at the first "=", so "SIR_KOSU=CASE WHEN x.kosu > 0 THEN x.kosu
                        ' ELSE 0 END" gives the name SIR_KOSU and the CASE expression.
                        Dim strNm As String = Strings.Left(strDef(J), InStr(strDef(J), "=") - 1)
                        Dim strCol As String = Mid(strDef(J), InStr(strDef(J), "=") + 1)
                        Call sub取得列(lstVal, dicCol(T), strNm, strCol)
                        ' A nonzero intTotal41 adds the scaled column into TOT1_KOSU or TOT1_UKEI,
                        ' using the last four letters of the name. Factors 1 and -1 on two columns
                        ' build "1 * (a) + -1 * (b)".
                        If gPara取得(N).intTotal41 <> 0 AndAlso (strNm.EndsWith("_KOSU") OrElse strNm.EndsWith("_UKEI")) Then
                            Dim strTot As String = "TOT1_" & Strings.Right(strNm, 4)
                            Call sub取得列(lstVal, dicCol(T), strTot, If(dicCol(T).ContainsKey(strTot), dicCol(T)(strTot) & " + ", "") & gPara取得(N).intTotal41 & " * (" & strCol & ")")
                        End If
                    Next
                End If
            Next
            ' Keys are ordered by group number 0 to 35, then by base-item order within a group.
            For G As Integer = 0 To 35
                For I As Integer = 0 To mint基本No.Length - 1
                    If gPara基本(mint基本No(I)).intGroup = G Then lstKey.Add({"G" & mstr基本Nm(I), mstr基本Col(I)})
                Next
            Next
            For I As Integer = 0 To mint明細No.Length - 1
                ' When item 68 is requested, the detail keys get the TENPOJAN_ prefix.
                If gPara明細(mint明細No(I)).blnGetFlag Then lstKey.Add({If(gPara取得(68).blnGetFlag, "TENPOJAN_", "") & mstr明細Nm(I), mstr明細Col(I)})
            Next
            For Each k As String() In lstKey
                ' Each key adds ', "NAME"'; Mid(..., 3) later drops the leading ", ".
                strKey = strKey & ", """ & k(0) & """"
            Next
            ' Builds one subquery for each table that has a requested column.
            For T As Integer = 0 To 4
                If dicCol(T) IsNot Nothing Then
                    Dim strSel As String = ""
                    For Each k As String() In lstKey
                        strSel = strSel & ", " & fncCol(k(1), T) & " """ & k(0) & """"
                    Next
                    For Each v As String In lstVal
                        ' Every subquery lists all output columns in the same order, with 0 where
                        ' the table has none, so the UNION ALL columns line up.
                        strSel = strSel & ", " & If(dicCol(T).ContainsKey(v), fncCol(dicCol(T)(v), T), "0") & " """ & v & """"
                    Next
                    For N As Integer = 18 To 20
                        ' Detail items 18 to 20 add the sort columns O18 to O20: department, maker
                        ' and hinban.
                        If gPara明細(N).blnGetFlag Then strSel = strSel & ", " & Split("s.bumon,s.maker,s.hinban", ",")(N - 18) & " ""O" & N & """"
                    Next
                    Dim strWhere As String = fncWhere(T)
                    ' Only the syohn WHERE is kept, for the tanakan step that reads mstrSQL_Where.
                    If T = 0 Then mstrSQL_Where = strWhere
                    ' The table's hint text goes right after SELECT. fncWhere also fills
                    ' mdicSQL_Para.
                    lstSub.Add("SELECT " & gParaヒント(mintTblHint(T)).strHinto & " " & Mid(strSel, 3) &
                               If(T = 0, " FROM syohn s", " FROM " & mstrTbl(T) & " x JOIN syohn s ON s.kaisya = x.kaisya AND s.tenpo = x.tenpo AND s.jan = x.jan") & strWhere)
                End If
            Next
            ' The outer query sums every value column per key, so rows for the same key from
            ' different tables merge.
            Dim strSQL As String = "SELECT " & Mid(strKey, 3)
            For Each v As String In lstVal
                ' Skips the comma when there are no keys yet.
                strSQL = strSQL & If(strSQL = "SELECT ", "", ", ") & "SUM(""" & v & """) """ & v & """"
            Next
            strSQL = strSQL & " FROM (" & String.Join(" UNION ALL ", lstSub) & ") u"
            ' Without keys there is no GROUP BY, so the result is a single total row.
            If strKey <> "" Then strSQL = strSQL & " GROUP BY " & Mid(strKey, 3)
            For N As Integer = 18 To 20
                ' MIN is used because the sort columns are not grouping keys.
                If gPara明細(N).blnGetFlag Then strOrder = strOrder & ", MIN(""O" & N & """)"
            Next
            If strOrder <> "" Then strSQL = strSQL & " ORDER BY " & Mid(strOrder, 3)
            Return strSQL
        End Function

        '*** 取得項目の定義（元表;列名=式;…）
        Private Function fnc取得項目(ByVal N As Integer) As String
            Select Case N
                Case 1, 41 : Return "zaitz;ZAI_UKEI=CASE WHEN x.zkbn = 7 THEN x.ukei ELSE 0 END"
                Case 7 To 12 : Return "zaitz;ZAI" & N & "_KOSU=CASE WHEN x.zkbn = " & N & " THEN x.kosu ELSE 0 END"
                Case 14 : Return "sitzm;SIR_KOSU=CASE WHEN x.kosu > 0 THEN x.kosu ELSE 0 END;SIR_H_KOSU=CASE WHEN x.kosu < 0 THEN x.kosu ELSE 0 END"
                Case 15 : Return "sitzm;SIRALL_DKEI=x.dkei"
                Case 51 : Return "urtzm;URIALL_KOSU=x.kosu;URIALL_DKEI=x.dkei;URIALL_UKEI=x.ukei;URIALL_URKEI=x.urkei"
                Case 25 : Return "urtzm;URI_N_UNEBIK=x.urkei - x.ukei"
                Case 53 : Return "urtzm;URI_ARARI=x.urkei - x.dkei"
                ' Every syohn row counts as 1 in TENPOJAN_COUNT.
                Case 68 : Return "syohn;TENPOJAN_COUNT=1;TENPOJAN_URKEI=s.baika;TENPOJAN_DKEI=s.gedai;TENPOJAN_UKEI_S=s.ssdate"
            End Select
            Return ""
        End Function

        '*** 取得列の登録
        Private Sub sub取得列(ByVal lstVal As List(Of String), ByVal dic As Dictionary(Of String, String), ByVal strNm As String, ByVal strCol As String)
            ' The name list keeps first-seen order. The dictionary overwrites, so the last
            ' expression for a name in a table wins, which is how the TOT1 sums build up.
            If Not lstVal.Contains(strNm) Then lstVal.Add(strNm)
            dic(strNm) = strCol
        End Sub

        '*** 元表 T での列（syohn は x が s、日付列の無い表は 0）
        Private Function fncCol(ByVal strCol As String, ByVal T As Integer) As String
            ' x.@ becomes the table's date column, or 0 when it has none, so T 1 gives x.udate.
            If strCol = "x.@" Then strCol = If(mstrTblDate(T) = "", "0", "x." & mstrTblDate(T))
            ' For syohn, every "x." becomes "s.".
            Return If(T = 0, strCol.Replace("x.", "s."), strCol)
        End Function

        '*** WHERE 文（値はパラメーターとして mdicSQL_Para へ）
        Private Function fncWhere(ByVal T As Integer) As String
            ' Every subquery is filtered on the company.
            Dim strWhere As String = " WHERE " & fncCol("x.kaisya", T) & " = :kaisya"
            mdicSQL_Para("kaisya") = gintIni会社
            For I As Integer = 0 To mint基本No.Length - 1
                Dim N As Integer = mint基本No(I)
                Dim strCol As String = fncCol(mstr基本Col(I), T)
                ' A date range is dropped for tables with no date column, where the column is "0".
                If gPara基本(N).blnWhereFlag AndAlso strCol <> "0" Then
                    Dim intFree() As Integer = fncFree(N)
                    If intFree Is Nothing Then
                        strWhere = strWhere & " AND " & strCol & " BETWEEN :f" & N & " AND :t" & N
                        ' Item 10 (JAN) is bound as a string; the other items are bound as Long.
                        mdicSQL_Para("f" & N) = If(N = 10, CObj(CStr(gPara基本(N).lngFrom)), gPara基本(N).lngFrom)
                        mdicSQL_Para("t" & N) = If(N = 10, CObj(CStr(gPara基本(N).lngTo)), gPara基本(N).lngTo)
                    Else
                        Dim strIn As String = ""
                        ' Each chosen code gets its own parameter, so item 6 with two codes gives
                        ' "IN (:i6_0, :i6_1)".
                        For J As Integer = 0 To intFree.Length - 1
                            strIn = strIn & ", :i" & N & "_" & J
                            mdicSQL_Para("i" & N & "_" & J) = intFree(J)
                        Next
                        strWhere = strWhere & " AND " & strCol & " IN (" & Mid(strIn, 3) & ")"
                    End If
                End If
            Next
            ' Limits rows to the store and JAN pairs in this terminal's tanakan rows, which
            ' mclsTANAKAN_SUB writes.
            If gblnTanaJanFlag Then
                ' For syohn, fncCol turns "x.tenpo, x.jan" into "s.tenpo, s.jan".
                strWhere = strWhere & " AND (" & fncCol("x.tenpo, x.jan", T) & ") IN (SELECT jtenpo, jan FROM tanakan WHERE kaisya = :kaisya AND tenpo = :tana_tenpo AND tnmtno = :tana_tnmtno)"
                mdicSQL_Para("tana_tenpo") = gintIni店舗
                mdicSQL_Para("tana_tnmtno") = gintIni端末
            End If
            Return strWhere
        End Function

        '*** 自由選択の組（無い時 Nothing）
        Private Function fncFree(ByVal N As Integer) As Integer()
            ' Returns a free set only for items 3, 6, 8 and 29, and only when the matching flag is
            ' set.
            Select Case N
                Case 3 : If mblnTenpoFree Then Return mudtTENPO_SET
                Case 6 : If mblnBumonFree Then Return mudtBUMON_SET
                Case 8 : If mblnMakerFree Then Return mudtMAKER_SET
                Case 29 : If mblnKisetuFree Then Return mudtKISETU_SET
            End Select
            Return Nothing
        End Function
    End Class
End Namespace
