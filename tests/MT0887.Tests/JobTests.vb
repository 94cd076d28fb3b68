''' <summary>
''' One test a job, each run as a user runs it: start, then keys in the print-range dialog.
''' </summary>
Public Class JobTests

    ''' <summary>
    ''' The shared settings XML and the exported CSV are read with this encoding, and the staff test
    ''' writes the settings text back with it, so the restored bytes match the ones read.
    ''' </summary>
    Private Shared ReadOnly Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")

    ''' <summary>
    ''' Every run shares this settings file; the CSV test checks the folder remembered in it, and
    ''' the staff test restores its text afterwards because F13 changes it.
    ''' </summary>
    Private Shared ReadOnly Property Settings As String
        Get
            Return Path.Combine(Application.StartupPath, "INI", "共通初期設定.xml")
        End Get
    End Property

    ''' <summary>May 2024, both store options.</summary>
    Private Shared Sub SetMay(ByVal frm As mFrmプリント範囲)
        frm.txt日付From.Text = "2024/05/01"
        frm.txt日付To.Text = "2024/05/31"
        ' The start test shows chk1_2 already checked, so checking chk1_1 here leaves both store
        ' options on, which is why the CSV holds both per-store rows and 店舗合計 rows.
        frm.chk1_1.Checked = True
    End Sub

    ''' <summary>Answers a save dialog with strFile (Nothing cancels it).</summary>
    Public Shared Sub SaveAs(ByVal strTitle As String, ByVal strFile As String)
        WhenOpen(strTitle,
            Sub(f)
                If strFile Is Nothing Then
                    ' Setting DialogResult on a form shown modally closes it, so the job gets
                    ' Cancel, as if the user had dismissed the save dialog.
                    f.DialogResult = DialogResult.Cancel
                    Exit Sub
                End If
                ' The path is typed into the ComboBox whose style is DropDown, and then the button
                ' captioned Save is clicked, as a user would.
                Controls(Of ComboBox)(f).Find(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = strFile
                Controls(Of Button)(f).Find(Function(b) b.Text = "Save").PerformClick()
            End Sub)
    End Sub

    <Fact>
    Public Sub StartShowsHeaderDefinitionAndDefaults()
        ' A test that returns here counts as passed in xUnit, so outside the program folder it
        ' checks nothing.
        If Not InProgramFolder() Then Return
        LoadData()
        RunProgram(
            Sub(frm)
                Assert.Equal("MT0887買掛管理表（帳合）", frm.Text)
                ' Index 8 holds the staff code as five digits: 1 shows as 00001 here, and 456
                ' entered through F13 shows as 00456.
                Assert.Equal({"買 掛 管 理 表（帳合）", "買掛管理表", "00001"}, {frm.CntHP.mcntHP_NAME(0), frm.CntHP.mcntHP_NAME(1), frm.CntHP.mcntHP_NAME(8)})
                Assert.Equal({"0", "99999", "0", "999999", "0"}, {frm.txt店舗From.Text, frm.txt店舗To.Text, frm.txt仕入先From.Text, frm.txt仕入先To.Text, frm.txtレポートFrom.Text})
                ' The expected default is the date that now() gives through the same SQL,
                ' formatted as yyyy/MM/dd.
                Assert.Equal(Sql("SELECT to_char(now(), 'YYYY/MM/DD')"), frm.txt日付From.Text)
                ' The year-month default is the first seven characters of the date, e.g.
                ' 2024/05/21 gives 2024/05.
                Assert.Equal(frm.txt日付From.Text.Substring(0, 7), frm.txt年月From.Text)
                Assert.True(frm.lbl仕入先.Visible And frm.chk1_1.Visible And frm.chk1_2.Checked And Not frm.chk1_1.Checked)
            End Sub)
    End Sub

    <Fact>
    Public Sub F5PreviewsTheReport()
        If Not InProgramFolder() Then Return
        LoadData()
        Dim strPages As String = ""
        RunProgram(
            Sub(frm)
                SetMay(frm)
                WhenOpen("印刷プレビュー",
                    Sub(f)
                        ' The preview's Viewer is a TextBox here, so the first TextBox on the
                        ' window holds every page's text; cancelling then closes the window.
                        strPages = Controls(Of TextBox)(f)(0).Text
                        f.DialogResult = DialogResult.Cancel
                    End Sub)
                Press(frm, 5)
            End Sub)
        ' The numbers follow the CSV rows below: 東京商事 at 本店 carries 1,080 and ends at 1,590 (1080
        ' + 750 + 60 − 300), and its store total ends at 2,130 (1080 + 1250 + 100 − 300).
        For Each strText As String In {"基準日付", "2024/05/01", "繰越残高", "当年仕入合計", "東京商事", "1,080", "1,590", "1,950", "二号店", "店舗合計", "2,130"}
            Assert.Contains(strText, strPages)
        Next
    End Sub

    <Fact>
    Public Sub F6PrintsToThePrinter()
        If Not InProgramFolder() Then Return
        LoadData()
        ' With no printer name set, Print writes to default.txt; the file is deleted first because
        ' Print appends, so only this run's pages are read back.
        Dim strFile As String = Path.Combine(Application.StartupPath, "PRINT", "default.txt")
        File.Delete(strFile)
        RunProgram(
            Sub(frm)
                SetMay(frm)
                Press(frm, 6)
                Assert.Equal("印刷が終了しました。", frm.CntFP.mcntFPstrMsg)
            End Sub)
        Dim strPrinted As String = File.ReadAllText(strFile)
        Assert.Contains("東京商事", strPrinted)
        Assert.Contains("1,590", strPrinted)
    End Sub

    <Fact>
    Public Sub F7WritesThePdf()
        If Not InProgramFolder() Then Return
        LoadData()
        Dim strFile As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString & ".pdf")
        RunProgram(
            Sub(frm)
                SetMay(frm)
                SaveAs("買掛管理表（帳合）ＰＤＦ書出し", strFile)
                Press(frm, 7)
            End Sub)
        ' pdftotext must be on the PATH; -layout keeps the columns and the final - sends the text
        ' to standard output, so finding the Japanese name shows that the hex UCS-2 text in the
        ' PDF decodes back.
        Dim psi As New ProcessStartInfo("pdftotext", "-layout " & strFile & " -") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Dim strText As String = Process.Start(psi).StandardOutput.ReadToEnd()
        Assert.Contains("東京商事", strText)
        Assert.Contains("1,590", strText)
    End Sub

    <Fact>
    Public Sub F8WritesTheCsvAndRemembersTheFolder()
        If Not InProgramFolder() Then Return
        LoadData()
        ' A folder under a fresh GUID lets the check on the remembered folder match this run only.
        Dim strDir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString)).FullName
        RunProgram(
            Sub(frm)
                SetMay(frm)
                SaveAs("買掛管理表（帳合）ＣＳＶ書出し", Path.Combine(strDir, "out.csv"))
                Press(frm, 8)
                Assert.Equal("ＣＳＶ書出しが終了しました。", frm.CntFP.mcntFPstrMsg)
            End Sub)
        Dim strLines() As String = File.ReadAllLines(Path.Combine(strDir, "out.csv"), Shift_JIS)
        Assert.Equal("買掛管理表（帳合）(MT0887)", strLines(0))
        Assert.StartsWith("店舗,店舗名称,", strLines(2))
        ' Each data row ends with a comma, and fields five to nine satisfy a + b + c − d = e (0 +
        ' 1000 + 80 − 100 = 980 for 大阪物産); the total rows add the stores, e.g. 750 + 500 = 1250.
        Assert.Equal({"1,本店,100,東京商事,1080,750,60,300,1590,-50,200,950,1950,",
                      "1,本店,200,大阪物産,0,1000,80,100,980,0,0,1000,1000,",
                      "2,二号店,100,東京商事,0,500,40,0,540,0,0,500,500,",
                      ",店舗合計,100,東京商事,1080,1250,100,300,2130,-50,200,1450,2450,",
                      ",店舗合計,200,大阪物産,0,1000,80,100,980,0,0,1000,1000,"}, strLines.Skip(3))
        ' Only the folder of the chosen file is remembered, not the file name.
        Assert.Contains("<XmlCSV_WRITE_PATHLast>" & strDir & "</XmlCSV_WRITE_PATHLast>", File.ReadAllText(Settings, Shift_JIS))
    End Sub

    <Fact>
    Public Sub F13ChangesTheStaffThatF1Saves()
        If Not InProgramFolder() Then Return
        LoadData()
        ' The settings text is kept so that Finally can write it back; otherwise later runs would
        ' start with staff 00456 instead of 00001.
        Dim strSaved As String = File.ReadAllText(Settings, Shift_JIS)
        Try
            RunProgram(
                Sub(frm)
                    WhenOpen("担当者",
                        Sub(f)
                            Controls(Of TextBox)(f)(0).Text = "456"
                            Controls(Of Button)(f).Find(Function(b) b.Text = "OK").PerformClick()
                        End Sub)
                    Press(frm, 13)
                    Assert.Equal("00456", frm.CntHP.mcntHP_NAME(8))
                End Sub)
            Assert.Contains("<Xml担当者>00456</Xml担当者>", File.ReadAllText(Settings, Shift_JIS))
        Finally
            File.WriteAllText(Settings, strSaved, Shift_JIS)
        End Try
    End Sub

    <Fact>
    Public Sub F17SetsThePrinterThatF6Uses()
        If Not InProgramFolder() Then Return
        LoadData()
        ' This per-program definition file receives the printer chosen with F17; deleting it in
        ' Finally lets other tests print to default.txt again.
        Dim strDefinition As String = Path.Combine(Application.StartupPath, "INI", "MT0887_買掛管理表.xml")
        Dim strFile As String = Path.Combine(Application.StartupPath, "PRINT", "LaserA.txt")
        File.Delete(strFile)
        Try
            RunProgram(
                Sub(frm)
                    SetMay(frm)
                    WhenOpen("設定",
                        Sub(f)
                            ' LaserA becomes the printer name, so F6 then appends its pages to
                            ' LaserA.txt.
                            Controls(Of ComboBox)(f)(0).Text = "LaserA"
                            Controls(Of Button)(f).Find(Function(b) b.Text = "OK").PerformClick()
                        End Sub)
                    Press(frm, 17)
                    ' Index 11 of the header names shows the chosen printer.
                    Assert.Equal("LaserA", frm.CntHP.mcntHP_NAME(11))
                    Press(frm, 6)
                End Sub)
            Assert.Contains("1,590", File.ReadAllText(strFile))
            Assert.Contains("<Xmlプリンター>LaserA</Xmlプリンター>", File.ReadAllText(strDefinition, Shift_JIS))
        Finally
            File.Delete(strDefinition)
        End Try
    End Sub

End Class
