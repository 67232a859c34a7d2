Namespace Frmプリント範囲
    '************************************************************************************************
    '　機能　　　：画面フッター（メッセージ行・プログレスバー・ファンクションキー 1-12 / Shift 13-24）
    '************************************************************************************************
    Public Class cntFP
        Inherits UserControl
        Public Event cntFP_Click(ByVal intKey As Integer)
        ''' <summary>
        ''' The key definition arrays are indexed by logical key 1 to 24. Index 0 is cleared by
        ''' mcntFP_Init but never shown. Callers fill these arrays and then call cntsubFP_Disp(1) to
        ''' show them.
        ''' </summary>
        Public mcntFPintF_FUNC(24) As Boolean
        Public mcntFPstrL_NAME(24) As String
        Public mcntFPstrB_NAME(24) As String
        Public mcntFPcolBColor(24) As Color
        Public mcntFPcolFColor(24) As Color
        Public mcntFPstrMsg As String
        ''' <summary>
        ''' Index 0 is the maximum and index 1 the current value; cntsubFP_Disp(6) applies them to
        ''' the bar.
        ''' </summary>
        Public mcntFPintPbar(1) As Integer
        ''' <summary>
        ''' Chooses which half of the key arrays the twelve labels show, and which number a click
        ''' reports.
        ''' </summary>
        Public mblnShift As Boolean
        Dim mlblMsg As New Label With {.Location = New Point(4, 2), .Size = New Size(990, 20), .ForeColor = Color.Blue}
        Dim mpbr As New ProgressBar With {.Location = New Point(4, 24), .Size = New Size(990, 14)}
        ''' <summary>
        ''' Only indices 1 to 12 are created, so each label index matches F1 to F12 directly.
        ''' </summary>
        Dim mlblKey(12) As Label

        Public Sub New()
            Height = 92
            Dock = DockStyle.Bottom
            Controls.AddRange({mlblMsg, mpbr})
            For I As Integer = 1 To 12
                ' Labels sit 83 pixels apart, so key 12 starts at x = 4 + 11 * 83 = 917. Tag holds
                ' the physical position 1 to 12, which subKey_Click reads.
                mlblKey(I) = New Label With {.Location = New Point(4 + (I - 1) * 83, 42), .Size = New Size(80, 44),
                    .BorderStyle = BorderStyle.FixedSingle, .TextAlign = ContentAlignment.MiddleCenter, .Tag = I}
                AddHandler mlblKey(I).Click, AddressOf subKey_Click
                Controls.Add(mlblKey(I))
            Next
        End Sub

        '***  キー定義クリア
        Public Sub mcntFP_Init()
            ' Only the arrays are cleared; the labels keep their old text until cntsubFP_Disp(1)
            ' and cntsubFP_Disp(5) run.
            For I As Integer = 0 To 24
                mcntFPintF_FUNC(I) = False
                mcntFPstrL_NAME(I) = ""
                mcntFPstrB_NAME(I) = ""
                mcntFPcolBColor(I) = SystemColors.Control
                mcntFPcolFColor(I) = Color.Black
            Next
            mcntFPstrMsg = ""
        End Sub

        '***  表示更新 1:キー 5:メッセージ 6:プログレスバー
        Public Sub cntsubFP_Disp(ByVal intNo As Integer)
            Select Case intNo
                Case 1
                    For I As Integer = 1 To 12
                        ' While Shift is shown, label 3 displays definition 15.
                        Dim K As Integer = I + If(mblnShift, 12, 0)
                        mlblKey(I).Text = mcntFPstrL_NAME(K) & vbCrLf & mcntFPstrB_NAME(K)
                        mlblKey(I).BackColor = mcntFPcolBColor(K)
                        mlblKey(I).ForeColor = mcntFPcolFColor(K)
                        ' The label of a disabled key is itself disabled, so clicking it raises no
                        ' event.
                        mlblKey(I).Enabled = mcntFPintF_FUNC(K)
                    Next
                Case 5
                    mlblMsg.Text = mcntFPstrMsg
                    ' Refresh paints at once, so the message appears even while a long task holds
                    ' the UI thread.
                    mlblMsg.Refresh()
                Case 6
                    mpbr.Maximum = mcntFPintPbar(0)
                    ' The current value is clamped to the maximum. For example, maximum 100 with
                    ' current 130 shows 100.
                    mpbr.Value = Math.Min(mcntFPintPbar(1), mcntFPintPbar(0))
                    mpbr.Refresh()
            End Select
        End Sub

        '***  キー押下（Shift 表示中は 13-24）
        Private Sub subKey_Click(ByVal sender As Object, ByVal e As EventArgs)
            ' The physical position from Tag, plus 12 while Shift is shown, gives the logical key.
            RaiseEvent cntFP_Click(CInt(CType(sender, Label).Tag) + If(mblnShift, 12, 0))
        End Sub
    End Class
End Namespace
