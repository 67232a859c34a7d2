Imports System.Drawing.Printing
Imports PdfSharp.Drawing
Imports PdfSharp.Fonts
Imports PdfSharp.Pdf
'************************************************************************************************
'　機能　　　：帳票出力（gintPrintType 1:画面 2:プリンター 3:ＰＤＦ）
'************************************************************************************************
Public Class mFrmRptPrint
    Inherits Form

    Private Const cstrFont As String = "IPAGothic"
    ''' <summary>
    ''' Pages are cut every 55 data rows, both in fnc頁数 and in the row loop of fnc頁描画.
    ''' </summary>
    Private Const cintLines As Integer = 55                 ' １頁の明細行数
    '　列幅（1/100 インチ、帳票ヘッダー１の順）
    Private Shared ReadOnly msngW() As Single = {24, 28, 66, 34, 40, 94, 32, 30, 34, 42, 34, 34, 42, 42, 28, 28, 28, 34, 34, 34, 28, 34, 40, 34, 40, 34, 40, 34, 40}
    ''' <summary>
    ''' This document serves both the preview and the printer. PDF output draws through fnc頁描画
    ''' directly, without it.
    ''' </summary>
    Private mobjDoc As New PrintDocument
    Private mintPage As Integer

    '************************************************************************************************
    '　機能　　　：ロード（画面はプレビュー、それ以外は Shown で出力）
    '************************************************************************************************
    Private Sub mFrmRptPrint_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Text = gstrPGMID & gHeaderTitle
        mobjDoc.DocumentName = Text
        If gintPrintType = 1 AndAlso Type.GetType("Mono.Runtime") IsNot Nothing Then
            mobjDoc.DefaultPageSettings.PaperSize = New PaperSize("A4", 1169, 827)     ' Mono のプレビューは横向きを見ないため
        Else
            mobjDoc.DefaultPageSettings.PaperSize = New PaperSize("A4", 827, 1169)
            mobjDoc.DefaultPageSettings.Landscape = True
        End If
        ' Resetting the page counter on BeginPrint makes each preview render or print run start
        ' from the first page.
        AddHandler mobjDoc.BeginPrint, Sub() mintPage = 0
        AddHandler mobjDoc.PrintPage, AddressOf subPrintPage
        If gintPrintType = 1 Then
            Size = New Size(1200, 900)
            ' Setting Rows to the page count lays every page out vertically in one preview.
            Controls.Add(New PrintPreviewControl With {.Dock = DockStyle.Fill, .Document = mobjDoc, .AutoZoom = False, .Zoom = 0.9, .Rows = fnc頁数()})
        End If
    End Sub

    '************************************************************************************************
    '　機能　　　：プリンター・ＰＤＦ出力後に閉じる
    '************************************************************************************************
    Private Sub mFrmRptPrint_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        ' Type 1 has nothing to do here, so the preview form stays open for the user.
        Select Case gintPrintType
            Case 2
                ' An explicitly given printer wins, then the printer from the settings. If neither
                ' is set, the system default is used.
                If Len(Trim(gstrPrinterNm)) > 0 Then
                    mobjDoc.PrinterSettings.PrinterName = gstrPrinterNm
                ElseIf Len(Trim(gstrIniプリンター)) > 0 Then
                    mobjDoc.PrinterSettings.PrinterName = gstrIniプリンター
                End If
                ' StandardPrintController prints without the progress dialog, and the form closes
                ' immediately afterwards.
                mobjDoc.PrintController = New StandardPrintController
                mobjDoc.Print()
                Close()
            Case 3
                Call subPDF_Out()
                Close()
        End Select
    End Sub

    '************************************************************************************************
    '　機能　　　：プレビュー・プリンターの１頁
    '************************************************************************************************
    Private Sub subPrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        Dim g As Graphics = e.Graphics
        ' Mono の PostScript 印刷は文字位置 1.39 倍・文字 4/3 倍になるため
        If gintPrintType <> 1 AndAlso Type.GetType("Mono.Runtime") IsNot Nothing Then
            g.PageUnit = GraphicsUnit.Point
            ' A scale of 0.72 converts hundredths of an inch to points (72 points per inch), the
            ' unit the page drawing uses.
            g.ScaleTransform(0.72F, 0.72F)
        End If
        ' The callback style picks the font with i \ 2, so styles 0 and 1 use the small font and
        ' style 2 uses the large title font.
        Dim fnt() As Font = {New Font(cstrFont, 5.5F), New Font(cstrFont, 12)}
        Dim sfR As New StringFormat With {.Alignment = StringAlignment.Far}
        ' These lambdas adapt fnc頁描画's text and line callbacks to GDI+. Style 1 uses a far-aligned
        ' format, so the given x becomes the text's right edge.
        e.HasMorePages = fnc頁描画(mintPage,
            Sub(s, x, y, i) g.DrawString(s, fnt(i \ 2), Brushes.Black, x, y, If(i = 1, sfR, StringFormat.GenericDefault)),
            Sub(x1, x2, y) g.DrawLine(Pens.Black, x1, y, x2, y))
        mintPage += 1
    End Sub

    '************************************************************************************************
    '　機能　　　：ＰＤＦ出力（gobjCommDB.mstrCSV_Write_File_Name へ）
    '************************************************************************************************
    Private Sub subPDF_Out()
        ' The font resolver is set once per process. Later PDF runs reuse it.
        If GlobalFontSettings.FontResolver Is Nothing Then GlobalFontSettings.FontResolver = New cls帳票Font
        Dim doc As New PdfDocument
        Dim fnt() As XFont = {New XFont(cstrFont, 5.5), New XFont(cstrFont, 12)}
        Dim intPage As Integer = 0
        Dim blnNext As Boolean = True
        ' The loop adds a page before asking whether more follow, so even an empty table produces
        ' one page.
        Do While blnNext
            Dim page As PdfPage = doc.AddPage()
            page.Size = PdfSharp.PageSize.A4
            page.Orientation = PdfSharp.PageOrientation.Landscape
            Using gfx As XGraphics = XGraphics.FromPdfPage(page)
                ' 1/100 インチ → ポイント
                blnNext = fnc頁描画(intPage,
                    Sub(s, x, y, i) gfx.DrawString(s, fnt(i \ 2), XBrushes.Black, New XRect(x * 0.72, y * 0.72, 0, 0), If(i = 1, XStringFormats.TopRight, XStringFormats.TopLeft)),
                    Sub(x1, x2, y) gfx.DrawLine(XPens.Black, x1 * 0.72, y * 0.72, x2 * 0.72, y * 0.72))
            End Using
            intPage += 1
        Loop
        ' The file name must already be set in gobjCommDB before PDF output. Save writes the whole
        ' document at once.
        doc.Save(gobjCommDB.mstrCSV_Write_File_Name)
    End Sub

    '***  頁数
    Private Function fnc頁数() As Integer
        ' This is ceiling division with a minimum of 1. For example, 110 rows give (110+54)\55 = 2
        ' pages, 111 rows give 3, and 0 rows give 1.
        Return Math.Max(1, (gdtbMain.Rows.Count + cintLines - 1) \ cintLines)
    End Function

    '************************************************************************************************
    '　機能　　　：１頁の描画（1/100 インチ）。txt(文字, x, y, 0:左 1:右寄せ 2:大)、lin(x1, x2, y)
    '　戻値　　　：次頁あり True
    '************************************************************************************************
    Private Function fnc頁描画(ByVal intPage As Integer, ByVal txt As Action(Of String, Single, Single, Integer), ByVal lin As Action(Of Single, Single, Single)) As Boolean
        ' Column captions are taken from element 1 of the global header array.
        Dim udtH As udt帳票ヘッダー項目Data = gudt帳票ヘッダー項目Data(1)
        Dim strH(29) As String
        Dim sub行 As Action(Of String(), Single) =
            Sub(strV, y)
                Dim sngX As Single = 36
                For J As Integer = 0 To msngW.Length - 1
                    ' アイテム・メーカー・品番・名前は左寄せ、他は右寄せ
                    txt(Trim(strV(J)), sngX + If(J >= 2 And J < 6, 6, msngW(J) - 1), y, If(J >= 2 And J < 6, 0, 1))
                    sngX += msngW(J)
                Next J
            End Sub
        For Each f As Reflection.FieldInfo In GetType(udt帳票ヘッダー項目Data).GetFields()
            ' Each field name's text from index 12 onward is read as a 1-based column number. For
            ' example, a field whose name ends in "7" fills strH(6), so every field name must
            ' follow that pattern.
            strH(CInt(f.Name.Substring(12)) - 1) = CStr(f.GetValue(udtH))
        Next
        txt(gHeaderTitle, 36, 30, 2)
        txt("頁 " & (intPage + 1) & " / " & fnc頁数(), 1133, 36, 1)
        txt("基準日 " & Format(gintMainDate, "0000/00/00") & "　　期間 " & Format(gintS_Date, "0000/00/00") & " ～ " & Format(gintE_Date, "0000/00/00"), 36, 56, 0)
        sub行(strH, 78)
        lin(36, 1133, 92)
        ' Rows for the given page are selected. Page index 1 covers rows 55 to 109, and the last
        ' page stops at the table end.
        For I As Integer = intPage * cintLines To Math.Min(gdtbMain.Rows.Count, (intPage + 1) * cintLines) - 1
            ' Each row is 12.5 units below the previous one. Row offset 54 lands at 96 + 54*12.5 =
            ' 771, inside the landscape page height of 827.
            sub行(fnc帳票行_Get(gdtbMain.Rows(I)), 96 + (I Mod cintLines) * 12.5F)
        Next I
        ' True tells both the printer and the PDF loop that another page follows.
        Return intPage + 1 < fnc頁数()
    End Function

    '************************************************************************************************
    '　機能　　　：ＰＤＦ用フォント（IPA ゴシック）
    '************************************************************************************************
    Private Class cls帳票Font
        Implements IFontResolver
        Public Function ResolveTypeface(ByVal familyName As String, ByVal isBold As Boolean, ByVal isItalic As Boolean) As FontResolverInfo Implements IFontResolver.ResolveTypeface
            ' Every family, bold and italic request resolves to the same single face name.
            Return New FontResolverInfo(cstrFont)
        End Function
        Public Function GetFont(ByVal faceName As String) As Byte() Implements IFontResolver.GetFont
            ' The font bytes are read from this fixed path on each request, so the file must exist
            ' on the machine producing the PDF.
            Return System.IO.File.ReadAllBytes("/usr/share/fonts/truetype/fonts-japanese-gothic.ttf")
        End Function
    End Class
End Class
