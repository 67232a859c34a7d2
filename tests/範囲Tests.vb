Imports SK5999.Frmプリント範囲
'************************************************************************************************
'　機能　　　：プリント範囲画面（店舗選択・入力チェック・中止・担当者変更）の試験
'************************************************************************************************
Public Class 範囲Tests
    ''' <summary>
    ''' Shorthand for the open range screen, Nothing while it is not open.
    ''' </summary>
    Private Function fnc範囲() As mFrmプリント範囲
        Return fnc画面(Of mFrmプリント範囲)()
    End Function

    <Fact>
    Public Sub 店舗未選択のF5は拒否され選択画面が開く()
        ' Confirming the store selection with no store picked, then pressing F5, must show the
        ' message and reopen the selection form.
        sub起動(fnc選択確定(Of mFrm店舗選択)(),
                fncキー(Of mFrmプリント範囲)(Keys.F5),
                fncメッセージ確認("店舗が選択されていません。"),
                Function()
                    Dim frm = fnc画面(Of mFrm店舗選択)()
                    If frm Is Nothing Then Return False
                    ' Four stores are loaded, matching the four store rows read at start-up.
                    Assert.Equal(4, frm.mintTenpo_Max)
                    ' Each entry shows the store code padded to five digits, the name and its
                    ' group, here G2.
                    Assert.Equal("00003  北町店  (G2)", frm.lst選択.Items(2))
                    Return True
                End Function,
                fnc選択確定(Of mFrm店舗選択)(0),
                Function()
                    If fnc画面(Of mFrm店舗選択)() IsNot Nothing Then Return False
                    ' After entry 0 is picked, only the first store's flag is set.
                    Assert.True(fnc範囲().gFrm店舗選択.mudtTENPO_SET(0).blnTSEL)
                    Assert.False(fnc範囲().gFrm店舗選択.mudtTENPO_SET(1).blnTSEL)
                    Return True
                End Function,
                fncキー(Of mFrmプリント範囲)(Keys.F1))
    End Sub

    <Fact>
    Public Sub 二つのグループの店舗は拒否され選択が残る()
        ' Stores 0 and 2 lie in different groups, so group flags 1 and 2 are both set and F5 must
        ' refuse.
        sub起動(fnc選択確定(Of mFrm店舗選択)(0, 2),
                Function()
                    Dim frm = fnc範囲()
                    If frm Is Nothing OrElse fnc画面(Of mFrm店舗選択)() IsNot Nothing Then Return False
                    Assert.True(frm.gFrm店舗選択.mudtGROUP_SET(1).blnGSEL And frm.gFrm店舗選択.mudtGROUP_SET(2).blnGSEL)
                    Return True
                End Function,
                fncキー(Of mFrmプリント範囲)(Keys.F5),
                fncメッセージ確認("店舗グループは一つだけです。"),
                Function()
                    Dim frm = fnc画面(Of mFrm店舗選択)()
                    If frm Is Nothing Then Return False
                    ' The reopened list keeps the earlier checks on entries 0 and 2.
                    Assert.Equal({True, False, True, False}, Enumerable.Range(0, 4).Select(Function(I) frm.lst選択.GetItemChecked(I)).ToArray)
                    Return True
                End Function,
                fnc選択確定(Of mFrm店舗選択)(),
                fncキー(Of mFrmプリント範囲)(Keys.F1))
    End Sub

    <Fact>
    Public Sub 入力中の誤った日付は項目を離れずにF5でも拒否される()
        sub起動(fnc選択確定(Of mFrm店舗選択)(0),
                Function()
                    Dim frm = fnc範囲()
                    If frm Is Nothing OrElse fnc画面(Of mFrm店舗選択)() IsNot Nothing Then Return False
                    frm.txt日付From.Focus()
                    ' Two dates run together; F5 is pressed while the field still has focus, so
                    ' the check must run without a Tab.
                    frm.txt日付From.Text = "2026/12/1620261215"
                    Return fncキー(Of mFrmプリント範囲)(Keys.F5)()
                End Function,
                Function()
                    Dim frm = fnc範囲()
                    ' Waits for the footer's refusal message, which shows the date check failed.
                    If frm.CntFP.mcntFPstrMsg <> "エラーによりFunction処理禁止です。" Then Return False
                    Assert.True(frm.mblnERR_On)
                    Return True
                End Function,
                fncキー(Of mFrmプリント範囲)(Keys.F1))
    End Sub

    <Fact>
    Public Sub 誤った日付はエラーとなりF5は拒否される()
        sub起動(fnc選択確定(Of mFrm店舗選択)(0),
                Function()
                    Dim frm = fnc範囲()
                    If frm Is Nothing OrElse fnc画面(Of mFrm店舗選択)() IsNot Nothing Then Return False
                    frm.txt日付From.Focus()
                    ' Month 13 cannot be a date, so Tab must leave focus in the field with the
                    ' error flag set.
                    frm.txt日付From.Text = "20261340"
                    Return fncキー(Of mFrmプリント範囲)(Keys.Tab)()
                End Function,
                Function()
                    Dim frm = fnc範囲()
                    Assert.True(frm.mblnERR_On)
                    Assert.True(frm.txt日付From.Focused)
                    Assert.Equal("基準年月日を設定してください。", frm.CntFP.mcntFPstrMsg)
                    Return True
                End Function,
                fncキー(Of mFrmプリント範囲)(Keys.F5),
                Function()
                    Dim frm = fnc範囲()
                    If frm.CntFP.mcntFPstrMsg <> "エラーによりFunction処理禁止です。" Then Return False
                    ' While the error flag is set, F5 only shows the footer message: no message
                    ' box and no selection screen.
                    Assert.Null(fncメッセージ())
                    Assert.Null(fnc画面(Of mFrm選択)())
                    ' A valid yyyymmdd entry clears the error on Tab and is shown reformatted as
                    ' 2026/12/03.
                    frm.txt日付From.Text = "20261203"
                    Return fncキー(Of mFrmプリント範囲)(Keys.Tab)()
                End Function,
                Function()
                    Dim frm = fnc範囲()
                    Assert.False(frm.mblnERR_On)
                    Assert.Equal("2026/12/03", frm.txt日付From.Text)
                    Return True
                End Function,
                fncキー(Of mFrmプリント範囲)(Keys.F1))
    End Sub

    <Fact>
    Public Sub F3で初期値に戻る()
        sub起動(fnc選択確定(Of mFrm店舗選択)(),
                Function()
                    Dim frm = fnc範囲()
                    If frm Is Nothing OrElse fnc画面(Of mFrm店舗選択)() IsNot Nothing Then Return False
                    frm.txtレポートFrom.Text = "50"
                    frm.txt季節To.Text = "5"
                    frm.txt日付From.Text = "2026/12/01"
                    ' Values and the error flag are changed by hand so that F3 can be seen to put
                    ' each one back.
                    frm.mblnERR_On = True
                    Return True
                End Function,
                fncキー(Of mFrmプリント範囲)(Keys.F3),
                fnc選択確定(Of mFrm店舗選択)(),
                Function()
                    Dim frm = fnc範囲()
                    If frm Is Nothing OrElse fnc画面(Of mFrm店舗選択)() IsNot Nothing Then Return False
                    Assert.Equal("0", frm.txtレポートFrom.Text)
                    Assert.Equal("9", frm.txt季節To.Text)
                    Assert.Equal(Format(gintSTART_Date, "0000/00/00"), frm.txt日付From.Text)
                    Assert.Equal("店舗選択", frm.txt店舗From.Text)
                    ' F3 also clears the error flag set by hand above.
                    Assert.False(frm.mblnERR_On)
                    Return True
                End Function,
                fncキー(Of mFrmプリント範囲)(Keys.F1))
    End Sub

    <Fact>
    Public Sub 担当者変更は終了時に保存される()
        ' The settings file is saved as bytes and restored in Finally, since ending the program
        ' writes the new staff code into it.
        Dim bytSave() As Byte = IO.File.ReadAllBytes(gstr初期設定)
        Try
            sub起動(fnc選択確定(Of mFrm店舗選択)(),
                    fncキー(Of mFrmプリント範囲)(Keys.ShiftKey Or Keys.Shift),
                    fncキー(Of mFrmプリント範囲)(Keys.Shift Or Keys.F1),
                    Function()
                        ' The staff form is found by its title 担当者, and its first control takes
                        ' the code.
                        Dim frm = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Text = "担当者" And f.Visible)
                        If frm Is Nothing Then Return False
                        frm.Controls(0).Text = "42"
                        Return fncキー(Of Form)(Keys.Return)()
                    End Function,
                    Function()
                        Dim frm = fnc範囲()
                        ' Waits until the range screen holds staff 42; the header shows it padded
                        ' to five digits as 00042.
                        If frm.glngIni担当者 <> 42 Then Return False
                        Assert.Equal("00042", frm.CntHP.mcntHP_NAME(8))
                        Assert.Equal("F1" & vbCrLf & "終了", frm.CntFP.Controls.OfType(Of Label).First(Function(l) Equals(l.Tag, 1)).Text)   ' Shift は担当者の画面で離された
                        Return True
                    End Function,
                    fncキー(Of mFrmプリント範囲)(Keys.F1))
            ' Read after the program has ended, when the settings have been written back.
            Assert.Contains("<Xml担当者>00042</Xml担当者>", IO.File.ReadAllText(gstr初期設定, Text.Encoding.GetEncoding("Shift_JIS")))
        Finally
            IO.File.WriteAllBytes(gstr初期設定, bytSave)
        End Try
    End Sub
End Class
