' Drives a ranked sales-by-item report. This form stays hidden behind the shared print-range form,
' which it wires to its own handlers, configures and shows modally. On load it opens or reuses the
' shared Oracle connection and hands it to the global master objects and forms. It copies the
' initial settings into globals, parses the screen definition XML (or built-in defaults) into the
' global definition arrays, and creates the empty gdtbMain and gdtbHINBAN schemas. A function key
' on the range form runs the input checks, then Fncデータ取得実行, which runs the shared summary form
' several times and merges each result into gdtbMain rows keyed by department, maker and part
' number, then ranks, trims, sorts and enriches them for the report form, PDF or CSV. On close the
' changed settings are written back, and the connection is closed only if this form opened it.
Imports NnsTextBox.NnsTextBox    ' UPD 2010/08/23
Imports System.Math
Public Class mFrmSK5999

#Region "宣言領域"

    ''' <summary>
    ''' Serialized shape of the screen definition file, where every field holds one comma-separated
    ''' row that subXml_to_項目Data splits later. Item rows follow the column layout written out in
    ''' the Xml名称 row of subXML_NoFile: a dummy at index 0, then name, flag, key, positions, tab and
    ''' home data, note, the ToTxt flag, the From and To initial values, maximum bytes, copy flag
    ''' and two memos. Checkbox and radio rows hold a group header followed by six flag, X, Y and
    ''' caption groups. Report header rows hold thirty column names after a dummy.
    ''' </summary>
    Public Structure XmlData
        Dim Xml名称 As String
        Dim Xmlタイトル As String
        Dim Xml店舗 As String
        Dim Xml年月 As String
        Dim Xml日付 As String
        Dim Xml大分類 As String
        Dim Xml分類 As String
        Dim Xml部門 As String
        Dim Xml仕入先 As String
        Dim Xmlメーカー As String
        Dim Xml商品 As String
        Dim Xml得意先 As String
        Dim Xml担当者 As String
        Dim Xmlクラス As String
        Dim Xml委託 As String
        Dim Xmlレポート As String
        Dim Xmlレジ As String
        Dim Xml品番 As String
        Dim Xmlカラー As String
        Dim Xmlサイズ As String
        Dim Xml季節 As String
        Dim Xml年月日 As String
        Dim Xml年月日２ As String
        Dim Xml年月日３ As String
        Dim Xml年月日４ As String
        Dim Xmlチェック1 As String
        Dim Xmlチェック2 As String
        Dim Xmlラジオ1 As String
        Dim Xmlラジオ2 As String
        Dim Xmlラジオ3 As String
        Dim Xml帳票ヘッダーA As String
        Dim Xml帳票ヘッダーB As String
        Dim Xml帳票ヘッダーC As String
        Dim Xml帳票ヘッダーD As String
        Dim Xmlプリンター As String
    End Structure

    Dim mblnDBOpen As Boolean
    ''' <summary>
    ''' Relative path that subXml_画面定義_Read appends to gstrAPL_PATH; the same relative path is also
    ''' handed to the range form in FrmSK5999_Shown.
    ''' </summary>
    Dim mstr画面定義_File As String = "\INI\SK5999_売上履歴問合せ.xml"
    Dim mstrXml画面定義_File As String
    ''' <summary>
    ''' The definition file is read with this Shift_JIS encoding rather than the reader's default,
    ''' so the Japanese labels in it must be stored in that encoding.
    ''' </summary>
    Dim Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' Filled either by deserializing the definition file or by subXML_NoFile; subXml_to_項目Data
    ''' then parses every row of it into the global definition arrays.
    ''' </summary>
    Public mXml画面定義 As New XmlData
    ''' <summary>
    ''' Serializer for XmlData; the file's element names must match the structure's field names for
    ''' deserialization to fill them.
    ''' </summary>
    Dim serializer As New Xml.Serialization.XmlSerializer(GetType(XmlData))
    ''' <summary>
    ''' Number of rows left in gdtbMain at the end of a fetch; zero makes Fncデータ取得実行 show the
    ''' no-data message and return False.
    ''' </summary>
    Dim mdecRec_Cnt As Decimal = 0         'データカウント　メイン
    Dim mdecRec_Cnt_M As Decimal = 0       'データカウント　明細
    Dim mdecRec_Cnt_T As Decimal = 0       'データカウント　明細
    Dim mTxtBox As NnsTextBox.NnsTextBox    '現在フォーカスのあるテキストボックス
    Dim mintTag As Integer
    Dim mstrCommand As String
    ''' <summary>
    ''' Code of the last control whose Got event was handled; gFrmプリント範囲_Got ignores a Got that
    ''' repeats this code. It is preset to 102 just before the range form is shown.
    ''' </summary>
    Dim mintBakGot_e As Integer

    '---------------' 2009/09/02
    Dim mblnBumonFree_Get As Boolean = False    ' '2009/07/09
    ' 2009/07/09
    Dim mblnMakerFree_Get As Boolean = False    ' 2008/09/10
    ''' <summary>
    ''' These three flags (department, maker, season) let gFrmプリント範囲_Got open each free-selection
    ''' list only once; nothing in this class sets them back to False.
    ''' </summary>
    Dim mblnKisetuFree_Get As Boolean = False   ' 2008/09/10

    '2017/04/03 ＳＱＬ文作成に使用（修正No.4073)
    Public mcnnMate As OracleClient.OracleConnection = New OracleClient.OracleConnection
    ''' <summary>
    ''' Attached to mcmdMate.Transaction by FncSQL_write_Exec before each statement runs.
    ''' </summary>
    Public mtrnOracle As OracleClient.OracleTransaction
    ''' <summary>
    ''' Command object reused by FncSQL_write_Exec for each index rebuild statement; its connection
    ''' is mcnnMate, which Load may replace with the common object's connection.
    ''' </summary>
    Public mcmdMate As OracleClient.OracleCommand = New OracleClient.OracleCommand
    Public drdMate As OracleClient.OracleDataReader

    ''' <summary>
    ''' Product row count taken from the summary form's output in FncTANAKAN_Data_Set; a count above
    ''' 10000 makes Fncデータ取得実行 rebuild the summary indexes before the remaining queries.
    ''' </summary>
    Public mintSyohn_Co As Integer       ' 2010/05/24   チェック２
#End Region
#Region "Mainルーチン"

    '************************************************************************************************
    '　機能　　　：アプリケーションのメイン エントリ ポイントです。
    '　備考　　　：
    '************************************************************************************************
    <STAThread()> _
    Public Shared Sub Main()
        ' Runs this form as the application's main window. The visible work happens in the range
        ' form that FrmSK5999_Shown shows; when that dialog returns, this form closes and the
        ' message loop ends.
        Application.Run(New mFrmSK5999)
    End Sub

#End Region
#Region "フォームイベント"

    '************************************************************************************************
    '　機能　　　：フォームロード時
    '　備考　　　： 
    '************************************************************************************************
    Private Sub mFrmSK5999_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The application start folder is the base for the screen definition path and is also
        ' given to the common DB object.
        gstrAPL_PATH = Application.StartupPath                          ' アプリケーション パスを設定
        gobjCommDB.mstrPATH = gstrAPL_PATH

        ' 初期処理
        If gobjCommDB.pfc共通開始(Nothing) = False Then                 ' 共通開始処理
            ' A failed common start ends the process at once with End, so none of the later load
            ' steps run.
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End
        End If
        '----------------------------------
        ' DB接続
        '----------------------------------
        If mcnnMate.State = ConnectionState.Closed Then                 ' 未接続の場合
            ' When mcnnMate is closed, the common object opens its own connection and this form
            ' adopts that object; mblnDBOpen = True then makes FormClosed close it. When mcnnMate
            ' is already open, it is handed to the common object instead and mblnDBOpen stays
            ' False, so it is left open at close.
            If gobjCommDB.pfcDBOpen() = False Then                      ' DB接続 処理
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                End
            Else
                mcnnMate = gobjCommDB.mcnnMate
                mblnDBOpen = True
            End If
        Else                                                            ' 接続中の場合
            gobjCommDB.mcnnMate = mcnnMate
            mblnDBOpen = False
        End If
        ' 共通クラスのインスタンス作成
        gobjTenpo.mcnnMate = gobjCommDB.mcnnMate                        ' 店舗
        ' Every master-access object below gets the same connection object as the common object,
        ' so all their queries run on that one connection.
        gobjDbnri.mcnnMate = gobjCommDB.mcnnMate                        ' ＤＢ管理 
        gobjBunri.mcnnMate = gobjCommDB.mcnnMate                        ' 分離
        gobjBumon.mcnnMate = gobjCommDB.mcnnMate                        ' 部門
        gobjTanto.mcnnMate = gobjCommDB.mcnnMate                        ' 担当者
        gobjSiire.mcnnMate = gobjCommDB.mcnnMate                        ' 仕入先
        gobjMaker.mcnnMate = gobjCommDB.mcnnMate                        ' メーカー
        gobjSyohn.mcnnMate = gobjCommDB.mcnnMate                        '　商品             2015/09/02
        gobjKmf.mcnnMate = gobjCommDB.mcnnMate                          ' ＫＭＦ管理        2015/09/02
        gobjClass.mcnnMate = gobjCommDB.mcnnMate                        ' クラス
        gobjSname.mcnnMate = gobjCommDB.mcnnMate                        ' 名称
        gobjRegmf.mcnnMate = gobjCommDB.mcnnMate                        ' レジＭＦ
        gobjSystm.mcnnMate = gobjCommDB.mcnnMate                        ' システム


        ' 他クラスのインスタンス作成
        gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate                       ' 商品マスタ問合せ
        ' The summary form is the instance that every fetch function below reconfigures and shows;
        ' the range form gets the connection and, a few lines further down, the common object too.
        gFrm集計明細.gcnnMate = gobjCommDB.mcnnMate                     ' 集計明細
        gFrmプリント範囲.mcnnMate = gobjCommDB.mcnnMate                 ' ﾌﾟﾘﾝﾄ範囲

        ' 他クラスへＤＢ接続を引き渡し
        gobjTenpo.mobjcommDB = gobjCommDB
        gobjDbnri.mobjcommDB = gobjCommDB
        gobjBunri.mobjcommDB = gobjCommDB
        gobjBumon.mobjcommDB = gobjCommDB
        gobjTanto.mobjcommDB = gobjCommDB
        gobjSiire.mobjcommDB = gobjCommDB
        gobjMaker.mobjcommDB = gobjCommDB
        gobjRegmf.mobjcommDB = gobjCommDB
        gobjSystm.mobjcommDB = gobjCommDB
        gobjSyohn.mobjcommDB = gobjCommDB                           '        2015/09/02
        gobjKmf.mobjcommDB = gobjCommDB                             '        2015/09/02
        gobjClass.mobjcommDB = gobjCommDB

        gobjSname.mobjcommDB = gobjCommDB
        gFrmプリント範囲.gobjCommDB = gobjCommDB

        '　日付取得
        gobjCommDB.pfcGetSysdate()

        ' The system date and time taken from the database just before are kept as the start date
        ' and time of this run.
        gintSTART_Date = gobjCommDB.mintSYSDATE                         ' 開始日付yyyymmdd型
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time                    ' 開始時刻 
        ' 初期設定項目取得
        gintIni会社 = CInt(gobjCommDB.Xml初期設定.Xml会社)
        ' The settings arrive as text from the initial settings XML; CInt, CLng and CBool throw on
        ' text that is not a number or boolean, so a malformed settings value stops the load with
        ' an exception.
        gintIni店舗 = CInt(gobjCommDB.Xml初期設定.Xml店舗)
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = CInt(gobjCommDB.Xml初期設定.Xml端末)
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = CLng(gobjCommDB.Xml初期設定.Xml担当者)
        gintInt複数起動 = CInt(gobjCommDB.Xml初期設定.Xml複数起動)
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル
        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        gintIniCSV_READ_Last = CInt(gobjCommDB.Xml初期設定.XmlCSV_READ_Last)
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
        gintIniCSV_WRITE_Last = CInt(gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last)
        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH
        ' **** Add Strat 2011/04/15 *********************************************************
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH
        ' **** Add End   2011/04/15 *********************************************************
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG

        '【基本事項入力】
        gintIni端末Level = CInt(gobjCommDB.Xml初期設定.Xml端末Level)
        gintIni担当Level = CInt(gobjCommDB.Xml初期設定.Xml担当Level)

        gintIniメンテMode = CInt(gobjCommDB.Xml初期設定.XmlメンテMode)
        gblnIni実行chk = CBool(gobjCommDB.Xml初期設定.Xml実行チェック)
        gintIniSuperPassWord = CInt(gobjCommDB.Xml初期設定.XmlSuperPassWord)

        gintIniPrintNo = CInt(gobjCommDB.Xml初期設定.XmlPrintNo)
        gintIni検索 = CInt(gobjCommDB.Xml初期設定.Xml検索)
        ' gintIni処理店舗 = 99999 means any stores may be chosen; any other value fixes the run to
        ' that single store code (see gFrmプリント範囲_Disp_New_Go and sub集計明細_共通項目作成_1).
        gintIni処理店舗 = CInt(gobjCommDB.Xml初期設定.Xml処理店舗)
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
        ' The week start day read here is later given to gobj日付管理 in Fncデータ取得実行, together with the
        ' fiscal-year start and closing day read from the system master below.
        gintIni週開始曜日 = CInt(gobjCommDB.Xml初期設定.Xml週開始曜日)
        gintIni下代表示 = CInt(gobjCommDB.Xml初期設定.Xml下代表示)
        gintIniTotalPage = CInt(gobjCommDB.Xml初期設定.XmlTotalPage)


        ' The command-line text must be stored before subXml_画面定義_Read runs, because
        ' subXml_to_項目Data splits it into gudtCommandData at the end of the definition parse.
        mstrCommand = Command()
        '=========================================
        ' アイテム別売上スピード一覧表処理
        '=========================================
        Call subXml_画面定義_Read()                         ' コントロール設定処理
        ' subXml_画面定義_Read closes the form when the definition cannot be read or parsed; the rest
        ' of the load is skipped then, and the Shown handler checks the same condition.
        If IsDisposed Then Exit Sub                         ' 画面定義が読めずに閉じた時

        Call gobjSystm.subシステム_Clear_All()              ' システムマスタの読込み
        With gobjSystm

            ' The company number is put into slot 0 before the read, so the system master row for
            ' that company is the one fetched.
            .mudtSYSTM(0).mintKAISYA = gintIni会社
            Call .fncシステム_get()
        End With
        gint期首 = gobjSystm.mudtSYSTM(0).mintHAJIME
        gint締日 = gobjSystm.mudtSYSTM(0).mintSIME

        ' メインデーターテーブルの設定
        Call subMainDataTable_Set()
        ' Both table schemas are built once here; Fncデータ取得実行 only clears their rows before each
        ' run, so the columns are never added a second time.
        Call subHINBANDataTable_Set()                       ' 品番別テーブル 2010/10/13

    End Sub
    '************************************************************************************************
    '　機能　　　：フォームシェンイベント時
    '　備考　　　：
    '************************************************************************************************
    Private Sub FrmSK5999_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        If IsDisposed Then Exit Sub                         ' 画面定義が読めずに閉じた時
        Dim I As Integer
        Dim obj As Frmプリント範囲.mFrmプリント範囲
        ' The range form is the only screen the user works with. This handler wires its events,
        ' shares the definition arrays with it, sets up its header and function-key bar, and then
        ' shows it modally.
        obj = gFrmプリント範囲
        '【イベント設定】
        AddHandler obj.Frmプリント範囲_ShownGo, AddressOf gFrmプリント範囲_ShownGo           ' インスタンス生成後表示処理
        AddHandler obj.Frmプリント範囲_Disp_New_Go, AddressOf gFrmプリント範囲_Disp_New_Go   ' ﾃｷｽと処理

        AddHandler obj.Frmプリント範囲_Out, AddressOf gFrmプリント範囲_Out                   'Command処理のイベント追加

        AddHandler obj.Frmプリント範囲_TxtIn, AddressOf gFrmプリント範囲_TxtIn               ' TextBox In
        AddHandler obj.Frmプリント範囲_Lost, AddressOf gFrmプリント範囲_Lost                 ' TextBox, MultiLine Lost 
        AddHandler obj.Frmプリント範囲_Got, AddressOf gFrmプリント範囲_Got                   ' TextBox, MultiLine Got ' 2009/09/02 
        AddHandler obj.Frmプリント範囲_Txtchg, AddressOf gFrmプリント範囲_TxtChg             ' TextBox  Change
        AddHandler obj.Frmプリント範囲_Rbn1Chg, AddressOf gFrmプリント範囲_Rbn1Chg           ' RadioBOx1 Change
        AddHandler obj.Frmプリント範囲_Rbn2Chg, AddressOf gFrmプリント範囲_Rbn2Chg           ' RadioBOx2 Change
        AddHandler obj.Frmプリント範囲_Rbn3Chg, AddressOf gFrmプリント範囲_Rbn3Chg           ' RadioBOx3 Change
        AddHandler obj.Frmプリント範囲_Chk1Chg, AddressOf gFrmプリント範囲_Chk1Chg           ' CheckBox Change
        AddHandler obj.Frmプリント範囲_Chk2chg, AddressOf gFrmプリント範囲_Chk2Chg           ' CheckBox Change
        obj.mstr画面定義_File = mstr画面定義_File

        ' Array assignment copies the reference, so both forms use the same array objects and see
        ' each other's changes.
        obj.gudtCommandData = gudtCommandData          ' upd 2010/08/23
        obj.gudtチェックボックス項目Data = gudtチェックボックス項目Data

        obj.gudtラジオボックス項目Data = gudtラジオボックス項目Data

        obj.gudt項目Data = gudt項目Data

        ' The title used for the header, the window caption and the CSV and PDF names is the Memo1
        ' column of definition row 0, which is the Xmlタイトル row, with trailing blanks removed.
        gHeaderTitle = obj.gudt項目Data(0).mstrMemo1.TrimEnd()
        obj.Text = gstrPGMID & Replace(Replace(gHeaderTitle, "　", ""), " ", "")            '2009/08/31

        ' 画面上部
        With obj
            ' Header slots 0 to 8 hold the title, name, version and the store, terminal and staff
            ' labels with their numbers; the "####0" format prints 7 as "7" without padding.
            Call .CntHP.mcntHP_Init()
            .CntHP.mcntHP_NAME(0) = gHeaderTitle
            .CntHP.mcntHP_NAME(1) = gstrName
            .CntHP.mcntHP_NAME(2) = gstrVER
            .CntHP.mcntHP_NAME(3) = "店舗番号:"
            .CntHP.mcntHP_NAME(4) = Format(gintIni店舗, "####0")
            .CntHP.mcntHP_NAME(5) = "端末番号:"
            .CntHP.mcntHP_NAME(6) = Format(gintIni端末, "####0")
            .CntHP.mcntHP_NAME(7) = "担当者:"
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0")

            ' When the definition names no printer, slot 11 is left as mcntHP_Init leaves it.
            If Len(mXml画面定義.Xmlプリンター.Trim) > 0 Then        ' UPD 2010/05/24      xml定義書のプリンター優先
                .CntHP.mcntHP_NAME(11) = mXml画面定義.Xmlプリンター
            End If
            Call .CntHP.mcntHP_Disp()

            ' フッター部
            Call .CntFP.mcntFP_Init()

            ' For each key index n, mcntFPintF_FUNC(n) enables the key, and the L_NAME, B_NAME and
            ' two colour arrays give its label, button text and colours at the same index.
            .CntFP.mcntFPintF_FUNC(0) = True                            ' 1:有効
            .CntFP.mcntFPintF_FUNC(1) = True
            .CntFP.mcntFPstrL_NAME(1) = "F1"
            .CntFP.mcntFPstrB_NAME(1) = "終了"
            .CntFP.mcntFPcolBColor(1) = Color.LightCoral
            .CntFP.mcntFPcolFColor(1) = Color.Black

            .CntFP.mcntFPintF_FUNC(3) = False
            .CntFP.mcntFPstrL_NAME(3) = "F3"
            .CntFP.mcntFPstrB_NAME(3) = "中止"
            .CntFP.mcntFPcolBColor(3) = Color.LightPink
            .CntFP.mcntFPcolFColor(3) = Color.Red

            .CntFP.mcntFPintF_FUNC(5) = True
            .CntFP.mcntFPstrL_NAME(5) = "F5"
            .CntFP.mcntFPstrB_NAME(5) = "表示"
            .CntFP.mcntFPcolBColor(5) = gcolB表示                          ' 2011/02/17
            .CntFP.mcntFPcolFColor(5) = gcolF表示                          ' 2011/02/17

            .CntFP.mcntFPintF_FUNC(6) = True                              '2017/02/13
            .CntFP.mcntFPstrL_NAME(6) = "F6"                              '2017/02/13
            .CntFP.mcntFPstrB_NAME(6) = "即印字"                          '2017/02/13
            .CntFP.mcntFPcolBColor(6) = gcolB即印字                       '2017/02/13
            .CntFP.mcntFPcolFColor(6) = gcolF即印字                       '2017/02/13

            .CntFP.mcntFPintF_FUNC(7) = True
            .CntFP.mcntFPstrL_NAME(7) = "F7"
            .CntFP.mcntFPstrB_NAME(7) = "ＰＤＦ"
            .CntFP.mcntFPcolBColor(7) = gcolBＰＤＦ                        ' 2011/02/17
            .CntFP.mcntFPcolFColor(7) = gcolFＰＤＦ                        ' 2011/02/17

            .CntFP.mcntFPintF_FUNC(8) = True
            .CntFP.mcntFPstrL_NAME(8) = "F8"
            .CntFP.mcntFPstrB_NAME(8) = "ＣＳＶ"
            .CntFP.mcntFPcolBColor(8) = gcolBＣＳＶ                        ' 2011/02/17
            .CntFP.mcntFPcolFColor(8) = gcolFＣＳＶ                        ' 2011/02/17

            '2017/04/05 売上在庫日数 START
            .CntFP.mcntFPintF_FUNC(9) = True
            .CntFP.mcntFPstrL_NAME(9) = "F9"
            .CntFP.mcntFPstrB_NAME(9) = "再表示"
            .CntFP.mcntFPcolBColor(9) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(9) = gcolFＣＳＶ
            '2017/04/05 売上在庫日数 END

            .CntFP.mcntFPintF_FUNC(12) = True
            .CntFP.mcntFPstrL_NAME(12) = "F12"
            .CntFP.mcntFPstrB_NAME(12) = "実行"
            .CntFP.mcntFPcolBColor(12) = Color.White
            .CntFP.mcntFPcolFColor(12) = Color.Black

            ' Keys 13 and 17 are set up disabled in the bar, but Fkey(13) and Fkey(17) are
            ' switched on after the copy below.
            .CntFP.mcntFPintF_FUNC(13) = False
            .CntFP.mcntFPstrL_NAME(13) = "F1 "
            .CntFP.mcntFPstrB_NAME(13) = "担当者"
            .CntFP.mcntFPcolBColor(13) = Color.LightGray
            .CntFP.mcntFPcolFColor(13) = Color.Black

            .CntFP.mcntFPintF_FUNC(17) = False
            .CntFP.mcntFPstrL_NAME(17) = "F5 "
            .CntFP.mcntFPstrB_NAME(17) = "設定"
            .CntFP.mcntFPcolBColor(17) = Color.LightGray
            .CntFP.mcntFPcolFColor(17) = Color.Black

            ' The 24 bar flags are copied into Fkey first, so the range form's key handling starts
            ' from the same state as the bar before the overrides below.
            For I = 1 To 24
                .Fkey(I) = .CntFP.mcntFPintF_FUNC(I)            ' 1:有効　帳票のCntFP関数バーと共有させる
            Next I

            .CntFP.cntsubFP_Disp(1)

            ' The cancel flag starts False so that the first lost-focus event is handled normally;
            ' gFrmプリント範囲_Lost clears it again after each event.
            .mblnChk_Cancel = False
            ' The staff number is written again padded to five digits, for example 42 becomes
            ' "00042", replacing the unpadded value set earlier.
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")

            .CntHP.mcntHP_Disp()
        End With

        ' Fkey is then overridden key by key: 9 and 12 end disabled although the bar enabled them,
        ' and 3, 13 and 17 end enabled although the bar disabled them. subFkey_Function applies
        ' this final set.
        obj.Fkey(1) = True
        obj.Fkey(3) = True
        obj.Fkey(5) = True
        obj.Fkey(6) = True
        obj.Fkey(7) = True
        obj.Fkey(8) = True                                           '2017/04/05 売上在庫日数
        obj.Fkey(9) = False                                          '2010/06/24 Line mstrCommandに変更に伴い有効
        obj.Fkey(12) = False                                        '2009/09/29

        obj.Fkey(13) = True
        obj.Fkey(17) = True                                          '' upd 2010/08/23 印刷条件を展開する場合必要

        obj.subFkey_Function()

        ' The first button of radio groups 1 and 2 and the second button of group 3 are marked
        ' checked; Fncデータ取得実行 later reads the buttons into gintRbn1_Type, gintRbn2_Type and
        ' gintRbn3_Type.
        obj.gudtラジオボックス項目Data(1).mblnchkNm1_Chk = True
        obj.gudtラジオボックス項目Data(2).mblnchkNm1_Chk = True
        obj.gudtラジオボックス項目Data(3).mblnchkNm2_Chk = True

        ' gudtCommandData was filled during the load, so the processing type can be derived from
        ' it now.
        Call subCommand_処理()

        ' The lookup tables for stores, suppliers, staff, departments and names are loaded once,
        ' before the range form opens.
        Call subMF_Index_Get()  '' 各種インデックスファイルの読み込み' upd 2010/08/27

        ' With the last Got code preset to 102, the next Got event for code 102 counts as a repeat
        ' and is ignored, so that event does not open the department list; a Got for any other
        ' code first lifts this block.
        mintBakGot_e = 102                              '2009/01/23 

        ' ShowDialog blocks until the range form closes; all fetching and output happen meanwhile
        ' through its events.
        obj.ShowDialog()

        Me.Enabled = True                               ' Mono は無効のフォームを閉じないため
        ' Closing this form after the dialog returns ends the application, because it is the form
        ' passed to Application.Run.
        Me.Close()
        obj = Nothing

    End Sub
#End Region
#Region "コマンド処理"
    '************************************************************************************************
    '　機能　　　：コマンド処理
    '　備考　　　： 
    '************************************************************************************************
    Private Sub subCommand_処理()

        ' 処理タイプ設定 2010/06/10

        If gudtCommandData(1).mstrCommand = "" Then
            gint処理タイプ = 0
        Else
            ' Val reads the leading number of the first command-line value and ignores the rest,
            ' so "2" and "2x" both give type 2, while text with no leading digits gives 0, the
            ' same as an empty value.
            gint処理タイプ = CInt(Val(gudtCommandData(1).mstrCommand))
        End If


    End Sub
#End Region
#Region "データー取得実行"

#End Region

    ''' <summary>
    ''' Calls the designer's InitializeComponent so the form's controls exist before the Load
    ''' handler runs.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        'この呼び出しは、Windows フォーム デザイナで必要です。
        Call InitializeComponent()

    End Sub
#Region "機能未使用コーディング抑止"

#Region "ＳＫ週売上ワークテーブル＊＊＊必須  + MasterUpdate"
    '----------------------------------------------------------------------------------------
    ' 機能　:集計テーブルのインデックス再構築
    '----------------------------------------------------------------------------------------
    Private Function FncTable_Index_Rebuild() As Boolean
        ' Returns True only when all four index rebuilds succeed; each statement runs only after
        ' the previous one succeeded, so the first failure skips the rest and sets False.
        FncTable_Index_Rebuild = True

        Dim strSQL As String

        ' The four ALTER INDEX statements always run in this fixed order, each one through
        ' FncSQL_write_Exec.
        strSQL = " ALTER INDEX ZAITZ_IDX_4 REBUILD "
        If FncSQL_write_Exec(strSQL) Then
            strSQL = " ALTER INDEX SITZM_IDX_4 REBUILD "
            If FncSQL_write_Exec(strSQL) Then
                strSQL = " ALTER INDEX IDOTZ_IDX_4 REBUILD "
                If FncSQL_write_Exec(strSQL) Then
                    strSQL = " ALTER INDEX URTZM_IDX_4 REBUILD "
                    If FncSQL_write_Exec(strSQL) Then
                    Else
                        FncTable_Index_Rebuild = False
                    End If
                Else
                    FncTable_Index_Rebuild = False
                End If
            Else
                FncTable_Index_Rebuild = False
            End If
        Else
            FncTable_Index_Rebuild = False
        End If

    End Function
    '********************************************************************************
    '　機能：SQL書込み処理
    '　引数：
    '　戻値：
    '********************************************************************************
    Private Function FncSQL_write_Exec(ByVal strSQL As String) As Boolean

        ' Runs one non-query statement on the shared command object; any exception is caught, the
        ' statement text is logged under the program id, and False is returned instead of
        ' rethrowing.
        Try
            With mcmdMate                                       ' ｺﾏﾝﾄﾞ("DATA UPDATE")
                .CommandType = CommandType.Text
                .CommandText = strSQL
                .Connection = mcnnMate
            End With
            mcmdMate.Transaction = mtrnOracle                   ' トランザクション開始以後に処理をすること
            mcmdMate.ExecuteNonQuery()

            Return True

        Catch ex As Exception

            Call gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, Nothing)

            Return False

        End Try

    End Function
#End Region

#Region "入力チェック"

#End Region


#End Region

#Region "テストCSV_Read処理"
    Private Sub subXml_画面定義_Read()
        ' The full path is the start folder plus the relative definition path, so the file has to
        ' sit under the INI folder of the application directory.
        mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File

        ' When the file is missing, built-in definitions are used instead; either way
        ' subXml_to_項目Data fills the arrays from mXml画面定義.
        If System.IO.File.Exists(mstrXml画面定義_File) Then
            ' xmlファイル読込ができるとき
            Dim sr As New System.IO.StreamReader(mstrXml画面定義_File, Shift_JIS)
            ' The reader is closed on both the success path and the failure path before anything
            ' else happens.
            Try
                ' 逆シリアル化してインスタンスを得る
                mXml画面定義 = CType(serializer.Deserialize(sr), XmlData)
                ' ファイルを閉じる
                sr.Close()
                ' Parsing runs inside the Try, so a bad value in any row, such as text where CInt
                ' or CLng is applied, is handled like a failed deserialization: message 90 is
                ' shown and the form closes.
                subXml_to_項目Data()
            Catch ex As Exception
                With gobjCommDB
                    ' Message 90 is shown only when it can be read from the message master;
                    ' otherwise the form closes without a message.
                    If .FncGET_MSG(90, 90) Then
                        MsgBox(.mstrMsg_1)      ' メッセージマスタよりメッセージ取得できた場合
                    End If
                End With
                ' ファイルを閉じる

                sr.Close()
                Me.Enabled = True                   ' Mono は無効のフォームを閉じないため
                ' Load checks IsDisposed right after this call and stops; the Shown handler checks
                ' it as well.
                Me.Close()

                Exit Sub
            End Try

        Else

            ' xmlファイル読込ができないとき
            Call subXML_NoFile()

            subXml_to_項目Data()

        End If

    End Sub
    Private Sub subXML_NoFile()
        ' XmlNoFile
        With mXml画面定義
            ' This row documents the item column layout; it is not parsed, since parsing starts at
            ' the Xmlタイトル row.
            .Xml名称 = "Dummy,Name                     ,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents         ,ToTxtFlag,InitFrom,     InitTo       ,NnsMaxByte,CopyFlag,Memo1                                                    ,Meno2             ,"
            ' Title row: its Memo1 text becomes gHeaderTitle, and its Home value 0999 is what ends
            ' up in gudt項目Data(0).mintHome.
            .Xmlタイトル = "Dummy,                     ,0000,000,0000,0000,0000,0000,0999,00000,0000,                     ,000000000,0000000000000,0000000000000,0000000000,00000000,アイテム別ベスト品番                                     ,                  ,"
            ' Store row: flag 0010 selects the ticked-list path in sub集計明細_共通項目作成_1 and the list
            ' checks in FncTENPO_選択_Check. InitFrom and InitTo give 0 to 99999 with a five-byte
            ' maximum.
            .Xml店舗 = "Dummy,店舗コード*:             ,0010,001,0220,0100,0001,0001,0003,00001,0000,店舗                 ,000000001,0000000000000,0000000099999,0000000005,00000001,店舗を設定してください。　０－９９９９９                 ,                  ,"
            .Xml年月 = "Dummy,基準年月*:               ,0000,002,0000,0000,0000,0001,0900,00000,0002,年月                 ,000000000,0000000000000,0000000999999,0000000008,00000000,年月を設定してください。                                 ,                  ,"
            ' Reference date row; Fncデータ取得実行 takes the report date from the txt日付From box.
            .Xml日付 = "Dummy,基準年月日*:             ,0001,003,0220,0495,0009,0001,0900,00000,0002,日付                 ,000000000,0000000000000,0000099999999,0000000007,00000000,基準年月日を設定してください。                           ,                  ,"
            .Xml大分類 = "Dummy,大分類*:               ,0000,004,0270,0234,0000,0001,0007,00000,0000,大分類               ,000000001,0000000000000,0000000009999,0000000004,00000001,大分類を設定してください。　０－９９９９                 ,                  ,"
            .Xml分類 = "Dummy,分類*:                   ,0000,005,0270,0286,0000,0001,0006,00000,0000,分類                 ,000000000,0000000000000,0000000009999,0000000004,00000001,分類を設定してください。　０－９９９９                   ,                  ,"
            ' The department row also uses flag 0010, so departments are taken from the ticked
            ' selection list rather than typed as a range.
            .Xml部門 = "Dummy,アイテム*:               ,0010,006,0220,0155,0003,0001,0005,00001,0000,部門                 ,000000001,0000000000000,0000000009999,0000000004,00000001,部門を設定してください。　０－９９９９                   ,                  ,"
            .Xml仕入先 = "Dummy,仕入先*:               ,0000,007,0270,0386,0000,0001,0008,00001,0000,仕入先               ,000000001,0000000000000,0000000999999,0000000006,00000001,仕入先を設定してください。　０－９９９９９９             ,                  ,"
            .Xmlメーカー = "Dummy,ブランド*:           ,0000,008,0270,0386,0000,0001,0009,00001,0000,メーカー             ,000000001,0000000000000,0000999999999,0000000009,00000001,メーカーを設定してください。　０－９９９９９９９９９     ,                  ,"
            .Xml商品 = "Dummy,商品*:                   ,0000,009,0270,0498,0000,0001,0101,00001,0000,商品　　             ,000000001,0000000000000,0999999999999,0000000013,00000001,商品を設定してください。　０－９９９９９９９９９         ,                  ,"
            .Xml得意先 = "Dummy,得意先*:               ,0000,010,0270,0554,0000,0001,0022,00001,0000,得意先　             ,000000001,0000000000000,0999999999999,0000000013,00000001,得意先を設定してください。　０－９９９９９９９９９       ,                  ,"
            .Xml担当者 = "Dummy,担当者*:         　    ,0000,011,0270,0234,0000,0001,0014,00001,0000,担当者　　           ,000000001,0000000000000,0000000099999,0000000005,00000001,担当者を設定してください。　０－９９９９９９９９９       ,                  ,"
            .Xmlクラス = "Dummy,クラス*:             　,0000,012,0270,0498,0000,0001,0023,00001,0000,クラス　　           ,000000001,0000000000000,0000000009999,0000000004,00000001,クラスを設定してください。　０－９９９９                 ,                  ,"
            .Xml委託 = "Dummy,委託:     　             ,0000,013,0270,0554,0000,0001,0999,00001,0000,委託　　　           ,000000001,0000000000000,0000000000009,0000000001,00000001,委託を設定してください。　０－９  　　               　　,                  ,"
            ' Rank row, up to three digits. The value typed in txtレポートFrom becomes gintLANK, and
            ' Fnc順位_input_Check rejects 0.
            .Xmlレポート = "Dummy,順位:                ,0001,014,0220,0395,0007,0001,0999,00001,0000,レポート　           ,000000000,0000000000000,0000000000999,0000000003,00000001,順位を設定してください。　                      　　     ,                  ,"
            .Xmlレジ = "Dummy,レジ番号:                ,0000,015,0270,0430,0000,0001,0999,00001,0000,レジ番号　           ,000000001,0000000000000,0000000009999,0000000004,00000001,レジ番号を設定してください。　０－９９９９  　　      　 ,                  ,"
            ' The part-number row is the only one with a blank InitFrom and a letter InitTo, which
            ' is why sub各項目定義変換処理 keeps slot 16 as text instead of applying CLng.
            .Xml品番 = "Dummy,品番*:    　　 　　      ,0000,016,0270,0436,0000,0001,0030,00001,0000,品番番号　           ,000000001,           ,zzzzzzzzzzzzzzz,0000000015,00000001,品番を設定してください。　　　　　　　　　　　　   　　  ,                  ,"
            .Xmlカラー = "Dummy,カラー*:             　,0000,017,0270,0286,0000,0001,0999,00001,0000,カラー　　           ,000000000,0000000000000,0000000000999,0000000003,00000001,カラーを設定してください。　　　　　　　　　　　　       ,                  ,"
            .Xmlサイズ = "Dummy,サイズ*: 　 　         ,0000,018,0270,0486,0000,0001,1306,00001,0000,サイズ               ,000000001,0000000000000,0000000000099,0000000003,00000001,サイズ番号を設定してください。　　　　　　　　　　　　   ,                  ,"
            ' The season row uses flag 0001 with a one-digit range, so sub集計明細_共通項目作成_1 reads its
            ' From and To boxes directly instead of a ticked list.
            .Xml季節 = "Dummy,シーズン*: 　    　      ,0001,019,0220,0210,0005,0001,1303,00001,0000,シーズン             ,000000001,0000000000000,0000000000009,0000000001,00000001,シーズン番号を設定してください。　　　　　　　　　　　　 ,                  ,"
            ' First-stock date row: flag 0001 turns on the date-range filter that sub集計明細_共通項目作成_1
            ' builds for this field.
            .Xml年月日 = "Dummy,最初仕入日*:           ,0001,020,0220,0535,0011,0001,0900,00000,0002,年月日               ,000000001,0000000000000,0000099999999,0000000008,00000000,最初仕入日を設定してください。                           ,                  ,"
            .Xml年月日２ = "Dummy,投入期間２*:         ,0000,021,0270,0332,0005,0001,0900,00000,0002,年月日               ,000000001,0000000000000,0000099999999,0000000008,00000000,投入期間２を設定してください。                           ,                  ,"
            .Xml年月日３ = "Dummy,投入期間３*:         ,0000,022,0270,0384,0006,0001,0900,00000,0002,年月日               ,000000001,0000000000000,0000099999999,0000000008,00000000,投入期間３を設定してください。                           ,                  ,"
            .Xml年月日４ = "Dummy,投入期間４*:         ,0000,023,0270,0436,0007,0001,0900,00000,0002,年月日               ,000000001,0000000000000,0000099999999,0000000008,00000000,投入期間４を設定してください。                           ,                  ,"
            ' Checkbox rows: column 0 is a label, 1 the group flag, 2 the group name, 3 to 6
            ' location and size, then six groups of flag, X, Y and caption. Both groups here have
            ' flag 0.
            .Xmlチェック1 = "使用禁止,0,NotUse  ,000,000,000,000,0,000,000,NotUse           ,0,000,000,NotUse       ,0,000,000,NotUse    ,0,000,000,NotUse      ,0,000,000,NotUse    ,0,000,000,NotUse  ,,,"
            .Xmlチェック2 = "使用禁止,0,NotUse  ,000,000,000,000,0,000,000,NotUse           ,0,000,000,NotUse       ,0,000,000,NotUse    ,0,000,000,NotUse      ,0,000,000,NotUse    ,0,000,000,NoyUse  ,,,"
            ' Radio group 1 chooses best or worst order (gintRbn1_Type), group 2 a daily, weekly
            ' or monthly period (gintRbn2_Type), and group 3 ordering by sales amount or by count
            ' (gintRbn3_Type).
            .Xmlラジオ1 = "　Use     ,1,表示順１,220,265,590,055,1,130,020,ベスト           ,1,280,020,ワースト     ,0,000,000,NotUse    ,0,000,000,NotUse      ,0,000,000,NotUse    ,0,000,000,NotUse  ,,,"
            .Xmlラジオ2 = "　Use     ,1,売上期間,220,430,590,055,1,130,020,日次             ,1,280,020,週           ,1,430,020,月次      ,0,000,000,NotUse      ,0,000,000,NotUse    ,0,000,000,NotUse  ,,,"
            .Xmlラジオ3 = "　Use     ,1,表示順２,220,330,590,055,1,130,020,売上額           ,1,280,020,売上数       ,0,000,000,NotUse    ,0,000,000,NotUse      ,0,000,000,NotUse    ,0,000,000,NotUse  ,,,"
            ' Report header row A lists the column titles; fncCSV_Write_Title writes its first
            ' sixteen names to the CSV title line.
            .Xml帳票ヘッダーA = "Dummy,総順,ｱｲﾃﾑ順,アイテム,メーカー,品番,名前,上代,下代率,仕入個数,仕入金額,仕入返品,売上個数,売上金額,売上粗利,ロス率,粗利率,在庫数,在庫日数,回転数量,回転金額,消化率,-3W数量,-3W金額,-2W数量,-2W金額,-1W数量,-1W金額,当週数量,当週金額,,,,,,,"
            .Xml帳票ヘッダーB = "Dummy,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          "
            .Xml帳票ヘッダーC = "Dummy,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          "
            .Xml帳票ヘッダーD = "Dummy,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          "
            ' An empty printer name makes FrmSK5999_Shown leave the header's printer slot
            ' untouched.
            .Xmlプリンター = ""
        End With
    End Sub
    Private Sub subXml_to_項目Data()

        ' Splits every definition row on commas with limit -1, which means no limit, so empty
        ' fields are kept and column positions stay fixed. The pieces go to the parser for the
        ' row's kind, together with the slot of the global array to fill.
        Dim strData() As String

        ' ※　１つめの戻り値はタイトル行を取得する為.で始まっています、//は1つ目に./が入ります

        gudt項目Data(0).mintHome = 14                                          '　ホーム位置はヘッダータイトルより


        ' 帳票ヘッダー情報
        strData = Split(mXml画面定義.Xmlタイトル, ",", -1)
        ' Item rows fill gudt項目Data slots 0 to 23 in the order title, store, month, date, major
        ' class, class, department, supplier, maker, product, customer, staff, class code,
        ' consignment, report/rank, register, part number, colour, size, season and four date
        ' fields. Other code refers to these slots by number: 1 store, 6 department, 19 season, 20
        ' first-stock date.
        Call sub各項目定義変換処理(strData, 0)          ' 帳票ヘッダー情報
        ' 帳票ヘッダー情報
        strData = Split(mXml画面定義.Xml店舗, ",", -1)
        Call sub各項目定義変換処理(strData, 1)          ' 帳票ヘッダー情報

        ' 帳票ヘッダー情報
        strData = Split(mXml画面定義.Xml年月, ",", -1)
        Call sub各項目定義変換処理(strData, 2)          ' 帳票ヘッダー情報
        ' 帳票ヘッダー情報
        strData = Split(mXml画面定義.Xml日付, ",", -1)
        Call sub各項目定義変換処理(strData, 3)          ' 帳票ヘッダー情報
        ' 帳票ヘッダー情報
        strData = Split(mXml画面定義.Xml大分類, ",", -1)
        Call sub各項目定義変換処理(strData, 4)          ' 帳票ヘッダー情報
        ' 帳票ヘッダー情報
        strData = Split(mXml画面定義.Xml分類, ",", -1)
        Call sub各項目定義変換処理(strData, 5)          ' 帳票ヘッダー情報
        ' 帳票ヘッダー情報
        strData = Split(mXml画面定義.Xml部門, ",", -1)
        Call sub各項目定義変換処理(strData, 6)          ' 帳票ヘッダー情報
        ' 帳票ヘッダー情報
        strData = Split(mXml画面定義.Xml仕入先, ",", -1)
        Call sub各項目定義変換処理(strData, 7)          ' 帳票ヘッダー情報
        ' 帳票ヘッダー情報
        strData = Split(mXml画面定義.Xmlメーカー, ",", -1)
        Call sub各項目定義変換処理(strData, 8)          ' 帳票ヘッダー情報
        ' 帳票ヘッダー情報
        strData = Split(mXml画面定義.Xml商品, ",", -1)
        Call sub各項目定義変換処理(strData, 9)          ' 帳票ヘッダー情報
        ' 帳票ヘッダー情報
        strData = Split(mXml画面定義.Xml得意先, ",", -1)
        Call sub各項目定義変換処理(strData, 10)          ' 帳票ヘッダー情報
        ' 帳票ヘッダー情報
        strData = Split(mXml画面定義.Xml担当者, ",", -1)
        Call sub各項目定義変換処理(strData, 11)          ' 帳票ヘッダー情報
        ' 帳票ヘッダー情報
        strData = Split(mXml画面定義.Xmlクラス, ",", -1)
        Call sub各項目定義変換処理(strData, 12)          ' 帳票ヘッダー情報
        ' 帳票ヘッダー情報
        strData = Split(mXml画面定義.Xml委託, ",", -1)
        Call sub各項目定義変換処理(strData, 13)          ' 帳票ヘッダー情報
        ' 帳票ヘッダー情報
        strData = Split(mXml画面定義.Xmlレポート, ",", -1)
        Call sub各項目定義変換処理(strData, 14)          ' 帳票ヘッダー情報
        ' 帳票ヘッダー情報
        strData = Split(mXml画面定義.Xmlレジ, ",", -1)
        Call sub各項目定義変換処理(strData, 15)          ' 帳票ヘッダー情報
        ' 帳票ヘッダー情報
        strData = Split(mXml画面定義.Xml品番, ",", -1)
        Call sub各項目定義変換処理(strData, 16)          ' 帳票ヘッダー情報
        ' 帳票ヘッダー情報
        strData = Split(mXml画面定義.Xmlカラー, ",", -1)
        Call sub各項目定義変換処理(strData, 17)          ' 帳票ヘッダー情報
        ' 帳票ヘッダー情報
        strData = Split(mXml画面定義.Xmlサイズ, ",", -1)
        Call sub各項目定義変換処理(strData, 18)          ' 帳票ヘッダー情報
        ' 帳票ヘッダー情報
        strData = Split(mXml画面定義.Xml季節, ",", -1)
        Call sub各項目定義変換処理(strData, 19)          ' 帳票ヘッダー情報
        ' 帳票ヘッダー情報
        strData = Split(mXml画面定義.Xml年月日, ",", -1)
        Call sub各項目定義変換処理(strData, 20)          ' 帳票ヘッダー情報
        ' 帳票ヘッダー情報
        strData = Split(mXml画面定義.Xml年月日２, ",", -1)
        Call sub各項目定義変換処理(strData, 21)          ' 帳票ヘッダー情報
        ' 帳票ヘッダー情報
        strData = Split(mXml画面定義.Xml年月日３, ",", -1)
        Call sub各項目定義変換処理(strData, 22)          ' 帳票ヘッダー情報
        ' 帳票ヘッダー情報
        strData = Split(mXml画面定義.Xml年月日４, ",", -1)
        Call sub各項目定義変換処理(strData, 23)          ' 帳票ヘッダー情報

        ' チェックボックス情報
        strData = Split(mXml画面定義.Xmlチェック1, ",", -1)
        ' Checkbox groups fill slots 1 and 2, radio groups slots 1 to 3, and report headers slots
        ' 1 to 4; slot 0 of these arrays is not filled here.
        Call subチェックボックス定義変換処理(strData, 1)          ' チェックボックス情報
        strData = Split(mXml画面定義.Xmlチェック2, ",", -1)
        Call subチェックボックス定義変換処理(strData, 2)          ' チェックボックス情報

        ' ラジオボックス情報
        strData = Split(mXml画面定義.Xmlラジオ1, ",", -1)
        Call subラジオボックス定義変換処理(strData, 1)          ' ラジオボックス情報
        strData = Split(mXml画面定義.Xmlラジオ2, ",", -1)
        Call subラジオボックス定義変換処理(strData, 2)          ' ラジオボックス情報
        strData = Split(mXml画面定義.Xmlラジオ3, ",", -1)
        Call subラジオボックス定義変換処理(strData, 3)          ' ラジオボックス情報

        ' 帳票ヘッダー情報
        strData = Split(mXml画面定義.Xml帳票ヘッダーA, ",", -1)
        Call sub帳票ヘッダー項目定義変換処理(strData, 1)          ' 帳票ヘッダー情報
        ' 帳票ヘッダー情報
        strData = Split(mXml画面定義.Xml帳票ヘッダーB, ",", -1)
        Call sub帳票ヘッダー項目定義変換処理(strData, 2)          ' 帳票ヘッダー情報
        ' 帳票ヘッダー情報
        strData = Split(mXml画面定義.Xml帳票ヘッダーC, ",", -1)
        Call sub帳票ヘッダー項目定義変換処理(strData, 3)          ' 帳票ヘッダー情報
        ' 帳票ヘッダー情報
        strData = Split(mXml画面定義.Xml帳票ヘッダーD, ",", -1)
        Call sub帳票ヘッダー項目定義変換処理(strData, 4)          ' 帳票ヘッダー情報

        gstrPrinterNm = mXml画面定義.Xmlプリンター                          ' プリンター情報

        ' The command line is split last; an empty command line gives one empty value, so
        ' gudtCommandData(1) becomes an empty string and subCommand_処理 then sets type 0.
        strData = Split(mstrCommand, ",", -1)
        Call subＣｏｍｍａｎｄ項目定義変換処理(strData)          ' Command情報


    End Sub

    ''' <summary>
    ''' Each row needs at least 31 fields because indexes 1 to 30 are read. CInt and CBool convert
    ''' the numeric text, so "0" gives False and "1" gives True, and captions are trimmed of the
    ''' padding used to align the file.
    ''' </summary>
    Private Sub subチェックボックス定義変換処理(ByVal strData() As String, ByVal i As Integer)
        gudtチェックボックス項目Data(i).mintFlag = CInt(strData(1))
        gudtチェックボックス項目Data(i).mstrGbxNm = strData(2)
        gudtチェックボックス項目Data(i).mintLocationX = CInt(strData(3))
        gudtチェックボックス項目Data(i).mintLocationY = CInt(strData(4))
        gudtチェックボックス項目Data(i).mintSizeWidth = CInt(strData(5))
        gudtチェックボックス項目Data(i).mintSizeHeight = CInt(strData(6))
        gudtチェックボックス項目Data(i).mblnchkNm1Flag = CBool(strData(7))
        gudtチェックボックス項目Data(i).mintchkNm1_X = CInt(strData(8))
        gudtチェックボックス項目Data(i).mintchkNm1_Y = CInt(strData(9))
        gudtチェックボックス項目Data(i).mstrchkNm1 = strData(10).Trim

        gudtチェックボックス項目Data(i).mblnchkNm2Flag = CBool(strData(11))
        gudtチェックボックス項目Data(i).mintchkNm2_X = CInt(strData(12))
        gudtチェックボックス項目Data(i).mintchkNm2_Y = CInt(strData(13))
        gudtチェックボックス項目Data(i).mstrchkNm2 = strData(14).Trim

        gudtチェックボックス項目Data(i).mblnchkNm3Flag = CBool(strData(15))
        gudtチェックボックス項目Data(i).mintchkNm3_X = CInt(strData(16))
        gudtチェックボックス項目Data(i).mintchkNm3_Y = CInt(strData(17))
        gudtチェックボックス項目Data(i).mstrchkNm3 = strData(18).Trim

        gudtチェックボックス項目Data(i).mblnchkNm4Flag = CBool(strData(19))
        gudtチェックボックス項目Data(i).mintchkNm4_X = CInt(strData(20))
        gudtチェックボックス項目Data(i).mintchkNm4_Y = CInt(strData(21))
        gudtチェックボックス項目Data(i).mstrchkNm4 = strData(22).Trim

        gudtチェックボックス項目Data(i).mblnchkNm5Flag = CBool(strData(23))
        gudtチェックボックス項目Data(i).mintchkNm5_X = CInt(strData(24))
        gudtチェックボックス項目Data(i).mintchkNm5_Y = CInt(strData(25))
        gudtチェックボックス項目Data(i).mstrchkNm5 = strData(26).Trim

        gudtチェックボックス項目Data(i).mblnchkNm6Flag = CBool(strData(27))
        gudtチェックボックス項目Data(i).mintchkNm6_X = CInt(strData(28))
        gudtチェックボックス項目Data(i).mintchkNm6_Y = CInt(strData(29))
        gudtチェックボックス項目Data(i).mstrchkNm6 = strData(30).Trim

    End Sub
    ''' <summary>
    ''' Uses the same column layout and conversions as the checkbox parser, writing into the radio
    ''' array instead.
    ''' </summary>
    Private Sub subラジオボックス定義変換処理(ByVal strData() As String, ByVal i As Integer)
        gudtラジオボックス項目Data(i).mintFlag = CInt(strData(1))
        gudtラジオボックス項目Data(i).mstrGbxNm = strData(2)
        gudtラジオボックス項目Data(i).mintLocationX = CInt(strData(3))
        gudtラジオボックス項目Data(i).mintLocationY = CInt(strData(4))
        gudtラジオボックス項目Data(i).mintSizeWidth = CInt(strData(5))
        gudtラジオボックス項目Data(i).mintSizeHeight = CInt(strData(6))
        gudtラジオボックス項目Data(i).mblnchkNm1Flag = CBool(strData(7))
        gudtラジオボックス項目Data(i).mintchkNm1_X = CInt(strData(8))
        gudtラジオボックス項目Data(i).mintchkNm1_Y = CInt(strData(9))
        gudtラジオボックス項目Data(i).mstrchkNm1 = strData(10).Trim

        gudtラジオボックス項目Data(i).mblnchkNm2Flag = CBool(strData(11))
        gudtラジオボックス項目Data(i).mintchkNm2_X = CInt(strData(12))
        gudtラジオボックス項目Data(i).mintchkNm2_Y = CInt(strData(13))
        gudtラジオボックス項目Data(i).mstrchkNm2 = strData(14).Trim

        gudtラジオボックス項目Data(i).mblnchkNm3Flag = CBool(strData(15))
        gudtラジオボックス項目Data(i).mintchkNm3_X = CInt(strData(16))
        gudtラジオボックス項目Data(i).mintchkNm3_Y = CInt(strData(17))
        gudtラジオボックス項目Data(i).mstrchkNm3 = strData(18).Trim

        gudtラジオボックス項目Data(i).mblnchkNm4Flag = CBool(strData(19))
        gudtラジオボックス項目Data(i).mintchkNm4_X = CInt(strData(20))
        gudtラジオボックス項目Data(i).mintchkNm4_Y = CInt(strData(21))
        gudtラジオボックス項目Data(i).mstrchkNm4 = strData(22).Trim

        gudtラジオボックス項目Data(i).mblnchkNm5Flag = CBool(strData(23))
        gudtラジオボックス項目Data(i).mintchkNm5_X = CInt(strData(24))
        gudtラジオボックス項目Data(i).mintchkNm5_Y = CInt(strData(25))
        gudtラジオボックス項目Data(i).mstrchkNm5 = strData(26).Trim

        gudtラジオボックス項目Data(i).mblnchkNm6Flag = CBool(strData(27))
        gudtラジオボックス項目Data(i).mintchkNm6_X = CInt(strData(28))
        gudtラジオボックス項目Data(i).mintchkNm6_Y = CInt(strData(29))
        gudtラジオボックス項目Data(i).mstrchkNm6 = strData(30).Trim

    End Sub


    ''' <summary>
    ''' Indexes 1 to 18 follow the layout of the Xml名称 row. The name, note text and memos keep their
    ''' padding, and only InitTo of the part-number row is trimmed.
    ''' </summary>
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal i As Integer)
        gudt項目Data(i).mstrName = strData(1)
        gudt項目Data(i).mintFlag = CInt(strData(2))
        gudt項目Data(i).mintKey = CInt(strData(3))
        gudt項目Data(i).mintPosX = CInt(strData(4))
        gudt項目Data(i).mintPosY = CInt(strData(5))
        gudt項目Data(i).mintIndex = CInt(strData(6))
        gudt項目Data(i).mintTabStop = CInt(strData(7))
        gudt項目Data(i).mintHome = CInt(strData(8))
        gudt項目Data(i).mintOrder = CInt(strData(9))
        gudt項目Data(i).mintNoteFlag = CInt(strData(10))
        ' Trimだと、後ろのスペース詰まりすぎ？
        gudt項目Data(i).mstrNoteContents = strData(11)

        ' ToTxtFlag is kept only for flag 1 rows and forced to 0 for any other flag, so
        ' sub集計明細_共通項目作成_1 filters a department or season from such a row on the single From code.
        If gudt項目Data(i).mintFlag = 1 Then
            gudt項目Data(i).mintToTxtFlag = CInt(strData(12))
        Else
            gudt項目Data(i).mintToTxtFlag = 0
        End If
        ' Slot 16 (part number) keeps From and To as strings; every other slot converts them with
        ' CLng, which throws on blank or letter text.
        If i = 16 Then
            gudt項目Data(i).mstrInitFrom = strData(13)
            gudt項目Data(i).mstrInitTo = strData(14).Trim
        Else
            gudt項目Data(i).mlngInitFrom = CLng(strData(13))
            gudt項目Data(i).mlngInitTo = CLng(strData(14))
        End If

        gudt項目Data(i).mintNnsMaxByte = CInt(strData(15))
        gudt項目Data(i).mintCopyFlag = CInt(strData(16))
        gudt項目Data(i).mstrMemo1 = strData(17)
        gudt項目Data(i).mstrMemo2 = strData(18)
    End Sub

    ''' <summary>
    ''' Copies up to the first five comma-separated command-line values into gudtCommandData slots 1
    ''' to 5; extra values are ignored, and unused slots keep whatever they held before.
    ''' </summary>
    Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)
        Dim j As Integer

        For j = 0 To strData.GetUpperBound(0)
            Select Case j
                Case 0
                    gudtCommandData(1).mstrCommand = strData(0)
                Case 1
                    gudtCommandData(2).mstrCommand = strData(1)
                Case 2
                    gudtCommandData(3).mstrCommand = strData(2)
                Case 3
                    gudtCommandData(4).mstrCommand = strData(3)
                Case 4
                    gudtCommandData(5).mstrCommand = strData(4)
            End Select
        Next j

    End Sub
    ''' <summary>
    ''' Copies header names 1 to 30 as they are, padding included, so each header row needs at least
    ''' 31 fields.
    ''' </summary>
    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal i As Integer)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm1 = strData(1)            ' 帳票ヘッダー項目
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm2 = strData(2)            ' 帳票ヘッダー項目
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm3 = strData(3)            ' 帳票ヘッダー項目
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm4 = strData(4)            ' 帳票ヘッダー項目
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm5 = strData(5)            ' 帳票ヘッダー項目
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm6 = strData(6)            ' 帳票ヘッダー項目
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm7 = strData(7)            ' 帳票ヘッダー項目
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm8 = strData(8)            ' 帳票ヘッダー項目
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm9 = strData(9)            ' 帳票ヘッダー項目
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm10 = strData(10)          ' 帳票ヘッダー項目
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm11 = strData(11)          ' 帳票ヘッダー項目
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm12 = strData(12)          ' 帳票ヘッダー項目
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm13 = strData(13)          ' 帳票ヘッダー項目
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm14 = strData(14)          ' 帳票ヘッダー項目
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm15 = strData(15)          ' 帳票ヘッダー項目
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm16 = strData(16)          ' 帳票ヘッダー項目
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm17 = strData(17)          ' 帳票ヘッダー項目
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm18 = strData(18)          ' 帳票ヘッダー項目
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm19 = strData(19)          ' 帳票ヘッダー項目
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm20 = strData(20)          ' 帳票ヘッダー項目
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm21 = strData(21)          ' 帳票ヘッダー項目
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm22 = strData(22)          ' 帳票ヘッダー項目
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm23 = strData(23)          ' 帳票ヘッダー項目
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm24 = strData(24)          ' 帳票ヘッダー項目
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm25 = strData(25)          ' 帳票ヘッダー項目
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm26 = strData(26)          ' 帳票ヘッダー項目
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm27 = strData(27)          ' 帳票ヘッダー項目
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm28 = strData(28)          ' 帳票ヘッダー項目
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm29 = strData(29)          ' 帳票ヘッダー項目
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm30 = strData(30)          ' 帳票ヘッダー項目


    End Sub

#End Region

#Region "マスターファイルインデックス取得"

    '************************************************************************************************
    '　機能　　　：マスターファイルインデックスの読込み
    '　備考　　　：マスタの各ファイルから、必要な項目をコードごとに抜き
    '            　テーブルに格納する '2012/06/12
    ' 注意)スキンマスタ、カシ込みマスタは読み込まない。
    '************************************************************************************************
    Private Sub subMF_Index_Get()

        ' Each loader adds its key and name columns to a global table and asks the matching master
        ' object to fill it. A DataTable throws when the same column name is added twice, so each
        ' loader may run only once per table.
        Call subMF_Index_Get_Tenpo()        '----------店舗マスタインデックス取得

        Call subMF_Index_Get_Siire()        '----------仕入先マスタインデックス取得'2012/09/03

        Call subMF_Index_Get_Tanto()        '----------担当者マスタインデックス取得 2017/02/06

        Call subMF_Index_Get_Bumon()        '----------部門マスタインデックス取得'2010/02/19  '2011/03/16 

        Call subMF_Index_Get_SName()        '----------名称マスタインデックス取得 '2012/06/16

    End Sub
    '************************************************************************************************
    '　機能　　　：店舗マスタインデックスの読込み
    '　引数　　　：無し
    '　戻値　　　：無し
    '　備考　　　：全て
    '************************************************************************************************
    Private Sub subMF_Index_Get_Tenpo()

        '--------------------------------------------------------------------
        ' テーブルキーの設定
        '--------------------------------------------------------------------
        Dim key(0) As DataColumn
        ' CD is made the primary key so rows can be found by code with Rows.Find; NM holds the
        ' name.
        key(0) = gdtbTenpo.Columns.Add("CD", GetType(Integer))
        gdtbTenpo.PrimaryKey = key

        gdtbTenpo.Columns.Add("NM", GetType(String))

        With gobjTenpo                          ' インスタンス生成
            .mintKAISYA = gintIni会社          ' デフォルト設定
            Call .fncSQL_DataTable_Index_Get(gdtbTenpo)
        End With

    End Sub
    '************************************************************************************************
    '　機能　　　：仕入先マスタインデックスの読込み　'2012/09/03
    '　引数　　　：無し
    '　戻値　　　：無し
    '　備考　　　：全て
    '************************************************************************************************
    Private Sub subMF_Index_Get_Siire()

        '--------------------------------------------------------------------
        ' テーブルキーの設定
        '--------------------------------------------------------------------
        Dim key(0) As DataColumn
        key(0) = gdtbSiire.Columns.Add("CD", GetType(Integer))
        gdtbSiire.PrimaryKey = key

        gdtbSiire.Columns.Add("NM", GetType(String))

        With gobjSiire                          ' インスタンス生成
            .mintKAISYA = gintIni会社          ' デフォルト設定
            Call .fncSQL_DataTable_Index_Get(gdtbSiire)
        End With

    End Sub
    '************************************************************************************************
    '　機能　　　：担当者マスタインデックスの読込み 2017/02/06
    '　引数　　　：無し
    '　戻値　　　：無し
    '　備考　　　：全て
    '************************************************************************************************
    Private Sub subMF_Index_Get_Tanto()

        '--------------------------------------------------------------------
        ' テーブルキーの設定
        '--------------------------------------------------------------------
        Dim key(0) As DataColumn
        ' Staff codes use a Long key, unlike the Integer keys of the store, supplier and
        ' department tables.
        key(0) = gdtbTanto.Columns.Add("CD", GetType(Long))
        gdtbTanto.PrimaryKey = key

        gdtbTanto.Columns.Add("NM", GetType(String))

        With gobjTanto                          ' インスタンス生成
            .mintKAISYA = gintIni会社          ' デフォルト設定
            Call .fncSQL_DataTable_Index_Get(gdtbTanto)
        End With

    End Sub
    '************************************************************************************************
    '　機能　　　：部門マスタのインデックス取得
    '　引数　　　：無し
    '　戻値　　　：無し
    '　備考　　　：部門は、全て 2010/02/19
    '************************************************************************************************
    Private Sub subMF_Index_Get_Bumon()

        '--------------------------------------------------------------------
        ' テーブルキーの設定
        '--------------------------------------------------------------------
        Dim key(0) As DataColumn
        key(0) = gdtbBumon.Columns.Add("CD", GetType(Integer))
        gdtbBumon.PrimaryKey = key

        gdtbBumon.Columns.Add("NM", GetType(String))

        With gobjBumon                          ' インスタンス生成  ' upd　2010/02/19  2011/03/16 
            .mintKAISYA = gintIni会社
            Call .fncSQL_DataTable_Index_Get(gdtbBumon)
        End With

    End Sub

    '************************************************************************************************
    '　機能　　　：名称マスタのインデックス取得 2012/06/26
    '　引数　　　：無し
    '　戻値　　　：無し
    '　備考　　　：全て 
    '************************************************************************************************
    Private Sub subMF_Index_Get_SName()

        '--------------------------------------------------------------------
        ' テーブルキーの設定
        '--------------------------------------------------------------------
        Dim key(1) As DataColumn
        ' The name table has a two-part key, main code then sub code, so a lookup must pass both
        ' values in that order.
        key(0) = gdtbsname.Columns.Add("MAIN", GetType(Integer))
        key(1) = gdtbsname.Columns.Add("SUB", GetType(Long))
        gdtbsname.PrimaryKey = key

        gdtbsname.Columns.Add("NM", GetType(String))

        With gobjSname                          ' インスタンス生成
            .mintKAISYA = gintIni会社          ' デフォルト設定
            Call .fncSQL_DataTable_Index_Get(gdtbsname)
        End With

    End Sub
#End Region
#Region "データーセット　周代処理"

#End Region

#Region "集計明細選択Call--- メイン、仕入、期間売上"
    '***********************************************************************************
    ' 機能: 集計明細データテーブル＆サブ集計データテーブル、データー取得（棚卸データー)
    ' 引数: 
    ' 戻値: 
    '***********************************************************************************
    Private Function FncTANAKAN_Data_Set() As Boolean
        ' Runs the product-level query through the shared summary form and then builds gdtbHINBAN
        ' from its output. Returns False when the dialog is cancelled or when the clsTANAKAN_SUB
        ' step reports failure.
        FncTANAKAN_Data_Set = True

        Dim strSQL_Where As String

        Dim obj As Frm集計明細.mFrm集計明細
        obj = gFrm集計明細
        Dim objSyohn集計 As clsTANAKAN_SUB.mclsTANAKAN_SUB

        With obj
            ' The same gFrm集計明細 instance is reconfigured by every fetch function, so each one
            ' starts by resetting its parameters.
            Call .subPara_new()                     ' （修正No.7840) --- 2020/04/20 [追加]
            .gintDataTableNo = 1                    ' 配列数=２　１：メイン　２：サブ
            .gintBaraType = 0                       ' 
            .gblnFrmDisp = True                     ' 
            .gintTanaDate = 0                       ' 0:指定なし ２６:棚卸日有り

            .gParaヒント(0).strHinto = " /*+ INDEX(syohn syohn_idx_4) */ "

            .gPara基本(3).intGroup = 0                  ' GroupBy 0:単品  1:小計単位
            .gPara基本(10).intGroup = 1                 '2010/10/19

            .gPara取得(68).blnGetFlag = True            ' 行数取得

            .gPara明細(1).blnGetFlag = True             ' 会社取得（店舗×品番集計条件）
            .gPara明細(2).blnGetFlag = True             ' 店舗取得（店舗×品番集計条件）

            .gPara明細(4).blnGetFlag = True             ' マーカー　       ' 12/08/24 障害対応
            .gPara明細(15).blnGetFlag = True            '商品                '2013/02/05 
            .gPara明細(18).blnGetFlag = True            'ソート項目          '2009/10/20
            .gPara明細(19).blnGetFlag = True            'ソート項目          '2011/03/16 
            .gPara明細(20).blnGetFlag = True            'ソート項目          '2017/02/13
            ' Copies the store, department, season and first-stock date filters from the range
            ' form into the summary form's WHERE parameters before the form is shown.
            Call sub集計明細_共通項目作成_1()
            ' The summary form is shown modally; afterwards its WHERE text, output table and
            ' cancel flag are read back.
            .ShowDialog()

            ' Admin内Msgboxを消去する

            strSQL_Where = .mstrSQL_Where

            ' The row count is taken even when the dialog was cancelled; Fncデータ取得実行 compares it
            ' with 10000 to decide on the index rebuild.
            mintSyohn_Co = .gudtOutTable_1.Rows.Count

            If .gblnCancel = False Then

                objSyohn集計 = New clsTANAKAN_SUB.mclsTANAKAN_SUB
                With objSyohn集計
                    .mintKAISYA = gintIni会社
                    .mintTENPO = gintIni店舗
                    .mintTNMTNO = gintIni端末
                    ' The WHERE text built by the summary form is passed on with the company,
                    ' store and terminal numbers, and this step's result becomes the function's
                    ' result.
                    FncTANAKAN_Data_Set = .fncTANAKAN_集計明細_SET(strSQL_Where, True)
                End With
                objSyohn集計 = Nothing

                If FncTANAKAN_Data_Set Then
                    ' The output rows are merged into gdtbHINBAN by maker and part number only
                    ' when that step succeeded.
                    Call subdtbData_To_dtbHINBAN_Syori(gFrm集計明細.gudtOutTable_1)          ' メイン、部門仕入先データー抽出                        
                End If
            Else
                FncTANAKAN_Data_Set = False
            End If
        End With
    End Function
    '*************************************************************************************
    ' 機能:部門在庫データー取得
    ' 引数: 
    ' 戻値: 
    '************************************************************************************
    Private Function Fnc部門在庫_Get() As Boolean
        ' Fetches department stock through the summary form and merges it into gdtbMain as type 1,
        ' stock count and amount. An empty result is not an error: True is still returned and
        ' gdtbMain stays unchanged. Only a cancelled dialog returns False.
        Fnc部門在庫_Get = True
        Dim obj As Frm集計明細.mFrm集計明細
        obj = gFrm集計明細
        With obj
            Call .subPara_new()                     ' （修正No.7840) --- 2020/04/20 [追加] 
            .gintDataTableNo = 1                    ' 配列数=２　１：メイン　２：サブ
            .gintBaraType = 0                       '　通常バラ、端数ばら 0:全て 1:通常 2:端数
            .gblnFrmDisp = True                     '　表示しない  gblnFrmDisp と　混同　2010/08/18 
            .gintTanaDate = 0                       ' 0:指定なし ２６:棚卸日有り	
            .gblnTanaJanFlag = True

            '2017/04/31 集計ヒントが見にくいため クラスメンバー で表記に修正 START
            .gParaヒント(6).strHinto = " /*+ INDEX(sitzm sitzm_idx_4) */ "
            .gParaヒント(8).strHinto = " /*+ INDEX(idotz idotz_idx_4) */ "
            .gParaヒント(10).strHinto = " /*+ INDEX(zaitz zaitz_idx_4) */ "
            .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_4) */ "
            '2017/04/31 集計ヒントが見にくいため クラスメンバー で表記に修正 END

            .gPara基本(6).intGroup = 0              ' GroupBy 0:単品 1:店舗 2:全店
            ' The purchase/sales and weekly fetches use these same three group-by settings, so
            ' their output rows merge into gdtbMain under the same key.
            .gPara基本(8).intGroup = 1              ' GroupBy
            .gPara基本(26).intGroup = 2             ' GroupBy

            .gPara取得(1).blnGetFlag = True         ' 金額取得（在庫金額計算） ない時    '2011/03/17
            ' intTotal41 gives the sign each quantity contributes to the total: +1 adds and -1
            ' subtracts, so item 11 is deducted while the others are added.
            .gPara取得(1).intTotal41 = 1            ' 集計項目  1：加算　-1:減算
            .gPara取得(7).blnGetFlag = True         ' 個数取得（在庫個数計算）
            .gPara取得(7).intTotal41 = 1            ' 集計項目  1：加算　-1:減算
            .gPara取得(8).blnGetFlag = True         ' 個数取得（売上個数）
            .gPara取得(8).intTotal41 = 1            ' 集計項目  1：加算　-1:減算
            .gPara取得(9).blnGetFlag = True         ' 個数取得（売上個数）    '2011/03/07
            .gPara取得(9).intTotal41 = 1            ' 集計項目  1：加算　-1:減算'2011/03/07
            .gPara取得(10).blnGetFlag = True        ' 個数取得（委託売値個数）
            .gPara取得(10).intTotal41 = 1           ' 集計項目  1：加算　-1:減算   
            .gPara取得(11).blnGetFlag = True        ' 個数取得（委託預り仕上入力個数）
            .gPara取得(11).intTotal41 = -1          ' 集計項目  1：加算　-1:減算   
            .gPara取得(12).blnGetFlag = True        ' 個数取得（委託預り解消個数）　 
            .gPara取得(12).intTotal41 = 1           ' 集計項目  1：加算　-1:減算   

            .gPara取得(41).blnGetFlag = True        ' 金額取得（在庫金額計算）      '2011/03/17
            ' 明細
            .gPara明細(1).blnGetFlag = True         '　会社
            .gPara明細(3).blnGetFlag = True         '　部門

            ' Where文　基準日付　（指定なし）
            .gPara基本(1).blnWhereFlag = False      '　 棚卸しデーターものは、Where文なし
            ' 条件外の値を入れているけど、使用されないようです　'2009/08/24
            .gPara基本(1).lngFrom = gintE_Date
            .gPara基本(1).lngTo = gintE_Date

            .ShowDialog()

            ' Admin内Msgboxを消去する

            If .gblnCancel = False Then
                ' **** Add Start 2010/06/25 *********************************************************
                If .gudtOutTable_1.Rows.Count <> 0 Then
                    ' **** Add End   2010/06/25 *********************************************************
                    Call subdtbData_To_dtbMain_Syori(1)     ' 1:部門在庫
                End If
            Else
                Fnc部門在庫_Get = False
            End If
        End With
    End Function
    '*************************************************************************************
    ' 機能:部門仕入売上データー取得
    ' 引数: 
    ' 戻値: 
    '************************************************************************************
    Private Function Fnc部門仕入売上_Get() As Boolean
        ' Fetches purchase and sales figures for gintS_Date to gintE_Date, the period chosen by
        ' radio group 2, and merges them into gdtbMain as type 2. Only a cancelled dialog returns
        ' False.
        Fnc部門仕入売上_Get = True
        Dim obj As Frm集計明細.mFrm集計明細
        obj = gFrm集計明細
        With obj
            Call .subPara_new()                     ' （修正No.7840) --- 2020/04/20 [追加] 
            .gintDataTableNo = 1                    ' 配列数=２　１：メイン　２：サブ
            .gintBaraType = 0                       '　通常バラ、端数ばら 0:全て 1:通常 2:端数
            .gblnFrmDisp = True                     '　表示しない  gblnFrmDisp と　混同　2010/08/18 
            .gintTanaDate = 0                       ' 0:指定なし ２６:棚卸日有り
            .gblnTanaJanFlag = True

            '2017/04/31 集計ヒントが見にくいため クラスメンバー で表記に修正 START
            .gParaヒント(6).strHinto = " /*+ INDEX(sitzm sitzm_idx_4) */ "
            .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_4) */ "
            '2017/04/31 集計ヒントが見にくいため クラスメンバー で表記に修正 END

            .gPara基本(6).intGroup = 0              ' GroupBy 0:単品 1:店舗 2:全店
            .gPara基本(8).intGroup = 1              ' GroupBy
            .gPara基本(26).intGroup = 2             ' GroupBy

            .gPara取得(14).blnGetFlag = True        ' 個数取得（仕入売上個数）        
            .gPara取得(15).blnGetFlag = True        ' 金額取得（仕入売上金額）        
            .gPara取得(25).blnGetFlag = True        ' 金額取得（売上売上金額）        '2011/03/16 
            .gPara取得(51).blnGetFlag = True        ' 金額取得（売上売上金額）        '2009/01/31 
            .gPara取得(53).blnGetFlag = True        '　売上粗利金額　　　　　　　　　　'2009/08/20 

            .gPara明細(1).blnGetFlag = True         '　会社
            .gPara明細(2).blnGetFlag = True         '　店
            .gPara明細(3).blnGetFlag = True         '　部門

            .gPara明細(4).blnGetFlag = True         '  マーカー    ' 12/08/24 障害対応

            ' ' 11/06/07 障害対応
            .gPara明細(11).blnGetFlag = True         '  分類  2013/12/27

            ' Where文　基準日付
            .gPara基本(1).blnWhereFlag = True       'Where文　日付指定あり
            .gPara基本(1).lngFrom = gintS_Date      　　'2009/08/24
            .gPara基本(1).lngTo = gintE_Date            '2009/08/24


            .ShowDialog()

            ' Admin内Msgboxを消去する

            If .gblnCancel = False Then
                ' **** Add Start 2010/06/25 *********************************************************
                If .gudtOutTable_1.Rows.Count <> 0 Then
                    ' **** Add End   2010/06/25 *********************************************************
                    Call subdtbData_To_dtbMain_Syori(2)     ' 2:部門仕入売上
                End If
            Else
                Fnc部門仕入売上_Get = False
            End If
        End With

    End Function
    '*************************************************************************************
    ' 機能:週売上データー取得
    ' 引数: 前週数
    ' 戻値: 
    '************************************************************************************
    Private Function Fnc週売上_Get(ByVal intWeek As Integer) As Boolean
        ' Fetches sales for the week that lies intWeek weeks before the report date and merges
        ' them as type intWeek + 4, so the current week fills the 0W columns and three weeks back
        ' fills the 3W columns.
        Fnc週売上_Get = True

        ' 基準日から指定週数前の日付を求める
        Dim dtmWorkDate As Date
        Dim intWorkDate As Integer
        ' gintMainDate is a yyyymmdd integer; the mask "0000/00/00" inserts the slashes so that
        ' CDate can parse it, and AddDays(intWeek * -7) moves back whole weeks, for example 14
        ' days for intWeek 2.
        dtmWorkDate = CDate(Format(gintMainDate, "0000/00/00"))

        intWorkDate = CInt(Format(dtmWorkDate.AddDays(intWeek * -7), "yyyyMMdd"))

        ' The shifted day is used as both start and end of gobj日付管理's range; the week boundaries
        ' mintStart週日付 and mintEnd週日付 read below come from it after these two calls. gintS_Date
        ' and gintE_Date, already set by Fncデータ取得実行, are not changed here.
        gobj日付管理.mintStartDate = intWorkDate             ' 
        gobj日付管理.mintEndDate = intWorkDate          ' 
        gobj日付管理.Fnc日付範囲取得()                              ' 日付範囲取得
        gobj日付管理.Fnc年月範囲取得()                              ' 年月範囲取得

        '***************************************************************************
        ' 集計明細検索データー取得
        '***************************************************************************
        Dim obj As Frm集計明細.mFrm集計明細
        obj = gFrm集計明細
        With obj
            Call .subPara_new()                     ' （修正No.7840) --- 2020/04/20 [追加] 
            .gintDataTableNo = 1                    ' 配列数=２　１：メイン　２：サブ
            .gintBaraType = 0                       '　通常バラ、端数ばら 0:全て 1:通常 2:端数
            .gblnFrmDisp = True                     '　表示しない  gblnFrmDisp と　混同　2010/08/18 
            .gintTanaDate = 0                       ' 0:指定なし ２６:棚卸日有り
            .gblnTanaJanFlag = True

            '2017/04/31 集計ヒントが見にくいため クラスメンバー で表記に修正 START
            .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_4) */ "
            '2017/04/31 集計ヒントが見にくいため クラスメンバー で表記に修正 END

            .gPara基本(6).intGroup = 0              ' GroupBy 0:単品 1:店舗 2:全店
            .gPara基本(8).intGroup = 1              ' GroupBy
            .gPara基本(26).intGroup = 2             ' GroupBy

            .gPara取得(51).blnGetFlag = True        ' 個数取得（売上個数）　2016/01/25

            .gPara明細(1).blnGetFlag = True         '　会社
            .gPara明細(4).blnGetFlag = True         '  マーカー    ' 12/08/24 障害対応

            ' Where文　基準日付
            .gPara基本(1).blnWhereFlag = True       'Where文　日付指定あり
            .gPara基本(1).lngFrom = gobj日付管理.mintStart週日付
            .gPara基本(1).lngTo = gobj日付管理.mintEnd週日付

            .ShowDialog()

            ' Admin内Msgboxを消去する

            If .gblnCancel = False Then
                ' **** Add Start 2010/06/25 *********************************************************
                If .gudtOutTable_1.Rows.Count <> 0 Then
                    ' **** Add End   2010/06/25 *********************************************************
                    Call subdtbData_To_dtbMain_Syori(intWeek + 4)       ' 当週⇒4　1W前⇒5　2W前⇒6　3W前⇒7
                End If
            Else
                Fnc週売上_Get = False
            End If
        End With
    End Function
#End Region
#Region "一覧表作成"

#End Region

#Region "'** gdtbMain 個数ソート"
    Private Function FncdtbMAIN_Syori() As Boolean
        ' Sorts gdtbMain by department and the chosen sales measure, numbers the rows within each
        ' department in U_LANK, and deletes rows ranked beyond gintLANK. The function always
        ' returns True.
        FncdtbMAIN_Syori = True

        Dim intBumon, intBumonK As Integer
        Dim strSort As String = ""

        Dim intRank As Integer
        Dim I As Integer
        Dim intDataCo As Integer
        Dim dRow As DataRow


        ' The count is taken before sorting; the sorted copy holds the same rows, so this index
        ' range fits both loops below.
        intDataCo = gdtbMain.Rows.Count - 1             ' レコード数取得
        intBumon = 0

        ' Radio group 1 type 1 sorts descending, highest first, and type 2 ascending. Radio group
        ' 3 picks whether the sales amount U_URKEI or the count U_KOSU is the main measure, the
        ' other one breaking ties.
        If gintRbn1_Type = 1 And gintRbn3_Type = 1 Then
            strSort = " BUMON , U_URKEI DESC , U_KOSU DESC "
        ElseIf gintRbn1_Type = 1 And gintRbn3_Type = 2 Then
            strSort = " BUMON , U_KOSU  DESC , U_URKEI DESC  "
        ElseIf gintRbn1_Type = 2 And gintRbn3_Type = 1 Then
            strSort = " BUMON , U_URKEI , U_KOSU "
        ElseIf gintRbn1_Type = 2 And gintRbn3_Type = 2 Then
            strSort = " BUMON , U_KOSU ,U_URKEI "
        End If

        ' Maker and part number end the sort order, so equal figures come out in the same order on
        ' every run.
        strSort = strSort & " ,MAKER , HINBAN "

        ' Setting Sort only changes the view, so the sorted rows are imported into an empty clone
        ' with the same columns and primary key, and gdtbMain is replaced by that clone. A
        ' reference to the old table taken earlier would not see the new rows.
        Dim dv As DataView = gdtbMain.DefaultView
        Dim dt As DataTable = gdtbMain.Clone()
        Dim dvr As DataRowView

        dv.Sort = strSort
        For Each dvr In dv
            dt.ImportRow(dvr.Row)
        Next
        gdtbMain.Clear()
        gdtbMain = dt


        ' Ranks restart at 1 whenever the department changes, so departments 10, 10, 10, 20 get
        ' ranks 1, 2, 3, 1.
        intRank = 1

        For I = 0 To intDataCo

            dRow = gdtbMain.Rows(I)
            intBumon = CInt(dRow.Item("BUMON"))

            If intBumon = intBumonK Then
                intRank = intRank + 1
            Else
                intBumonK = intBumon
                intRank = 1
            End If

            dRow("U_LANK") = intRank

        Next I

        ' Rankが希望のランク以外を削除する
        For I = intDataCo To 0 Step -1
            ' Deleting from the last row backwards keeps the indexes of rows not yet visited
            ' unchanged. With gintLANK 3, a department with five rows loses its rows ranked 4 and
            ' 5.
            dRow = gdtbMain.Rows(I)
            intRank = CInt(dRow.Item("U_LANK"))
            If intRank > gintLANK Then
                gdtbMain.Rows.Remove(dRow)
            End If
        Next I


    End Function


#End Region
#Region "テスト表示処理"

    Public Sub gFrmプリント範囲_TxtIn(ByVal e As Integer)
    End Sub

    Public Sub gFrmプリント範囲_ShownGo()
        Dim obj As Frmプリント範囲.mFrmプリント範囲
        ' Runs once the range form has appeared: shows the title in its header and puts focus on
        ' the store From box.
        obj = gFrmプリント範囲

        obj.CntHP.mcntHP_NAME(0) = gHeaderTitle
        obj.CntHP.mcntHP_Disp()
        obj.txt店舗From.Focus()

        obj = Nothing
    End Sub

    Public Sub gFrmプリント範囲_Disp_New_Go()
        Dim obj As Frmプリント範囲.mFrmプリント範囲
        ' When any stores may be chosen and the store row has flag 1, the cursor goes to the store
        ' box; with any other flag it goes to the first-stock date box and the store selection
        ' list opens at once. A fixed single store skips store entry and starts at the date box.
        obj = gFrmプリント範囲

        If gintIni処理店舗 = 99999 Then                         ' 99999以外は　1店舗の実行を意味します。
            If obj.gudt項目Data(1).mintFlag = 1 Then            ' 店舗コード
                obj.txt店舗From.Focus()
            Else
                obj.txt年月日From.Focus()
                obj.Sub店舗自由選択()
            End If
        Else
            obj.txt日付From.Focus()
        End If

        obj = Nothing
    End Sub
    Public Sub gFrmプリント範囲_TxtChg(ByVal e As Integer)
    End Sub
    Public Sub gFrmプリント範囲_Lost(ByVal e As Integer)
        Dim obj As Frmプリント範囲.mFrmプリント範囲
        ' FormClosed sets gFrmプリント範囲 to Nothing, and the handler then returns at once.
        If gFrmプリント範囲 Is Nothing Then
            Exit Sub
        End If

        obj = gFrmプリント範囲
        If obj.mblnChk_Cancel Then
            '　キャンセルの時は、チェック処理をしない  
        Else
            '------------------------------------------------------------------------------
            ' 名称表示 
            '------------------------------------------------------------------------------

        End If

        ' The cancel flag only suppresses the checks for a single lost-focus event and is cleared
        ' here every time.
        obj.mblnChk_Cancel = False

        obj = Nothing
    End Sub

    Public Sub gFrmプリント範囲_Rbn1Chg(ByVal e As Integer)
        Select Case e
            Case 1

            Case 2

            Case 3

            Case 4

            Case 5

        End Select
    End Sub
    Public Sub gFrmプリント範囲_Rbn2Chg(ByVal e As Integer)
        Select Case e
            Case 1

            Case 2

            Case 3

            Case 4

            Case 5

        End Select
    End Sub
    Public Sub gFrmプリント範囲_Rbn3Chg(ByVal e As Integer)
        Select Case e
            Case 1

            Case 2

            Case 3

            Case 4

            Case 5

        End Select
    End Sub
    Public Sub gFrmプリント範囲_Chk1Chg(ByVal e As Integer)
        Select Case e
            Case 1

            Case 2

            Case 3

            Case 4

            Case 5

        End Select
    End Sub
    Public Sub gFrmプリント範囲_Chk2Chg(ByVal e As Integer)
        Select Case e
            Case 1

            Case 2

            Case 3

            Case 4

            Case 5

        End Select
    End Sub
    '******************************************************************************************
    '　機能　　　：テキストボックスのGot
    '******************************************************************************************
    Public Sub gFrmプリント範囲_Got(ByVal e As Integer)
        ' ２重Got対策
        If mintBakGot_e <> e Then
            ' A Got event that repeats the last handled code is ignored, so repeated focus events
            ' for one control do not open a list twice.
            mintBakGot_e = e
            Dim obj As Frmプリント範囲.mFrmプリント範囲
            obj = gFrmプリント範囲
            Select Case e

                ' Codes 102, 104 and 105 open the department, maker and season free-selection
                ' lists. Each list opens only on its first such event, since its flag is set right
                ' after the call.
                Case 102
                    ' upd 2009/09/02　２重処理回避
                    If mblnBumonFree_Get = True Then
                    Else
                        obj.Sub部門自由選択()
                        mblnBumonFree_Get = True
                    End If

                Case 104            ' UPD 2009/06/17
                    ' upd 2009/09/02　２重処理回避
                    If mblnMakerFree_Get = True Then
                    Else
                        obj.Subメーカー自由選択()
                        mblnMakerFree_Get = True
                    End If

                Case 105             ' UPD 2008/09/10 2009/06/17
                    ' upd 2009/09/02　２重処理回避
                    If mblnKisetuFree_Get = True Then
                    Else
                        obj.Sub季節自由選択()
                        mblnKisetuFree_Get = True
                    End If

            End Select
            obj = Nothing
        End If


    End Sub

#End Region

#Region "実行処理"
    '************************************************************************************************
    ' 機能:帳票出力処理を行います
    ' 引数:なし
    ' 戻値:なし
    '************************************************************************************************
    Private Sub sub表示実行()
    End Sub

    Private Sub subＣＳＶ書出処理()
        ' Asks the common DB object for an output file, writes the title line, the column titles
        ' and one line per gdtbMain row, and shows the outcome in the function-key bar. The folder
        ' chosen is kept in gstrIniCSV_WRITE_PATHLast, which FormClosed saves to the settings.
        With gobjCommDB
            If .FncGET_MSG(26, 26) Then
                ' 現在データーをＣＳＶ書出でよろしいですか？
                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
        End With
        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)           ' メッセージ更新
        ' The dialog title and the default file name both start with the title without spaces; the
        ' file name adds an underscore, the program id and .csv.
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"
        ' CSV書出し開始値　1以外は終了
        If gintIniCSV_WRITE_Last = 1 Then
            ' With CSV_WRITE_Last set to 1 in the settings, the dialog starts in the last folder
            ' used; otherwise it starts in the configured write folder.
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast               ' ＣＳＶファイルパス
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH                   ' ＣＳＶファイルパス
        End If

        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"                  ' ＣＳＶファイル名
        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"                ' 〃フィルター
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"                                ' 〃フィルターチェック用

        ' pfcCSV_Write_Main leaves its result in mintCSV_Write_Status. Status 0 goes on to
        ' writing; 1, 2 and any other value each lead to their own message below.
        gobjCommDB.pfcCSV_Write_Main()                                              ' CSVファイル出力名取得

        Dim intCSV_Write_Status As Integer
        intCSV_Write_Status = gobjCommDB.mintCSV_Write_Status

        If intCSV_Write_Status = 0 Then
            ' 出力準備完了
            If fncCSV_Write_Head() Then             ' ＣＳＶタイトル書込み呼出
                ' OK
                If fncCSV_Write_Item() Then ' ＣＳＶデータ書込み呼出
                    ' CSVファイル書込み終了

                    With gobjCommDB
                        If .FncGET_MSG(27, 27) Then
                            ' ＣＳＶ書込みが終了しました。
                            gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                        End If
                    End With
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)           ' メッセージ更新

                    '前回出力パス保存
                    gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path
                End If

            End If
        ElseIf intCSV_Write_Status = 1 Then
            '出力対象ファイル名　未設定
            With gobjCommDB
                If .FncGET_MSG(21, 21) Then
                    ' CSV書込みファイルが読込み用と同一です。
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)           ' メッセージ更新
        ElseIf intCSV_Write_Status = 2 Then
            '出力レコード数  =　0件だった場合
            With gobjCommDB
                If .FncGET_MSG(22, 22) Then
                    ' CSV出力データレコードは０件です。
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)           ' メッセージ更新
        Else                                                ' intCSV_Write_Status = 9 キャンセル
            '　　処理キャンセル
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    ' CSV書き込み処理を中止しました。
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With

            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)           ' メッセージ更新
        End If

    End Sub

    Private Function fncCSV_Write_Head() As Boolean

        Dim strHead As String

        ' The first CSV line holds the title without spaces followed by the program id in
        ' parentheses.
        strHead = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(" & gstrPGMID & ")" & vbCrLf

        ' If this line cannot be written, message 20 is shown and False is returned, which stops
        ' the CSV run before any title or data line.
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strHead) Then
            '     ＣＳＶヘッダー書込み ０：ＯＫ　それ以外　ＮＧ 改行する
            If fncCSV_Write_Title() Then
                ' タイトル項目書込み
                Return True
            Else
                Return False
            End If
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then     ' 20:CSV書き込み処理を中止しました。
                    MsgBox(.mstrMsg_1)          ' メッセージマスタよりメッセージ取得できた場合 
                End If
            End With
            Return False
        End If
    End Function
    Private Function fncCSV_Write_Title() As Boolean
        Dim strItem As String
        Dim intPrint As Integer

        strItem = ""

        ' Only header slot 1, report header row A, supplies the CSV titles.
        intPrint = 1

        '------------------------------------------------------
        ' 単品、部門単位でヘッダー変更
        '------------------------------------------------------

        '-タイトル項目作成---------------------------------------------------------------
        If gintRbn3_Type = 1 Then             ' 表示順２
            ' For any order type other than 1 the first three titles are rotated to 2, 3, 1,
            ' matching the rotation fncCSV_Write_Item applies to values 0 to 2; with the built-in
            ' row A that puts ｱｲﾃﾑ順 and アイテム before 総順.
            strItem = strItem & gudt帳票ヘッダー項目Data(intPrint).mstrHeaderNm1 & ","
            strItem = strItem & gudt帳票ヘッダー項目Data(intPrint).mstrHeaderNm2 & ","
            strItem = strItem & gudt帳票ヘッダー項目Data(intPrint).mstrHeaderNm3 & ","
        Else
            strItem = strItem & gudt帳票ヘッダー項目Data(intPrint).mstrHeaderNm2 & ","
            strItem = strItem & gudt帳票ヘッダー項目Data(intPrint).mstrHeaderNm3 & ","
            strItem = strItem & gudt帳票ヘッダー項目Data(intPrint).mstrHeaderNm1 & ","
        End If

        ' Titles 4 to 16 follow in file order, giving 16 columns in all, each followed by a comma.
        strItem = strItem & gudt帳票ヘッダー項目Data(intPrint).mstrHeaderNm4 & ","
        strItem = strItem & gudt帳票ヘッダー項目Data(intPrint).mstrHeaderNm5 & ","
        strItem = strItem & gudt帳票ヘッダー項目Data(intPrint).mstrHeaderNm6 & ","
        strItem = strItem & gudt帳票ヘッダー項目Data(intPrint).mstrHeaderNm7 & ","
        strItem = strItem & gudt帳票ヘッダー項目Data(intPrint).mstrHeaderNm8 & ","
        strItem = strItem & gudt帳票ヘッダー項目Data(intPrint).mstrHeaderNm9 & ","
        strItem = strItem & gudt帳票ヘッダー項目Data(intPrint).mstrHeaderNm10 & ","
        strItem = strItem & gudt帳票ヘッダー項目Data(intPrint).mstrHeaderNm11 & ","
        strItem = strItem & gudt帳票ヘッダー項目Data(intPrint).mstrHeaderNm12 & ","
        strItem = strItem & gudt帳票ヘッダー項目Data(intPrint).mstrHeaderNm13 & ","
        strItem = strItem & gudt帳票ヘッダー項目Data(intPrint).mstrHeaderNm14 & ","
        strItem = strItem & gudt帳票ヘッダー項目Data(intPrint).mstrHeaderNm15 & ","
        strItem = strItem & gudt帳票ヘッダー項目Data(intPrint).mstrHeaderNm16 & ","

        '-タイトル項目作成---------------------------------------------------------------

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strItem) Then
            ' CSV書込み項目内容取得  第3引数：True ⇒　書込みタイトル行
            Return True
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then     ' 20:CSV書き込み処理を中止しました。 
                    MsgBox(.mstrMsg_1)          ' メッセージマスタよりメッセージ取得できた場合 
                End If
            End With
            Return False
        End If
    End Function

    Private Function fncCSV_Write_Item() As Boolean
        ' One line per ranked row: the first 16 report values, the first three in the title order.
        Dim dRow As DataRow
        Dim strV() As String
        Dim strItem As String
        Dim I As Integer
        ' Rows are written in gdtbMain's current order, which Fncデータ取得実行 left sorted and numbered.
        ' The first failed write shows message 20, returns False and skips the remaining rows.
        For Each dRow In gdtbMain.Rows
            strV = fnc帳票行_Get(dRow)
            If gintRbn3_Type = 1 Then
                strItem = strV(0) & "," & strV(1) & "," & strV(2) & ","
            Else
                strItem = strV(1) & "," & strV(2) & "," & strV(0) & ","
            End If
            ' Values 3 to 15 follow unchanged, 13 more columns, so each line carries the same 16
            ' positions as the title line.
            For I = 3 To 15
                strItem = strItem & strV(I) & ","
            Next I
            If Not gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strItem) Then
                With gobjCommDB
                    If .FncGET_MSG(20, 20) Then     ' 20:CSV書き込み処理を中止しました。
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                Return False
            End If
        Next
        Return True
    End Function



    Private Function FncRANK_Name(ByVal intType As Integer, ByVal intRanku As Integer) As String

        ' Maps a level of 3, 2, 1 or 0 to A, B, C or Z, in lower case for any type other than 1;
        ' any other level gives an empty string.
        FncRANK_Name = ""
        If intType = 1 Then
            Select Case intRanku
                Case 3
                    FncRANK_Name = "A"
                Case 2
                    FncRANK_Name = "B"
                Case 1
                    FncRANK_Name = "C"
                Case 0
                    FncRANK_Name = "Z"
            End Select
        Else
            Select Case intRanku
                Case 3
                    FncRANK_Name = "a"
                Case 2
                    FncRANK_Name = "b"
                Case 1
                    FncRANK_Name = "c"
                Case 0
                    FncRANK_Name = "z"
            End Select
        End If
    End Function

#End Region

#Region "フォーム　棚卸し　集計データー取得"
    Private Sub subdtbData_To_dtbMain_Syori(ByVal intType As Integer)
        Dim I, intDATAcoT As Integer
        Dim objForm As Frm集計明細.mFrm集計明細
        objForm = gFrm集計明細
        ' Only types 1, 2 and 4 to 7 are merged, and each row of the summary form's first output
        ' table is passed on; any other type leaves gdtbMain unchanged.
        Select Case intType
            Case 1, 2, 4, 5, 6, 7

                intDATAcoT = objForm.gudtOutTable_1.Rows.Count
                For I = 0 To intDATAcoT - 1
                    Call subRowData_Syori(intType, objForm.gudtOutTable_1.Rows(I))
                Next I

        End Select

        objForm = Nothing


    End Sub
    '******************************************************************************************
    ' 機能: 集計行を gdtbMain へ反映
    '        
    '******************************************************************************************
    Private Sub subRowData_Syori(ByVal intType As Integer, ByVal dROW As DataRow)

        Dim dRowFind As DataRow
        Dim itemobj(2) As Object

        ' The key is passed through the shared gItemData so that subMain_Insert can read it
        ' without extra parameters; the part number is trimmed so padded and unpadded values match
        ' the same key.
        gItemData.intBUMON = CInt(dROW("GBUMON"))
        gItemData.intMaker = CInt(dROW("GMAKER"))
        gItemData.strHINBAN = CStr(dROW("GHINBAN")).Trim

        ' The values must follow gdtbMain's primary key order (department, maker, part number) for
        ' Rows.Find to match.
        itemobj(0) = gItemData.intBUMON         ' 部門
        itemobj(1) = gItemData.intMaker         ' メーカー
        itemobj(2) = gItemData.strHINBAN        ' 品番

        dRowFind = gdtbMain.Rows.Find(itemobj)
        ' A key not present yet becomes a new row; otherwise the figures are added to the existing
        ' row.
        If dRowFind Is Nothing Then
            Call subMain_Insert(intType, dROW)
        Else
            Call subMain_UpDate(intType, dRowFind, dROW)
        End If

    End Sub


    '******************************************************************************************
    '　機能　　　：gdtbMain へのINSERT
    '******************************************************************************************
    Private Sub subMain_Insert(ByVal intType As Integer, ByVal dROW As DataRow)

        Dim dRowNew As DataRow

        ' The new row starts with the column defaults of 0, so subMain_UpDate can add into it just
        ' as into an existing row; the row joins the table only after its figures are set.
        dRowNew = gdtbMain.NewRow()
        dRowNew.Item("BUMON") = gItemData.intBUMON
        dRowNew.Item("MAKER") = gItemData.intMaker
        dRowNew.Item("HINBAN") = gItemData.strHINBAN

        Call subMain_UpDate(intType, dRowNew, dROW)

        gdtbMain.Rows.Add(dRowNew)

    End Sub
    Private Sub subMain_UpDate(ByVal intType As Integer, ByVal RowFind As DataRow, ByVal dROW As DataRow)
        Select Case intType
            Case 1
                ' Figures accumulate, so several source rows with one key add up: stock counts of
                ' 5 and 3 give Z_KOSU 8.
                RowFind.Item("Z_KOSU") = CDec(RowFind.Item("Z_KOSU")) + CDec(dROW.Item("TOT1_KOSU"))
                RowFind.Item("Z_UKEI") = CDec(RowFind.Item("Z_UKEI")) + CDec(dROW.Item("TOT1_UKEI"))
            Case 2
                RowFind.Item("S_KOSU") = CDec(RowFind.Item("S_KOSU")) + CDec(dROW.Item("SIR_KOSU"))  '2011/03/31
                RowFind.Item("SH_KOSU") = CDec(RowFind.Item("SH_KOSU")) + CDec(dROW.Item("SIR_H_KOSU"))     ' 2011/03/31 - => +
                RowFind.Item("S_DKEI") = CDec(RowFind.Item("S_DKEI")) + CDec(dROW.Item("SIRALL_DKEI"))
                RowFind.Item("U_KOSU") = CDec(RowFind.Item("U_KOSU")) + CDec(dROW.Item("URIALL_KOSU"))
                RowFind.Item("U_DKEI") = CDec(RowFind.Item("U_DKEI")) + CDec(dROW.Item("URIALL_DKEI"))
                RowFind.Item("U_UKEI") = CDec(RowFind.Item("U_UKEI")) + CDec(dROW.Item("URIALL_UKEI"))
                RowFind.Item("U_URKEI") = CDec(RowFind.Item("U_URKEI")) + CDec(dROW.Item("URIALL_URKEI"))
                ' The markdown value is added with its sign flipped, so a source value of -120
                ' adds 120 to U_UNEBIK.
                RowFind.Item("U_UNEBIK") = CDec(RowFind.Item("U_UNEBIK")) + (CDec(dROW.Item("URI_N_UNEBIK")) * -1)

            ' Types 7 down to 4 stand for three weeks back through the current week, as passed by
            ' Fnc週売上_Get.
            Case 7
                RowFind.Item("3W_KOSU") = CDec(RowFind.Item("3W_KOSU")) + CDec(dROW.Item("URIALL_KOSU"))
                RowFind.Item("3W_URKEI") = CDec(RowFind.Item("3W_URKEI")) + CDec(dROW.Item("URIALL_URKEI"))
            Case 6
                RowFind.Item("2W_KOSU") = CDec(RowFind.Item("2W_KOSU")) + CDec(dROW.Item("URIALL_KOSU"))
                RowFind.Item("2W_URKEI") = CDec(RowFind.Item("2W_URKEI")) + CDec(dROW.Item("URIALL_URKEI"))
            Case 5
                RowFind.Item("1W_KOSU") = CDec(RowFind.Item("1W_KOSU")) + CDec(dROW.Item("URIALL_KOSU"))
                RowFind.Item("1W_URKEI") = CDec(RowFind.Item("1W_URKEI")) + CDec(dROW.Item("URIALL_URKEI"))
            Case 4
                RowFind.Item("0W_KOSU") = CDec(RowFind.Item("0W_KOSU")) + CDec(dROW.Item("URIALL_KOSU"))
                RowFind.Item("0W_URKEI") = CDec(RowFind.Item("0W_URKEI")) + CDec(dROW.Item("URIALL_URKEI"))
        End Select
    End Sub


    '******************************************************************************************
    ' 機能: 品番別データーを gdtbHINBAN へ反映
    '        
    '******************************************************************************************
    Private Sub subdtbData_To_dtbHINBAN_Syori(ByVal dtbtable As DataTable)
        Dim I, intDATAcoT As Integer

        ' Every output row of the product query is merged into gdtbHINBAN by maker and part
        ' number.
        intDATAcoT = dtbtable.Rows.Count
        For I = 0 To intDATAcoT - 1
            Call subRowData_Hinban(dtbtable.Rows(I))
        Next I

    End Sub
    '******************************************************************************************
    ' 機能: 品番別データー１行の反映
    '        
    '******************************************************************************************
    Private Sub subRowData_Hinban(ByVal dROW As DataRow)
        Dim dRowFind As DataRow
        Dim itemobj(1) As Object

        ' TENPOJAN_MAKER fills the MAKER part of the key. The pair must follow the key order of
        ' subHINBANDataTable_Set.
        gItemData.intMaker = CInt(dROW("TENPOJAN_MAKER"))
        gItemData.strHINBAN = CStr(dROW("TENPOJAN_HINBAN")).Trim

        itemobj(0) = gItemData.intMaker         '
        itemobj(1) = gItemData.strHINBAN        '

        dRowFind = gdtbHINBAN.Rows.Find(itemobj)
        If dRowFind Is Nothing Then
            Call subHinban_Insert(dROW)
        Else
            Call subhinban_UpDate(dRowFind, dROW)
        End If

    End Sub
    '******************************************************************************************
    '　機能　　　：gdtbHINBAN へのINSERT
    '******************************************************************************************
    Private Sub subHinban_Insert(ByVal dROW As DataRow)

        Dim dRowNew As DataRow

        ' Name and the two amount columns are set only from the first row seen for a key; later
        ' rows with that key only update SSDATE.
        dRowNew = gdtbHINBAN.NewRow()
        dRowNew.Item("MAKER") = gItemData.intMaker
        dRowNew.Item("HINBAN") = gItemData.strHINBAN

        dRowNew.Item("DKIN") = CDec(dROW.Item("TENPOJAN_URKEI"))
        dRowNew.Item("UKIN") = CDec(dROW.Item("TENPOJAN_DKEI"))
        dRowNew.Item("NAME") = CStr(dROW.Item("TENPOJAN_NAME"))


        ' SSDATE is still 0 on the new row, so subhinban_UpDate always takes the incoming value
        ' for it.
        Call subhinban_UpDate(dRowNew, dROW)

        gdtbHINBAN.Rows.Add(dRowNew)
    End Sub

    Private Sub subhinban_UpDate(ByVal RowFind As DataRow, ByVal dROW As DataRow)
        ' 初回売上日付
        Dim intSSDATE As Integer

        ' SSDATE keeps the smaller of the stored and the incoming TENPOJAN_UKEI_S value, with a
        ' stored 0 always replaced: a stored 500 becomes 300 when 300 arrives but stays 500 when
        ' 700 arrives.
        intSSDATE = CInt(RowFind.Item("SSDATE"))
        Dim intUKEI As Integer
        intUKEI = CInt(dROW.Item("TENPOJAN_UKEI_S"))


        ' 取得値がゼロか初回売上値より小さい場合
        If intSSDATE = 0 Or intSSDATE > intUKEI Then
            RowFind.Item("SSDATE") = intUKEI
        End If

    End Sub
#End Region


#Region "DataTable定義"
    Private Sub subMainDataTable_Set()
        ' Builds the gdtbMain schema: a three-part key of department, maker and part number, then
        ' rank, purchase, sales, stock, product and weekly columns. Each defaults to 0 or an empty
        ' string so arithmetic on a new row starts from zero. Clear removes only rows, so the
        ' columns must be added only once.
        gdtbMain.Clear()

        '--------------------------------------------------------------------
        ' ＣＳＶ出力用テーブルの設定
        '--------------------------------------------------------------------
        Dim Key(2) As DataColumn
        Key(0) = gdtbMain.Columns.Add("BUMON", GetType(Integer))
        gdtbMain.Columns("BUMON").DefaultValue = 0
        Key(1) = gdtbMain.Columns.Add("MAKER", GetType(Integer))
        gdtbMain.Columns("MAKER").DefaultValue = 0
        Key(2) = gdtbMain.Columns.Add("HINBAN", GetType(String))
        gdtbMain.Columns("HINBAN").DefaultValue = ""
        ' Rows.Find in subRowData_Syori relies on this key order.
        gdtbMain.PrimaryKey = Key

        ' T_LANK receives the overall position and U_LANK the position within the department.
        gdtbMain.Columns.Add("T_LANK", GetType(Decimal))
        gdtbMain.Columns("T_LANK").DefaultValue = 0
        gdtbMain.Columns.Add("U_LANK", GetType(Decimal))
        gdtbMain.Columns("U_LANK").DefaultValue = 0


        gdtbMain.Columns.Add("S_KOSU", GetType(Decimal))
        gdtbMain.Columns("S_KOSU").DefaultValue = 0
        gdtbMain.Columns.Add("SH_KOSU", GetType(Decimal))
        gdtbMain.Columns("SH_KOSU").DefaultValue = 0
        gdtbMain.Columns.Add("S_DKEI", GetType(Decimal))
        gdtbMain.Columns("S_DKEI").DefaultValue = 0

        gdtbMain.Columns.Add("U_KOSU", GetType(Decimal))
        gdtbMain.Columns("U_KOSU").DefaultValue = 0
        gdtbMain.Columns.Add("U_DKEI", GetType(Decimal))
        gdtbMain.Columns("U_DKEI").DefaultValue = 0
        gdtbMain.Columns.Add("U_UKEI", GetType(Decimal))
        gdtbMain.Columns("U_UKEI").DefaultValue = 0
        gdtbMain.Columns.Add("U_URKEI", GetType(Decimal))
        gdtbMain.Columns("U_URKEI").DefaultValue = 0
        gdtbMain.Columns.Add("U_UNEBIK", GetType(Decimal))
        gdtbMain.Columns("U_UNEBIK").DefaultValue = 0


        gdtbMain.Columns.Add("Z_KOSU", GetType(Decimal))
        gdtbMain.Columns("Z_KOSU").DefaultValue = 0
        gdtbMain.Columns.Add("Z_UKEI", GetType(Decimal))
        gdtbMain.Columns("Z_UKEI").DefaultValue = 0

        gdtbMain.Columns.Add("NAME", GetType(String))
        gdtbMain.Columns("NAME").DefaultValue = ""
        gdtbMain.Columns.Add("DKIN", GetType(Decimal))
        gdtbMain.Columns("DKIN").DefaultValue = 0
        gdtbMain.Columns.Add("UKIN", GetType(Decimal))
        gdtbMain.Columns("UKIN").DefaultValue = 0
        gdtbMain.Columns.Add("SSDATE", GetType(Decimal))
        gdtbMain.Columns("SSDATE").DefaultValue = 0

        ' The weekly sales pairs 3W, 2W, 1W and 0W are filled by merge types 7, 6, 5 and 4.
        gdtbMain.Columns.Add("3W_KOSU", GetType(Decimal))
        gdtbMain.Columns("3W_KOSU").DefaultValue = 0
        gdtbMain.Columns.Add("3W_URKEI", GetType(Decimal))
        gdtbMain.Columns("3W_URKEI").DefaultValue = 0

        gdtbMain.Columns.Add("2W_KOSU", GetType(Decimal))
        gdtbMain.Columns("2W_KOSU").DefaultValue = 0
        gdtbMain.Columns.Add("2W_URKEI", GetType(Decimal))
        gdtbMain.Columns("2W_URKEI").DefaultValue = 0

        gdtbMain.Columns.Add("1W_KOSU", GetType(Decimal))
        gdtbMain.Columns("1W_KOSU").DefaultValue = 0
        gdtbMain.Columns.Add("1W_URKEI", GetType(Decimal))
        gdtbMain.Columns("1W_URKEI").DefaultValue = 0

        gdtbMain.Columns.Add("0W_KOSU", GetType(Decimal))
        gdtbMain.Columns("0W_KOSU").DefaultValue = 0
        gdtbMain.Columns.Add("0W_URKEI", GetType(Decimal))
        gdtbMain.Columns("0W_URKEI").DefaultValue = 0
    End Sub

    Private Sub subHINBANDataTable_Set()
        ' gdtbHINBAN is keyed by maker and part number and holds a name, two amounts and two date
        ' columns, all defaulting to 0 or an empty string.
        gdtbHINBAN.Clear()

        '--------------------------------------------------------------------
        ' 品番別テーブルの設定
        '--------------------------------------------------------------------
        Dim Key(1) As DataColumn
        Key(0) = gdtbHINBAN.Columns.Add("MAKER", GetType(Integer))
        gdtbHINBAN.Columns("MAKER").DefaultValue = 0
        Key(1) = gdtbHINBAN.Columns.Add("HINBAN", GetType(String))
        gdtbHINBAN.Columns("HINBAN").DefaultValue = ""
        ' Both subRowData_Hinban and SubHINBAN_Data_GET look up with maker first, then part
        ' number, matching this key.
        gdtbHINBAN.PrimaryKey = Key

        gdtbHINBAN.Columns.Add("NAME", GetType(String))
        gdtbHINBAN.Columns("NAME").DefaultValue = ""
        gdtbHINBAN.Columns.Add("DKIN", GetType(Decimal))
        gdtbHINBAN.Columns("DKIN").DefaultValue = 0
        gdtbHINBAN.Columns.Add("UKIN", GetType(Decimal))
        gdtbHINBAN.Columns("UKIN").DefaultValue = 0
        gdtbHINBAN.Columns.Add("SSDATE", GetType(Decimal))
        gdtbHINBAN.Columns("SSDATE").DefaultValue = 0
        gdtbHINBAN.Columns.Add("ESDATE", GetType(Decimal))
        gdtbHINBAN.Columns("ESDATE").DefaultValue = 0
    End Sub
#End Region

#Region "データ取得実行"
    Private Function Fncデータ取得実行() As Boolean
        Dim intROW, intROWMAX As Integer
        Dim dRow As DataRow
        Dim strSort As String = ""
        ' Runs the whole fetch: reads the options from the range form, derives the date range,
        ' clears both tables, then runs up to twelve steps, each only while every earlier step
        ' succeeded, moving the item bar one step at a time. Returns False on a cancelled dialog,
        ' a failed index rebuild, or when no rows remain.
        Fncデータ取得実行 = True


        With gFrmプリント範囲

            ' プログレスバー表示
            .CntFP.mcntFPintPbar(0) = 12                        ' 全体 プログレスバー最大値セット
            ' The maximum of 12 matches the number of steps below, and the item bar is set to 1
            ' through 12 as they run.
            .CntFP.mcntFPintPbar(1) = 0                         ' 項目 プログレスバー値セット
            .CntFP.cntsubFP_Disp(6)                             ' プログレスバー更新
            .CntFP.mcntFPstrMsg = "データーの抽出中です。"
            .CntFP.cntsubFP_Disp(5)                             ' 集計中　2010/09/09
            ' Refresh repaints the bar now, because the fetch keeps the UI thread busy until it
            ' finishes.
            .CntFP.Refresh()

            '------------------------------------------------------------------------------
            ' 表 示 順 
            '------------------------------------------------------------------------------

            gintRbn1_Type = 0
            ' A radio type stays 0 when no button of its group is checked.
            If .rbn1_1.Checked Then
                gintRbn1_Type = 1
            ElseIf .rbn1_2.Checked Then
                gintRbn1_Type = 2
            End If

            '------------------------------------------------------------------------------
            ' 集計タイプ
            '------------------------------------------------------------------------------
            gintRbn2_Type = 0
            If .rbn2_1.Checked Then
                gintRbn2_Type = 1
            ElseIf .rbn2_2.Checked Then
                gintRbn2_Type = 2
            ElseIf .rbn2_3.Checked Then
                gintRbn2_Type = 3
            End If

            gintRbn3_Type = 0
            If .rbn3_1.Checked Then
                gintRbn3_Type = 1
            ElseIf .rbn3_2.Checked Then
                gintRbn3_Type = 2
            End If

            ' CInt throws on rank text that is not a number; Fnc順位_input_Check has already
            ' rejected a rank of 0.
            gintLANK = CInt(.txtレポートFrom.Text)

            gobj日付管理.mint週開始 = gintIni週開始曜日

            gobj日付管理.mint期首 = gint期首
            gobj日付管理.mint締日 = gint締日

            ' The date box text has its slashes removed to give a yyyymmdd integer, used as both
            ' start and end so gobj日付管理 can produce the week and month ranges read below.
            gobj日付管理.mintStartDate = CInt(Replace(.txt日付From.Text, "/", ""))
            gobj日付管理.mintEndDate = CInt(Replace(.txt日付From.Text, "/", ""))
            gobj日付管理.Fnc日付範囲取得()
            gobj日付管理.Fnc年月範囲取得()
            gintMainDate = CInt(Replace(.txt日付From.Text, "/", ""))

            ' Radio group 2 picks the period for the purchase and sales fetch: 1 the report day
            ' itself, 2 the week from gobj日付管理, 3 the month from gobj日付管理.
            Select Case gintRbn2_Type
                Case 1
                    gintS_Date = CInt(Replace(.txt日付From.Text, "/", ""))
                    gintE_Date = CInt(Replace(.txt日付From.Text, "/", "")) '0909
                Case 2
                    gintS_Date = gobj日付管理.mintStart週日付
                    gintE_Date = gobj日付管理.mintEnd週日付
                Case 3
                    gintS_Date = gobj日付管理.mintStart月日付
                    gintE_Date = gobj日付管理.mintEnd月日付

            End Select

            ' データークリア
            mdecRec_Cnt = 0
            ' Both tables are emptied so results of an earlier run are not added into this one.
            gdtbMain.Clear()
            gdtbHINBAN.Clear()
            '---------------------------------------------------------------------
            ' 棚卸検索データー取得
            '---------------------------------------------------------------------
            If Fncデータ取得実行 Then
                .CntFP.mcntFPintPbar(1) = 1                         ' 項目 プログレスバー値セット
                .CntFP.cntsubFP_Disp(6)                            ' プログレスバー更新
                ' Step 1 builds gdtbHINBAN and sets mintSyohn_Co.
                If FncTANAKAN_Data_Set() Then
                Else
                    Fncデータ取得実行 = False
                End If
            End If

            '---------------------------------------------------------------------
            'インデックスファイル再構築           '2010/10/13 --- 集計ファイルは設計上、インデックスを利用すると
            '                                               'リバースキースキャン方式がとられその結果レスポンスタイムが
            '                                               '大幅に悪化する。基本インデックスを利用すると、サーバー資源の
            '                                               '過負荷、レスポンス時間の良くない状態が発生する。
            '---------------------------------------------------------------------
            If Fncデータ取得実行 Then
                .CntFP.mcntFPintPbar(1) = 2                         ' 項目 プログレスバー値セット
                .CntFP.cntsubFP_Disp(6)                            ' プログレスバー更新

                ' More than 10000 product rows triggers the index rebuild before the remaining
                ' summary queries, and a failed rebuild stops all later steps.
                If mintSyohn_Co > 10000 Then
                    Fncデータ取得実行 = FncTable_Index_Rebuild()
                End If

            End If

            '---------------------------------------------------------------------
            ' 部門在庫データー取得
            '---------------------------------------------------------------------
            If Fncデータ取得実行 Then
                .CntFP.mcntFPintPbar(1) = 3                         ' 項目 プログレスバー値セット
                .CntFP.cntsubFP_Disp(6)                            ' プログレスバー更新
                If Fnc部門在庫_Get() Then
                Else
                    Fncデータ取得実行 = False
                End If
            End If

            '---------------------------------------------------------------------
            ' 部門仕入売上データー取得
            '---------------------------------------------------------------------
            If Fncデータ取得実行 Then
                .CntFP.mcntFPintPbar(1) = 4                         ' 項目 プログレスバー値セット
                .CntFP.cntsubFP_Disp(6)                            ' プログレスバー更新
                If Fnc部門仕入売上_Get() Then
                Else
                    Fncデータ取得実行 = False
                End If
            End If

            '---------------------------------------------------------------------
            ' 部門3W前週売上データー取得
            '---------------------------------------------------------------------
            If Fncデータ取得実行 Then
                .CntFP.mcntFPintPbar(1) = 5                         ' 項目 プログレスバー値セット
                .CntFP.cntsubFP_Disp(6)                            ' プログレスバー更新
                ' Weeks are fetched from three back to the current one; each call moves gobj日付管理
                ' to that week, while gintS_Date and gintE_Date keep the values set above.
                If Fnc週売上_Get(3) Then
                Else
                    Fncデータ取得実行 = False
                End If
            End If
            '---------------------------------------------------------------------
            ' 部門2W前週売上データー取得
            '---------------------------------------------------------------------
            If Fncデータ取得実行 Then
                .CntFP.mcntFPintPbar(1) = 6                         ' 項目 プログレスバー値セット
                .CntFP.cntsubFP_Disp(6)                            ' プログレスバー更新
                If Fnc週売上_Get(2) Then
                Else
                    Fncデータ取得実行 = False
                End If
            End If

            '---------------------------------------------------------------------
            ' 部門1W前週売上データー取得
            '---------------------------------------------------------------------
            If Fncデータ取得実行 Then
                .CntFP.mcntFPintPbar(1) = 7                         ' 項目 プログレスバー値セット
                .CntFP.cntsubFP_Disp(6)                            ' プログレスバー更新
                If Fnc週売上_Get(1) Then
                Else
                    Fncデータ取得実行 = False
                End If
            End If
            '---------------------------------------------------------------------
            ' 部門当週売上データー取得
            '---------------------------------------------------------------------
            If Fncデータ取得実行 Then
                .CntFP.mcntFPintPbar(1) = 8                         ' 項目 プログレスバー値セット
                .CntFP.cntsubFP_Disp(6)                            ' プログレスバー更新
                If Fnc週売上_Get(0) Then
                Else
                    Fncデータ取得実行 = False
                End If
            End If

            ' 部門仕入先順位取得
            If Fncデータ取得実行 Then
                .CntFP.mcntFPintPbar(1) = 9                         ' 項目 プログレスバー値セット
                .CntFP.cntsubFP_Disp(6)                            ' プログレスバー更新
                ' Ranking within departments also drops every row ranked beyond gintLANK.
                If FncdtbMAIN_Syori() Then
                Else
                    Fncデータ取得実行 = False
                End If
            End If

            If Fncデータ取得実行 Then
                .CntFP.mcntFPintPbar(1) = 10                         ' 項目 プログレスバー値セット
                .CntFP.cntsubFP_Disp(6)                            ' プログレスバー更新

                ' The overall sort uses the same measure and direction as the department ranking,
                ' but without the department, so T_LANK numbers the remaining rows across all
                ' departments.
                If gintRbn1_Type = 1 And gintRbn3_Type = 1 Then
                    strSort = " U_URKEI DESC , U_KOSU DESC "
                ElseIf gintRbn1_Type = 1 And gintRbn3_Type = 2 Then
                    strSort = " U_KOSU  DESC , U_URKEI DESC  "
                ElseIf gintRbn1_Type = 2 And gintRbn3_Type = 1 Then
                    strSort = " U_URKEI , U_KOSU "
                ElseIf gintRbn1_Type = 2 And gintRbn3_Type = 2 Then
                    strSort = " U_KOSU ,U_URKEI "
                End If

                strSort = strSort & " ,MAKER , HINBAN "

                ' gdtbMain is again replaced by a sorted copy, as in FncdtbMAIN_Syori.
                Dim dv As DataView = gdtbMain.DefaultView
                Dim dt As DataTable = gdtbMain.Clone()
                Dim dvr As DataRowView

                dv.Sort = strSort
                For Each dvr In dv
                    dt.ImportRow(dvr.Row)
                Next
                gdtbMain.Clear()
                gdtbMain = dt


                intROWMAX = gdtbMain.Rows.Count - 1
                ' 総順設定
                For intROW = 0 To intROWMAX
                    dRow = gdtbMain.Rows(intROW)
                    ' The position in the sorted table plus one, so the first row gets T_LANK 1.
                    dRow.Item("T_LANK") = intROW + 1
                Next

            End If
            ' ラインデーター設定

            ' レコード数取得

            mdecRec_Cnt = gdtbMain.Rows.Count

            ' 品番別データーの取得
            If Fncデータ取得実行 Then
                ' Each remaining row copies the name, amounts and first date from gdtbHINBAN; the
                ' loop is skipped when no rows are left.
                .CntFP.mcntFPintPbar(1) = 11                         ' 項目 プログレスバー値セット
                .CntFP.cntsubFP_Disp(6)                            ' プログレスバー更新
                If mdecRec_Cnt = 0 Then         ' 時間短縮処理 2010/09/27
                Else
                    For intROW = 0 To CInt(mdecRec_Cnt) - 1
                        dRow = gdtbMain.Rows(intROW)
                        Call SubHINBAN_Data_GET(dRow)
                    Next
                End If

            End If

            ' 検索　対象データー無しの時
            If Fncデータ取得実行 Then
                .CntFP.mcntFPintPbar(1) = 12                         ' 項目 プログレスバー値セット
                .CntFP.cntsubFP_Disp(6)                            ' プログレスバー更新

                ' With no rows, message 15 is shown, focus goes to the store box if it is enabled
                ' or else to the date box, and the item bar resets; the function returns False
                ' even when the message cannot be read.
                If mdecRec_Cnt = 0 Then
                    With gobjCommDB
                        If .FncGET_MSG(15, 15) Then         ' 対象データー無し
                            MsgBox(.mstrMsg_1)              ' メッセージマスタよりメッセージ取得できた場合
                            If gFrmプリント範囲.txt店舗From.Enabled Then       ' 店舗入力可の場合
                                gFrmプリント範囲.txt店舗From.Focus()
                            Else
                                gFrmプリント範囲.txt日付From.Focus()
                            End If
                            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 0                         ' 項目 プログレスバー値セット
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(6)                            ' プログレスバー更新
                        End If
                    End With
                    Fncデータ取得実行 = False

                End If
            End If

        End With
    End Function


    Private Sub SubHINBAN_Data_GET(ByRef ROW As DataRow)
        Dim intMaker As Integer
        Dim strHinban As String

        Dim dRowFind As DataRow

        Dim itemobj(1) As Object

        ' The row's maker and trimmed part number form the gdtbHINBAN key; with no match the row
        ' keeps its default 0 and empty values.
        intMaker = CInt(ROW("MAKER"))
        strHinban = CStr(ROW("HINBAN")).Trim

        itemobj(0) = intMaker         ' メーカー
        itemobj(1) = strHinban        ' 品番

        ' 品番別データーをMainへ格納
        dRowFind = gdtbHINBAN.Rows.Find(itemobj)
        If dRowFind Is Nothing Then

        Else

            ' CInt turns the Decimal amounts and date into whole numbers, rounding halves to the
            ' nearest even number, before they are stored back in the Decimal columns.
            ROW.Item("DKIN") = CInt(dRowFind.Item("DKIN"))
            ROW.Item("UKIN") = CInt(dRowFind.Item("UKIN"))
            ROW.Item("SSDATE") = CInt(dRowFind.Item("SSDATE"))   '　初回売上
            ROW.Item("NAME") = CStr(dRowFind.Item("NAME"))       '　名称

        End If

    End Sub

#End Region

#Region "帳票出力処理"
    '************************************************************************************************
    ' 機能:帳票出力処理を行います
    ' 引数:なし
    ' 戻値:なし
    '************************************************************************************************
    Private Sub gFrmプリント範囲_Out(ByVal e As Integer)
        ' Handles the function keys of the range form: 17 settings, 1 exit, 5 show, 6 print, 7
        ' PDF, 8 CSV. Keys 5 to 8 first check the inputs and run the full fetch.
        ' A new report form is created for each call, and it is shown at most once.
        Dim objRptFrm As New mFrmRptPrint

        Dim obj As Frmプリント範囲.mFrmプリント範囲
        obj = gFrmプリント範囲
        ' プログレスバー表示
        obj.CntFP.mcntFPintPbar(0) = 20                        ' 全体 プログレスバー最大値セット
        obj.CntFP.mcntFPintPbar(1) = 0                         ' 項目 プログレスバー値セット
        obj.CntFP.cntsubFP_Disp(6)                             ' プログレスバー更新
        obj.CntFP.mcntFPstrMsg = ""
        obj.CntFP.cntsubFP_Disp(5)                             ' 集計中　2010/09/09

        Select Case e
            Case 17                             ' 日時設定 2010/08/23
                ' Key 17 opens the settings dialog modally and redraws the function-key bar
                ' afterwards.
                Dim SubForm As New FrmSK5999_設定
                SubForm.ShowDialog()
                SubForm = Nothing
                obj.CntFP.cntsubFP_Disp(1)

            Case 1                              ' 終了
                '------------------------------------------------------------------------------
                ' 担当者の場合の(Level=0)の時は、担当者の設定を行わないので、注意！！
                '------------------------------------------------------------------------------
                glngIni担当者 = obj.glngIni担当者
                ' The staff number chosen on the range form is copied back before closing so
                ' FormClosed saves it; closing the range form ends the ShowDialog call in
                ' FrmSK5999_Shown.
                obj.Close()
                Me.Close()

            Case 5                              ' 表示
                ' Keys 5, 6, 7 and 8 run the same checks and the same full fetch; they differ only
                ' in what follows a successful fetch.
                If fnc実行条件チェック() Then
                    ' データー取得＆集計データー作成
                    If Fncデータ取得実行() Then
                        ' gintPrintType is set before the report form is shown: 1 for display, 2
                        ' for printing, 3 for PDF.
                        gintPrintType = 1
                        objRptFrm.ShowDialog()
                        objRptFrm = Nothing
                    End If
                End If


            Case 6              ' 印字
                If fnc実行条件チェック() Then
                    ' データー取得＆集計データー作成
                    If Fncデータ取得実行() Then
                        gintPrintType = 2
                        With gobjCommDB
                            If .FncGET_MSG(24, 24) Then
                                ' 印刷中です。
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                            End If
                        End With
                        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)           ' メッセージ更新
                        obj.CntFP.Refresh()     ' TermがNothingになるを一時対応
                        objRptFrm.ShowDialog()

                        objRptFrm = Nothing

                        With gobjCommDB
                            If .FncGET_MSG(25, 25) Then
                                ' 印刷が終了しました。
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                            End If
                        End With
                        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)           ' メッセージ更新
                    End If
                End If

            Case 7              ' ＰＤＦ
                '-------------------------------------------------
                ' 実行条件より、指定条件の表示
                '------------------------------------------------
                If fnc実行条件チェック() Then
                    ' データー取得＆集計データー作成
                    If Fncデータ取得実行() Then
                        With gobjCommDB
                            If .FncGET_MSG(28, 28) Then
                                ' ＰＤＦ出力中です。
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                            End If
                        End With
                        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)           ' メッセージ更新
                        ' For PDF the report form is shown only when a file name was chosen,
                        ' status 0; any other status has already put its message in the bar.
                        If subPDFFile_Out() = 0 Then
                            gintPrintType = 3
                            objRptFrm.ShowDialog()
                            objRptFrm = Nothing

                        End If

                    Else
                        ' When the fetch fails, the bar message is cleared here.
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = ""
                        obj.CntFP.cntsubFP_Disp(5)           ' メッセージ更新
                    End If
                End If

            Case 8                  ' ＣＳＶ
                If fnc実行条件チェック() Then
                    ' データー取得＆集計データー作成
                    If Fncデータ取得実行() Then
                        subＣＳＶ書出処理()
                    End If
                End If

        End Select

        obj = Nothing

    End Sub

    Private Function fnc実行条件チェック() As Boolean
        Dim obj As Frmプリント範囲.mFrmプリント範囲

        ' Checks in order and stops at the first failure: no input error showing on the range
        ' form, a valid store choice, a department choice, and a rank other than 0.
        fnc実行条件チェック = True
        obj = gFrmプリント範囲
        If obj.mblnERR_On Then                          ' 入力エラー表示中の場合
            With gobjCommDB
                If .FncGET_MSG(17, 17) Then
                    ' エラーによりFunction処理禁止です。
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            obj.CntFP.cntsubFP_Disp(5)           ' メッセージ更新
            fnc実行条件チェック = False
            Exit Function
        Else                                            ' 入力エラーのない場合
            If FncTENPO_選択_Check() Then
                If FncBUMON_選択_Check() Then
                    If Fnc順位_input_Check() Then
                    Else
                        fnc実行条件チェック = False
                    End If
                Else
                    fnc実行条件チェック = False
                End If
            Else
                fnc実行条件チェック = False
            End If

        End If
        obj = Nothing
    End Function

#Region " 2009/08/24"
    Private Function FncTENPO_選択_Check() As Boolean
        FncTENPO_選択_Check = True
        Dim obj As Frmプリント範囲.mFrmプリント範囲
        obj = gFrmプリント範囲
        Dim intI As Integer         '　数値番号

        Dim intCount As Integer
        Dim intGroup As Integer
        Dim intTenpoMax As Integer

        intTenpoMax = obj.gFrm店舗選択.mintTenpo_Max

        ' Store flag 1 means a typed range, so the selection list is not checked; any other flag
        ' needs at least one ticked store and no more than one ticked store group.
        If gudt項目Data(1).mintFlag = 1 Then
            ' 店舗選択に関係ない時

        Else

            intCount = 0
            intGroup = 0
            For intI = 0 To intTenpoMax - 1                                     ' UPD 2008/09/10
                If obj.gFrm店舗選択.mudtTENPO_SET(intI).blnTSEL Then
                    intCount = intCount + 1
                End If
            Next intI
            ' With no store ticked, the selection list is reopened so the user can choose, and the
            ' run stops.
            If intCount = 0 Then                                                ' UPD 2009/06/17
                ' 店舗が選択されていません。
                MsgBox("店舗が選択されていません。")
                obj.Sub店舗自由選択()
                FncTENPO_選択_Check = False
            Else
                For intI = 0 To obj.gFrm店舗選択.mudtGROUP_SET.Length - 1       ' UPD 2009/06/17
                    If obj.gFrm店舗選択.mudtGROUP_SET(intI).blnGSEL Then
                        intGroup = intGroup + 1
                    End If
                Next intI

                ' Two or more ticked groups stop the run; a single ticked group, or none, passes.
                If intGroup > 1 Then
                    MsgBox("店舗グループは一つだけです。")
                    obj.Sub店舗自由選択()
                    FncTENPO_選択_Check = False
                End If

            End If
        End If
    End Function

    Private Function FncBUMON_選択_Check() As Boolean
        ' Department flag 1 skips the check; any other flag needs at least one ticked department,
        ' and the count is kept in gintBUMON_Co.
        FncBUMON_選択_Check = True
        Dim obj As Frmプリント範囲.mFrmプリント範囲
        obj = gFrmプリント範囲
        Dim intI As Integer         '　数値番号

        Dim intCount As Integer
        Dim intBumonMax As Integer

        intBumonMax = obj.gFrm部門選択.mintBumon_Max

        If gudt項目Data(6).mintFlag = 1 Then
            ' 部門選択に関係ない時
        Else
            intCount = 0

            For intI = 0 To intBumonMax - 1                       ' UPD 2008/09/10
                If obj.gFrm部門選択.mudtBUMON_SET(intI).blnBSEL Then
                    intCount = intCount + 1
                End If
            Next intI
            If intCount = 0 Then
                ' 部門が選択されていません。
                MsgBox("部門が選択されていません。")
                obj.Sub部門自由選択()
                FncBUMON_選択_Check = False
            Else
                gintBUMON_Co = intCount
            End If
        End If
    End Function

    Private Function Fnc順位_input_Check() As Boolean
        Fnc順位_input_Check = True
        Dim obj As Frmプリント範囲.mFrmプリント範囲
        obj = gFrmプリント範囲
        Dim intWork As Long

        ' The rank text is converted with CLng; a rank of 0 selects the box text and returns focus
        ' to it.
        intWork = CLng(obj.txtレポートFrom.Text)

        If intWork = 0 Then
            MsgBox("順位が入力されていません。")
            obj.txtレポートFrom.SelectAll()
            obj.txtレポートFrom.Focus()
            Fnc順位_input_Check = False
        End If


    End Function
    Private Sub sub集計明細_共通項目作成_1()
        Dim obj As Frm集計明細.mFrm集計明細
        ' Copies the range form's filters into the summary form's WHERE parameters: slot 3 stores,
        ' 6 departments, 29 seasons, 35 first-stock dates. Flag 0 sets nothing, flags 10 and 11
        ' send the ticked code list, and other flags read the From and To boxes.
        obj = gFrm集計明細

        ' 店舗
        If gudt項目Data(1).mintFlag = 0 Then                        ' 非表示                                   
        Else
            ' When any stores may be chosen, a typed range from 0 to 99999 or more means no store
            ' filter; a fixed store (gintIni処理店舗 other than 99999) always filters on that single
            ' code.
            If gintIni処理店舗 = 99999 Then
                If gudt項目Data(1).mintFlag = 10 Or gudt項目Data(1).mintFlag = 11 Then
                    Call sub店舗_範囲_To_集計()
                Else
                    If CLng(gFrmプリント範囲.txt店舗From.Text) = 0 And CLng(gFrmプリント範囲.txt店舗To.Text) >= 99999 Then
                        obj.gPara基本(3).blnWhereFlag = False
                    Else
                        obj.gPara基本(3).blnWhereFlag = True
                        obj.gPara基本(3).lngFrom = CLng(gFrmプリント範囲.txt店舗From.Text)
                        obj.gPara基本(3).lngTo = CLng(gFrmプリント範囲.txt店舗To.Text)
                    End If
                End If
            Else
                obj.gPara基本(3).blnWhereFlag = True
                obj.gPara基本(3).lngFrom = gintIni処理店舗
                obj.gPara基本(3).lngTo = gintIni処理店舗
            End If
        End If

        ' 部門
        If gudt項目Data(6).mintFlag = 0 Then                        ' 非表示
        Else
            If gudt項目Data(6).mintFlag = 10 Or gudt項目Data(6).mintFlag = 11 Then
                Call sub部門_範囲_To_集計()
            Else
                ' A department range from 0 to 9999 or more means no filter, and no WHERE flag is
                ' set for it here.
                If CLng(gFrmプリント範囲.txt部門From.Text) = 0 And CLng(gFrmプリント範囲.txt部門To.Text) >= 9999 Then
                Else
                    obj.gPara基本(6).blnWhereFlag = True

                    ' With ToTxtFlag 1 the range runs From to To; otherwise only the From code is
                    ' used, so From 12 and To 30 filters department 12 alone.
                    If gudt項目Data(6).mintToTxtFlag = 1 Then                           ' UPD 2008/09/04
                        obj.gPara基本(6).lngFrom = CLng(gFrmプリント範囲.txt部門From.Text)
                        obj.gPara基本(6).lngTo = CLng(gFrmプリント範囲.txt部門To.Text)       ' UPD 2008/09/04
                    Else
                        obj.gPara基本(6).lngFrom = CLng(gFrmプリント範囲.txt部門From.Text)
                        obj.gPara基本(6).lngTo = CLng(gFrmプリント範囲.txt部門From.Text)
                    End If
                End If
            End If
        End If

        '　シーズン '2011/02/10
        If gudt項目Data(19).mintFlag = 0 Then                        ' 非表示
        Else
            If gudt項目Data(19).mintFlag = 10 Or gudt項目Data(19).mintFlag = 11 Then
                Call sub季節_範囲_To_集計()                                    ' '2011/02/10
            Else
                ' 2011/02/10
                If CLng(gFrmプリント範囲.txt季節From.Text) = 0 And CLng(gFrmプリント範囲.txt季節To.Text) >= 999 Then
                Else
                    ' Seasons follow the same rules, with 999 as the upper bound that means no
                    ' filter.
                    obj.gPara基本(29).blnWhereFlag = True


                    If gudt項目Data(19).mintToTxtFlag = 1 Then                           ' 
                        obj.gPara基本(29).lngFrom = CLng(gFrmプリント範囲.txt季節From.Text)
                        obj.gPara基本(29).lngTo = CLng(gFrmプリント範囲.txt季節To.Text)      ' 
                    Else
                        obj.gPara基本(29).lngFrom = CLng(gFrmプリント範囲.txt季節From.Text)
                        obj.gPara基本(29).lngTo = CLng(gFrmプリント範囲.txt季節From.Text)
                    End If
                End If
            End If
        End If

        ' 最初仕入年月日
        If gudt項目Data(20).mintFlag = 1 Then
            ' Dates have their slashes removed first; a range from 0 to 99999999 or more means no
            ' filter.
            If CLng(Replace(gFrmプリント範囲.txt年月日From.Text, "/", "")) = 0 And CLng(Replace(gFrmプリント範囲.txt年月日To.Text, "/", "")) >= 99999999 Then
            Else
                obj.gPara基本(35).blnWhereFlag = True
                obj.gPara基本(35).lngFrom = CLng(Replace(gFrmプリント範囲.txt年月日From.Text, "/", ""))
                obj.gPara基本(35).lngTo = CLng(Replace(gFrmプリント範囲.txt年月日To.Text, "/", ""))
            End If
        End If

        obj = Nothing

    End Sub
    Private Sub sub集計明細_共通項目作成_2()
        Dim obj As Frm集計明細.mFrm集計明細
        ' Builds the same store, department and season parameters as sub集計明細_共通項目作成_1 but sets no
        ' first-stock date filter.
        obj = gFrm集計明細

        ' 店舗(2010/05/18 指定なしの場合の全ての分岐)
        If gudt項目Data(1).mintFlag = 0 Then                        ' 非表示
        Else
            If gintIni処理店舗 = 99999 Then

                If gudt項目Data(1).mintFlag = 10 Or gudt項目Data(1).mintFlag = 11 Then
                    Call sub店舗_範囲_To_集計()
                Else
                    If CLng(gFrmプリント範囲.txt店舗From.Text) = 0 And CLng(gFrmプリント範囲.txt店舗To.Text) >= 99999 Then
                        obj.gPara基本(3).blnWhereFlag = False
                        '　デフォルトにて
                    Else
                        obj.gPara基本(3).blnWhereFlag = True
                        obj.gPara基本(3).lngFrom = CLng(gFrmプリント範囲.txt店舗From.Text)
                        obj.gPara基本(3).lngTo = CLng(gFrmプリント範囲.txt店舗To.Text)
                    End If
                End If
            Else
                obj.gPara基本(3).blnWhereFlag = True
                obj.gPara基本(3).lngFrom = gintIni処理店舗
                obj.gPara基本(3).lngTo = gintIni処理店舗
            End If
        End If

        ' 部門
        If gudt項目Data(6).mintFlag = 0 Then                        ' 非表示 
        Else
            If gudt項目Data(6).mintFlag = 10 Or gudt項目Data(6).mintFlag = 11 Then
                Call sub部門_範囲_To_集計()
            Else
                ' 部門範囲 ''''''''''''''''''''''''''''''''''''''''''''''''''
                If CLng(gFrmプリント範囲.txt部門From.Text) = 0 And CLng(gFrmプリント範囲.txt部門To.Text) >= 9999 Then
                Else
                    obj.gPara基本(6).blnWhereFlag = True
                    If gudt項目Data(6).mintToTxtFlag = 1 Then                           ' NO ひとつめの部門コード 2009/02/09
                        obj.gPara基本(6).lngFrom = CLng(gFrmプリント範囲.txt部門From.Text)
                        obj.gPara基本(6).lngTo = CLng(gFrmプリント範囲.txt部門To.Text)      ' NO ひとつ目の部門コード 2009/02/09
                    Else
                        obj.gPara基本(6).lngFrom = CLng(gFrmプリント範囲.txt部門From.Text)
                        obj.gPara基本(6).lngTo = CLng(gFrmプリント範囲.txt部門From.Text)
                    End If
                End If
            End If
        End If


        '　季節
        If gudt項目Data(19).mintFlag = 0 Then                        ' 非表示
        Else
            If gudt項目Data(19).mintFlag = 10 Or gudt項目Data(19).mintFlag = 11 Then
                Call sub季節_範囲_To_集計()                                    '2011/02/10
            Else
                ' 2011/02/10
                If CLng(gFrmプリント範囲.txt季節From.Text) = 0 And CLng(gFrmプリント範囲.txt季節To.Text) >= 999 Then
                Else
                    obj.gPara基本(29).blnWhereFlag = True
                    If gudt項目Data(19).mintToTxtFlag = 1 Then                           ' UPD 2008/09/04
                        obj.gPara基本(29).lngFrom = CLng(gFrmプリント範囲.txt季節From.Text)
                        obj.gPara基本(29).lngTo = CLng(gFrmプリント範囲.txt季節To.Text)       ' UPD 2008/09/04
                    Else
                        obj.gPara基本(29).lngFrom = CLng(gFrmプリント範囲.txt季節From.Text)
                        obj.gPara基本(29).lngTo = CLng(gFrmプリント範囲.txt季節From.Text)   ' 2011/02/10
                    End If
                End If
            End If
        End If

        obj = Nothing

    End Sub
    '************************************************************************************************
    '　機能　　　：店舗コードの設定
    '　備考　　　：
    '************************************************************************************************
    Private Sub sub店舗_範囲_To_集計()

        Dim intI As Integer         '　数値番号
        Dim intCount As Integer
        Dim intTenpoMax As Integer

        ' Replaces the summary form's store list with the ticked store codes in list order.
        ' intCount starts at -1 so the first ticked store lands at index 0, and mintTENPO_Free_MAX
        ' ends as the number of codes: ticking the 2nd and 5th stores gives two codes and a
        ' maximum of 2. With nothing ticked the list is empty and the maximum 0, while the WHERE
        ' flag is still set.
        intTenpoMax = gFrmプリント範囲.gFrm店舗選択.mintTenpo_Max

        With gFrm集計明細
            intCount = -1
            .gPara基本(3).blnWhereFlag = True
            ' A new empty array is created before the loop, so codes from an earlier run are not
            ' kept.
            .mudtTENPO_SET = New Integer() {}
            .mintTENPO_Free_MAX = 0
            .mblnTenpoFree = True
            For intI = 0 To intTenpoMax - 1                                     ' UPD 2008/09/10
                If gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(intI).blnTSEL Then
                    intCount = intCount + 1
                    .mintTENPO_Free_MAX = intCount + 1
                    ' ReDim Preserve grows the array by one element and keeps the codes already
                    ' stored.
                    ReDim Preserve .mudtTENPO_SET(intCount)
                    .mudtTENPO_SET(intCount) = gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(intI).intCd
                End If
            Next intI
        End With

    End Sub
    '************************************************************************************************
    '　機能　　　：部門コードの設定
    '　備考　　　：
    '************************************************************************************************
    Private Sub sub部門_範囲_To_集計()

        Dim intI As Integer         '　　数値番号
        Dim intCount As Integer
        Dim intBumonMax As Integer
        ' Builds the department list the same way as the store list, into the department code
        ' array and WHERE slot 6.
        intBumonMax = gFrmプリント範囲.gFrm部門選択.mintBumon_Max

        With gFrm集計明細
            intCount = -1
            .gPara基本(6).blnWhereFlag = True
            .mudtBUMON_SET = New Integer() {}
            .mintBUMON_Free_MAX = 0
            .mblnBumonFree = True
            For intI = 0 To intBumonMax - 1                             ' UPD 2008/09/10
                If gFrmプリント範囲.gFrm部門選択.mudtBUMON_SET(intI).blnBSEL Then
                    intCount = intCount + 1
                    .mintBUMON_Free_MAX = intCount + 1                      ' UPD 2008/09/04
                    ReDim Preserve .mudtBUMON_SET(intCount)
                    .mudtBUMON_SET(intCount) = gFrmプリント範囲.gFrm部門選択.mudtBUMON_SET(intI).intCd
                End If
            Next intI
        End With

    End Sub
    '************************************************************************************************
    '　機能　　　：仕入先コードの設定
    '　備考　　　：
    '************************************************************************************************
    Private Sub sub仕入先_範囲_To_集計()


        Dim intI As Integer         '　数値番号
        Dim intCount As Integer
        Dim intSiireMax As Integer

        ' Builds the supplier list the same way, using WHERE slot 7 and the supplier selection's
        ' blnSEL flags.
        intSiireMax = gFrmプリント範囲.gFrm仕入選択.mintSiire_Max

        With gFrm集計明細
            intCount = -1
            .gPara基本(7).blnWhereFlag = True
            .mudtSIIRE_SET = New Integer() {}
            .mintSIIRE_Free_MAX = 0
            .mblnSiireFree = True
            For intI = 0 To intSiireMax - 1                                     ' UPD 2008/09/10
                If gFrmプリント範囲.gFrm仕入選択.mudtSiire_SET(intI).blnSEL Then
                    intCount = intCount + 1
                    .mintSIIRE_Free_MAX = intCount + 1  '                                  ' 仕入選択数カウント
                    ReDim Preserve .mudtSIIRE_SET(intCount)
                    .mudtSIIRE_SET(intCount) = gFrmプリント範囲.gFrm仕入選択.mudtSiire_SET(intI).intCd
                End If
            Next intI
        End With

    End Sub
    '************************************************************************************************
    '　機能　　　：メーカーコードの設定
    '　備考　　　：
    '************************************************************************************************
    Private Sub subメーカー_範囲_To_集計()

        Dim intI As Integer         '　数値番号
        Dim intCount As Integer
        Dim intMAKERMax As Integer

        ' Builds the maker list the same way, using WHERE slot 8 and the maker selection's blnSEL
        ' flags.
        intMAKERMax = gFrmプリント範囲.gFrmメーカー選択.mintmaker_Max

        With gFrm集計明細
            intCount = -1
            .gPara基本(8).blnWhereFlag = True
            .mudtMAKER_SET = New Integer() {}
            .mintMAKER_Free_MAX = 0
            .mblnMakerFree = True
            For intI = 0 To intMAKERMax - 1                                     ' UPD 2009/06/17
                If gFrmプリント範囲.gFrmメーカー選択.mudtmaker_SET(intI).blnSEL Then
                    intCount = intCount + 1
                    .mintMAKER_Free_MAX = intCount + 1  '    ' 最小選択数カウント'UPD 2009/06/17
                    ReDim Preserve .mudtMAKER_SET(intCount)
                    .mudtMAKER_SET(intCount) = gFrmプリント範囲.gFrmメーカー選択.mudtmaker_SET(intI).intCd  '' UPD 2009/06/17 
                End If
            Next intI
        End With

    End Sub

    '************************************************************************************************
    '　機能　　　：季節コードの設定'' '2011/02/10
    '　備考　　　：
    '************************************************************************************************
    Private Sub sub季節_範囲_To_集計()

        Dim intI As Integer         '　数値番号
        Dim intCount As Integer
        Dim intKisetuMax As Integer

        ' Builds the season list the same way, using WHERE slot 29 and the season selection's
        ' blnSEL flags.
        intKisetuMax = gFrmプリント範囲.gFrm季節選択.mintKisetu_Max

        With gFrm集計明細
            intCount = -1
            .gPara基本(29).blnWhereFlag = True
            .mudtKISETU_SET = New Integer() {}
            .mintKISETU_Free_MAX = 0
            .mblnKisetuFree = True
            For intI = 0 To intKisetuMax - 1                                     ' UPD 2008/09/10
                If gFrmプリント範囲.gFrm季節選択.mudtKISETU_SET(intI).blnSEL Then
                    intCount = intCount + 1
                    .mintKISETU_Free_MAX = intCount + 1    '  ' 最小選択数カウント'UPD 2009/06/17
                    ReDim Preserve .mudtKISETU_SET(intCount)
                    .mudtKISETU_SET(intCount) = gFrmプリント範囲.gFrm季節選択.mudtKISETU_SET(intI).intCd '' UPD 2009/06/17 
                End If
            Next intI
        End With

    End Sub
    '**************************************************************************************************
    ' 機能: ＰＤＦファイル書き出し処理を行います
    ' 引数: なし
    ' 戻値:
    '*************************************************************************************************
    Private Function subPDFFile_Out() As Integer
        ' ＰＤＦ対象ファイル選択 Call
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し"
        ' The common object's CSV dialog fields are reused for the PDF file: a PDF title, the PDF
        ' folder from the settings, a name ending in .PDF and a PDF filter.
        gobjCommDB.mstrCSV_Write_Path = gstrIniPDF_PATH         ' ＰＤＦファイルパス
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".PDF" ' ＰＤＦファイル名
        gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"       ' 〃フィルター
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"                      ' 〃フィルターチェック用

        ' Every status puts its own message in the bar, and the status is returned unchanged; the
        ' caller treats only 0 as a chosen file.
        gobjCommDB.pfcCSV_Write_Main()            ' ファイル出力名取得

        Dim intCSV_Write_Status As Integer
        intCSV_Write_Status = gobjCommDB.mintCSV_Write_Status

        If intCSV_Write_Status = 0 Then
            ' 出力準備完了
            With gobjCommDB
                If .FncGET_MSG(29, 29) Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)           ' メッセージ更新
        ElseIf intCSV_Write_Status = 1 Then
            '出力対象ファイル名　未設定
            With gobjCommDB
                If .FncGET_MSG(21, 21) Then
                    ' CSV書込みファイルが読込み用と同一です。
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)           ' メッセージ更新
        ElseIf intCSV_Write_Status = 2 Then
            '出力レコード数  =　0件だった場合
            With gobjCommDB
                If .FncGET_MSG(22, 22) Then
                    ' CSV出力データレコードは０件です。
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)           ' メッセージ更新
        Else    ' intCSV_Write_Status = 9 キャンセル
            '　　処理キャンセル
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    ' CSV書き込み処理を中止しました。
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)           ' メッセージ更新
        End If

        Return intCSV_Write_Status
    End Function


#End Region

    Private Sub mFrmSK5999_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' The staff number, staff level and last CSV folder are written back into the initial
        ' settings object before psb共通終了 runs; the level is formatted as a single digit.
        gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast

        ' 終 了処理
        gobjCommDB.psb共通終了()
        '----------------------------------
        ' DB接続 CLOSE処理　＊＊＊オープン済みの物をCloseする。
        '----------------------------------
        If mblnDBOpen Then
            ' The connection is closed only when this form opened it in Load, that is when
            ' mblnDBOpen is True.
            gobjCommDB.mcnnMate.Close()
        End If
        '********************
        gobjCommDB = Nothing
        ' The shared objects and forms are released last; gFrmプリント範囲_Lost checks gFrmプリント範囲 for
        ' Nothing before using it.
        gobjTenpo = Nothing
        gobjDbnri = Nothing
        gobjBunri = Nothing
        gobjBumon = Nothing
        gobjTanto = Nothing
        gobjSiire = Nothing
        gobjMaker = Nothing
        gobjRegmf = Nothing
        gobjSystm = Nothing
        gobjClass = Nothing
        gobjSname = Nothing
        gFrmMs_Get = Nothing
        gFrm集計明細 = Nothing
        gFrmプリント範囲 = Nothing

    End Sub
#End Region
End Class
