'====================================================================================================
' 買掛売掛明細 問合せ実行画面
'   本来は別の共通部品が持つ画面。MT0887 が使うメンバーとパラメータ番号だけをここに持つ。
'   仕入伝票日別合計 (sitzt) を仕入先マスタ (siire) と結び、店舗・帳合先単位に集計する。
'   基本 (1)日付 (2)店舗 (12)帳合先  取得 (1)掛仕入 (2)支払 (3)期間明細 (41)前残
'   明細 (2)掛仕入 (3)掛返品 (4)消費税 (6)支払 (13)現金仕入 (14)現金返品
'====================================================================================================
Namespace Frm買掛売掛明細

    ''' <summary>
    ''' The class builds one grouped SELECT over sitzt and siire from the parameter arrays, runs it
    ''' on gcnnMate, and leaves the rows in gudtOutTable_1 and the outcome in gblnCancel.
    ''' </summary>
    Public Class mFrm買掛売掛明細

#Region "パラメータ定義"
        ''' <summary>
        ''' lngFrom and lngTo are inclusive bounds (SQL BETWEEN). They are passed through CInt, so
        ''' values beyond the Integer range raise an overflow. That exception is caught in sub問合せ実行
        ''' as a failed query.
        ''' </summary>
        Public Structure Para基本
            Public blnWhereFlag As Boolean      '条件にする
            Public lngFrom As Long
            Public lngTo As Long
            Public intGroup As Integer          '0 より大きい時 GROUP する
        End Structure

        Public Structure Para取得
            Public blnGetFlag As Boolean        '取得する
            ''' <summary>
            ''' Only the value 1 counts. Any other value leaves that item out of the TOT1_KURI
            ''' balance even when blnGetFlag is True.
            ''' </summary>
            Public intTotal41 As Integer        '1=前残(41)に含める
        End Structure

        Public Structure Para明細
            Public blnGetFlag As Boolean        '取得する
        End Structure

        Public Structure Paraヒント
            ''' <summary>
            ''' The hint is pasted between SELECT and the first column unchanged, so it must end
            ''' with a space. Nothing adds no text.
            ''' </summary>
            Public strHinto As String           'SQL ヒント (7=sitzt)
        End Structure

        ''' <summary>
        ''' Each array is sized to its highest index used by fncSQL作成; the other slots are never
        ''' read.
        ''' </summary>
        Public gPara基本(12) As Para基本
        Public gPara取得(41) As Para取得
        Public gPara明細(14) As Para明細
        Public gParaヒント(7) As Paraヒント

        Public gcnnMate As Npgsql.NpgsqlConnection
        ''' <summary>
        ''' Only 1 runs the fill. Any other value still builds the SQL but leaves gudtOutTable_1
        ''' untouched.
        ''' </summary>
        Public gintDataTableNo As Integer           '1=gudtOutTable_1
        Public gintBaraType As Integer              '保持のみ
        Public gblnFrmDisp As Boolean               'True=実行中に画面を表示
        ''' <summary>
        ''' Chooses the column used for GCYOUAI and for the 12 range: s.cyouai from siire when True,
        ''' t.siire from sitzt when False.
        ''' </summary>
        Public gbln帳合Type As Boolean              'True=GCYOUAI は帳合先 False=仕入先
        Public gblnCancel As Boolean                'True=問合せ失敗
        Public gudtOutTable_1 As New DataTable      '結果
#End Region

        Sub New()
            ' この呼び出しは、Windows フォーム デザイナで必要です。
            InitializeComponent()
        End Sub

#Region "subPara_new"
        ''' <summary>
        ''' 基本・取得・明細・ヒントを初期化する。gbln帳合Type はそのまま。
        ''' </summary>
        Public Sub subPara_new()
            ' ReDim without Preserve discards all earlier settings, so every flag is False, every
            ' number is 0 and every hint is Nothing.
            ReDim gPara基本(12)
            ReDim gPara取得(41)
            ReDim gPara明細(14)
            ReDim gParaヒント(7)
        End Sub
#End Region

#Region "ShowDialog"
        ''' <summary>
        ''' 問合せを実行する。gblnFrmDisp True の時は画面を出して実行し、終われば閉じる。
        ''' </summary>
        Public Shadows Function ShowDialog() As DialogResult
            ' Without the screen, the query runs synchronously and the result is always OK, so the
            ' caller must check gblnCancel.
            If gblnFrmDisp = False Then
                Call sub問合せ実行()
                Return DialogResult.OK
            End If
            ' MyBase.ShowDialog blocks until the form closes. The timer lets the query start only
            ' after the form has been shown.
            tmr実行.Start()                      '表示後に問合せ
            Return MyBase.ShowDialog()
        End Function

        Private Sub tmr実行_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmr実行.Tick
            ' Stopped first so the tick cannot fire again while the query runs.
            tmr実行.Stop()
            Me.Refresh()
            Call sub問合せ実行()
            ' Setting DialogResult on a modal form closes it, and MyBase.ShowDialog then returns
            ' OK even if the query failed.
            Me.DialogResult = DialogResult.OK
        End Sub
#End Region

#Region "sub問合せ実行"
        Private Sub sub問合せ実行()
            ' Reset on every run so a previous failure does not carry over.
            gblnCancel = False
            Try
                Using cmd As New Npgsql.NpgsqlCommand()
                    cmd.Connection = gcnnMate
                    cmd.CommandText = fncSQL作成(cmd)
                    Using da As New Npgsql.NpgsqlDataAdapter(cmd)
                        If gintDataTableNo = 1 Then
                            ' A new table each run, so columns and rows of an earlier query never
                            ' mix with this one.
                            gudtOutTable_1 = New DataTable
                            da.Fill(gudtOutTable_1)
                        End If
                    End Using
                End Using
            Catch ex As System.Exception
                ' Any exception, whether from building the SQL, the connection or the fill, only
                ' sets the flag. gudtOutTable_1 may then be new and empty.
                gblnCancel = True
            End Try
        End Sub
#End Region

#Region "fncSQL作成"
        ''' <summary>
        ''' パラメータから SELECT 文を作る。値は cmd のパラメータへ。
        ''' </summary>
        Private Function fncSQL作成(ByVal cmd As Npgsql.NpgsqlCommand) As String
            Dim strCYOUAI As String
            Dim strKey As String
            Dim strGroup As String
            Dim strItem As String = ""
            Dim strWhere As String
            ' Without a date condition, the period covers every row and the pre-period part
            ' matches none.
            Dim strPeriod As String = "TRUE"        '期間
            Dim strKuri As String = "FALSE"         '期間前 (前残)
            Dim strKuriItem As String = ""

            If gbln帳合Type = True Then
                strCYOUAI = "s.cyouai"
            Else
                strCYOUAI = "t.siire"
            End If

            'キー (店舗は常に先頭)
            strKey = "t.tenpo AS ""GTENPO"""
            strGroup = "t.tenpo"
            ' The 12 slot controls grouping. When it is on, rows are per store and 帳合先; otherwise
            ' they are per store only.
            If gPara基本(12).intGroup > 0 Then
                strKey = strKey & ", " & strCYOUAI & " AS ""GCYOUAI"""
                strGroup = strGroup & ", " & strCYOUAI
            End If

            '条件
            strWhere = " WHERE t.kaisya = @KAISYA"
            cmd.Parameters.AddWithValue("KAISYA", gintIni会社)
            With gPara基本(1)
                If .blnWhereFlag = True Then
                    strPeriod = "t.hiduke BETWEEN @FROM1 AND @TO1"
                    ' Pre-period reuses @FROM1, so everything dated before the start of the period
                    ' counts toward TOT1_KURI.
                    strKuri = "t.hiduke < @FROM1"
                    cmd.Parameters.AddWithValue("FROM1", CInt(.lngFrom))
                    cmd.Parameters.AddWithValue("TO1", CInt(.lngTo))
                End If
            End With
            With gPara基本(2)
                If .blnWhereFlag = True Then
                    strWhere = strWhere & " AND t.tenpo BETWEEN @FROM2 AND @TO2"
                    cmd.Parameters.AddWithValue("FROM2", CInt(.lngFrom))
                    cmd.Parameters.AddWithValue("TO2", CInt(.lngTo))
                End If
            End With
            With gPara基本(12)
                If .blnWhereFlag = True Then
                    strWhere = strWhere & " AND " & strCYOUAI & " BETWEEN @FROM12 AND @TO12"
                    cmd.Parameters.AddWithValue("FROM12", CInt(.lngFrom))
                    cmd.Parameters.AddWithValue("TO12", CInt(.lngTo))
                End If
            End With

            '期間の明細
            If gPara取得(3).blnGetFlag = True Then
                ' Each detail column is added only when 取得(3) is also on. Its sum covers the
                ' period rows only.
                If gPara明細(2).blnGetFlag Then strItem = strItem & fnc合計(strPeriod, "t.kake_siire", "K_MEISAI_SIIRE")
                If gPara明細(3).blnGetFlag Then strItem = strItem & fnc合計(strPeriod, "t.kake_henpin", "K_MEISAI_HENPIN")
                If gPara明細(4).blnGetFlag Then strItem = strItem & fnc合計(strPeriod, "t.tax", "K_MEISAI_TAX")
                If gPara明細(6).blnGetFlag Then strItem = strItem & fnc合計(strPeriod, "t.harai", "K_MEISAI_HARAI")
                If gPara明細(13).blnGetFlag Then strItem = strItem & fnc合計(strPeriod, "t.genkin_siire", "K_MEISAI_GSIIRE")
                If gPara明細(14).blnGetFlag Then strItem = strItem & fnc合計(strPeriod, "t.genkin_henpin", "K_MEISAI_GHENPIN")
            End If

            '前残 (期間前の 掛仕入+掛返品+消費税-支払)
            If gPara取得(41).blnGetFlag = True Then
                ' And is non-short-circuit here, but both operands are plain fields, so evaluating
                ' both has no side effects.
                If gPara取得(1).blnGetFlag And gPara取得(1).intTotal41 = 1 Then
                    strKuriItem = strKuriItem & " + t.kake_siire + t.kake_henpin + t.tax"
                End If
                If gPara取得(2).blnGetFlag And gPara取得(2).intTotal41 = 1 Then
                    strKuriItem = strKuriItem & " - t.harai"
                End If
                ' Example: with both 1 and 2 counted, the item is " + t.kake_siire + t.kake_henpin
                ' + t.tax - t.harai"; the leading + is a valid unary plus in SQL. With neither
                ' counted, it becomes 0.
                If strKuriItem = "" Then strKuriItem = "0"
                strItem = strItem & fnc合計(strKuri, strKuriItem, "TOT1_KURI")
            End If

            '日付条件 (期間と期間前の必要な方)
            If gPara取得(3).blnGetFlag And gPara取得(41).blnGetFlag Then
                ' Both kinds are wanted, so rows from before the period and within it are fetched
                ' together, and the CASE in each column separates them.
                strWhere = strWhere & " AND (" & strPeriod & " OR " & strKuri & ")"
            ElseIf gPara取得(41).blnGetFlag Then
                ' With 基本(1) off, strKuri is still FALSE here, so this condition matches no rows.
                strWhere = strWhere & " AND " & strKuri
            Else
                strWhere = strWhere & " AND " & strPeriod
            End If

            ' Example with grouping and one tax column: SELECT t.tenpo AS "GTENPO", s.cyouai AS
            ' "GCYOUAI", COALESCE(...) AS "K_MEISAI_TAX" FROM sitzt t JOIN siire s ... WHERE ...
            ' GROUP BY t.tenpo, s.cyouai ORDER BY t.tenpo, s.cyouai.
            Return "SELECT " & gParaヒント(7).strHinto & strKey & strItem &
                   " FROM sitzt t JOIN siire s ON s.kaisya = t.kaisya AND s.siire = t.siire" &
                   strWhere & " GROUP BY " & strGroup & " ORDER BY " & strGroup
        End Function

        '条件付き合計の列
        Private Function fnc合計(ByVal strCond As String, ByVal strItem As String, ByVal strName As String) As String
            ' Example: fnc合計("TRUE", "t.tax", "K_MEISAI_TAX") gives ", COALESCE(SUM(CASE WHEN TRUE
            ' THEN t.tax ELSE 0 END), 0) AS "K_MEISAI_TAX"". The outer COALESCE turns a NULL sum
            ' into 0.
            Return ", COALESCE(SUM(CASE WHEN " & strCond & " THEN " & strItem & " ELSE 0 END), 0) AS """ & strName & """"
        End Function
#End Region

    End Class

End Namespace
