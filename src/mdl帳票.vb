'************************************************************************************************
'　機能　　　：帳票・ＣＳＶの行編集
'************************************************************************************************
Public Module mdl帳票

    '************************************************************************************************
    '　機能　　　：gdtbMain の１行を帳票の列（帳票ヘッダー１の順、29列）の値へ
    '************************************************************************************************
    Public Function fnc帳票行_Get(ByVal dRow As DataRow) As String()
        Dim d As Func(Of String, Decimal) = Function(s) CDec(dRow(s))
        ' Gross profit is sales less cost: 53460 − 29700 gives 23760, and its rate below is 23760
        ' / 53460 × 100, shown as 44.4.
        Dim dec粗利 As Decimal = d("U_URKEI") - d("U_DKEI")
        Dim dRowB As DataRow = gdtbBumon.Rows.Find(dRow("BUMON"))
        Dim lng日数 As Long = 0
        ' Days stay 0 when SSDATE is 0 or less; otherwise DateDiff counts whole days from SSDATE
        ' to gintMainDate, negative when SSDATE is later.
        If d("SSDATE") > 0 Then lng日数 = DateDiff(DateInterval.Day, cls日付管理.fnc日付(CInt(d("SSDATE"))), cls日付管理.fnc日付(gintMainDate))

        ' Returns 29 strings; every ratio goes through fnc割, so a zero divisor prints 0.0, and
        ' U_KOSU / (U_KOSU + Z_KOSU) × 100 gives 100.0 for U_KOSU 5 and Z_KOSU 0.
        Return {Format(d("T_LANK"), "0"), Format(d("U_LANK"), "0"),
            dRow("BUMON") & If(dRowB Is Nothing, "", " " & CStr(dRowB("NM"))),
            CStr(dRow("MAKER")), CStr(dRow("HINBAN")), CStr(dRow("NAME")),
            Format(d("DKIN"), "0"), Format(fnc割(d("UKIN"), d("DKIN")) * 100, "0.0"),
            Format(d("S_KOSU"), "0"), Format(d("S_DKEI"), "0"), Format(d("SH_KOSU"), "0"),
            Format(d("U_KOSU"), "0"), Format(d("U_URKEI"), "0"), Format(dec粗利, "0"),
            Format(fnc割(d("U_UNEBIK"), d("U_UKEI")) * 100, "0.0"), Format(fnc割(dec粗利, d("U_URKEI")) * 100, "0.0"),
            Format(d("Z_KOSU"), "0"), CStr(lng日数),
            Format(fnc割(d("U_KOSU"), d("Z_KOSU")), "0.00"), Format(fnc割(d("U_URKEI"), d("Z_UKEI")), "0.00"),
            Format(fnc割(d("U_KOSU"), d("U_KOSU") + d("Z_KOSU")) * 100, "0.0"),
            Format(d("3W_KOSU"), "0"), Format(d("3W_URKEI"), "0"), Format(d("2W_KOSU"), "0"), Format(d("2W_URKEI"), "0"),
            Format(d("1W_KOSU"), "0"), Format(d("1W_URKEI"), "0"), Format(d("0W_KOSU"), "0"), Format(d("0W_URKEI"), "0")}
    End Function

    '***  割算（０除算は０）
    Private Function fnc割(ByVal dec1 As Decimal, ByVal dec2 As Decimal) As Decimal
        ' Decimal division by zero throws, so a zero divisor returns 0 instead.
        Return If(dec2 = 0, 0D, dec1 / dec2)
    End Function
End Module
