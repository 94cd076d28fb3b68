''' <summary>
''' Builds a printable report that walks the shared table gdtbMain one row at a time and prints each
''' row as a detail line, with a per-store footer and a hidden report footer. InitializeReport loads
''' the layout resource, binds the named sections and takes each control by its position in its
''' section. DataInitialize then fills the search-condition labels from the shared range form,
''' copies the header captions and registers the unbound fields. FetchData feeds one row per call
''' until the cursor passes mintDetailMax, and each detail format adds a bookmark and flips the
''' background shading. Counters and the row cursor live in fields shared by these event handlers,
''' so the engine's call order (DataInitialize, then repeated FetchData and Format) is what drives
''' them.
''' </summary>
Public Class RptMT0887_Out
    Inherits DataDynamics.ActiveReports.ActiveReport

#Region " Windows フォーム デザイナで生成されたコードです "

    Public Sub New()
        ' Field initializers run right after MyBase.New and before InitializeReport, so
        ' mintDetailMax takes gdtbMain's row count at construction; gdtbMain must already hold its
        ' data when the report is created.
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeReport()

    End Sub

#End Region

    ''' <summary>
    ''' Zero-based row cursor into gdtbMain, advanced once per FetchData call; DataInitialize does
    ''' not reset it, so one instance walks the table once.
    ''' </summary>
    Private mintI As Integer = 0
    ''' <summary>
    ''' Shared counter reset to 0 in DataInitialize and in each store-footer format; subヘッダー項目設定処理
    ''' declares its own local i, which hides this field there.
    ''' </summary>
    Private i As Integer = 1
    Private mintGyo As Integer
    Private mintDataMax As Integer
    ''' <summary>
    ''' Captured once when the object is built; it is both the FetchData end limit and the progress
    ''' bar maximum, so rows added to gdtbMain later are never read.
    ''' </summary>
    Private mintDetailMax As Integer = gdtbMain.Rows.Count
    Private mintMaxPage As Integer
    Private mintPage As Integer
    ''' <summary>
    ''' Set to True in DataInitialize along with the page and line counters.
    ''' </summary>
    Private mbln1LinePrint As Boolean 'True = 1行目印刷　False = 2行目印刷
    ''' <summary>
    ''' Holds the row FetchData is currently copying into the unbound fields.
    ''' </summary>
    Private mRow_Main As DataRow    'Mainテーブルの1レコード

#Region "UNBOUND"
    ''' <summary>
    ''' WithEvents lets the Handles clauses on Detail.Format and GrpFTENPO.Format attach once
    ''' InitializeReport assigns these from the loaded layout.
    ''' </summary>
    Private WithEvents ReportHeader As DataDynamics.ActiveReports.ReportHeader = Nothing
    Public WithEvents PageHeader As DataDynamics.ActiveReports.PageHeader = Nothing
    Private WithEvents GrpHead As DataDynamics.ActiveReports.GroupHeader = Nothing
    Private WithEvents GrpHTENPO As DataDynamics.ActiveReports.GroupHeader = Nothing
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail = Nothing
    Private WithEvents GrpFTENPO As DataDynamics.ActiveReports.GroupFooter = Nothing
    Private WithEvents GroupFooter1 As DataDynamics.ActiveReports.GroupFooter = Nothing
    Private WithEvents PageFooter As DataDynamics.ActiveReports.PageFooter = Nothing
    Private WithEvents ReportFooter As DataDynamics.ActiveReports.ReportFooter = Nothing

    Private lblH19 As DataDynamics.ActiveReports.Label
    Private lblH20 As DataDynamics.ActiveReports.Label
    Private lblH18 As DataDynamics.ActiveReports.Label
    Private lblH17 As DataDynamics.ActiveReports.Label
    Private lblH16 As DataDynamics.ActiveReports.Label
    Private lblH15 As DataDynamics.ActiveReports.Label
    Private lblH4 As DataDynamics.ActiveReports.Label
    Private lblH5 As DataDynamics.ActiveReports.Label
    Private lblH6 As DataDynamics.ActiveReports.Label
    Private lblH7 As DataDynamics.ActiveReports.Label
    Private lblH8 As DataDynamics.ActiveReports.Label
    Private lblH9 As DataDynamics.ActiveReports.Label
    Private lblH10 As DataDynamics.ActiveReports.Label
    Private lblH11 As DataDynamics.ActiveReports.Label
    Private lblH12 As DataDynamics.ActiveReports.Label
    Private lblH13 As DataDynamics.ActiveReports.Label
    Private lblH14 As DataDynamics.ActiveReports.Label
    Private lblH3 As DataDynamics.ActiveReports.Label
    Private lblH2 As DataDynamics.ActiveReports.Label
    Private lblH1 As DataDynamics.ActiveReports.Label
    Private txtHead As DataDynamics.ActiveReports.TextBox
    Private lblDATE As DataDynamics.ActiveReports.Label
    Private Label1 As DataDynamics.ActiveReports.Label
    Private Label3 As DataDynamics.ActiveReports.Label
    Private Label4 As DataDynamics.ActiveReports.Label
    Private txtPGMID As DataDynamics.ActiveReports.TextBox
    Private txtVer As DataDynamics.ActiveReports.TextBox
    Private txtSEQ As DataDynamics.ActiveReports.TextBox
    Private txtPage As DataDynamics.ActiveReports.TextBox
    Private txtTotalPage As DataDynamics.ActiveReports.TextBox
    Private Label5 As DataDynamics.ActiveReports.Label
    Private Label6 As DataDynamics.ActiveReports.Label
    Private Line1 As DataDynamics.ActiveReports.Line
    Private lblH21 As DataDynamics.ActiveReports.Label
    Private lblH22 As DataDynamics.ActiveReports.Label
    Private lblH23 As DataDynamics.ActiveReports.Label
    Private lblH24 As DataDynamics.ActiveReports.Label
    Private lblH25 As DataDynamics.ActiveReports.Label
    Private lblH26 As DataDynamics.ActiveReports.Label
    Private lblH27 As DataDynamics.ActiveReports.Label
    Private lblH28 As DataDynamics.ActiveReports.Label
    Private lblH29 As DataDynamics.ActiveReports.Label
    Private lblH30 As DataDynamics.ActiveReports.Label
    Private lbl1 As DataDynamics.ActiveReports.Label
    Private lbl2 As DataDynamics.ActiveReports.Label
    Private lbl3 As DataDynamics.ActiveReports.Label
    Private lbl4 As DataDynamics.ActiveReports.Label
    Private lbl5 As DataDynamics.ActiveReports.Label
    Private lbl6 As DataDynamics.ActiveReports.Label
    Private lbl1Kara As DataDynamics.ActiveReports.Label
    Private lbl2Kara As DataDynamics.ActiveReports.Label
    Private lbl4Kara As DataDynamics.ActiveReports.Label
    Private lbl3Kara As DataDynamics.ActiveReports.Label
    Private lbl1From As DataDynamics.ActiveReports.Label
    Private lbl1To As DataDynamics.ActiveReports.Label
    Private lbl2From As DataDynamics.ActiveReports.Label
    Private lbl2To As DataDynamics.ActiveReports.Label
    Private lbl3From As DataDynamics.ActiveReports.Label
    Private lbl4From As DataDynamics.ActiveReports.Label
    Private lbl3To As DataDynamics.ActiveReports.Label
    Private lbl4To As DataDynamics.ActiveReports.Label
    Private lbl5Kara As DataDynamics.ActiveReports.Label
    Private lbl6Kara As DataDynamics.ActiveReports.Label
    Private lbl5From As DataDynamics.ActiveReports.Label
    Private lbl6From As DataDynamics.ActiveReports.Label
    Private lbl5To As DataDynamics.ActiveReports.Label
    Private lbl6To As DataDynamics.ActiveReports.Label
    Private lbl7 As DataDynamics.ActiveReports.Label
    Private lbl8 As DataDynamics.ActiveReports.Label
    Private lbl7Kara As DataDynamics.ActiveReports.Label
    Private lbl8Kara As DataDynamics.ActiveReports.Label
    Private lbl7From As DataDynamics.ActiveReports.Label
    Private lbl8From As DataDynamics.ActiveReports.Label
    Private lbl7To As DataDynamics.ActiveReports.Label
    Private lbl8To As DataDynamics.ActiveReports.Label
    Private lbl9 As DataDynamics.ActiveReports.Label
    Private lbl10 As DataDynamics.ActiveReports.Label
    Private lbl9Kara As DataDynamics.ActiveReports.Label
    Private lbl9From As DataDynamics.ActiveReports.Label
    Private lbl10From As DataDynamics.ActiveReports.Label
    Private lbl9To As DataDynamics.ActiveReports.Label
    Private lbl10To As DataDynamics.ActiveReports.Label
    Private lbl10Kara As DataDynamics.ActiveReports.Label
    Private LineHead As DataDynamics.ActiveReports.Line
    Private lbl12 As DataDynamics.ActiveReports.Label
    Private lbl11 As DataDynamics.ActiveReports.Label
    Private Label19 As DataDynamics.ActiveReports.Label
    Private lblH_TENPO_CD As DataDynamics.ActiveReports.Label
    Private lblH_TENPO_NM As DataDynamics.ActiveReports.Label
    Private txtTENPO_KEY As DataDynamics.ActiveReports.TextBox
    Private txtZENZAN As DataDynamics.ActiveReports.TextBox
    Private txtSIIRECD As DataDynamics.ActiveReports.TextBox
    Private txtSIIRENM As DataDynamics.ActiveReports.TextBox
    Private txtHARAI As DataDynamics.ActiveReports.TextBox
    Private txtTAX As DataDynamics.ActiveReports.TextBox
    Private txtSIIRE As DataDynamics.ActiveReports.TextBox
    Private txtZAN As DataDynamics.ActiveReports.TextBox
    Private txtHENPIN As DataDynamics.ActiveReports.TextBox
    Private txtGENKIN As DataDynamics.ActiveReports.TextBox
    Private txtMONTH As DataDynamics.ActiveReports.TextBox
    Private txtYEAR As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_MONTH As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_YEAR As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_GENKIN As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_HENPIN As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_SIIRE As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_TAX As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_HARAI As DataDynamics.ActiveReports.TextBox
    Private TextBox1 As DataDynamics.ActiveReports.TextBox
    Private Line2 As DataDynamics.ActiveReports.Line
    Private txtTOTAL_M_ZENNEN As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_M_KINGAKU As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_M_KOSU As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_W_ZENNEN As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_W_KINGAKU As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_W_KOSU As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_D_ZENNEN As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_D_KINGAKU As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_D_KOSU As DataDynamics.ActiveReports.TextBox
    Private Label7 As DataDynamics.ActiveReports.Label
    Private Line4 As DataDynamics.ActiveReports.Line

    Public Sub InitializeReport()
        ' The layout comes from a resource embedded in this assembly; every section and control
        ' below must already exist in it.
        Me.LoadLayout(Me.GetType, "MT0887.RptMT0887_Out.rpx")
        ' Sections are looked up by name, so renaming a section in the layout breaks these
        ' lookups; the controls below are taken by position, so reordering controls in a section
        ' silently points these variables at the wrong objects.
        Me.ReportHeader = Me.Sections("ReportHeader")
        Me.PageHeader = Me.Sections("PageHeader")
        Me.GrpHead = Me.Sections("GrpHead")
        Me.GrpHTENPO = Me.Sections("GrpHTENPO")
        Me.Detail = Me.Sections("Detail")
        Me.GrpFTENPO = Me.Sections("GrpFTENPO")
        Me.GroupFooter1 = Me.Sections("GroupFooter1")
        Me.PageFooter = Me.Sections("PageFooter")
        Me.ReportFooter = Me.Sections("ReportFooter")

        '↓↓2014/09/18 ADD BEGIN
        'ヘッダーのラベルオブジェクト変数
        lblH19 = Me.GrpHead.Controls.Item(0)
        ' The header section's control order fixes which variable gets which control; the implicit
        ' conversion to Label, TextBox or Line fails at run time if a position holds another kind
        ' of control.
        lblH20 = Me.GrpHead.Controls.Item(1)
        lblH18 = Me.GrpHead.Controls.Item(2)
        lblH17 = Me.GrpHead.Controls.Item(3)
        lblH16 = Me.GrpHead.Controls.Item(4)
        lblH15 = Me.GrpHead.Controls.Item(5)
        lblH4 = Me.GrpHead.Controls.Item(6)
        lblH5 = Me.GrpHead.Controls.Item(7)
        lblH6 = Me.GrpHead.Controls.Item(8)
        lblH7 = Me.GrpHead.Controls.Item(9)
        lblH8 = Me.GrpHead.Controls.Item(10)
        lblH9 = Me.GrpHead.Controls.Item(11)
        lblH10 = Me.GrpHead.Controls.Item(12)
        lblH11 = Me.GrpHead.Controls.Item(13)
        lblH12 = Me.GrpHead.Controls.Item(14)
        lblH13 = Me.GrpHead.Controls.Item(15)
        lblH14 = Me.GrpHead.Controls.Item(16)
        lblH3 = Me.GrpHead.Controls.Item(17)
        lblH2 = Me.GrpHead.Controls.Item(18)
        lblH1 = Me.GrpHead.Controls.Item(19)
        txtHead = Me.GrpHead.Controls.Item(20)
        lblDATE = Me.GrpHead.Controls.Item(21)
        Label1 = Me.GrpHead.Controls.Item(22)
        Label3 = Me.GrpHead.Controls.Item(23)
        Label4 = Me.GrpHead.Controls.Item(24)
        txtPGMID = Me.GrpHead.Controls.Item(25)
        txtVer = Me.GrpHead.Controls.Item(26)
        txtSEQ = Me.GrpHead.Controls.Item(27)
        txtPage = Me.GrpHead.Controls.Item(28)
        txtTotalPage = Me.GrpHead.Controls.Item(29)
        Label5 = Me.GrpHead.Controls.Item(30)
        Label6 = Me.GrpHead.Controls.Item(31)
        Line1 = Me.GrpHead.Controls.Item(32)
        lblH21 = Me.GrpHead.Controls.Item(33)
        lblH22 = Me.GrpHead.Controls.Item(34)
        lblH23 = Me.GrpHead.Controls.Item(35)
        lblH24 = Me.GrpHead.Controls.Item(36)
        lblH25 = Me.GrpHead.Controls.Item(37)
        lblH26 = Me.GrpHead.Controls.Item(38)
        lblH27 = Me.GrpHead.Controls.Item(39)
        lblH28 = Me.GrpHead.Controls.Item(40)
        lblH29 = Me.GrpHead.Controls.Item(41)
        lblH30 = Me.GrpHead.Controls.Item(42)
        lbl1 = Me.GrpHead.Controls.Item(43)
        lbl2 = Me.GrpHead.Controls.Item(44)
        lbl3 = Me.GrpHead.Controls.Item(45)
        lbl4 = Me.GrpHead.Controls.Item(46)
        lbl5 = Me.GrpHead.Controls.Item(47)
        lbl6 = Me.GrpHead.Controls.Item(48)
        lbl1Kara = Me.GrpHead.Controls.Item(49)
        lbl2Kara = Me.GrpHead.Controls.Item(50)
        lbl4Kara = Me.GrpHead.Controls.Item(51)
        lbl3Kara = Me.GrpHead.Controls.Item(52)
        lbl1From = Me.GrpHead.Controls.Item(53)
        lbl1To = Me.GrpHead.Controls.Item(54)
        lbl2From = Me.GrpHead.Controls.Item(55)
        lbl2To = Me.GrpHead.Controls.Item(56)
        lbl3From = Me.GrpHead.Controls.Item(57)
        lbl4From = Me.GrpHead.Controls.Item(58)
        lbl3To = Me.GrpHead.Controls.Item(59)
        lbl4To = Me.GrpHead.Controls.Item(60)
        lbl5Kara = Me.GrpHead.Controls.Item(61)
        lbl6Kara = Me.GrpHead.Controls.Item(62)
        lbl5From = Me.GrpHead.Controls.Item(63)
        lbl6From = Me.GrpHead.Controls.Item(64)
        lbl5To = Me.GrpHead.Controls.Item(65)
        lbl6To = Me.GrpHead.Controls.Item(66)
        lbl7 = Me.GrpHead.Controls.Item(67)
        lbl8 = Me.GrpHead.Controls.Item(68)
        lbl7Kara = Me.GrpHead.Controls.Item(69)
        lbl8Kara = Me.GrpHead.Controls.Item(70)
        lbl7From = Me.GrpHead.Controls.Item(71)
        lbl8From = Me.GrpHead.Controls.Item(72)
        lbl7To = Me.GrpHead.Controls.Item(73)
        lbl8To = Me.GrpHead.Controls.Item(74)
        lbl9 = Me.GrpHead.Controls.Item(75)
        lbl10 = Me.GrpHead.Controls.Item(76)
        lbl9Kara = Me.GrpHead.Controls.Item(77)
        lbl9From = Me.GrpHead.Controls.Item(78)
        lbl10From = Me.GrpHead.Controls.Item(79)
        lbl9To = Me.GrpHead.Controls.Item(80)
        lbl10To = Me.GrpHead.Controls.Item(81)
        lbl10Kara = Me.GrpHead.Controls.Item(82)
        LineHead = Me.GrpHead.Controls.Item(83)
        lbl12 = Me.GrpHead.Controls.Item(84)
        lbl11 = Me.GrpHead.Controls.Item(85)
        Label19 = Me.GrpHead.Controls.Item(86)
        lblH_TENPO_CD = Me.GrpHead.Controls.Item(87)
        lblH_TENPO_NM = Me.GrpHead.Controls.Item(88)

        'Detailのテキストボックスオブジェクト変数
        txtTENPO_KEY = Me.Detail.Controls.Item(0)
        ' Detail text boxes read by Detail_Format to build each bookmark's text.
        txtZENZAN = Me.Detail.Controls.Item(1)
        txtSIIRECD = Me.Detail.Controls.Item(2)
        txtSIIRENM = Me.Detail.Controls.Item(3)
        txtHARAI = Me.Detail.Controls.Item(4)
        txtTAX = Me.Detail.Controls.Item(5)
        txtSIIRE = Me.Detail.Controls.Item(6)
        txtZAN = Me.Detail.Controls.Item(7)
        txtHENPIN = Me.Detail.Controls.Item(8)
        txtGENKIN = Me.Detail.Controls.Item(9)
        txtMONTH = Me.Detail.Controls.Item(10)
        txtYEAR = Me.Detail.Controls.Item(11)

        'Footerのテキストボックスオブジェクト変数
        txtTENPO_MONTH = Me.GrpFTENPO.Controls.Item(0)
        ' Store-footer controls, position order as in the store group footer section.
        txtTENPO_YEAR = Me.GrpFTENPO.Controls.Item(1)
        txtTENPO_GENKIN = Me.GrpFTENPO.Controls.Item(2)
        txtTENPO_HENPIN = Me.GrpFTENPO.Controls.Item(3)
        txtTENPO_SIIRE = Me.GrpFTENPO.Controls.Item(4)
        txtTENPO_TAX = Me.GrpFTENPO.Controls.Item(5)
        txtTENPO_HARAI = Me.GrpFTENPO.Controls.Item(6)
        TextBox1 = Me.GrpFTENPO.Controls.Item(7)
        Line2 = Me.GrpFTENPO.Controls.Item(8)

        'Footerのテキストボックスオブジェクト変数
        txtTOTAL_M_ZENNEN = Me.ReportFooter.Controls.Item(0)
        ' Report-footer controls; the section is hidden in DataInitialize, so these are bound but
        ' not printed.
        txtTOTAL_M_KINGAKU = Me.ReportFooter.Controls.Item(1)
        txtTOTAL_M_KOSU = Me.ReportFooter.Controls.Item(2)
        txtTOTAL_W_ZENNEN = Me.ReportFooter.Controls.Item(3)
        txtTOTAL_W_KINGAKU = Me.ReportFooter.Controls.Item(4)
        txtTOTAL_W_KOSU = Me.ReportFooter.Controls.Item(5)
        txtTOTAL_D_ZENNEN = Me.ReportFooter.Controls.Item(6)
        txtTOTAL_D_KINGAKU = Me.ReportFooter.Controls.Item(7)
        txtTOTAL_D_KOSU = Me.ReportFooter.Controls.Item(8)
        Label7 = Me.ReportFooter.Controls.Item(9)
        Line4 = Me.ReportFooter.Controls.Item(10)
        '↑↑2014/09/18 ADD END

    End Sub
#End Region

    '添付ファイル一覧出力処理
    Private Sub RptMT0887_Out_DataInitialize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DataInitialize

        ' 99999 is the store code FetchData prints as the store total; for any other processing
        ' store the to-part flag of condition item 1 is cleared here, before sub検索条件設定処理 reads it,
        ' so that item prints only its From value.
        If gintIni処理店舗 <> 99999 Then
            gFrmプリント範囲.gudt項目Data(1).mintToTxtFlag = 0
        End If
        ' In this mode the page number and its label are hidden, the total-page box counts over
        ' the whole report, and Label6 is moved to a fixed left position to close the gap.
        If gintIniTotalPage = 1 Then
            Label6.Left = 9.66F
            txtTotalPage.SummaryRunning = DataDynamics.ActiveReports.SummaryRunning.All
            txtPage.Visible = False
            Label5.Visible = False
        End If

        ' Conditions are set before the header captions; both only fill label text and visibility,
        ' so they must run here before the header is first formatted.
        Call sub検索条件設定処理()
        Call subヘッダー項目設定処理()
        ' The per-store footer is shown and the report footer hidden for every run of this report.
        GrpFTENPO.Visible = True
        ReportFooter.Visible = False
        ' Registers the unbound field names; the header stamp fields are written once below and
        ' the row fields are rewritten on every FetchData call.
        Me.Fields.Add("PGMID")
        Me.Fields.Add("VER")
        Me.Fields.Add("SEQ")
        Me.Fields.Add("DATE")
        Me.Fields.Add("TITLE")
        Me.Fields.Add("H_TENPO_CD")
        Me.Fields.Add("H_TENPO_NM")
        Me.Fields.Add("TENPO_KEY")
        Me.Fields.Add("SIIRECD")
        Me.Fields.Add("SIIRENM")
        Me.Fields.Add("ZENZAN")
        Me.Fields.Add("SIIRE")
        Me.Fields.Add("TAX")
        Me.Fields.Add("HARAI")
        Me.Fields.Add("ZAN")
        Me.Fields.Add("HENPIN")
        Me.Fields.Add("GENKIN")
        Me.Fields.Add("MONTH")
        Me.Fields.Add("YEAR")

        ' Counters start fresh for each data initialization; mintI is not among them.
        i = 0
        mintPage = 0
        mintGyo = 0
        mbln1LinePrint = True

        ' Program id, version and sequence come from shared globals and stay fixed for the whole
        ' run.
        Me.Fields("PGMID").Value = gstrPGMID
        Me.Fields("VER").Value = gstrVER
        ' The "#######0" pattern prints at least one digit and no separators, e.g. 7 gives "7".
        Me.Fields("SEQ").Value = Format(gobjCommDB.mintPrintSEQ_999, "#######0")
        ' The stamp is taken once here, so every page shows the same print time rather than the
        ' time each page was rendered.
        Me.Fields("DATE").Value = Format(Now, "印字日時 : yyyy年MM月dd日 HH:mm:ss")


        ' Sets the progress bar maximum to the row count; FetchData moves slot 1 up to the same
        ' count.
        gcntFP.mcntFPintPbar(0) = mintDetailMax

    End Sub

    '2014/09/18 ADD BEGIN
    '↓↓2014/11/13 UPD BEGIN
    '*** テーブルのデータを取得していく処理 ***
    Private Sub RptMT0887_Out_FetchData(ByVal sender As Object, ByVal eArgs As DataDynamics.ActiveReports.ActiveReport.FetchEventArgs) Handles MyBase.FetchData


        '終了判定(行数カウンターがデータテーブルの行数を超えたらReportオブジェクトのEOFにTrueを返して終了通知する)
        If mintI > mintDetailMax - 1 Then
            ' With an empty table mintDetailMax is 0, so the very first call ends here with no
            ' detail lines; otherwise this fires once the cursor passes the last index,
            ' mintDetailMax - 1.
            eArgs.EOF = True
            Exit Sub
        End If


        '1行データを配列に読み込む
        mRow_Main = gdtbMain.Rows(mintI)

        ' The title is written per row, so it always holds the shared gHeaderTitle value current
        ' at fetch time.
        Me.Fields("TITLE").Value = gHeaderTitle

        ' The raw store code is kept as the grouping key, while the H_ fields below carry the
        ' printed code and name.
        Me.Fields("TENPO_KEY").Value = mRow_Main("TENPO")
        ' CInt needs a numeric TENPO value; a DBNull or non-numeric code throws here and stops the
        ' report.
        If CInt(mRow_Main("TENPO")) = 99999 Then
            Me.Fields("H_TENPO_CD").Value = ""
            Me.Fields("H_TENPO_NM").Value = "店舗合計"
        Else
            ' "####0" drops leading zeros, e.g. 00012 prints as "12"; the name comes from the
            ' shared lookup function.
            Me.Fields("H_TENPO_CD").Value = Format(mRow_Main("TENPO"), "####0")
            Me.Fields("H_TENPO_NM").Value = gFnc店舗名称取得(CInt(mRow_Main("TENPO")))
        End If
        ' Supplier code without separators, e.g. 345 prints "345".
        Me.Fields("SIIRECD").Value = Format(mRow_Main("SIIRECD"), "#####0")
        Me.Fields("SIIRENM").Value = mRow_Main("SIIRENM")
        Me.Fields("ZENZAN").Value = Format(mRow_Main("ZENZAN"), "###,###,##0")
        ' Printed purchases are net of returns: SIIRE 10000 and HENPIN 1500 give 8500, shown as
        ' "8,500"; both values go through CInt, so each must fit in an Integer.
        Me.Fields("SIIRE").Value = Format(CInt(mRow_Main("SIIRE")) - CInt(mRow_Main("HENPIN")), "###,###,##0")
        ' Each amount uses "###,###,##0", which keeps at least one digit, so 0 prints "0" and
        ' 1234567 prints "1,234,567".
        Me.Fields("TAX").Value = Format(mRow_Main("TAX"), "###,###,##0")
        Me.Fields("HARAI").Value = Format(mRow_Main("HARAI"), "###,###,##0")
        Me.Fields("ZAN").Value = Format(mRow_Main("ZAN"), "###,###,##0")
        Me.Fields("HENPIN").Value = Format(mRow_Main("HENPIN"), "###,###,##0")
        Me.Fields("GENKIN").Value = Format(mRow_Main("GENKIN"), "###,###,##0")
        Me.Fields("MONTH").Value = Format(mRow_Main("MONTH"), "###,###,##0")
        Me.Fields("YEAR").Value = Format(mRow_Main("YEAR"), "###,###,##0")

        '次行を読む
        mintI = mintI + 1

        '印字プログレスバーカウントアップ
        gcntFP.mcntFPintPbar(1) = mintI

        '印字中表示更新
        gcntFP.cntsubFP_Disp(6)

        ' Tells the engine a row was supplied so it formats a detail line and calls FetchData
        ' again.
        eArgs.EOF = False
    End Sub
    '↑↑2014/11/13 UPD END

    Private Sub Detail_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail.Format

        '↓↓2014/11/21 ADD BEGIN
        ' ブックマーク追加
        Detail.AddBookmark("(店舗：" & lblH_TENPO_CD.Text & ")" & lblH_TENPO_NM.Text & "\(仕入先：" & txtSIIRECD.Text & ")" & txtSIIRENM.Text)
        '↑↑2014/11/21 ADD END

        '↓↓2014/11/21 ADD BEGIN
        ' 背景色の切り替え処理
        Call subChangeColor()
        '↑↑2014/11/21 ADD END

    End Sub

    '↓↓2014/11/21 ADD BEGIN
    '*** 背景色の切り替え処理 ***
    Private Sub subChangeColor()

        ' Called from Detail_Format once per detail line, so shading alternates line by line; e.g.
        ' a first line not yet Gainsboro turns Gainsboro, the next clears, the next turns
        ' Gainsboro again.
        If (Detail.BackColor = Color.Gainsboro) Then
            Detail.BackColor = Color.Empty
            ' The store footer always takes the opposite shade of the detail just formatted, so it
            ' contrasts with the last line above it.
            GrpFTENPO.BackColor = Color.Gainsboro
        Else
            Detail.BackColor = Color.Gainsboro
            GrpFTENPO.BackColor = Color.Empty
        End If

    End Sub
    '↑↑2014/11/21 ADD END

    '*** ヘッダー部：項目設定 ***
    Private Sub subヘッダー項目設定処理()

        ' Only entry 1 of the shared caption array is used; this local i hides the class field of
        ' the same name.
        Dim i As Integer = 1

        ' Captions 1 to 30 map one-to-one onto lblH1 to lblH30, whatever order those labels hold
        ' in the header section.
        lblH1.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm1
        lblH2.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm2
        lblH3.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm3
        lblH4.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm4
        lblH5.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm5
        lblH6.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm6
        lblH7.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm7
        lblH8.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm8
        lblH9.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm9
        lblH10.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm10
        lblH11.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm11
        lblH12.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm12
        lblH13.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm13
        lblH14.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm14
        lblH15.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm15
        lblH16.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm16
        lblH17.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm17
        lblH18.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm18
        lblH19.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm19
        lblH20.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm20
        lblH21.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm21
        lblH22.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm22
        lblH23.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm23
        lblH24.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm24
        lblH25.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm25
        lblH26.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm26
        lblH27.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm27
        lblH28.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm28
        lblH29.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm29
        lblH30.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm30

    End Sub

    '*** 検索条件書き出し処理 ***
    Private Sub sub検索条件設定処理()

        ' tgintMax counts the flagged items found so far and is the next slot used in FromTo.
        Dim tgintIndex As Integer = 0
        Dim tgintMax As Integer = 0
        ' Slot 0 is never filled; flagged items are packed from slot 1 in item order, so FromTo(k)
        ' is the k-th flagged item, not item k.
        Dim FromTo(0) As FromToData

        '出力する検索条件のみ処理
        For tgintIndex = 1 To 15

            ' Each case copies a different pair of range text boxes from the shared range form,
            ' but all follow the same rule: only items whose mintFlag is 1 take a slot.
            Select Case tgintIndex

                Case 1
                    If gFrmプリント範囲.gudt項目Data(tgintIndex).mintFlag = 1 Then
                        tgintMax += 1
                        ' ReDim Preserve grows the array by one slot and keeps the pairs already
                        ' stored; with flags on items 1, 2 and 7 the array ends with slots 1 to 3
                        ' holding those three pairs.
                        ReDim Preserve FromTo(tgintMax)
                        FromTo(tgintMax).strFrom = gFrmプリント範囲.txt店舗From.Text
                        FromTo(tgintMax).strTo = gFrmプリント範囲.txt店舗To.Text
                    End If

                ' Item 2 holds the year-month range; the closing-day branch later reads its From
                ' text from FromTo(2).
                Case 2
                    If gFrmプリント範囲.gudt項目Data(tgintIndex).mintFlag = 1 Then
                        tgintMax += 1
                        ReDim Preserve FromTo(tgintMax)
                        FromTo(tgintMax).strFrom = gFrmプリント範囲.txt年月From.Text
                        FromTo(tgintMax).strTo = gFrmプリント範囲.txt年月To.Text
                    End If

                ' Item 3 holds the date range; the base-date branch later prints FromTo(3).
                Case 3
                    If gFrmプリント範囲.gudt項目Data(tgintIndex).mintFlag = 1 Then
                        tgintMax += 1
                        ReDim Preserve FromTo(tgintMax)
                        FromTo(tgintMax).strFrom = gFrmプリント範囲.txt日付From.Text
                        FromTo(tgintMax).strTo = gFrmプリント範囲.txt日付To.Text
                    End If

                Case 4
                    If gFrmプリント範囲.gudt項目Data(tgintIndex).mintFlag = 1 Then
                        tgintMax += 1
                        ReDim Preserve FromTo(tgintMax)
                        FromTo(tgintMax).strFrom = gFrmプリント範囲.txt大分類From.Text
                        FromTo(tgintMax).strTo = gFrmプリント範囲.txt大分類To.Text
                    End If

                ' Item 5's From value is later read as the closing day via FromTo(5), which is
                ' only that item when items 1 to 4 are also flagged.
                Case 5
                    If gFrmプリント範囲.gudt項目Data(tgintIndex).mintFlag = 1 Then
                        tgintMax += 1
                        ReDim Preserve FromTo(tgintMax)
                        FromTo(tgintMax).strFrom = gFrmプリント範囲.txt分類From.Text
                        FromTo(tgintMax).strTo = gFrmプリント範囲.txt分類To.Text
                    End If

                Case 6
                    If gFrmプリント範囲.gudt項目Data(tgintIndex).mintFlag = 1 Then
                        tgintMax += 1
                        ReDim Preserve FromTo(tgintMax)
                        FromTo(tgintMax).strFrom = gFrmプリント範囲.txt部門From.Text
                        FromTo(tgintMax).strTo = gFrmプリント範囲.txt部門To.Text
                    End If

                Case 7
                    If gFrmプリント範囲.gudt項目Data(tgintIndex).mintFlag = 1 Then
                        tgintMax += 1
                        ReDim Preserve FromTo(tgintMax)
                        FromTo(tgintMax).strFrom = gFrmプリント範囲.txt仕入先From.Text
                        FromTo(tgintMax).strTo = gFrmプリント範囲.txt仕入先To.Text
                    End If

                Case 8
                    If gFrmプリント範囲.gudt項目Data(tgintIndex).mintFlag = 1 Then
                        tgintMax += 1
                        ReDim Preserve FromTo(tgintMax)
                        FromTo(tgintMax).strFrom = gFrmプリント範囲.txtメーカーFrom.Text
                        FromTo(tgintMax).strTo = gFrmプリント範囲.txtメーカーTo.Text
                    End If

                Case 9
                    If gFrmプリント範囲.gudt項目Data(tgintIndex).mintFlag = 1 Then
                        tgintMax += 1
                        ReDim Preserve FromTo(tgintMax)
                        FromTo(tgintMax).strFrom = gFrmプリント範囲.txt商品From.Text
                        FromTo(tgintMax).strTo = gFrmプリント範囲.txt商品To.Text
                    End If

                Case 10
                    If gFrmプリント範囲.gudt項目Data(tgintIndex).mintFlag = 1 Then
                        tgintMax += 1
                        ReDim Preserve FromTo(tgintMax)
                        FromTo(tgintMax).strFrom = gFrmプリント範囲.txt得意先From.Text
                        FromTo(tgintMax).strTo = gFrmプリント範囲.txt得意先To.Text
                    End If

                Case 11
                    If gFrmプリント範囲.gudt項目Data(tgintIndex).mintFlag = 1 Then
                        tgintMax += 1
                        ReDim Preserve FromTo(tgintMax)
                        FromTo(tgintMax).strFrom = gFrmプリント範囲.txt担当者From.Text
                        FromTo(tgintMax).strTo = gFrmプリント範囲.txt担当者To.Text
                    End If

                Case 12
                    If gFrmプリント範囲.gudt項目Data(tgintIndex).mintFlag = 1 Then
                        tgintMax += 1
                        ReDim Preserve FromTo(tgintMax)
                        FromTo(tgintMax).strFrom = gFrmプリント範囲.txtクラスFrom.Text
                        FromTo(tgintMax).strTo = gFrmプリント範囲.txtクラスTo.Text
                    End If

                Case 13
                    If gFrmプリント範囲.gudt項目Data(tgintIndex).mintFlag = 1 Then
                        tgintMax += 1
                        ReDim Preserve FromTo(tgintMax)
                        FromTo(tgintMax).strFrom = gFrmプリント範囲.txt委託From.Text
                        FromTo(tgintMax).strTo = gFrmプリント範囲.txt委託To.Text
                    End If

                Case 14
                    If gFrmプリント範囲.gudt項目Data(tgintIndex).mintFlag = 1 Then
                        tgintMax += 1
                        ReDim Preserve FromTo(tgintMax)
                        FromTo(tgintMax).strFrom = gFrmプリント範囲.txtレポートFrom.Text
                        FromTo(tgintMax).strTo = gFrmプリント範囲.txtレポートTo.Text
                    End If

                Case 15
                    If gFrmプリント範囲.gudt項目Data(tgintIndex).mintFlag = 1 Then
                        tgintMax += 1
                        ReDim Preserve FromTo(tgintMax)
                        FromTo(tgintMax).strFrom = gFrmプリント範囲.txtレジFrom.Text
                        FromTo(tgintMax).strTo = gFrmプリント範囲.txtレジTo.Text
                    End If

            End Select

        Next tgintIndex

        '文字列として検索条件を書き出す
        For tgintIndex = 1 To 15
            ' This pass dispatches on each item's mintIndex, not on its loop position, and reads
            ' FromTo at fixed slots; only items mapped to 1, 3, 4 or 5 print anything, and the
            ' others are skipped.
            Select Case gFrmプリント範囲.gudt項目Data(tgintIndex).mintIndex
                Case 1
                    If gFrmプリント範囲.gudt項目Data(tgintIndex).mintFlag = 1 Then

                        ' The range separator and To label appear only when the item's to-flag is
                        ' 1; otherwise just the From value prints, as DataInitialize arranges for
                        ' item 1 outside the store-total run.
                        If gFrmプリント範囲.gudt項目Data(tgintIndex).mintToTxtFlag = 1 Then
                            lbl1Kara.Visible = True
                            lbl1To.Visible = True
                            lbl1To.Text = FromTo(1).strTo
                        End If
                        lbl1.Visible = True
                        lbl1From.Visible = True
                        ' Asterisks are stripped from the item name before it becomes the caption.
                        lbl1.Text = Replace(gFrmプリント範囲.gudt項目Data(tgintIndex).mstrName, "*", "")
                        lbl1From.Text = FromTo(1).strFrom
                    End If

                ' Indexes 3 and 4 both drive the second condition line; if both are flagged the
                ' same text is simply written twice. This branch reads slots 2, 3 and 5, so at
                ' least five flagged pairs must exist, and FromTo(5).strFrom must be numeric for
                ' CInt.
                Case 3, 4
                    If gFrmプリント範囲.gudt項目Data(tgintIndex).mintFlag = 1 Then

                        If gFrmプリント範囲.gudt項目Data(tgintIndex).mintToTxtFlag = 1 Then
                            ' A closing day of 0 means a plain date range: the To part shows slot
                            ' 3's end date. A non-zero closing day hides the separator and To
                            ' label.
                            If CInt(FromTo(5).strFrom) = 0 Then
                                lbl2Kara.Visible = True
                                lbl2To.Visible = True
                                lbl2To.Text = FromTo(3).strTo
                            Else
                                lbl2Kara.Visible = False
                                lbl2To.Visible = False
                                lbl2To.Text = FromTo(5).strTo
                            End If
                        End If
                        lbl2.Visible = True
                        lbl2From.Visible = True
                        ' A zero closing day labels the line as a base date and prints slot 3's
                        ' start date; otherwise it is labelled as a closing day and a full date is
                        ' built.
                        If CInt(FromTo(5).strFrom) = 0 Then
                            lbl2.Text = "基準日付"
                            lbl2From.Text = FromTo(3).strFrom
                        Else
                            lbl2.Text = "締日"
                            ' The year-month text loses its slash, is shifted two digits and the
                            ' day is added: "1234/05" and day 6 give 123405 * 100 + 6 = 12340506,
                            ' printed as "1234/05/06"; the year-month text must be numeric once
                            ' the slash is gone.
                            lbl2From.Text = Format((CInt(Replace(FromTo(2).strFrom, "/", "")) * 100) + CInt(FromTo(5).strFrom), "0000/00/00")
                        End If
                    End If

                ' The third condition line uses slot 4 for its From and To values and the item's
                ' own name for its caption.
                Case 5
                    If gFrmプリント範囲.gudt項目Data(tgintIndex).mintFlag = 1 Then


                        If gFrmプリント範囲.gudt項目Data(tgintIndex).mintToTxtFlag = 1 Then
                            lbl3Kara.Visible = True
                            lbl3To.Visible = True
                            ' Only the To text depends on the to-flag; the caption and From value
                            ' below are set whenever the item is flagged.
                            lbl3To.Text = FromTo(4).strTo
                        End If
                        lbl3.Visible = True
                        lbl3From.Visible = True
                        lbl3.Text = Replace(gFrmプリント範囲.gudt項目Data(tgintIndex).mstrName, "*", "")
                        lbl3From.Text = FromTo(4).strFrom
                    End If

            End Select
        Next


    End Sub

    ''' <summary>
    ''' Runs each time a store footer is formatted, so the shared counter restarts for every store
    ''' group.
    ''' </summary>
    Private Sub GrpFTENPO_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrpFTENPO.Format
        i = 0

    End Sub

End Class
