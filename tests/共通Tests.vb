'************************************************************************************************
'　機能　　　：共通部（日付管理・初期設定・メッセージ・起動時の読込み）の試験
'************************************************************************************************
Public Class 共通Tests

    <Fact>
    Public Sub 週範囲は週開始曜日から()
        Dim obj As New cls日付管理 With {.mint週開始 = 2, .mintStartDate = 20261215, .mintEndDate = 20261220}
        obj.Fnc日付範囲取得()
        Assert.Equal(20261214, obj.mintStart週日付)           ' 月曜
        Assert.Equal(20261220, obj.mintEnd週日付)             ' 日曜（週末日当日）
        ' With Sunday as week start (1), the same Tuesday 12/15 falls in 12/13 to 12/19.
        obj.mint週開始 = 1
        obj.mintEndDate = 20261215
        obj.Fnc日付範囲取得()
        Assert.Equal(20261213, obj.mintStart週日付)
        Assert.Equal(20261219, obj.mintEnd週日付)
    End Sub

    ''' <summary>
    ''' Each case gives closing day, date, expected start and expected end; 30 in February shows the
    ''' end is cut to the month's last day.
    ''' </summary>
    <Theory>
    <InlineData(20, 20261210, 20261121, 20261220)>
    <InlineData(20, 20261225, 20261221, 20270120)>
    <InlineData(0, 20261210, 20261201, 20261231)>
    <InlineData(30, 20270215, 20270131, 20270228)>
    Public Sub 締日月の範囲(ByVal int締日 As Integer, ByVal intDate As Integer, ByVal intStart As Integer, ByVal intEnd As Integer)
        Dim obj As New cls日付管理 With {.mint締日 = int締日, .mintStartDate = intDate}
        obj.Fnc年月範囲取得()
        Assert.Equal(intStart, obj.mintStart月日付)
        Assert.Equal(intEnd, obj.mintEnd月日付)
    End Sub

    <Fact>
    Public Sub 初期設定の読込みと書戻し()
        ' mstrPATH is the folder two levels above the settings file, the directory that holds the
        ' settings file's own folder.
        Dim obj As New clsCommDB With {.mstrPATH = IO.Path.GetDirectoryName(IO.Path.GetDirectoryName(gstr初期設定))}
        ' The settings file is saved as bytes and written back in Finally, because psb共通終了
        ' rewrites it.
        Dim bytSave() As Byte = IO.File.ReadAllBytes(gstr初期設定)
        Try
            Assert.True(obj.pfc共通開始(Nothing))
            Assert.Equal("99999", obj.Xml初期設定.Xml処理店舗)
            obj.Xml初期設定.Xml担当者 = "00042"
            obj.psb共通終了()
            Dim objRead As New clsCommDB With {.mstrPATH = obj.mstrPATH}
            Assert.True(objRead.pfc共通開始(Nothing))
            Assert.Equal("00042", objRead.Xml初期設定.Xml担当者)
            Assert.Contains("Port=5499", objRead.Xml初期設定.Xmlオラクル)
            ' A path with no settings file makes pfc共通開始 return False.
            objRead.mstrPATH = "/nonexistent"
            Assert.False(objRead.pfc共通開始(Nothing))
        Finally
            IO.File.WriteAllBytes(gstr初期設定, bytSave)
        End Try
    End Sub

    <Fact>
    Public Sub メッセージマスタ()
        Dim obj As New clsCommDB With {.mstrPATH = IO.Path.GetDirectoryName(IO.Path.GetDirectoryName(gstr初期設定))}
        Assert.True(obj.pfc共通開始(Nothing))
        Assert.True(obj.pfcDBOpen())
        Assert.True(obj.FncGET_MSG(20, 20))
        Assert.Equal("CSV書き込み処理を中止しました。", obj.mstrMsg_1)
        ' A message number pair with no record returns False.
        Assert.False(obj.FncGET_MSG(999, 999))
        obj.mcnnMate.Close()
    End Sub

    <Fact>
    Public Sub 起動時に期首締日とマスタを読む()
        ' The step returns False while the range screen is not open yet, and only then checks what
        ' start-up loaded: first month 4, closing day 20, and the store, department, staff and
        ' sname tables.
        sub起動(Function()
                    Dim frm = fnc画面(Of Frmプリント範囲.mFrmプリント範囲)()
                    If frm Is Nothing Then Return False
                    Assert.Equal(4, gint期首)
                    Assert.Equal(20, gint締日)
                    Assert.Equal(4, gdtbTenpo.Rows.Count)
                    Assert.Equal(3, gdtbBumon.Rows.Count)
                    ' Rows.Find needs a primary key on the staff table, and the key is looked up
                    ' as a Long.
                    Assert.NotNull(gdtbTanto.Rows.Find(42L))
                    Assert.True(gdtbsname.Select("MAIN = 1303").Length = 4)
                    Return True
                End Function, AddressOf fnc全画面閉じる)
    End Sub

    '　画面定義ファイル：読める時は組込み定義に代わり（店舗の見出しを変えて確かめる）、壊れていればメッセージ 90 で終わる
    <Fact>
    Public Sub 画面定義ファイルは組込み定義に代わり壊れていれば終了する()
        Dim strFile As String = IO.Path.Combine(IO.Path.GetDirectoryName(gstr初期設定), "SK5999_売上履歴問合せ.xml")
        Dim sjis As Text.Encoding = Text.Encoding.GetEncoding("Shift_JIS")
        Try
            sub起動(Function()
                        If fnc画面(Of Frmプリント範囲.mFrmプリント範囲)() Is Nothing Then Return False
                        ' Takes the definition held by the newest open mFrmSK5999, renames the
                        ' store label and serializes it as Shift_JIS to the file the next start
                        ' reads.
                        Dim xml As mFrmSK5999.XmlData = Application.OpenForms.OfType(Of mFrmSK5999).Last.mXml画面定義
                        xml.Xml店舗 = xml.Xml店舗.Replace("店舗コード*:", "店舗番号*:")
                        Using sw As New IO.StreamWriter(strFile, False, sjis)
                            Call New Xml.Serialization.XmlSerializer(GetType(mFrmSK5999.XmlData)).Serialize(sw, xml)
                        End Using
                        Return True
                    End Function, AddressOf fnc全画面閉じる)
            sub起動(Function()
                        Dim frm = fnc画面(Of Frmプリント範囲.mFrmプリント範囲)()
                        If frm Is Nothing Then Return False
                        ' The changed caption on the second start shows the file replaced the
                        ' built-in definition.
                        Assert.Contains("店舗番号*:", frm.Controls.OfType(Of Label).Select(Function(l) l.Text))
                        Return True
                    End Function, AddressOf fnc全画面閉じる)
            ' Truncated XML that cannot be deserialized.
            IO.File.WriteAllText(strFile, "<XmlData><Xml店舗>", sjis)
            sub起動(fncメッセージ確認("画面定義ファイルが読み込めません。"))     ' 閉じるとプログラムが終わる
        Finally
            ' Deleting the file lets later starts use the built-in definition again.
            IO.File.Delete(strFile)
        End Try
    End Sub
End Class
