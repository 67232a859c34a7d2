'************************************************************************************************
'　機能　　　：日時設定（週開始曜日）
'************************************************************************************************
Public Class FrmSK5999_設定
    Inherits Form

    ''' <summary>
    ''' The list holds the seven weekdays starting with Sunday, so list index 0 to 6 maps to the
    ''' stored setting 1 to 7.
    ''' </summary>
    Private mcmb週開始 As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(110, 20), .Width = 100}

    '************************************************************************************************
    '　機能　　　：画面作成（現在の週開始曜日を表示）
    '************************************************************************************************
    Public Sub New()
        Dim btnOK As New Button With {.Text = "OK", .Location = New Point(40, 65), .DialogResult = DialogResult.OK}
        Dim btnCancel As New Button With {.Text = "キャンセル", .Location = New Point(130, 65), .DialogResult = DialogResult.Cancel}
        Text = "日時設定"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(250, 110)
        mcmb週開始.Items.AddRange({"日曜日", "月曜日", "火曜日", "水曜日", "木曜日", "金曜日", "土曜日"})
        ' The global setting is 1-based (1 = Sunday), so subtracting 1 picks the list entry. For
        ' example, 2 selects index 1, Monday. A stored 0 gives -1, which leaves nothing selected.
        mcmb週開始.SelectedIndex = gintIni週開始曜日 - 1
        Controls.AddRange({New Label With {.Text = "週開始曜日", .Location = New Point(20, 23), .AutoSize = True}, mcmb週開始, btnOK, btnCancel})
        AcceptButton = btnOK
        CancelButton = btnCancel
        AddHandler btnOK.Click, Sub()
                                    ' This runs only on OK. The global value and the XML setting
                                    ' both get the same 1-based number, so Cancel leaves both
                                    ' unchanged.
                                    gintIni週開始曜日 = mcmb週開始.SelectedIndex + 1
                                    gobjCommDB.Xml初期設定.Xml週開始曜日 = CStr(gintIni週開始曜日)
                                End Sub
    End Sub
End Class
