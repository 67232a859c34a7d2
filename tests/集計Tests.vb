Imports SK5999.Frmプリント範囲
Imports System.Data.OracleClient
'************************************************************************************************
'　機能　　　：データー取得（集計明細・作業表 tanakan・順位付け）の試験　数値は sample.sql から手計算
'************************************************************************************************
Public Class 集計Tests
    Private Function fnc範囲() As mFrmプリント範囲
        ' The visible range form, or Nothing while it is not yet open.
        Return fnc画面(Of mFrmプリント範囲)()
    End Function

    '　本店・駅前店、トップス・小物を選び、基準日と順位を入れる
    Private Function fnc条件() As Func(Of Boolean)()
        ' Chooses rows 0 and 1 in the store selection dialog. The next step waits until every
        ' selection dialog has closed.
        Return {fnc選択確定(Of mFrm店舗選択)(0, 1),
                Function()
                    Dim frm = fnc範囲()
                    If frm Is Nothing OrElse fnc画面(Of mFrm選択)() IsNot Nothing Then Return False
                    ' Focus is posted with BeginInvoke, so if entering the department field opens
                    ' a modal dialog, this tick still returns.
                    frm.BeginInvoke(New MethodInvoker(Sub() frm.txt部門From.Focus()))
                    Return True
                End Function,
                fnc選択確定(Of mFrm部門選択)(0, 2),
                Function()
                    Dim frm = fnc範囲()
                    If frm Is Nothing OrElse fnc画面(Of mFrm選択)() IsNot Nothing Then Return False
                    ' Each field gets focus before its text is set, and focus then moves on, so
                    ' any Enter or Leave handling runs as it would when typing.
                    frm.txtレポートFrom.Focus()
                    frm.txtレポートFrom.Text = "2"
                    frm.txt日付From.Focus()
                    frm.txt日付From.Text = "2026/12/15"
                    frm.txt季節From.Focus()
                    Return True
                End Function}
    End Function

    '　ラジオを選んで F5、一覧画面で gdtbMain を確かめて閉じる（行: 部門,品番,ｱｲﾃﾑ順,個数,金額）
    Private Function fnc表示(ByVal rbn() As String, ByVal strRows() As String, ByVal chk As Action(Of DataTable)) As Func(Of Boolean)()
        ' The radio buttons are found by name through CallByName. Buttons not named keep the state
        ' from the earlier steps.
        Return {Function()
                    Dim frm = fnc範囲()
                    For Each strNm As String In rbn
                        CType(CallByName(frm, strNm, CallType.Get), RadioButton).PerformClick()
                    Next
                    Return True
                End Function,
                fncキー(Of mFrmプリント範囲)(Keys.F5),
                Function()
                    ' Waits until the list form is open, which happens once the F5 retrieval has
                    ' finished.
                    Dim frm = fnc画面(Of mFrmRptPrint)()
                    If frm Is Nothing Then Return False
                    ' Each row must match in order. For example, "10,A-1003,1,78,1532520" means
                    ' BUMON 10, HINBAN A-1003, U_LANK 1, U_KOSU 78 and U_URKEI 1532520.
                    Assert.Equal(strRows, gdtbMain.Rows.Cast(Of DataRow).Select(Function(r) String.Join(",", r("BUMON"), r("HINBAN"), r("U_LANK"), CLng(r("U_KOSU")), CLng(r("U_URKEI")))).ToArray)
                    ' T_LANK must run 1, 2, … n in row order across all departments, while U_LANK
                    ' in the expected rows starts again at 1 for each BUMON.
                    Assert.Equal(Enumerable.Range(1, strRows.Length).ToArray, gdtbMain.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("T_LANK"))).ToArray)
                    chk(gdtbMain)
                    Return fnc閉じる(frm)
                End Function}
    End Function

    '　列の値（Decimal は整数で）
    Private Function fnc値(ByVal dtb As DataTable, ByVal strHinban As String, ByVal ParamArray strCol() As String) As String
        ' Takes the first row whose HINBAN matches; the filter throws an index error if there is
        ' none.
        Dim r As DataRow = dtb.Select("HINBAN = '" & strHinban & "'")(0)
        ' Decimal values are turned into whole numbers, so a Decimal 19800 gives "19800" with no
        ' decimals.
        Return String.Join(",", strCol.Select(Function(c) If(TypeOf r(c) Is Decimal, CLng(r(c)).ToString, CStr(r(c)))))
    End Function

    <Fact>
    Public Sub 順位と期間の合計と週列と品番データー()
        Dim steps As New List(Of Func(Of Boolean))(fnc条件())
        '　ベスト・月次（11/21～12/20）・売上額
        steps.AddRange(fnc表示({"rbn1_1", "rbn2_3", "rbn3_1"},
            {"10,A-1003,1,78,1532520", "10,A-1004,2,94,363480", "30,A-3004,1,94,329000", "30,A-3003,2,78,192000"},
            Sub(dtb)
                ' The hand-worked figures agree with each other: U_DKEI 772200 = 78 × 9900, U_UKEI
                ' 1544400 = 78 × 19800, U_UNEBIK 11880 = 1544400 − 1532520, and S_DKEI −19800 = −2
                ' × 9900.
                Assert.Equal("103,ダウンジャケット,19800,9900,20260520,0,-2,-19800,772200,1544400,11880,20,415800",
                             fnc値(dtb, "A-1003", "MAKER", "NAME", "DKIN", "UKIN", "SSDATE", "S_KOSU", "SH_KOSU", "S_DKEI", "U_DKEI", "U_UKEI", "U_UNEBIK", "Z_KOSU", "Z_UKEI"))
                ' The four weekly counts, 24 + 30 + 12 + 12, add up to the monthly 78, and the
                ' amounts add up to 1532520.
                Assert.Equal("24,475200,30,594000,12,225720,12,237600",
                             fnc値(dtb, "A-1003", "3W_KOSU", "3W_URKEI", "2W_KOSU", "2W_URKEI", "1W_KOSU", "1W_URKEI", "0W_KOSU", "0W_URKEI"))
                Assert.Equal("キャンバストート,3500,1400,12,16800,12,42000", fnc値(dtb, "A-3004", "NAME", "DKIN", "UKIN", "S_KOSU", "S_DKEI", "Z_KOSU", "Z_UKEI"))
            End Sub))
        '　ワースト・週（12/14～12/20）・売上数
        steps.AddRange(fnc表示({"rbn1_2", "rbn2_2", "rbn3_2"},
            {"30,A-3004,1,6,21000", "10,A-1004,1,6,23400", "30,A-3003,2,12,30000", "10,A-1003,2,12,237600"},
            Sub(dtb) Assert.Equal("フリースベスト,3900,1560,20260618,35", fnc値(dtb, "A-1004", "NAME", "DKIN", "UKIN", "SSDATE", "Z_KOSU"))))
        '　ベスト・日次（12/15）・売上数
        steps.AddRange(fnc表示({"rbn1_1", "rbn2_1"},
            {"10,A-1001,1,16,94400", "30,A-3001,1,16,42920", "10,A-1002,2,12,57600", "30,A-3002,2,12,22800"},
            Sub(dtb) Assert.Equal("3480,4,11600,24,66120", fnc値(dtb, "A-3001", "U_UNEBIK", "1W_KOSU", "1W_URKEI", "0W_KOSU", "0W_URKEI"))))
        '　最初仕入日 0～2026/06/01：終わりの日付で絞る
        steps.Add(Function()
                      ' The upper date limit leaves A-1003 (first stock date 20260520) and A-1002,
                      ' and drops A-1004 (20260618).
                      fnc範囲().txt年月日To.Text = "2026/06/01"
                      Return True
                  End Function)
        ' rbn1_1 (best) stays selected from the step before. rbn3_1 is clicked again because the
        ' worst-sales step had selected rbn3_2.
        steps.AddRange(fnc表示({"rbn2_3", "rbn3_1"}, {"10,A-1003,1,78,1532520", "10,A-1002,2,62,297600"}, Sub(dtb) Return))
        ' F1 closes the range form, which lets Application.Run return.
        steps.Add(fncキー(Of mFrmプリント範囲)(Keys.F1))
        sub起動(steps.ToArray)
    End Sub

    <Fact>
    Public Sub 該当なしはメッセージ15で一覧を出さない()
        Dim steps As New List(Of Func(Of Boolean))(fnc条件())
        steps.Add(Function()
                      Dim frm = fnc範囲()
                      ' A date range with no sample data.
                      frm.txt年月日From.Text = "2027/01/01"
                      frm.txt年月日To.Text = "2027/12/31"
                      Return True
                  End Function)
        steps.Add(fncキー(Of mFrmプリント範囲)(Keys.F5))
        steps.Add(Function()
                      Dim strMsg As String = Nothing
                      If Not fncメッセージ閉じる(strMsg) Then Return False
                      Assert.Equal("対象データーがありません。", strMsg)
                      Assert.Equal(0, gdtbMain.Rows.Count)
                      Assert.Null(fnc画面(Of mFrmRptPrint)())
                      Return True
                  End Function)
        steps.Add(fncキー(Of mFrmプリント範囲)(Keys.F1))
        sub起動(steps.ToArray)
    End Sub

    <Fact>
    Public Sub 取得失敗は記録して中止し作業表は戻す()
        Dim strLog As String = ""
        Dim intLog As Integer
        Dim steps As New List(Of Func(Of Boolean))(fnc条件())
        steps.Add(Function()
                      ' The log length is taken before the failures, so only the text they add is
                      ' checked.
                      strLog = gobjCommDB.Xml初期設定.XmlLOG_PATH & "/SK5999_ERR.log"
                      intLog = If(IO.File.Exists(strLog), IO.File.ReadAllText(strLog).Length, 0)
                      '　作業表：失敗した作成は消去も戻す
                      Dim obj As New clsTANAKAN_SUB.mclsTANAKAN_SUB With {.mintKAISYA = 1, .mintTENPO = 1, .mintTNMTNO = 1}
                      Dim cmd As New OracleCommand("SELECT COUNT(*) FROM tanakan WHERE kaisya = 1 AND tenpo = 1 AND tnmtno = 1", gobjCommDB.mcnnMate)
                      ' Fills the work table from store 3. The count then becomes 12.
                      Assert.True(obj.fncTANAKAN_集計明細_SET(" WHERE s.kaisya = 1 AND s.tenpo = 3", True))
                      Assert.Equal(12L, CLng(cmd.ExecuteScalar()))
                      ' A column that does not exist makes the SQL fail. The count staying at 12
                      ' shows that the rows deleted for the new fill were put back.
                      Assert.False(obj.fncTANAKAN_集計明細_SET(" WHERE s.nosuch = 1", True))
                      Assert.Equal(12L, CLng(cmd.ExecuteScalar()))
                      '　集計明細：つながらない接続での取得
                      gFrm集計明細.gcnnMate = New OracleConnection(gobjCommDB.mcnnMate.ConnectionString.Replace("5499", "1"))
                      Return True
                  End Function)
        steps.Add(fncキー(Of mFrmプリント範囲)(Keys.F5))
        steps.Add(Function()
                      ' Waits until the retrieval has set its cancel flag.
                      If Not gFrm集計明細.gblnCancel Then Return False
                      Assert.Equal(0, gFrm集計明細.gudtOutTable_1.Rows.Count)
                      Dim strNew As String = IO.File.ReadAllText(strLog).Substring(intLog)
                      Assert.Contains("s.nosuch", strNew)
                      ' The new log text must contain both failed SQL statements: the work-table
                      ' one and the retrieval one.
                      Assert.Contains("FROM syohn s WHERE s.kaisya = :kaisya AND s.tenpo IN", strNew)
                      Assert.Null(fnc画面(Of mFrmRptPrint)())
                      Assert.Null(fncメッセージ())
                      Return True
                  End Function)
        steps.Add(fncキー(Of mFrmプリント範囲)(Keys.F1))
        sub起動(steps.ToArray)
    End Sub

    '　品目が 10000 件を超える取得では四つの索引を作り直す（作り直すと relfilenode が変わる）
    <Fact>
    Public Sub 品目が一万件を超えると索引を再構築する()
        ' The relfilenode values of the four indexes, sorted by relname, so position i refers to
        ' the same index before and after.
        Dim strIdx As String = "SELECT string_agg(relfilenode::text, ',' ORDER BY relname) FROM pg_class WHERE relname IN ('zaitz_idx_4', 'sitzm_idx_4', 'idotz_idx_4', 'urtzm_idx_4')"
        Dim strConn As String = Nothing
        Dim strBefore() As String = Nothing
        Dim steps As New List(Of Func(Of Boolean))(fnc条件())
        steps.Add(Function()
                      strConn = gobjCommDB.mcnnMate.ConnectionString
                      ' Adds 10000 generated items with JANs starting with 'X', pushing the item
                      ' count above 10000.
                      Call New OracleCommand("INSERT INTO syohn SELECT 1, 1, 'X' || g, 10, 101, 'X-1', '試験', 1, 1, 100, 50, 20260101 FROM generate_series(1, 10000) g", gobjCommDB.mcnnMate).ExecuteNonQuery()
                      strBefore = CStr(New OracleCommand(strIdx, gobjCommDB.mcnnMate).ExecuteScalar()).Split(","c)
                      Return True
                  End Function)
        steps.Add(fncキー(Of mFrmプリント範囲)(Keys.F5))
        steps.Add(Function()
                      Dim frm = fnc画面(Of mFrmRptPrint)()
                      If frm Is Nothing Then Return False
                      ' The count seen by the most recently opened main form includes the 10000
                      ' generated rows.
                      Assert.Equal(10016, Application.OpenForms.OfType(Of mFrmSK5999).Last.mintSyohn_Co)
                      Dim strAfter() As String = CStr(New OracleCommand(strIdx, gobjCommDB.mcnnMate).ExecuteScalar()).Split(","c)
                      ' Every index must have a new relfilenode, meaning all four were rebuilt.
                      Assert.All(Enumerable.Range(0, 4), Sub(I) Assert.NotEqual(strBefore(I), strAfter(I)))
                      Return fnc閉じる(frm)
                  End Function)
        steps.Add(fncキー(Of mFrmプリント範囲)(Keys.F1))
        Try
            sub起動(steps.ToArray)
        Finally
            ' Runs even when the test fails. It uses its own connection built from the string
            ' saved during the run and removes every generated 'X' row.
            If strConn IsNot Nothing Then
                Dim cnn As New OracleConnection(strConn)
                cnn.Open()
                Call New OracleCommand("DELETE FROM syohn WHERE jan LIKE 'X%'; DELETE FROM tanakan WHERE jan LIKE 'X%'", cnn).ExecuteNonQuery()
                cnn.Close()
            End If
        End Try
    End Sub
End Class
