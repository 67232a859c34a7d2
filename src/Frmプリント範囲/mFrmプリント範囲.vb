Namespace Frmプリント範囲
    '************************************************************************************************
    '　機能　　　：プリント範囲入力画面（項目・ラジオ・チェックを定義から作成し、キーをイベントで渡す）
    '************************************************************************************************
    Public Class mFrmプリント範囲
        Inherits Form
        ''' <summary>
        ''' ShownGo and then Disp_New_Go are raised when the form is first shown. Disp_New_Go is
        ''' raised again after the key 3 reset.
        ''' </summary>
        Public Event Frmプリント範囲_ShownGo()
        Public Event Frmプリント範囲_Disp_New_Go()
        ''' <summary>
        ''' Carries any enabled key number 1 to 24 except 3 and 13.
        ''' </summary>
        Public Event Frmプリント範囲_Out(ByVal e As Integer)
        ''' <summary>
        ''' The text box events carry the box Tag. That is 101, 102 or 105 for selection boxes,
        ''' otherwise the item's mintIndex plus 0 for From or 1 for To.
        ''' </summary>
        Public Event Frmプリント範囲_TxtIn(ByVal e As Integer)
        Public Event Frmプリント範囲_Got(ByVal e As Integer)
        Public Event Frmプリント範囲_Lost(ByVal e As Integer)
        Public Event Frmプリント範囲_Txtchg(ByVal e As Integer)
        ''' <summary>
        ''' Radio events carry the option number 1 to 6 within groups 1 to 3. The check box events
        ''' do the same for groups 4 and 5.
        ''' </summary>
        Public Event Frmプリント範囲_Rbn1Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn2Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn3Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Chk1Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Chk2chg(ByVal e As Integer)

        Public WithEvents CntHP As New cntHP
        Public WithEvents CntFP As New cntFP
        ''' <summary>
        ''' Enable flags for keys 1 to 24. subKey ignores a key that is off, and subFkey_Function
        ''' copies the flags to the footer.
        ''' </summary>
        Public Fkey(24) As Boolean
        ''' <summary>
        ''' Indexed by item number. Load reads items 1, 3, 6, 14, 19 and 20, so the array must reach
        ''' index 20 before the form loads.
        ''' </summary>
        Public gudt項目Data() As udt項目Data
        Public gudtチェックボックス項目Data() As udtボックス項目Data
        ''' <summary>
        ''' Radio groups use indices 1 to 3 and check groups use indices 1 to 2; index 0 is never
        ''' read.
        ''' </summary>
        Public gudtラジオボックス項目Data() As udtボックス項目Data
        Public gudtCommandData() As udtCommandData
        Public mstr画面定義_File As String
        Public mcnnMate As OracleClient.OracleConnection
        Public gobjCommDB As clsCommDB
        Public glngIni担当者 As Long = mdlSK5999.glngIni担当者
        ''' <summary>
        ''' True during the key 3 reset, so Validating skips the input check while it lasts.
        ''' </summary>
        Public mblnChk_Cancel As Boolean
        ''' <summary>
        ''' Set by Validating when the box fails its check, and cleared by the key 3 reset.
        ''' </summary>
        Public mblnERR_On As Boolean

        Public txt店舗From, txt店舗To, txt日付From, txt部門From, txt部門To, txtレポートFrom As New NnsTextBox.NnsTextBox
        Public txt季節From, txt季節To, txt年月日From, txt年月日To As New NnsTextBox.NnsTextBox
        Public rbn1_1, rbn1_2, rbn2_1, rbn2_2, rbn2_3, rbn3_1, rbn3_2 As New RadioButton

        Public gFrm店舗選択 As New mFrm店舗選択
        Public gFrm部門選択 As New mFrm部門選択
        Public gFrm季節選択 As New mFrm季節選択
        Public gFrmメーカー選択 As New mFrmメーカー選択
        Public gFrm仕入選択 As New mFrm仕入選択

        '　項目番号（1 店舗 3 日付 6 部門 14 レポート 19 季節 20 年月日）ごとの From/To
        Dim mint項目() As Integer = {1, 3, 6, 14, 19, 20}
        ''' <summary>
        ''' Rows follow mint項目. Column 0 is the From box and column 1 the To box, or Nothing when
        ''' the item has a single box.
        ''' </summary>
        Dim mtxt(,) As NnsTextBox.NnsTextBox
        ''' <summary>
        ''' Counts opened selection screens, so Enter can tell whether a Got handler opened one.
        ''' </summary>
        Dim mint選択回数 As Integer                    ' 選択画面を開いた回数
        ''' <summary>
        ''' Set when Got opened a selection screen, so the click that caused the focus change does
        ''' not open it a second time.
        ''' </summary>
        Dim mblnClick無視 As Boolean

        Public Sub New()
            ClientSize = New Size(1000, 690)
            StartPosition = FormStartPosition.CenterScreen
            FormBorderStyle = FormBorderStyle.FixedSingle
            MaximizeBox = False
            KeyPreview = True
            Controls.AddRange({CntHP, CntFP})
            ' Built after the field initializers have run, so it holds the same text box instances
            ' that the public fields expose.
            mtxt = New NnsTextBox.NnsTextBox(,) {{txt店舗From, txt店舗To}, {txt日付From, Nothing}, {txt部門From, txt部門To},
                {txtレポートFrom, Nothing}, {txt季節From, txt季節To}, {txt年月日From, txt年月日To}}
        End Sub

        '***  選択画面の番号（101 店舗 102 部門 105 季節）、入力項目は 0
        Private Function fnc選択No(ByVal intI As Integer) As Integer
            ' Only flags 10 and 11 make an item a selection item.
            If gudt項目Data(intI).mintFlag <> 10 And gudt項目Data(intI).mintFlag <> 11 Then Return 0
            ' IndexOf gives 0, 1 or 2 for items 1, 6 and 19, and Choose then picks 101, 102 or
            ' 105. Any other item gives -1, so Choose(0, ...) returns Nothing and CInt turns it
            ' into 0.
            Return CInt(Choose(Array.IndexOf(New Integer() {1, 6, 19}, intI) + 1, 101, 102, 105))
        End Function

        '***  ロード：定義から項目・ラジオ・チェックを作成
        Private Sub mFrmプリント範囲_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
            ' Read again at load, so the form starts with the current global staff code even if it
            ' changed after construction.
            glngIni担当者 = mdlSK5999.glngIni担当者
            For K As Integer = 0 To 5
                Dim I As Integer = mint項目(K), intP As Integer = fnc選択No(I)
                Dim udt As udt項目Data = gudt項目Data(I)
                ' The label is placed 3 pixels lower than the box so the text lines up. Flag 0
                ' hides the whole item.
                Controls.Add(New Label With {.Text = udt.mstrName.Trim, .Location = New Point(udt.mintPosX, udt.mintPosY + 3), .AutoSize = True, .Visible = udt.mintFlag <> 0})
                For J As Integer = 0 To 1
                    Dim txt As NnsTextBox.NnsTextBox = mtxt(K, J)
                    If txt Is Nothing Then Continue For
                    ' Width is 120 for selection boxes and 100 for dates (note flag 2). Otherwise
                    ' it is 12 pixels per allowed byte with a minimum of 50, so 3 bytes gives 50
                    ' and 6 bytes gives 72.
                    Dim intW As Integer = If(intP > 0, 120, If(udt.mintNoteFlag = 2, 100, Math.Max(50, udt.mintNnsMaxByte * 12)))
                    ' The To box sits the box width plus 40 pixels to the right of From, which
                    ' leaves room for the "～" label placed 25 pixels to its left.
                    txt.Location = New Point(udt.mintPosX + 150 + J * (intW + 40), udt.mintPosY)
                    txt.Width = intW
                    ' Selection boxes get their screen number as Tag so Click can open that
                    ' screen. Other boxes get the same value as their tab index.
                    txt.Tag = If(intP > 0, intP, udt.mintIndex + J)
                    txt.TabIndex = udt.mintIndex + J
                    txt.TabStop = udt.mintTabStop = 1
                    ' Selection boxes are read-only. Their text comes from the screen name, and
                    ' Validating skips their check.
                    txt.ReadOnly = intP > 0
                    If udt.mintNoteFlag <> 2 And intP = 0 Then txt.MaxByteLength = udt.mintNnsMaxByte
                    ' The To box shows only when mintToTxtFlag is 1.
                    txt.Visible = udt.mintFlag <> 0 And (J = 0 Or udt.mintToTxtFlag = 1)
                    Controls.Add(txt)
                    AddHandler txt.Enter, AddressOf subTxt_Enter
                    AddHandler txt.Validating, AddressOf subTxt_Validating
                    AddHandler txt.TextChanged, AddressOf subTxt_TextChanged
                    AddHandler txt.Click, AddressOf subTxt_Click
                Next
                If udt.mintToTxtFlag = 1 And udt.mintFlag <> 0 Then
                    Controls.Add(New Label With {.Text = "～", .AutoSize = True, .Location = New Point(mtxt(K, 1).Left - 25, udt.mintPosY + 3)})
                End If
            Next
            ' The handlers are already attached, so writing these initial texts raises Txtchg
            ' events.
            Call sub初期値()
            ' Jagged array indexed by group 1 to 3, with six slots per group for options 1 to 6.
            ' The fields fill the first slots, and sub選択肢作成 creates buttons for Nothing slots.
            Dim rbn()() As RadioButton = {Nothing, New RadioButton() {rbn1_1, rbn1_2, Nothing, Nothing, Nothing, Nothing},
                New RadioButton() {rbn2_1, rbn2_2, rbn2_3, Nothing, Nothing, Nothing}, New RadioButton() {rbn3_1, rbn3_2, Nothing, Nothing, Nothing, Nothing}}
            For G As Integer = 1 To 3
                ' Array covariance lets a RadioButton() pass as ButtonBase(). Radio groups only
                ' ever store RadioButtons in it.
                sub選択肢作成(gudtラジオボックス項目Data(G), rbn(G), G)
            Next
            For G As Integer = 1 To 2
                ' Group numbers 4 and 5 mark check groups, so their buttons are CheckBoxes with
                ' Tags 41 to 46 and 51 to 56.
                sub選択肢作成(gudtチェックボックス項目Data(G), New CheckBox() {Nothing, Nothing, Nothing, Nothing, Nothing, Nothing}, G + 3)
            Next
        End Sub

        '***  グループボックスと選択肢（1-3 ラジオ、4-5 チェック）の作成
        Private Sub sub選択肢作成(ByVal udt As udtボックス項目Data, ByVal ctl() As ButtonBase, ByVal intG As Integer)
            ' Flag 0 skips the whole group, including its group box.
            If udt.mintFlag = 0 Then Exit Sub
            Dim gbx As New GroupBox With {.Text = udt.mstrGbxNm.Trim, .Location = New Point(udt.mintLocationX, udt.mintLocationY),
                .Size = New Size(udt.mintSizeWidth, udt.mintSizeHeight)}
            Controls.Add(gbx)
            For N As Integer = 1 To 6
                ' Reads fields such as mblnchkNm3Flag by reflection. An option whose flag is False
                ' is skipped and leaves a gap in the numbering.
                If Not CBool(fncBox(udt, "mblnchkNm{0}Flag", N)) Then Continue For
                ' Check groups get a CheckBox and radio groups a RadioButton. The cast gives If a
                ' common type to return.
                If ctl(N - 1) Is Nothing Then ctl(N - 1) = If(intG > 3, New CheckBox, CType(New RadioButton, ButtonBase))
                Dim btn As ButtonBase = ctl(N - 1)
                btn.Text = CStr(fncBox(udt, "mstrchkNm{0}", N))
                btn.Location = New Point(CInt(fncBox(udt, "mintchkNm{0}_X", N)), CInt(fncBox(udt, "mintchkNm{0}_Y", N)))
                btn.AutoSize = True
                ' Tag encodes group and option: group 2, option 3 becomes 23, which sub選択肢_Changed
                ' decodes.
                btn.Tag = intG * 10 + N
                If TypeOf btn Is RadioButton Then
                    ' Checked is set before the handler is attached, so the initial state raises
                    ' no event.
                    DirectCast(btn, RadioButton).Checked = CBool(fncBox(udt, "mblnchkNm{0}_Chk", N))
                    AddHandler DirectCast(btn, RadioButton).CheckedChanged, AddressOf sub選択肢_Changed
                Else
                    DirectCast(btn, CheckBox).Checked = CBool(fncBox(udt, "mblnchkNm{0}_Chk", N))
                    AddHandler DirectCast(btn, CheckBox).CheckedChanged, AddressOf sub選択肢_Changed
                End If
                gbx.Controls.Add(btn)
            Next
        End Sub

        '***  ボックス定義の N 番目の値
        Private Function fncBox(ByVal udt As udtボックス項目Data, ByVal strFld As String, ByVal N As Integer) As Object
            ' The field name is built by substituting N, so "mstrchkNm{0}" with 2 reads the field
            ' mstrchkNm2 from the structure value.
            Return GetType(udtボックス項目Data).GetField(String.Format(strFld, N)).GetValue(udt)
        End Function

        '***  選択肢変更：ラジオはチェックされた時、チェックは変更時に番号を通知
        Private Sub sub選択肢_Changed(ByVal sender As Object, ByVal e As EventArgs)
            ' For Tag 23 this gives option N = 3, and the division below gives group 2.
            Dim N As Integer = CInt(sender.Tag) Mod 10
            Select Case CInt(sender.Tag) \ 10
                ' A radio switch fires CheckedChanged on both the old and the new button. Only the
                ' newly checked one reports. Check boxes report every toggle.
                Case 1 : If sender.Checked Then RaiseEvent Frmプリント範囲_Rbn1Chg(N)
                Case 2 : If sender.Checked Then RaiseEvent Frmプリント範囲_Rbn2Chg(N)
                Case 3 : If sender.Checked Then RaiseEvent Frmプリント範囲_Rbn3Chg(N)
                Case 4 : RaiseEvent Frmプリント範囲_Chk1Chg(N)
                Case 5 : RaiseEvent Frmプリント範囲_Chk2chg(N)
            End Select
        End Sub

        '***  全項目へ初期値（単一日付は開始日付、日付は yyyy/mm/dd、選択項目は選択画面名）
        Private Sub sub初期値()
            For K As Integer = 0 To 5
                With gudt項目Data(mint項目(K))
                    For J As Integer = 0 To 1
                        If mtxt(K, J) Is Nothing Then Continue For
                        ' The From box starts from mlngInitFrom and the To box from mlngInitTo.
                        Dim lngV As Long = If(J = 0, .mlngInitFrom, .mlngInitTo)
                        ' A date item without a To box starts at gintSTART_Date instead of its
                        ' defined value.
                        If .mintNoteFlag = 2 And .mintToTxtFlag <> 1 Then lngV = gintSTART_Date
                        ' Dates are shown with slashes after the 4th and 6th digits; other items
                        ' show the plain number.
                        mtxt(K, J).Text = If(.mintNoteFlag = 2, Format(lngV, "0000/00/00"), CStr(lngV))
                        ' Selection items replace the number with their note text plus "選択".
                        If fnc選択No(mint項目(K)) > 0 Then mtxt(K, J).Text = .mstrNoteContents.Trim & "選択"
                    Next
                End With
            Next
        End Sub

        '***  テキストボックスの項目番号
        Private Function fnc項目(ByVal txt As Object) As Integer
            For K As Integer = 0 To 5
                ' Returns 0 for a box not in the table, and then gudt項目Data(0) supplies its guide
                ' text and check rules.
                If txt Is mtxt(K, 0) Or txt Is mtxt(K, 1) Then Return mint項目(K)
            Next
            Return 0
        End Function

        '***  入力チェック（数字のみ・バイト数、日付は有効日付か範囲の 0 / 99999999）
        Private Function fnc入力Chk(ByVal txt As NnsTextBox.NnsTextBox) As Boolean
            With gudt項目Data(fnc項目(txt))
                ' Slashes are removed from dates so the digit-only check below applies to them
                ' too.
                Dim str As String = If(.mintNoteFlag = 2, Replace(txt.Text, "/", ""), txt.Text)
                ' Empty text or any non-digit character fails the check.
                If str = "" Or str Like "*[!0-9]*" Then Return False
                ' For non-dates only the Shift_JIS byte count is compared with the maximum. Digits
                ' take one byte each, so this is a length check.
                If .mintNoteFlag <> 2 Then Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(str) <= .mintNnsMaxByte
                ' More than eight digits cannot be yyyyMMdd, so the check fails.
                If str.Length > 8 Then Return False
                Dim dtm As Date
                ' A date item with a To box also accepts 0 or 99999999 as an open end. Every other
                ' value must parse exactly as yyyyMMdd.
                If Not ((CLng(str) = 0 Or CLng(str) = 99999999) And .mintToTxtFlag = 1) And
                    Not Date.TryParseExact(str, "yyyyMMdd", Nothing, Globalization.DateTimeStyles.None, dtm) Then Return False
                ' A valid date is rewritten with slashes, so 0 becomes "0000/00/00".
                txt.Text = Format(CLng(str), "0000/00/00")
            End With
            Return True
        End Function

        '***  フォーカス取得：ガイド表示、TxtIn・Got 通知
        Private Sub subTxt_Enter(ByVal sender As Object, ByVal e As EventArgs)
            ' Shows the item's guide text in the footer message line.
            CntFP.mcntFPstrMsg = gudt項目Data(fnc項目(sender)).mstrMemo1.Trim
            CntFP.cntsubFP_Disp(5)
            RaiseEvent Frmプリント範囲_TxtIn(CInt(sender.Tag))
            Dim intCnt As Integer = mint選択回数
            RaiseEvent Frmプリント範囲_Got(CInt(sender.Tag))
            ' Comparing the count before and after Got tells whether a handler opened a selection
            ' screen.
            mblnClick無視 = mint選択回数 <> intCnt          ' Got で選択画面を開いた時、続くクリックでは開かない
        End Sub

        '***  フォーカス喪失：チェック（中止時は省略）、エラーならフォーカスを留める、Lost 通知
        Private Sub subTxt_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
            ' Read-only selection boxes skip the check, and so does everything during the key 3
            ' reset.
            If Not mblnChk_Cancel And Not sender.ReadOnly Then
                mblnERR_On = Not fnc入力Chk(sender)
                If mblnERR_On Then
                    CntFP.mcntFPstrMsg = gudt項目Data(fnc項目(sender)).mstrMemo1.Trim
                    CntFP.cntsubFP_Disp(5)
                    ' Cancel keeps focus in the box until the input passes, and the guide text is
                    ' shown again.
                    e.Cancel = True
                End If
            End If
            ' Lost is raised even when the check failed.
            RaiseEvent Frmプリント範囲_Lost(CInt(sender.Tag))
        End Sub

        '***  文字変更の通知
        Private Sub subTxt_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent Frmプリント範囲_Txtchg(CInt(sender.Tag))
        End Sub

        '***  選択項目のクリックで選択画面を開く
        Private Sub subTxt_Click(ByVal sender As Object, ByVal e As EventArgs)
            If mblnClick無視 Then
                mblnClick無視 = False
                Exit Sub
            End If
            ' Tags 101, 102 and 105 open the store, department and season screens; any other Tag
            ' does nothing.
            Select Case CInt(sender.Tag)
                Case 101 : Sub店舗自由選択()
                Case 102 : Sub部門自由選択()
                Case 105 : Sub季節自由選択()
            End Select
        End Sub

        '***  表示時：ShownGo の後 Disp_New_Go
        Private Sub mFrmプリント範囲_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
            RaiseEvent Frmプリント範囲_ShownGo()
            RaiseEvent Frmプリント範囲_Disp_New_Go()
        End Sub

        '***  エラー表示中でも終了できるように
        Private Sub mFrmプリント範囲_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
            ' Clears any Cancel that validation set, so the form can close while a box holds an
            ' error.
            e.Cancel = False
        End Sub

        '***  F1-F12、Shift+F1-F12 (13-24)、Shift 押下中は 13-24 を表示
        Private Sub mFrmプリント範囲_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
            ' Relies on F1 to F12 being consecutive Keys values, so Shift+F3 gives 3 + 12 = 15.
            ' Handled keeps the key from reaching the focused control.
            If e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F12 Then
                e.Handled = True
                subKey(e.KeyCode - Keys.F1 + 1 + If(e.Shift, 12, 0))
            ElseIf e.KeyCode = Keys.ShiftKey And Not CntFP.mblnShift Then
                CntFP.mblnShift = True
                CntFP.cntsubFP_Disp(1)
            End If
        End Sub

        '***  Shift を離すと 1-12 の表示へ
        Private Sub mFrmプリント範囲_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyUp
            If e.KeyCode = Keys.ShiftKey Then
                CntFP.mblnShift = False
                CntFP.cntsubFP_Disp(1)
            End If
        End Sub

        '***  フッターのキー押下
        Private Sub CntFP_cntFP_Click(ByVal intKey As Integer) Handles CntFP.cntFP_Click
            subKey(intKey)
        End Sub

        '***  キー処理：3 中止、13 担当者、その他は Out
        Private Sub subKey(ByVal intKey As Integer)
            ' A key that is not enabled in Fkey does nothing.
            If Not Fkey(intKey) Then Exit Sub
            Select Case intKey
                Case 3
                    ' Keeps the input check off while the texts are reset and the Disp_New_Go
                    ' handlers run, for example if they move focus. It is switched back on
                    ' afterwards.
                    mblnChk_Cancel = True
                    Call sub初期値()
                    mblnERR_On = False
                    CntFP.mcntFPstrMsg = ""
                    CntFP.cntsubFP_Disp(5)
                    RaiseEvent Frmプリント範囲_Disp_New_Go()
                    mblnChk_Cancel = False
                Case 13
                    Call sub担当者変更()
                Case Else
                    ' 入力中の項目は離れた時と同じくチェック（フッターのキーはフォーカスを取らない）
                    If intKey <> 1 AndAlso TypeOf ActiveControl Is NnsTextBox.NnsTextBox Then subTxt_Validating(ActiveControl, New System.ComponentModel.CancelEventArgs)
                    RaiseEvent Frmプリント範囲_Out(intKey)
            End Select
            ' Shift キーのダイアログ（担当者・日時設定）の中で Shift が離されるため、閉じた後は 1-12 を表示
            If intKey > 12 Then CntFP.mblnShift = False : CntFP.cntsubFP_Disp(1)
        End Sub

        '***  担当者変更：入力コードを担当者マスタで確認し、ヘッダーへ表示
        Private Sub sub担当者変更()
            Dim frm As New Form With {.Text = "担当者", .ClientSize = New Size(240, 50), .StartPosition = FormStartPosition.CenterParent,
                .FormBorderStyle = FormBorderStyle.FixedDialog, .MinimizeBox = False, .MaximizeBox = False, .ShowInTaskbar = False}
            Dim txt As New NnsTextBox.NnsTextBox With {.MaxByteLength = 5, .Location = New Point(12, 14), .Width = 100}
            Dim btn As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(130, 12)}
            frm.Controls.AddRange({txt, btn})
            frm.AcceptButton = btn
            If frm.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            ' Only a non-empty, all-digit code found by primary key in gdtbTanto is accepted. CLng
            ' runs only after both tests pass.
            If txt.Text <> "" And Not txt.Text Like "*[!0-9]*" AndAlso gdtbTanto.Rows.Find(CLng(txt.Text)) IsNot Nothing Then
                glngIni担当者 = CLng(txt.Text)
                ' Slot 8 is the header's staff value, shown as five digits.
                CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
                CntHP.mcntHP_Disp()
            Else
                CntFP.mcntFPstrMsg = "担当者が登録されていません。"
                CntFP.cntsubFP_Disp(5)
            End If
        End Sub

        '***  Fkey の有効・無効をフッターへ
        Public Sub subFkey_Function()
            ' Index 0 of Fkey is not copied.
            For I As Integer = 1 To 24
                CntFP.mcntFPintF_FUNC(I) = Fkey(I)
            Next
            CntFP.cntsubFP_Disp(1)
        End Sub

        '***  選択画面の表示（季節は名称マスタの MAIN = 季節項目のホーム）
        Public Sub Sub店舗自由選択()
            ' Each opener raises the count that subTxt_Enter compares.
            mint選択回数 += 1
            gFrm店舗選択.sub選択(Me)
        End Sub
        Public Sub Sub部門自由選択()
            mint選択回数 += 1
            gFrm部門選択.sub選択(Me)
        End Sub
        Public Sub Sub季節自由選択()
            mint選択回数 += 1
            ' The season list is filtered by item 19's mintHome. sub選択 reads mintMain only on its
            ' first load, so a later change has no effect.
            gFrm季節選択.mintMain = gudt項目Data(19).mintHome
            gFrm季節選択.sub選択(Me)
        End Sub
        Public Sub Subメーカー自由選択()
            mint選択回数 += 1
            gFrmメーカー選択.sub選択(Me)
        End Sub
    End Class
End Namespace
