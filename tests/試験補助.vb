Imports System.Reflection
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

'************************************************************************************************
'　機能　　　：試験補助　プログラムを Main と同じく起動し、開いている画面へタイマーから操作する
'************************************************************************************************
Public Module 試験補助
    ''' <summary>
    ''' Holds the first-seen values of mdlSK5999's shared fields. It is filled once, on the first
    ''' run, and reused to reset those fields before every later run, so state left by one test does
    ''' not reach the next. The assembly attribute turns off parallel tests, so only one run touches
    ''' these fields at a time.
    ''' </summary>
    Private mdicInit As Dictionary(Of FieldInfo, Object)

    '************************************************************************************************
    '　機能　　　：起動（各手順は UI スレッドで 100ms 毎に呼ばれ、True を返すと次へ進む）
    '************************************************************************************************
    Public Sub sub起動(ByVal ParamArray steps() As Func(Of Boolean))
        ' objErr and intStep are written by the timer on the UI thread and read by the test thread
        ' only after Join returns.
        Dim objErr As Exception = Nothing
        Dim intStep As Integer = 0
        Dim th As New Threading.Thread(
            Sub()
                Try
                    Call sub共通初期化()
                    ' With ThrowException, an exception raised in an event handler is thrown out
                    ' of Application.Run into the Catch below instead of going to the
                    ' ThreadException handler.
                    Application.SetUnhandledExceptionMode(UnhandledExceptionMode.ThrowException)
                    ' A Windows Forms timer ticks on the thread that created it, which is this
                    ' thread's message loop, so steps can use the forms directly.
                    Dim tmr As New Timer With {.Interval = 100}
                    AddHandler tmr.Tick,
                        Sub()
                            Try
                                ' Once a step has failed, no more steps run; each tick only closes
                                ' the top form until Application.Run can return.
                                If objErr IsNot Nothing Then
                                    fnc全画面閉じる()                   ' 失敗後は最前面の画面から順に閉じる
                                ElseIf intStep < steps.Length AndAlso steps(intStep)() Then
                                    intStep += 1
                                End If
                            Catch ex As Exception
                                objErr = ex
                            End Try
                        End Sub
                    tmr.Start()
                    ' Blocks until the mFrmSK5999 form closes, normally because of the test's last
                    ' step.
                    Application.Run(New mFrmSK5999)
                    tmr.Stop()
                Catch ex As Exception
                    objErr = ex
                End Try
            End Sub)
        ' A background thread does not keep the test process alive if it is still running when
        ' Join times out.
        th.IsBackground = True
        ' Windows Forms needs a single-threaded apartment.
        th.SetApartmentState(Threading.ApartmentState.STA)
        th.Start()
        ' Waits up to 120000 ms (two minutes); on timeout, the message names the step that was
        ' reached.
        Assert.True(th.Join(120000), "時間切れ：手順 " & intStep)
        If objErr IsNot Nothing Then Throw New Exception("手順 " & intStep, objErr)
        ' Also fails if the main form closed before every step had returned True.
        Assert.Equal(steps.Length, intStep)
    End Sub

    '　共通変数を初期値へ戻し、表・画面は新しく作る（FormClosed が Nothing にするため）
    Private Sub sub共通初期化()
        ' Reading gstr初期設定 ensures the INI file is copied into place before the fields are reset.
        Dim strIni As String = gstr初期設定
        ' Constant fields are left out because SetValue cannot write them.
        Dim fields() As FieldInfo = GetType(mdlSK5999).GetFields().Where(Function(f) Not f.IsLiteral).ToArray
        If mdicInit Is Nothing Then mdicInit = fields.ToDictionary(Function(f) f, Function(f) f.GetValue(Nothing))
        For Each f As FieldInfo In fields
            Dim obj As Object = mdicInit(f)
            ' Stored DataTable and Form values are replaced by new instances of the field's
            ' declared type, which needs a public parameterless constructor. Other values are
            ' restored as they are.
            If TypeOf obj Is DataTable OrElse TypeOf obj Is Form Then obj = Activator.CreateInstance(f.FieldType)
            f.SetValue(Nothing, obj)
        Next
    End Sub

    '************************************************************************************************
    '　機能　　　：最前面の画面を閉じる（1回に1画面）。最後の画面（範囲画面）を閉じた時 True
    '************************************************************************************************
    Public Function fnc全画面閉じる() As Boolean
        ' The main form is excluded, so it closes only through the test's own steps. Last is taken
        ' to be the most recently opened form.
        Dim frms As List(Of Form) = Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible AndAlso Not TypeOf f Is mFrmSK5999).ToList
        If frms.Count = 0 Then Return True
        ' For example, with two forms open, the last one is closed and False is returned; on the
        ' next call one remains, and closing it returns True.
        Return fnc閉じる(frms.Last) AndAlso frms.Count = 1
    End Function

    '　画面を閉じる（Close は他のモーダル画面がアクティブの間は効かない：ウィンドウマネージャーが切り替えるまで待つ）
    Public Function fnc閉じる(ByVal frm As Form) As Boolean
        Dim act As Form = Form.ActiveForm
        ' Returns False without closing, so a timer step can try again on a later tick.
        If act IsNot Nothing AndAlso act IsNot frm AndAlso act.Modal Then Return False
        frm.Close()
        Return True
    End Function

    '************************************************************************************************
    '　機能　　　：最前面の画面（型 T、表示中のもの）。無ければ Nothing
    '************************************************************************************************
    Public Function fnc画面(Of T As Form)() As T
        ' When several visible forms of type T are open, the most recently opened one is returned.
        Return Application.OpenForms.OfType(Of T).LastOrDefault(Function(f) f.Visible)
    End Function

    '************************************************************************************************
    '　機能　　　：表示中のメッセージボックスの本文。無ければ Nothing
    '************************************************************************************************
    Public Function fncメッセージ() As String
        For Each frm As Form In Application.OpenForms
            If frm.GetType.Name = "MessageBoxForm" AndAlso frm.Visible Then
                ' The text is read by reflection from the form's non-public instance field
                ' msgbox_text.
                Return CStr(frm.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm))
            End If
        Next
        Return Nothing
    End Function

    '************************************************************************************************
    '　機能　　　：メッセージボックスが出ていれば本文を返して閉じる（OK を押すのと同じ）
    '************************************************************************************************
    Public Function fncメッセージ閉じる(ByRef strMsg As String) As Boolean
        strMsg = fncメッセージ()
        If strMsg Is Nothing Then Return False
        ' strMsg keeps the text even when the close is refused because another modal form is
        ' active, so the caller can retry.
        Return fnc閉じる(Application.OpenForms.Cast(Of Form).Last(Function(f) f.GetType.Name = "MessageBoxForm"))
    End Function

    '　開いている画面でキーを押す（Return は確定ボタン、Tab は次の項目へ。手順を戻してから押す：モーダル画面の中でも次へ進めるように）
    Public Function fncキー(Of T As Form)(ByVal key As Keys) As Func(Of Boolean)
        Return Function()
                   Dim frm As T = fnc画面(Of T)()
                   ' Waits while a message box is showing, and, for the range form, while a
                   ' selection dialog is open, so the key is not sent to a form behind them.
                   If frm Is Nothing OrElse fncメッセージ() IsNot Nothing Then Return False
                   If TypeOf frm Is Frmプリント範囲.mFrmプリント範囲 AndAlso fnc画面(Of Frmプリント範囲.mFrm選択)() IsNot Nothing Then Return False
                   ' The step counts as done as soon as the action is posted, not when it
                   ' finishes.
                   frm.BeginInvoke(New MethodInvoker(
                       Sub()
                           If key = Keys.Return Then
                               ' AcceptButton must be a Button, or the cast throws.
                               CType(frm.AcceptButton, Button).PerformClick()
                           ElseIf key = Keys.Tab Then
                               frm.SelectNextControl(frm.ActiveControl, True, True, True, True)
                           Else
                               ' Any other key, such as F1 or F5, calls the protected OnKeyDown
                               ' through reflection, which raises the form's KeyDown handlers.
                               GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm, {New KeyEventArgs(key)})
                           End If
                       End Sub))
                   Return True
               End Function
    End Function

    '　選択画面（型 T）で行をチェックして確定
    Public Function fnc選択確定(Of T As Frmプリント範囲.mFrm選択)(ByVal ParamArray intRow() As Integer) As Func(Of Boolean)
        Return Function()
                   Dim frm = fnc画面(Of T)()
                   If frm Is Nothing Then Return False
                   For Each I As Integer In intRow
                       ' Row indexes start at 0. If the Return step returns False, this whole step
                       ' is repeated, and checking an already checked row again changes nothing.
                       frm.lst選択.SetItemChecked(I, True)
                   Next
                   Return fncキー(Of T)(Keys.Return)()
               End Function
    End Function

    '　メッセージボックスの本文を確かめて閉じる
    Public Function fncメッセージ確認(ByVal strMsg As String) As Func(Of Boolean)
        Return Function()
                   Dim str As String = Nothing
                   If Not fncメッセージ閉じる(str) Then Return False
                   ' A mismatch throws here. The timer's Catch stores the exception and the run
                   ' stops.
                   Assert.Equal(strMsg, str)
                   Return True
               End Function
    End Function

    '　プログラムが読む初期設定ファイル（Application.StartupPath は試験ホストのフォルダ：試験出力の INI を初回に写す）
    Private mblnIni As Boolean
    ''' <summary>
    ''' The copy happens once per process. It overwrites any existing file so the program reads the
    ''' INI file from the test output.
    ''' </summary>
    Public ReadOnly Property gstr初期設定 As String
        Get
            Dim strIni As String = IO.Path.Combine(Application.StartupPath, "INI")
            If Not mblnIni Then
                IO.Directory.CreateDirectory(strIni)
                IO.File.Copy(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(mFrmSK5999).Assembly.Location), "INI", "初期設定.xml"), IO.Path.Combine(strIni, "初期設定.xml"), True)
                mblnIni = True
            End If
            Return IO.Path.Combine(strIni, "初期設定.xml")
        End Get
    End Property
End Module
