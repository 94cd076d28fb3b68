'====================================================================================================
' 日付管理クラス
'   本来は別の共通部品が持つクラス。MT0887 が呼ぶメンバーだけをここに持つ。
'   年月度: 締日の翌日からその月の締日まで。締日 99 (または 0・月の日数以上) は月末。
'====================================================================================================
Namespace cls共通

    Public Class mCls日付管理

#Region "変数定義"
        Public mint期首 As Integer              '期首月
        Public mint締日 As Integer              '締日 (99=月末)
        Public mint週開始 As Integer            '週開始曜日 (保持のみ)

        Public mintStartDate As Integer         '開始日付 yyyymmdd
        Public mintEndDate As Integer           '終了日付 yyyymmdd
        Public mintStart年月度 As Integer       '開始年月度 yyyymm
        Public mintEnd年月度 As Integer         '終了年月度 yyyymm

        Public mintStart月日付 As Integer       '開始年月度の初日 yyyymmdd
        Public mintEnd月日付 As Integer         '終了年月度の締日 yyyymmdd
        Public mintStart年日付 As Integer       '開始年月度を含む年度の初日 yyyymmdd
#End Region

#Region "Fnc日付範囲取得"
        ''' <summary>
        ''' mintStartDate / mintEndDate から mintStart年月度 / mintEnd年月度 を求める。
        ''' 例: 締日 20 で 20240525 は 202406。
        ''' </summary>
        Public Function Fnc日付範囲取得() As Boolean
            mintStart年月度 = fnc年月度(mintStartDate)
            mintEnd年月度 = fnc年月度(mintEndDate)
            Return True
        End Function
#End Region

#Region "Fnc年月範囲取得"
        ''' <summary>
        ''' mintStart年月度 / mintEnd年月度 から月の範囲と年度の初日を求める。
        ''' 例: 期首 4 締日 20 で 202406 は 20240521～20240620、年度は 20240321 から。
        ''' </summary>
        Public Function Fnc年月範囲取得() As Boolean
            Dim intYear As Integer

            mintStart月日付 = fnc月初日(mintStart年月度)
            mintEnd月日付 = fnc月締日付(mintEnd年月度)

            '年度の期首月
            intYear = mintStart年月度 \ 100
            If mintStart年月度 Mod 100 < mint期首 Then
                intYear = intYear - 1
            End If
            mintStart年日付 = fnc月初日(intYear * 100 + mint期首)
            Return True
        End Function
#End Region

#Region "内部処理"
        '月の締日 (99・0・月の日数以上は月末)
        Private Function fnc締日(ByVal intYear As Integer, ByVal intMonth As Integer) As Integer
            Dim intDays As Integer = Date.DaysInMonth(intYear, intMonth)

            If mint締日 <= 0 OrElse mint締日 >= intDays Then
                Return intDays
            End If
            Return mint締日
        End Function

        '日付 yyyymmdd の年月度 yyyymm
        Private Function fnc年月度(ByVal intDate As Integer) As Integer
            Dim dtmMonth As Date = DateSerial(intDate \ 10000, (intDate \ 100) Mod 100, 1)

            If intDate Mod 100 > fnc締日(dtmMonth.Year, dtmMonth.Month) Then
                dtmMonth = dtmMonth.AddMonths(1)            '締日後は翌月度
            End If
            Return dtmMonth.Year * 100 + dtmMonth.Month
        End Function

        '年月度 yyyymm の締日付 yyyymmdd
        Private Function fnc月締日付(ByVal int年月度 As Integer) As Integer
            Dim dtmMonth As Date = DateSerial(int年月度 \ 100, int年月度 Mod 100, 1)

            Return dtmMonth.Year * 10000 + dtmMonth.Month * 100 + fnc締日(dtmMonth.Year, dtmMonth.Month)
        End Function

        '年月度 yyyymm の初日 yyyymmdd (前月締日の翌日)
        Private Function fnc月初日(ByVal int年月度 As Integer) As Integer
            Dim dtmPrev As Date = DateSerial(int年月度 \ 100, int年月度 Mod 100 - 1, 1)
            Dim dtmDay As Date

            dtmDay = DateSerial(dtmPrev.Year, dtmPrev.Month, fnc締日(dtmPrev.Year, dtmPrev.Month)).AddDays(1)
            Return CInt(Format(dtmDay, "yyyyMMdd"))
        End Function
#End Region

    End Class

End Namespace
