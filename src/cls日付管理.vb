'************************************************************************************************
'　機能　　　：日付管理（週範囲・締日による月範囲）
'************************************************************************************************
Public Class cls日付管理
    ''' <summary>
    ''' The numbering matches VB Weekday with its default Sunday start, which is what Fnc日付範囲取得
    ''' compares against.
    ''' </summary>
    Public mint週開始 As Integer            ' 1:日曜 ～ 7:土曜
    Public mint期首 As Integer
    Public mint締日 As Integer              ' 0, 31以上:月末
    Public mintStartDate As Integer         ' yyyymmdd
    Public mintEndDate As Integer
    Public mintStart週日付 As Integer
    Public mintEnd週日付 As Integer
    Public mintStart月日付 As Integer
    Public mintEnd月日付 As Integer

    '************************************************************************************************
    '　機能　　　：開始日を含む週の初日～終了日を含む週の末日
    '************************************************************************************************
    Public Function Fnc日付範囲取得() As Boolean
        Dim dtmStart As Date = fnc日付(mintStartDate)
        Dim dtmEnd As Date = fnc日付(mintEndDate)
        ' The offset is how many days the start date lies past the week's first day. For example,
        ' Weekday 4 with a week start of 2 gives (4-2+7) Mod 7 = 2, so the date moves back 2 days.
        dtmStart = dtmStart.AddDays(-((Weekday(dtmStart) - mint週開始 + 7) Mod 7))
        ' The end date moves forward 6 minus the same offset. With Weekday 4 and a start of 2 that
        ' is 4 days, reaching the last day of the week.
        dtmEnd = dtmEnd.AddDays(6 - ((Weekday(dtmEnd) - mint週開始 + 7) Mod 7))
        mintStart週日付 = CInt(Format(dtmStart, "yyyyMMdd"))
        mintEnd週日付 = CInt(Format(dtmEnd, "yyyyMMdd"))
        Return True
    End Function

    '************************************************************************************************
    '　機能　　　：開始日を含む締日月の初日～締日
    '************************************************************************************************
    Public Function Fnc年月範囲取得() As Boolean
        Dim dtmDate As Date = fnc日付(mintStartDate)
        Dim dtmMonth As New Date(dtmDate.Year, dtmDate.Month, 1)
        ' A date past this month's closing day belongs to the next period. With a closing day of
        ' 20 and a date on the 25th, the period runs from the 21st of this month to the 20th of
        ' next month.
        If dtmDate > fnc締日(dtmMonth) Then
            dtmMonth = dtmMonth.AddMonths(1)
        End If
        ' The period starts the day after the previous month's closing day. This also holds across
        ' a year end because AddMonths handles the rollover.
        mintStart月日付 = CInt(Format(fnc締日(dtmMonth.AddMonths(-1)).AddDays(1), "yyyyMMdd"))
        mintEnd月日付 = CInt(Format(fnc締日(dtmMonth), "yyyyMMdd"))
        Return True
    End Function

    '　月の締日（締日が月末を越える時は月末）
    Private Function fnc締日(ByVal dtmMonth As Date) As Date
        Dim intLast As Integer = Date.DaysInMonth(dtmMonth.Year, dtmMonth.Month)
        ' A closing day of 0 or below, or one beyond the month's length, falls back to the last
        ' day. For example, 30 in a 28-day month gives the 28th.
        If mint締日 <= 0 Or mint締日 > intLast Then
            Return New Date(dtmMonth.Year, dtmMonth.Month, intLast)
        End If
        Return New Date(dtmMonth.Year, dtmMonth.Month, mint締日)
    End Function

    '　yyyymmdd → 日付
    Public Shared Function fnc日付(ByVal intDate As Integer) As Date
        ' Integer division splits yyyymmdd into its parts. A part out of range makes the Date
        ' constructor throw.
        Return New Date(intDate \ 10000, intDate \ 100 Mod 100, intDate Mod 100)
    End Function
End Class
