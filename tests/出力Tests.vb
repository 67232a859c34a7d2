Imports SK5999.Frmプリント範囲
'************************************************************************************************
'　機能　　　：出力（行編集・ＣＳＶ・ＰＤＦ・印刷・日時設定）の試験
'************************************************************************************************
Public Class 出力Tests
    ''' <summary>
    ''' Output files go to this folder under the system temp path; fnc実行 creates it before each run.
    ''' </summary>
    Private Shared ReadOnly mstrDir As String = IO.Path.Combine(IO.Path.GetTempPath(), "SK5999出力試験")

    '　店舗 1・2（グループ 1）、全アイテム、基準日 2026/12/10（木）、順位 2 を入れる手順
    Private Function fnc条件(ByVal bln週 As Boolean, ByVal ParamArray steps() As Func(Of Boolean)) As Func(Of Boolean)()
        ' Steps run in order: pick stores 0 and 1, fill the range screen, pick departments 0 to 2,
        ' then the caller's steps, and F1, the end key, last.
        Return {fnc選択確定(Of mFrm店舗選択)(0, 1),
                Function()
                    Dim frm = fnc画面(Of mFrmプリント範囲)()
                    ' Waits until the range screen is open and no selection screen is still
                    ' showing.
                    If frm Is Nothing OrElse fnc画面(Of mFrm選択)() IsNot Nothing Then Return False
                    frm.txt日付From.Text = "2026/12/10"
                    frm.txtレポートFrom.Text = "2"
                    ' bln週 True checks rbn2_2, the weekly option that the week-start test depends
                    ' on.
                    frm.rbn2_2.Checked = bln週
                    ' BeginInvoke posts the focus change to the UI thread's queue, so it runs
                    ' after this step has returned.
                    frm.BeginInvoke(New MethodInvoker(Sub() frm.txt部門From.Focus()))
                    Return True
                End Function,
                fnc選択確定(Of mFrm部門選択)(0, 1, 2)}.Concat(steps).Concat({fncキー(Of mFrmプリント範囲)(Keys.F1)}).ToArray
    End Function

    '　保存ダイアログ（題名 strTitle）でファイル名を入れて保存を押す
    Private Function fnc保存(ByVal strTitle As String, ByVal strFile As String) As Func(Of Boolean)
        Return Function()
                   Dim dlg As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Visible AndAlso f.Text = strTitle)
                   If dlg Is Nothing Then Return False
                   ' The file-name box is found as a plain ComboBox, by exact type and DropDown
                   ' style, so other combo boxes on the dialog are skipped.
                   dlg.Controls.OfType(Of ComboBox).First(Function(c) c.GetType Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = strFile
                   CType(dlg.AcceptButton, Button).PerformClick()
                   Return True
               End Function
    End Function

    '　フッターのメッセージが strMsg になるまで待つ
    Private Function fncフッター(ByVal strMsg As String) As Func(Of Boolean)
        ' Done only once no print preview form is open and the footer shows strMsg.
        Return Function() fnc画面(Of mFrmRptPrint)() Is Nothing AndAlso fnc画面(Of mFrmプリント範囲)().CntFP.mcntFPstrMsg = strMsg
    End Function

    '　実行し、終了時に書かれた初期設定を返して元に戻す
    Private Function fnc実行(ByVal steps() As Func(Of Boolean)) As String
        ' Settings are saved as bytes, the rewrite made when the program ends is read back as
        ' Shift_JIS for the assertions, and the saved bytes are restored whether or not the run
        ' fails.
        Dim bytSave() As Byte = IO.File.ReadAllBytes(gstr初期設定)
        IO.Directory.CreateDirectory(mstrDir)
        Try
            sub起動(steps)
            Return IO.File.ReadAllText(gstr初期設定, Text.Encoding.GetEncoding("Shift_JIS"))
        Finally
            IO.File.WriteAllBytes(gstr初期設定, bytSave)
        End Try
    End Function

    <Fact>
    Public Sub 行編集の０除算は０()
        sub起動(Function()
                    If fnc画面(Of mFrm店舗選択)() Is Nothing Then Return False
                    ' NewRow builds a row that is never added to gdtbMain; only three columns are
                    ' set, and department 30 is found as 小物.
                    Dim dRow As DataRow = gdtbMain.NewRow()
                    dRow("BUMON") = 30
                    dRow("U_KOSU") = 5
                    dRow("U_UNEBIK") = 100
                    Dim strV() As String = fnc帳票行_Get(dRow)
                    Assert.Equal(29, strV.Length)
                    Assert.Equal("30 小物", strV(2))
                    ' 下代率・ロス率・粗利率・回転数量・回転金額は分母０で０、消化率は 5/(5+0)
                    Assert.Equal({"0.0", "0.0", "0.0", "0.00", "0.00", "100.0"}, {strV(7), strV(14), strV(15), strV(18), strV(19), strV(20)})
                    Return True
                End Function, AddressOf fnc全画面閉じる)
    End Sub

    ' 2026/12/10 の売上は店舗 1 のトップス・小物だけ（店舗 2 は無し）、売上数順で各 2 位まで：
    ' トップス A-1004(4個) A-1003(3個)、小物 A-3004(4) A-3003(3)、ボトムスは売上 0 でメーカー順 A-2003(101) A-2001(102)。
    ' A-1003 は上代 19800・下代 9900、3 個の 11 行目値引き（59400 → 53460、原価 29700）、
    ' 同日に店舗 1 の返品 −2 個 −19800。総順は個数・金額順で A-1004, A-3004, A-1003, A-3003, A-2003, A-2001。
    <Fact>
    Public Sub F8は順位の行をCSVに書く()
        Dim strFile As String = IO.Path.Combine(mstrDir, "順位.csv")
        IO.File.Delete(strFile)
        Dim strIni As String = fnc実行(fnc条件(False, fncキー(Of mFrmプリント範囲)(Keys.F8),
                         fnc保存("アイテム別ベスト品番ＣＳＶ書出し", strFile),
                         fncフッター("ＣＳＶ書込みが終了しました。")))
        Dim strLine() As String = IO.File.ReadAllLines(strFile, Text.Encoding.GetEncoding("Shift_JIS"))
        Assert.Equal("アイテム別ベスト品番(SK5999)", strLine(0))
        Assert.Equal("ｱｲﾃﾑ順,アイテム,総順,メーカー,品番,名前,上代,下代率,仕入個数,仕入金額,仕入返品,売上個数,売上金額,売上粗利,ロス率,粗利率,", strLine(1))
        ' Column 4 of each data line is the part number; the order is the overall ranking given in
        ' the comment above.
        Assert.Equal({"A-1004", "A-3004", "A-1003", "A-3003", "A-2003", "A-2001"}, strLine.Skip(2).Select(Function(s) s.Split(","c)(4)).ToArray)
        ' For A-1003: 下代率 9900 / 19800 = 50.0, ロス率 5940 / 59400 = 10.0, gross 53460 − 29700 =
        ' 23760 and rate 23760 / 53460 = 44.4; the return shows as −2 and −19800.
        Assert.Equal("2,10 トップス,3,103,A-1003,ダウンジャケット,19800,50.0,0,-19800,-2,3,53460,23760,10.0,44.4,", strLine(4))
        ' Ending the program stores the folder of the written CSV as the last write path.
        Assert.Contains("<XmlCSV_WRITE_PATHLast>" & mstrDir & "</XmlCSV_WRITE_PATHLast>", strIni)
    End Sub

    <Fact>
    Public Sub F7は題名と順位の品名をPDFに書く()
        Dim strFile As String = IO.Path.Combine(mstrDir, "順位.pdf")
        IO.File.Delete(strFile)
        fnc実行(fnc条件(False, fncキー(Of mFrmプリント範囲)(Keys.F7),
                         fnc保存("アイテム別ベスト品番ＰＤＦ書出し", strFile),
                         Function() fncフッター("ＰＤＦ書出し準備ができました。")() AndAlso New IO.FileInfo(strFile).Length > 0))
        ' pdftotext -layout keeps column positions, and the output name - sends the text to
        ' standard output.
        Dim p As Process = Process.Start(New ProcessStartInfo("pdftotext", "-layout """ & strFile & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True, .StandardOutputEncoding = Text.Encoding.UTF8})
        Dim strText As String = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        Assert.Contains("アイテム別ベスト品番", strText)
        Assert.Contains("基準日 2026/12/10", strText)
        Assert.Matches("A-1003 +ダウンジャケット +19800", strText)
    End Sub

    <Fact>
    Public Sub F6はPDFプリンターに印刷する()
        Dim strPDF As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        IO.Directory.CreateDirectory(strPDF)
        ' Taken one second early so a PDF stamped in the same second as the start still passes the
        ' >= check.
        Dim dtm As Date = Now.AddSeconds(-1)
        fnc実行(fnc条件(False, fncキー(Of mFrmプリント範囲)(Keys.F6),
                         fncフッター("印刷が終了しました。"),
                         Function() IO.Directory.GetFiles(strPDF, "*.pdf").Any(Function(f) IO.File.GetLastWriteTime(f) >= dtm AndAlso New IO.FileInfo(f).Length > 0)))
    End Sub

    ' 週開始を月曜(2)から日曜(1)に変えると、12/10(木) の週は 12/07–12/13 から 12/06–12/12 になる
    <Fact>
    Public Sub 日時設定の週開始曜日は次の集計と終了時の保存に効く()
        ' Pressing Shift alone and then Shift+F5 opens the date-time settings form.
        Dim strIni As String = fnc実行(fnc条件(True, fncキー(Of mFrmプリント範囲)(Keys.ShiftKey Or Keys.Shift), fncキー(Of mFrmプリント範囲)(Keys.Shift Or Keys.F5),
                         Function()
                             Dim frm = fnc画面(Of FrmSK5999_設定)()
                             If frm Is Nothing Then Return False
                             Dim cmb As ComboBox = frm.Controls.OfType(Of ComboBox).Single
                             Assert.Equal("月曜日", cmb.Text)
                             ' Index 0 is Sunday, stored as week start 1.
                             cmb.SelectedIndex = 0
                             Return fncキー(Of FrmSK5999_設定)(Keys.Return)()
                         End Function,
                         Function()
                             If fnc画面(Of FrmSK5999_設定)() IsNot Nothing Then Return False
                             Dim frm = fnc画面(Of mFrmプリント範囲)()
                             Assert.Equal("F1" & vbCrLf & "終了", frm.CntFP.Controls.OfType(Of Label).First(Function(l) Equals(l.Tag, 1)).Text)   ' Shift は日時設定で離された
                             Return True
                         End Function,
                         fncキー(Of mFrmプリント範囲)(Keys.F5),
                         Function()
                             If fnc画面(Of mFrmRptPrint)() Is Nothing Then Return False
                             ' F5 opens the preview with the range already recomputed; the preview
                             ' is then closed so the run can end.
                             Assert.Equal({20261206, 20261212}, {gintS_Date, gintE_Date})
                             Return fnc閉じる(fnc画面(Of mFrmRptPrint)())
                         End Function))
        Assert.Contains("<Xml週開始曜日>1</Xml週開始曜日>", strIni)
    End Sub
End Class
