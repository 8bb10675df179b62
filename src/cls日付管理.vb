''' <summary>
''' 日付管理：締日による会計月の範囲と日付範囲の確認（日付は yyyyMMdd の整数）
''' </summary>
Public Class cls日付管理
    Public mint週開始 As Integer
    Public mint期首 As Integer
    Public mint締日 As Integer
    Public mintStartDate As Integer
    Public mintEndDate As Integer
    Public mintStart月日付 As Integer
    Public mintEnd月日付 As Integer

    ''' <summary>
    ''' mintStartDate を含む会計月を mintStart月日付～mintEnd月日付 へ。締日が 0 の時は暦月、
    ''' それ以外は前月締日の翌日～当月締日（月末を越える締日は月末、締日を過ぎた日付は翌月分）。
    ''' </summary>
    Public Function Fnc年月範囲取得() As Boolean

        ' DateSerial rolls over out-of-range parts instead of failing, so 13 as the month moves
        ' into the next year; Fnc日付範囲取得 rejects such values.
        Dim dtbDate As Date = DateSerial(mintStartDate \ 10000, (mintStartDate \ 100) Mod 100, mintStartDate Mod 100)
        Dim dtb月 As Date = DateSerial(dtbDate.Year, dtbDate.Month, 1)

        If mint締日 = 0 Then
            mintStart月日付 = CInt(Format(dtb月, "yyyyMMdd"))
            mintEnd月日付 = CInt(Format(dtb月.AddMonths(1).AddDays(-1), "yyyyMMdd"))
        Else
            ' With 締日 20, day 25 belongs to the period ending on the next month's 20th; day 20
            ' stays in the current month's period.
            If dtbDate.Day > mint締日 Then dtb月 = dtb月.AddMonths(1)
            mintEnd月日付 = CInt(Format(fnc締日(dtb月), "yyyyMMdd"))
            ' With 締日 30, March runs from the 1st, since February's close is clamped to its last
            ' day, to the 30th; March 31 opens April's period.
            mintStart月日付 = CInt(Format(fnc締日(dtb月.AddMonths(-1)).AddDays(1), "yyyyMMdd"))
        End If

        Return True

    End Function

    ''' <summary>その月の締日（月末を越える時は月末）</summary>
    Private Function fnc締日(ByVal dtb月 As Date) As Date
        Return DateSerial(dtb月.Year, dtb月.Month, Math.Min(mint締日, Date.DaysInMonth(dtb月.Year, dtb月.Month)))
    End Function

    ''' <summary>mintStartDate と mintEndDate が実在する日付で、開始 &lt;= 終了の時 True</summary>
    Public Function Fnc日付範囲取得() As Boolean

        Dim dtbStart As Date
        Dim dtbEnd As Date

        If Not Date.TryParseExact(CStr(mintStartDate), "yyyyMMdd", Nothing, Globalization.DateTimeStyles.None, dtbStart) Then Return False
        If Not Date.TryParseExact(CStr(mintEndDate), "yyyyMMdd", Nothing, Globalization.DateTimeStyles.None, dtbEnd) Then Return False

        ' Equal dates pass; 0, or a value such as month 13, fails the parse.
        Return dtbStart <= dtbEnd

    End Function
End Class
