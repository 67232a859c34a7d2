'************************************************************************************************
'　機能　　　：SK5999 共通定義（グローバル変数・構造体）
'************************************************************************************************
Public Module mdlSK5999

#Region "構造体"
    '　画面項目定義
    Public Structure udt項目Data
        ''' <summary>
        ''' One entry per screen item; mintFlag, mintNoteFlag and mintToTxtFlag hold the coded kinds
        ''' noted beside them, and the From/To initial values are kept both as strings and as Long.
        ''' </summary>
        Dim mstrName As String
        Dim mintFlag As Integer             ' 0:非表示 1:範囲入力 10,11:選択画面
        Dim mintKey As Integer
        Dim mintPosX As Integer
        Dim mintPosY As Integer
        Dim mintIndex As Integer
        Dim mintTabStop As Integer
        Dim mintHome As Integer
        Dim mintOrder As Integer
        Dim mintNoteFlag As Integer         ' 2:日付
        Dim mstrNoteContents As String
        Dim mintToTxtFlag As Integer        ' 1:To表示
        Dim mstrInitFrom As String
        Dim mstrInitTo As String
        Dim mlngInitFrom As Long
        Dim mlngInitTo As Long
        Dim mintNnsMaxByte As Integer
        Dim mintCopyFlag As Integer
        Dim mstrMemo1 As String
        Dim mstrMemo2 As String
    End Structure

    '　チェックボックス・ラジオボックス定義
    Public Structure udtボックス項目Data
        Dim mintFlag As Integer
        Dim mstrGbxNm As String
        Dim mintLocationX As Integer
        Dim mintLocationY As Integer
        Dim mintSizeWidth As Integer
        Dim mintSizeHeight As Integer
        ''' <summary>
        ''' Each of the six slots, 1 to 6, repeats the same five fields: a Boolean flag, an X and a
        ''' Y position, a caption string and a Boolean check state, so another slot needs all five
        ''' fields added.
        ''' </summary>
        Dim mblnchkNm1Flag As Boolean
        Dim mintchkNm1_X As Integer
        Dim mintchkNm1_Y As Integer
        Dim mstrchkNm1 As String
        Dim mblnchkNm1_Chk As Boolean
        Dim mblnchkNm2Flag As Boolean
        Dim mintchkNm2_X As Integer
        Dim mintchkNm2_Y As Integer
        Dim mstrchkNm2 As String
        Dim mblnchkNm2_Chk As Boolean
        Dim mblnchkNm3Flag As Boolean
        Dim mintchkNm3_X As Integer
        Dim mintchkNm3_Y As Integer
        Dim mstrchkNm3 As String
        Dim mblnchkNm3_Chk As Boolean
        Dim mblnchkNm4Flag As Boolean
        Dim mintchkNm4_X As Integer
        Dim mintchkNm4_Y As Integer
        Dim mstrchkNm4 As String
        Dim mblnchkNm4_Chk As Boolean
        Dim mblnchkNm5Flag As Boolean
        Dim mintchkNm5_X As Integer
        Dim mintchkNm5_Y As Integer
        Dim mstrchkNm5 As String
        Dim mblnchkNm5_Chk As Boolean
        Dim mblnchkNm6Flag As Boolean
        Dim mintchkNm6_X As Integer
        Dim mintchkNm6_Y As Integer
        Dim mstrchkNm6 As String
        Dim mblnchkNm6_Chk As Boolean
    End Structure

    '　帳票ヘッダー定義
    Public Structure udt帳票ヘッダー項目Data
        ''' <summary>
        ''' In VB.NET a Dim list like this gives every name in it the type String, not only the last
        ''' one, so the structure holds 30 string header names, mstrHeaderNm1 to mstrHeaderNm30.
        ''' </summary>
        Dim mstrHeaderNm1, mstrHeaderNm2, mstrHeaderNm3, mstrHeaderNm4, mstrHeaderNm5 As String
        Dim mstrHeaderNm6, mstrHeaderNm7, mstrHeaderNm8, mstrHeaderNm9, mstrHeaderNm10 As String
        Dim mstrHeaderNm11, mstrHeaderNm12, mstrHeaderNm13, mstrHeaderNm14, mstrHeaderNm15 As String
        Dim mstrHeaderNm16, mstrHeaderNm17, mstrHeaderNm18, mstrHeaderNm19, mstrHeaderNm20 As String
        Dim mstrHeaderNm21, mstrHeaderNm22, mstrHeaderNm23, mstrHeaderNm24, mstrHeaderNm25 As String
        Dim mstrHeaderNm26, mstrHeaderNm27, mstrHeaderNm28, mstrHeaderNm29, mstrHeaderNm30 As String
    End Structure

    '　コマンドライン
    Public Structure udtCommandData
        Dim mstrCommand As String
    End Structure

    '　集計キー
    Public Structure udtItemData
        Dim intBUMON As Integer
        Dim intMaker As Integer
        Dim strHINBAN As String
    End Structure
#End Region

#Region "定数"
    Public Const gstrPGMID As String = "SK5999"
    Public Const gstrName As String = "売上履歴問合せ"
    Public Const gstrVER As String = "Ver 1.00"

    '　ファンクションキー色
    Public gcolB表示 As Color = Color.LightSkyBlue
    Public gcolF表示 As Color = Color.Black
    Public gcolB即印字 As Color = Color.LightGreen
    Public gcolF即印字 As Color = Color.Black
    Public gcolBＰＤＦ As Color = Color.Khaki
    Public gcolFＰＤＦ As Color = Color.Black
    Public gcolBＣＳＶ As Color = Color.Plum
    Public gcolFＣＳＶ As Color = Color.Black
#End Region

#Region "共通オブジェクト"
    ''' <summary>
    ''' Module fields are all created when the module is first used, so these shared objects,
    ''' including the three form instances at the end, last for the whole run and stay the same
    ''' instance unless code assigns a new one.
    ''' </summary>
    Public gobjCommDB As New clsCommDB
    ''' <summary>
    ''' Masters given SQL here select a code and a name, filtered by the :kaisya parameter and
    ''' ordered by code; the other masters are built without SQL.
    ''' </summary>
    Public gobjTenpo As New clsマスタ(" SELECT tenpo, name FROM tenpo WHERE kaisya = :kaisya ORDER BY tenpo ")
    Public gobjDbnri As New clsマスタ
    Public gobjBunri As New clsマスタ
    Public gobjBumon As New clsマスタ(" SELECT code, name FROM bumon WHERE kaisya = :kaisya ORDER BY code ")
    Public gobjTanto As New clsマスタ(" SELECT tanto, name FROM tanto WHERE kaisya = :kaisya ORDER BY tanto ")
    Public gobjSiire As New clsマスタ(" SELECT code, name FROM siire WHERE kaisya = :kaisya ORDER BY code ")
    Public gobjMaker As New clsマスタ
    Public gobjSyohn As New clsマスタ
    Public gobjKmf As New clsマスタ
    Public gobjClass As New clsマスタ
    ''' <summary>
    ''' sname alone is keyed by two columns, main and sub; after start-up the test data has four
    ''' gdtbsname rows with MAIN 1303.
    ''' </summary>
    Public gobjSname As New clsマスタ(" SELECT main, sub, name FROM sname WHERE kaisya = :kaisya ORDER BY main, sub ")
    Public gobjRegmf As New clsマスタ
    Public gobjSystm As New clsシステム
    Public gobj日付管理 As New cls日付管理
    Public gFrmMs_Get As New mFrmMs_Get
    Public gFrm集計明細 As New Frm集計明細.mFrm集計明細
    Public gFrmプリント範囲 As New Frmプリント範囲.mFrmプリント範囲
#End Region

#Region "初期設定値"
    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gstrIni名称 As String
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String
    Public glngIni担当者 As Long
    Public gintInt複数起動 As Integer
    Public gstrIniオラクル As String
    Public gstrIniCSV_READ_PATH As String
    Public gstrIniCSV_READ_PATHLast As String
    Public gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH As String
    Public gstrIniCSV_WRITE_PATHLast As String
    Public gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH As String
    Public gstrIniPDF_PATH As String
    Public gstrIniLOG_PATH As String
    Public gstrIniLOG As String
    Public gintIni端末Level As Integer
    Public gintIni担当Level As Integer
    Public gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord As Integer
    Public gintIniPrintNo As Integer
    Public gintIni検索 As Integer
    Public gintIni処理店舗 As Integer
    Public gstrIniプリンター As String
    ''' <summary>
    ''' 2 starts weeks on Monday and 1 on Sunday: with 2, 2026/12/15 falls in the week 12/14 to
    ''' 12/20; with 1, it falls in 12/13 to 12/19.
    ''' </summary>
    Public gintIni週開始曜日 As Integer
    Public gintIni下代表示 As Integer
    Public gintIniTotalPage As Integer
#End Region

#Region "実行時の値"
    Public gintSTART_Date As Integer                ' 開始日付 yyyymmdd
    Public gintSTART_Time As Integer                ' 開始時刻 hhmmss
    Public gint処理タイプ As Integer
    Public gint期首 As Integer
    ''' <summary>
    ''' Month ranges end on this day: with 20, 2026/12/10 lies in 11/21 to 12/20 and 12/25 in 12/21
    ''' to 2027/01/20; 0 gives the calendar month, and 30 in February runs from 1/31 to 2/28.
    ''' </summary>
    Public gint締日 As Integer
    Public gintRbn1_Type As Integer                 ' 1:ベスト 2:ワースト
    Public gintRbn2_Type As Integer                 ' 1:日次 2:週 3:月次
    Public gintRbn3_Type As Integer                 ' 1:売上額 2:売上数
    Public gintLANK As Integer
    ''' <summary>
    ''' Reference date as yyyymmdd; fnc帳票行_Get counts each item's days from its SSDATE up to this
    ''' date.
    ''' </summary>
    Public gintMainDate As Integer
    ''' <summary>
    ''' Period actually reported, as yyyymmdd: in weekly mode with Sunday as week start, reference
    ''' date 2026/12/10 gives 20261206 to 20261212.
    ''' </summary>
    Public gintS_Date As Integer
    Public gintE_Date As Integer
    Public gintPrintType As Integer                 ' 1:画面 2:プリンター 3:ＰＤＦ
    Public gintBUMON_Co As Integer
    Public gstrAPL_PATH As String
    Public gstrPrinterNm As String
    Public gHeaderTitle As String

    Public gdtbMain As New DataTable
    Public gdtbHINBAN As New DataTable
    Public gdtbTenpo As New DataTable
    Public gdtbSiire As New DataTable
    Public gdtbTanto As New DataTable
    ''' <summary>
    ''' fnc帳票行_Get looks departments up here with Rows.Find, which needs a primary key on the
    ''' department code, and shows the NM column after the code.
    ''' </summary>
    Public gdtbBumon As New DataTable
    Public gdtbsname As New DataTable
    Public gItemData As udtItemData

    ''' <summary>
    ''' VB arrays are declared by upper bound, so these hold 24, 3, 4, 5 and 6 entries, indexed from
    ''' 0.
    ''' </summary>
    Public gudt項目Data(23) As udt項目Data
    Public gudtチェックボックス項目Data(2) As udtボックス項目Data
    Public gudtラジオボックス項目Data(3) As udtボックス項目Data
    Public gudt帳票ヘッダー項目Data(4) As udt帳票ヘッダー項目Data
    Public gudtCommandData(5) As udtCommandData
#End Region

End Module
