Namespace Frmプリント範囲
    '************************************************************************************************
    '　機能　　　：画面ヘッダー（0:タイトル 1:名称 2:版 3-8:店舗・端末・担当者 11:プリンター）
    '************************************************************************************************
    Public Class cntHP
        Inherits UserControl
        ''' <summary>
        ''' Header text by slot: 0 title, 1 name, 2 edition, 3 to 8 store, terminal and staff pairs,
        ''' 11 printer. The labels change only when mcntHP_Disp runs.
        ''' </summary>
        Public mcntHP_NAME(11) As String
        Dim mlbl(11) As Label

        Public Sub New()
            ' Position and width tables, indexed by slot. The x values 760 and 850 form the label
            ' and value columns for slots 3 to 8.
            Dim intX() As Integer = {300, 8, 8, 760, 850, 760, 850, 760, 850, 620, 620, 8}
            Dim intY() As Integer = {12, 6, 26, 4, 4, 22, 22, 40, 40, 4, 22, 44}
            Dim intW() As Integer = {400, 280, 280, 90, 140, 90, 140, 90, 140, 130, 130, 280}
            Height = 62
            Dock = DockStyle.Top
            BorderStyle = BorderStyle.FixedSingle
            For I As Integer = 0 To 11
                mlbl(I) = New Label With {.Location = New Point(intX(I), intY(I)), .Size = New Size(intW(I), 17)}
                Controls.Add(mlbl(I))
            Next
            ' Slot 0 is the centred title, so it gets a taller label and a 16 pt bold font.
            mlbl(0).Height = 36
            mlbl(0).TextAlign = ContentAlignment.MiddleCenter
            mlbl(0).Font = New Font(Font.FontFamily, 16, FontStyle.Bold)
        End Sub

        '***  名称クリア
        Public Sub mcntHP_Init()
            ' ReDim without Preserve makes a new array of Nothing entries. The labels keep their
            ' old text until mcntHP_Disp runs.
            ReDim mcntHP_NAME(11)
        End Sub

        '***  名称表示
        Public Sub mcntHP_Disp()
            For I As Integer = 0 To 11
                ' A Nothing entry shows as an empty label.
                mlbl(I).Text = mcntHP_NAME(I)
            Next
        End Sub
    End Class
End Namespace
