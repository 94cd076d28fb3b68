''' <summary>
''' The rules, branches and error paths the jobs rest on.
''' </summary>
Public Class RuleTests

    ''' <summary>
    ''' DataRowCollection.Find looks up the table's primary key, here store then supplier; it
    ''' returns Nothing when no row has that key and throws if the table has no primary key.
    ''' </summary>
    Private Shared Function Row(ByVal intTenpo As Integer, ByVal intSiire As Integer) As DataRow
        Return gdtbMain.Rows.Find(New Object() {intTenpo, intSiire})
    End Function

    ''' <summary>
    ''' In every expected array below, the last amount equals the first plus the second and third
    ''' minus the fourth, e.g. 756 + 300 + 24 − 100 = 980.
    ''' </summary>
    Private Shared Function Amounts(ByVal dr As DataRow) As Decimal()
        Return {dr("ZENZAN"), dr("SIIRE"), dr("TAX"), dr("HARAI"), dr("ZAN")}
    End Function

    <Fact>
    Public Sub ClosingDayKeepsTheSuppliersThatCloseThenOverTheirOwnPeriods()
        If Not InProgramFolder() Then Return
        LoadData()
        RunProgram(
            Sub(frm)
                frm.chk1_1.Checked = True
                frm.chk1_2.Checked = False
                frm.txt年月From.Text = "2024/05"
                ' Each case is a value typed into txtレポートFrom, followed by the only supplier
                ' expected to remain and its period start and end as yyyyMMdd numbers, e.g. 20
                ' keeps supplier 100 from 20240421 to 20240520.
                For Each strCase As String() In {New String() {"20", "100", "20240421", "20240520"},
                                                 New String() {"99", "200", "20240511", "20240531"},
                                                 New String() {"10", "200", "20240501", "20240510"}}
                    frm.txtレポートFrom.Text = strCase(0)
                    Press(frm, 6)
                    Assert.Equal(1, gSiire_Max)
                    Assert.Equal({CInt(strCase(1)), CInt(strCase(2)), CInt(strCase(3))},
                                 {gSiire_Item(0).intSiire, gSiire_Item(0).intSime_DateS, gSiire_Item(0).intSime_DateE})
                Next
                ' After the last case (10), row 1/200 holds only its own period, 0 + 700 + 56 − 0
                ' = 756, and pressing F6 again with 99 carries that 756 into ZENZAN.
                Assert.Equal({0D, 700D, 56D, 0D, 756D}, Amounts(Row(1, 200)))
                frm.txtレポートFrom.Text = "99"
                Press(frm, 6)
                Assert.Equal({756D, 300D, 24D, 100D, 980D}, Amounts(Row(1, 200)))
            End Sub)
    End Sub

    <Fact>
    Public Sub OnePeriodsBalanceIsTheNextPeriodsCarriedBalance()
        If Not InProgramFolder() Then Return
        LoadData()
        RunProgram(
            Sub(frm)
                frm.txt日付From.Text = "2024/04/01"
                frm.txt日付To.Text = "2024/04/30"
                Press(frm, 6)
                ' April has 1000 in purchases and 80 in tax, with nothing carried or paid, so the
                ' balance is 1080.
                Assert.Equal({0D, 1000D, 80D, 0D, 1080D}, Amounts(Row(99999, 100)))
                frm.txt日付From.Text = "2024/05/01"
                frm.txt日付To.Text = "2024/05/31"
                Press(frm, 6)
                ' May's balance is kept because June has no movement here and must show that value
                ' both as carried and as the balance.
                Dim decZan As Decimal = Row(99999, 100)("ZAN")
                frm.txt日付From.Text = "2024/06/01"
                frm.txt日付To.Text = "2024/06/30"
                Press(frm, 6)
                Assert.Equal({decZan, 0D, 0D, 0D, decZan}, Amounts(Row(99999, 100)))
            End Sub)
    End Sub

    <Fact>
    Public Sub StoreOptionsAndRangePickTheRows()
        If Not InProgramFolder() Then Return
        LoadData()
        RunProgram(
            Sub(frm)
                frm.txt日付From.Text = "2024/05/01"
                frm.txt日付To.Text = "2024/05/31"
                frm.chk1_2.Checked = False
                ' chk1_1 starts unchecked, so clearing chk1_2 leaves no store option; F5 then
                ' reports the message, and the table stays empty.
                Press(frm, 5)
                Assert.Equal("プリント店舗（個別店舗・店舗合計）を選択してください。", frm.CntFP.mcntFPstrMsg)
                Assert.Equal(0, gdtbMain.Rows.Count)
                frm.chk1_1.Checked = True
                frm.txt店舗From.Text = "2"
                frm.txt店舗To.Text = "2"
                Press(frm, 6)
                Assert.Equal({2}, gdtbMain.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("TENPO"))).ToArray)
                Assert.Equal("二号店", gFnc店舗名称取得(2))
            End Sub)
    End Sub

    <Fact>
    Public Sub SaveDialogAnswersAndAnEmptyRangeAreReported()
        If Not InProgramFolder() Then Return
        LoadData()
        Dim strBox As String = ""
        RunProgram(
            Sub(frm)
                frm.txt日付From.Text = "2024/05/01"
                frm.txt日付To.Text = "2024/05/31"
                ' Nothing makes SaveAs cancel the dialog; the next answer names a .txt file, which
                ' is refused for its extension.
                JobTests.SaveAs("買掛管理表（帳合）ＣＳＶ書出し", Nothing)
                Press(frm, 8)
                Assert.Equal("書出しを取り消しました。", frm.CntFP.mcntFPstrMsg)
                JobTests.SaveAs("買掛管理表（帳合）ＣＳＶ書出し", Path.Combine(Path.GetTempPath(), "out.txt"))
                Press(frm, 8)
                Assert.Equal("ＣＳＶファイル（*.csv）を指定してください。", frm.CntFP.mcntFPstrMsg)
                ' No supplier in the loaded data falls between 500 and 600, so F5 opens a box
                ' titled MT0887; its text is collected from the form's non-public String fields by
                ' reflection before the box is closed.
                frm.txt仕入先From.Text = "500"
                frm.txt仕入先To.Text = "600"
                WhenOpen("MT0887",
                    Sub(f)
                        For Each fld As Reflection.FieldInfo In f.GetType.GetFields(Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                            If fld.FieldType Is GetType(String) Then strBox &= fld.GetValue(f)
                        Next
                        f.Close()
                    End Sub)
                Press(frm, 5)
            End Sub)
        Assert.Contains("対象の帳合先がないか", strBox)
    End Sub

    <Fact>
    Public Sub BusinessMonthsFollowTheClosingDayAndTheFiscalYear()
        ' With mint期首 4 and closing day 20, 2024/05/25 falls after the 20th, so it lands in
        ' 202406, which runs from 20240521 to 20240620, and the year starts 20240321.
        Dim obj As New cls共通.mCls日付管理 With {.mint期首 = 4, .mint締日 = 20, .mintStartDate = 20240525, .mintEndDate = 20240525}
        obj.Fnc日付範囲取得()
        obj.Fnc年月範囲取得()
        Assert.Equal({202406, 20240521, 20240620, 20240321}, {obj.mintStart年月度, obj.mintStart月日付, obj.mintEnd月日付, obj.mintStart年日付})
        ' Closing day 99 gives calendar months instead: 202405, running from 20240501 to 20240531,
        ' with the year starting 20240401.
        obj.mint締日 = 99
        obj.Fnc日付範囲取得()
        obj.Fnc年月範囲取得()
        Assert.Equal({202405, 20240501, 20240531, 20240401}, {obj.mintStart年月度, obj.mintStart月日付, obj.mintEnd月日付, obj.mintStart年日付})
    End Sub

End Class
