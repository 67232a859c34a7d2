Imports System.Data.OracleClient
'************************************************************************************************
'　機能　　　：共通クラス（初期設定・DB接続・メッセージ・CSV書出し・ログ）
'************************************************************************************************
Public Class clsCommDB

    '　初期設定ファイル（INI\初期設定.xml）の項目
    Public Structure Xml初期設定Data
        Dim Xml会社 As String
        Dim Xml店舗 As String
        Dim Xml名称 As String
        Dim Xml端末 As String
        Dim Xml端末名称 As String
        Dim Xml担当者 As String
        Dim Xml複数起動 As String
        Dim Xmlオラクル As String
        Dim XmlCSV_READ_PATH As String
        Dim XmlCSV_READ_PATHLast As String
        Dim XmlCSV_READ_Last As String
        Dim XmlCSV_WRITE_PATH As String
        Dim XmlCSV_WRITE_PATHLast As String
        Dim XmlCSV_WRITE_Last As String
        Dim XmlEXCEL_PATH As String
        Dim XmlPDF_PATH As String
        Dim XmlLOG_PATH As String
        Dim XmlLOG As String
        Dim Xml端末Level As String
        Dim Xml担当Level As String
        Dim XmlメンテMode As String
        Dim Xml実行チェック As String
        Dim XmlSuperPassWord As String
        Dim XmlPrintNo As String
        Dim Xml検索 As String
        Dim Xml処理店舗 As String
        Dim Xmlプリンター As String
        Dim Xml週開始曜日 As String
        Dim Xml下代表示 As String
        Dim XmlTotalPage As String
    End Structure

    ''' <summary>
    ''' Base folder for the settings file. It must be set before pfc共通開始 or psb共通終了 is called,
    ''' because both build the path "&lt;mstrPATH&gt;\INI\初期設定.xml" from it.
    ''' </summary>
    Public mstrPATH As String
    ''' <summary>
    ''' pfcDBOpen creates and opens this connection. pfcGetSysdate and FncGET_MSG run their commands
    ''' on it, so it must already be open when they are called.
    ''' </summary>
    Public mcnnMate As OracleConnection
    Public Xml初期設定 As Xml初期設定Data
    ''' <summary>
    ''' pfcGetSysdate fills this and mintSYSDATE_Time with the database server's clock, not the
    ''' local machine's.
    ''' </summary>
    Public mintSYSDATE As Integer                   ' yyyymmdd
    Public mintSYSDATE_Time As Integer              ' hhmmss
    ''' <summary>
    ''' FncGET_MSG writes the message text here only when a row is found. On a miss the previous
    ''' text stays.
    ''' </summary>
    Public mstrMsg_1 As String

    ''' <summary>
    ''' The caller fills the title, path, name, filter and extension fields before
    ''' pfcCSV_Write_Main. The method reports back through mstrCSV_Write_File_Name and
    ''' mintCSV_Write_Status.
    ''' </summary>
    Public mstrCSV_Write_Title As String
    Public mstrCSV_Write_Path As String
    Public mstrCSV_Write_Name As String
    Public mstrCSV_Write_Filter As String
    Public mstrCSV_Write_Filter_Chk As String
    Public mstrCSV_Write_File_Name As String
    Public mintCSV_Write_Status As Integer          ' 0:準備完了 1:ファイル名なし 9:キャンセル

    ''' <summary>
    ''' One encoding is used for reading and writing the settings file, appending CSV text and
    ''' writing the error log.
    ''' </summary>
    Dim Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' pfc共通開始 and psb共通終了 share this serializer, so the settings file is read and written in the
    ''' same element layout, one element per structure field.
    ''' </summary>
    Dim serializer As New Xml.Serialization.XmlSerializer(GetType(Xml初期設定Data))

    '************************************************************************************************
    '　機能　　　：共通開始処理（初期設定ファイルの読込み）
    '************************************************************************************************
    Public Function pfc共通開始(ByVal obj As Object) As Boolean
        Try
            ' Any failure, such as a missing file or bad XML, is caught and returns False. Xml初期設定
            ' then keeps whatever it held before the call.
            Using sr As New System.IO.StreamReader(mstrPATH & "\INI\初期設定.xml", Shift_JIS)
                Xml初期設定 = CType(serializer.Deserialize(sr), Xml初期設定Data)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    '************************************************************************************************
    '　機能　　　：共通終了処理（初期設定ファイルの書込み）
    '************************************************************************************************
    Public Sub psb共通終了()
        ' The file is overwritten (append False) with the current Xml初期設定, so settings changed
        ' during the run are saved. There is no Try, so write errors reach the caller.
        Using sw As New System.IO.StreamWriter(mstrPATH & "\INI\初期設定.xml", False, Shift_JIS)
            serializer.Serialize(sw, Xml初期設定)
        End Using
    End Sub

    '************************************************************************************************
    '　機能　　　：DB接続
    '************************************************************************************************
    Public Function pfcDBOpen() As Boolean
        Try
            ' The connection string comes from the settings file, so pfc共通開始 must succeed first.
            ' Each call replaces mcnnMate with a new connection object.
            mcnnMate = New OracleConnection(Xml初期設定.Xmlオラクル)
            mcnnMate.Open()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    '************************************************************************************************
    '　機能　　　：DBの日付・時刻取得
    '************************************************************************************************
    Public Sub pfcGetSysdate()
        ' Both values come from one CURRENT_TIMESTAMP in a single row, so the date and the time
        ' belong to the same moment.
        Dim cmd As New OracleCommand(" SELECT TO_CHAR(CURRENT_TIMESTAMP,'YYYYMMDD'), TO_CHAR(CURRENT_TIMESTAMP,'HH24MISS') FROM DUAL ", mcnnMate)
        Dim drd As OracleDataReader = cmd.ExecuteReader()
        If drd.Read() Then
            ' TO_CHAR returns digit strings, and CInt turns them into yyyymmdd and hhmmss
            ' integers. If no row is read, both fields keep their old values.
            mintSYSDATE = CInt(drd.GetValue(0))
            mintSYSDATE_Time = CInt(drd.GetValue(1))
        End If
        drd.Close()
    End Sub

    '************************************************************************************************
    '　機能　　　：メッセージマスタ読込み（intFrom のメッセージを mstrMsg_1 へ）
    '************************************************************************************************
    Public Function FncGET_MSG(ByVal intFrom As Integer, ByVal intTo As Integer) As Boolean
        Dim cmd As New OracleCommand(" SELECT msg FROM msgmf WHERE msgno = :msgno ", mcnnMate)
        cmd.Parameters.AddWithValue("msgno", intFrom)
        ' ExecuteScalar returns the first column of the first row. It gives Nothing when no row
        ' matches and DBNull when msg is NULL, and both cases return False.
        Dim obj As Object = cmd.ExecuteScalar()
        If obj Is Nothing OrElse IsDBNull(obj) Then
            Return False
        End If
        mstrMsg_1 = CStr(obj)
        Return True
    End Function

    '************************************************************************************************
    '　機能　　　：書出しファイル名取得
    '************************************************************************************************
    Public Sub pfcCSV_Write_Main()
        Using dlg As New SaveFileDialog
            dlg.Title = mstrCSV_Write_Title
            dlg.InitialDirectory = mstrCSV_Write_Path
            dlg.FileName = mstrCSV_Write_Name
            dlg.Filter = mstrCSV_Write_Filter
            ' Cancelling sets status 9 and leaves mstrCSV_Write_File_Name and mstrCSV_Write_Path
            ' unchanged.
            If dlg.ShowDialog() <> DialogResult.OK Then
                mintCSV_Write_Status = 9
            ElseIf dlg.FileName.Trim = "" Then
                mintCSV_Write_Status = 1
            Else
                mstrCSV_Write_File_Name = dlg.FileName
                ' The extension check ignores case. With ".csv" as the check value, "DATA" becomes
                ' "DATA.csv", while "data.CSV" is kept as typed.
                If Not mstrCSV_Write_File_Name.ToUpper.EndsWith(mstrCSV_Write_Filter_Chk.ToUpper) Then
                    mstrCSV_Write_File_Name = mstrCSV_Write_File_Name & mstrCSV_Write_Filter_Chk
                End If
                ' The chosen folder is stored back, so the next call opens the dialog in that
                ' folder.
                mstrCSV_Write_Path = System.IO.Path.GetDirectoryName(mstrCSV_Write_File_Name)
                ' Creating or truncating the file here means later pfcCSV_Write_Item calls append
                ' to an empty file, not to an earlier export.
                System.IO.File.WriteAllText(mstrCSV_Write_File_Name, "")
                mintCSV_Write_Status = 0
            End If
        End Using
    End Sub

    '************************************************************************************************
    '　機能　　　：書出しファイルへの追記（blnLine=True で改行）
    '************************************************************************************************
    Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnLine As Boolean, ByVal strItem As String) As Boolean
        Try
            ' Each call opens, appends and closes the file. Items passed with blnLine False are
            ' joined with no separator, so the caller supplies commas. True ends the record with
            ' CRLF.
            System.IO.File.AppendAllText(mstrCSV_Write_File_Name, strItem & If(blnLine, vbCrLf, ""), Shift_JIS)
            Return True
        Catch ex As Exception
            ' The failing file name is logged as the text, under the caller's program id.
            Call psbログ出力ERR(strPGMID, mstrCSV_Write_File_Name, ex)
            Return False
        End Try
    End Function

    '************************************************************************************************
    '　機能　　　：エラーログ出力
    '************************************************************************************************
    Public Sub psbログ出力ERR(ByVal strPGMID As String, ByVal strText As String, ByVal ex As Exception)
        ' The log line takes the form "timestamp,program id,text", with ",message" added only when
        ' an exception is given.
        Dim strLine As String = Format(Now, "yyyy/MM/dd HH:mm:ss") & "," & strPGMID & "," & strText
        If ex IsNot Nothing Then
            strLine = strLine & "," & ex.Message
        End If
        ' CreateDirectory does nothing if the folder already exists. Each program id gets its own
        ' "<id>_ERR.log" in the log folder.
        System.IO.Directory.CreateDirectory(Xml初期設定.XmlLOG_PATH)
        System.IO.File.AppendAllText(Xml初期設定.XmlLOG_PATH & "\" & strPGMID & "_ERR.log", strLine & vbCrLf, Shift_JIS)
    End Sub

End Class
