Namespace Frmプリント範囲
    '***  選択行（コード・名称・グループと選択状態。blnTSEL/blnBSEL/blnGSEL は blnSEL の別名）
    Public Structure udt選択
        ''' <summary>
        ''' blnSEL is the only stored flag. The three read-only properties return it under other
        ''' names.
        ''' </summary>
        Dim blnSEL As Boolean
        Dim intCd As Integer
        Dim strNm As String
        ''' <summary>
        ''' Taken from the third query column. Every query here except the store one returns 0 for
        ''' it.
        ''' </summary>
        Dim intGrp As Integer
        ReadOnly Property blnTSEL As Boolean
            Get
                Return blnSEL
            End Get
        End Property
        ReadOnly Property blnBSEL As Boolean
            Get
                Return blnSEL
            End Get
        End Property
        ReadOnly Property blnGSEL As Boolean
            Get
                Return blnSEL
            End Get
        End Property
    End Structure

    '************************************************************************************************
    '　機能　　　：選択画面の共通部（初回にマスタを読み、コード・名称を一覧し、選択を保持する）
    '************************************************************************************************
    Public Class mFrm選択
        Inherits Form
        ''' <summary>
        ''' Number of loaded rows; mudtSET holds indices 0 to mintMax - 1.
        ''' </summary>
        Protected mintMax As Integer
        Protected mudtSET() As udt選択 = {}
        ''' <summary>
        ''' Bound to :main only for queries that contain it, and only on the first load.
        ''' </summary>
        Public mintMain As Integer
        Public lst選択 As New CheckedListBox With {.Dock = DockStyle.Fill, .CheckOnClick = True, .IntegralHeight = False}
        Dim btn確定 As New Button With {.Text = "確定", .Dock = DockStyle.Bottom, .Height = 32, .DialogResult = DialogResult.OK}
        Dim mstrSQL As String
        Dim mblnLoad As Boolean

        Public Sub New(ByVal strTitle As String, ByVal strSQL As String)
            Text = strTitle
            mstrSQL = strSQL
            ClientSize = New Size(360, 420)
            StartPosition = FormStartPosition.CenterParent
            MinimizeBox = False
            MaximizeBox = False
            ShowInTaskbar = False
            Controls.AddRange({lst選択, btn確定})
            AcceptButton = btn確定
        End Sub

        '***  選択画面表示（初回はマスタ読込み、確定時のみ選択を保存）
        Public Sub sub選択(ByVal frm As mFrmプリント範囲)
            ' The master query runs once per instance. Later calls reuse its rows and the
            ' selections kept from earlier.
            If Not mblnLoad Then
                Dim cmd As New OracleClient.OracleCommand(mstrSQL, frm.mcnnMate)
                cmd.Parameters.AddWithValue("kaisya", gintIni会社)
                ' Parameters are bound by name: :kaisya always, and :main only when the SQL
                ' contains it.
                If mstrSQL.Contains(":main") Then cmd.Parameters.AddWithValue("main", mintMain)
                Dim drd As OracleClient.OracleDataReader = cmd.ExecuteReader()
                While drd.Read()
                    ' The array grows by one per row, so after 3 rows it holds indices 0 to 2 and
                    ' mintMax is 3.
                    ReDim Preserve mudtSET(mintMax)
                    mudtSET(mintMax).intCd = CInt(drd.GetValue(0))
                    mudtSET(mintMax).strNm = CStr(drd.GetValue(1))
                    mudtSET(mintMax).intGrp = CInt(drd.GetValue(2))
                    mintMax += 1
                End While
                drd.Close()
                mblnLoad = True
            End If
            lst選択.Items.Clear()
            For I As Integer = 0 To mintMax - 1
                lst選択.Items.Add(fnc行表示(mudtSET(I)), mudtSET(I).blnSEL)
            Next
            ' Only OK copies the checks back. Any other close discards the changes made in the
            ' list.
            If ShowDialog(frm) = DialogResult.OK Then
                For I As Integer = 0 To mintMax - 1
                    mudtSET(I).blnSEL = lst選択.GetItemChecked(I)
                Next
                ' Runs only after a confirmed selection.
                sub確定後()
            End If
        End Sub

        '***  一覧の行表示
        Protected Overridable Function fnc行表示(ByVal udt As udt選択) As String
            ' The code is padded to five digits and followed by two spaces and the name, so code
            ' 42 starts with "00042  ".
            Return Format(udt.intCd, "00000") & "  " & udt.strNm
        End Function

        '***  確定後処理
        Protected Overridable Sub sub確定後()
        End Sub
    End Class

    Public Class mFrm店舗選択
        Inherits mFrm選択
        Public mudtGROUP_SET() As udt選択 = {}
        Public Sub New()
            ' The columns must come in the order code, name, group.
            MyBase.New("店舗選択", " SELECT tenpo, name, grp FROM tenpo WHERE kaisya = :kaisya ORDER BY tenpo ")
        End Sub
        Public ReadOnly Property mintTenpo_Max As Integer
            Get
                Return mintMax
            End Get
        End Property
        Public ReadOnly Property mudtTENPO_SET As udt選択()
            Get
                Return mudtSET
            End Get
        End Property
        Protected Overrides Function fnc行表示(ByVal udt As udt選択) As String
            ' Appends the group, so a store in group 3 ends with "  (G3)".
            Return MyBase.fnc行表示(udt) & "  (G" & udt.intGrp & ")"
        End Function
        '***  選択店舗のグループを立てる
        Protected Overrides Sub sub確定後()
            ' Rebuilt from scratch and indexed by group number. Entries for groups with no
            ' selected store keep blnSEL False.
            mudtGROUP_SET = {}
            For I As Integer = 0 To mintMax - 1
                If mudtSET(I).blnSEL Then
                    ' The array grows only to the largest selected group, so selecting group 3
                    ' makes its length at least 4.
                    If mudtSET(I).intGrp >= mudtGROUP_SET.Length Then ReDim Preserve mudtGROUP_SET(mudtSET(I).intGrp)
                    mudtGROUP_SET(mudtSET(I).intGrp).blnSEL = True
                    mudtGROUP_SET(mudtSET(I).intGrp).intCd = mudtSET(I).intGrp
                End If
            Next
        End Sub
    End Class

    Public Class mFrm部門選択
        Inherits mFrm選択
        Public Sub New()
            ' The literal 0 fills the group column.
            MyBase.New("部門選択", " SELECT code, name, 0 FROM bumon WHERE kaisya = :kaisya ORDER BY code ")
        End Sub
        Public ReadOnly Property mintBumon_Max As Integer
            Get
                Return mintMax
            End Get
        End Property
        Public ReadOnly Property mudtBUMON_SET As udt選択()
            Get
                Return mudtSET
            End Get
        End Property
    End Class

    Public Class mFrm季節選択
        Inherits mFrm選択
        Public Sub New()
            ' mintMain must be set before the first display, because it fills :main.
            MyBase.New("季節選択", " SELECT sub, name, 0 FROM sname WHERE kaisya = :kaisya AND main = :main ORDER BY sub ")
        End Sub
        Public ReadOnly Property mintKisetu_Max As Integer
            Get
                Return mintMax
            End Get
        End Property
        Public ReadOnly Property mudtKISETU_SET As udt選択()
            Get
                Return mudtSET
            End Get
        End Property
    End Class

    Public Class mFrmメーカー選択
        Inherits mFrm選択
        Public Sub New()
            MyBase.New("メーカー選択", " SELECT code, name, 0 FROM maker WHERE kaisya = :kaisya ORDER BY code ")
        End Sub
        Public ReadOnly Property mintmaker_Max As Integer
            Get
                Return mintMax
            End Get
        End Property
        Public ReadOnly Property mudtmaker_SET As udt選択()
            Get
                Return mudtSET
            End Get
        End Property
    End Class

    Public Class mFrm仕入選択
        Inherits mFrm選択
        Public Sub New()
            MyBase.New("仕入先選択", " SELECT code, name, 0 FROM siire WHERE kaisya = :kaisya ORDER BY code ")
        End Sub
        Public ReadOnly Property mintSiire_Max As Integer
            Get
                Return mintMax
            End Get
        End Property
        Public ReadOnly Property mudtSiire_SET As udt選択()
            Get
                Return mudtSET
            End Get
        End Property
    End Class
End Namespace
