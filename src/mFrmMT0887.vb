' Produces a payables-by-supplier report (買掛管理表) from a shared database connection. On load it
' reads the common settings and a Shift_JIS XML screen definition, writing a default file first if
' none exists, and splits its comma-separated records into the shared item, checkbox, radio,
' header and command-line tables. On Shown it sets up the print-range dialog gFrmプリント範囲 and shows
' it modally, and the dialog's key presses come back through gFrmプリント範囲_Out. A run builds one date
' window per supplier in gSiire_Item, then runs three queries per supplier through gFrm買掛売掛明細:
' opening balance, period slips and year-to-date slips. Their rows accumulate into gdtbMain, keyed
' by store and supplier. The sorted table then feeds mFrmRptPrint, a PDF target or a CSV file.
Imports System.IO
Public Class mFrmMT0887
    '====================================================================================================
    'プログラム名： MT0887 買掛管理表
    'プログラム説明：
    '           作成日： 2009/04/27
    '   更新履歴　　：
    '
    '====================================================================================================
#Region "変数定数定義"
    ''' <summary>
    ''' True only when Load opened the connection itself through pfcDBOpen. FormClosed closes the
    ''' connection only in that case, so a connection that was already open when the form loaded is
    ''' left open for its owner.
    ''' </summary>
    Dim mblnDBOpen As Boolean       'Open Flag（T=Close F=Open）

    '画面定義ファイル名
    Private mstr画面定義_File As String = "\INI\MT0887_買掛管理表.xml"
    Private mstrXml画面定義_File As String
    ''' <summary>
    ''' Used both to read the definition file and to write the default one, so a file created by
    ''' subXML_NoFile is read back with the same encoding on the next start.
    ''' </summary>
    Private Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
#Region "クラス定義(帳票設定用)"
    ''' <summary>
    ''' Each field holds one comma-separated record, and the converters split it on commas without
    ''' reading element 0, so the first token (Use, Notuse, Dummy, …) is only a label. XmlSerializer
    ''' names the XML elements after these fields: if a field is renamed, an existing file's element
    ''' for it is no longer matched, and the field stays Nothing after deserializing.
    ''' </summary>
    Public Structure XmlData
        'XML DATA 定義

        Public Xml名称 As String
        ''' <summary>
        ''' Loaded into gudt項目Data(0). Its Memo1 token (index 17) becomes gHeaderTitle in Shown,
        ''' which then names the dialog caption, the CSV file and the PDF file.
        ''' </summary>
        Public Xmlタイトル As String

        ''' <summary>
        ''' Item records, one per input field, loaded into gudt項目Data at C_店舗 to C_レジ (1 to 15). The
        ''' token order follows the column legend in Xml名称.
        ''' </summary>
        Public Xml店舗 As String
        Public Xml年月 As String
        Public Xml日付 As String

        Public Xml大分類 As String
        Public Xml分類 As String
        Public Xml部門 As String
        Public Xml仕入先 As String
        Public Xmlメーカー As String
        Public Xml商品 As String
        Public Xml得意先 As String
        Public Xml担当者 As String
        Public Xmlクラス As String
        Public Xml委託 As String
        Public Xmlレポート As String
        Public Xmlレジ As String

        ''' <summary>
        ''' Checkbox group records. After the label come the flag, the group caption, X, Y, width
        ''' and height (indexes 1 to 6). Then come four tokens per box (initial flag, X, Y, caption)
        ''' for six boxes, so the last index read is 30.
        ''' </summary>
        Public Xmlチェック1 As String
        Public Xmlチェック2 As String

        ''' <summary>
        ''' Radio group records, with the same 31-token layout as the checkbox records. Their flag
        ''' token decides whether subCommand_処理 applies the command-line choice to group 2.
        ''' </summary>
        Public Xmlラジオ1 As String
        Public Xmlラジオ2 As String
        Public Xmlラジオ3 As String

        ''' <summary>
        ''' Report header rows. Tokens 1 to 30 become mstrHeaderNm1 to mstrHeaderNm30 of
        ''' gudt帳票ヘッダー項目Data(1) to (4).
        ''' </summary>
        Public Xml帳票ヘッダーA As String
        Public Xml帳票ヘッダーB As String
        Public Xml帳票ヘッダーC As String
        Public Xml帳票ヘッダーD As String

        ''' <summary>
        ''' Optional printer name. subXml_to_項目Data copies it to gstrPrinterNm, and Shown puts it
        ''' into header slot 11 only when it is not blank.
        ''' </summary>
        Public Xmlプリンター As String
    End Structure
    ''' <summary>
    ''' In-memory definition. It is either replaced as a whole by deserialization or filled field by
    ''' field in subXML_NoFile before conversion.
    ''' </summary>
    Public mXml画面定義 As New XmlData

    'XML DATA を処理するシリアライザ
    Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(XmlData))
#End Region
#Region "CSV 出力処理用変数"
    ''' <summary>
    ''' Result flag for a run. sub対象仕入先条件取得 sets it to the number of suppliers selected, and each
    ''' successful query in sub前残高取得, sub伝票合計取得 and sub伝票年取得 sets it to 1. subErr_Syori resets it to
    ''' 0. gFrmプリント範囲_Out produces output only when it is above zero.
    ''' </summary>
    Dim mdecRec_Cnt As Decimal = 0
    Dim mdecRec_Cnt_M As Decimal = 0
    Dim mdecRec_Cnt_T As Decimal = 0
#End Region

#Region "Sub帳票印字_発行物設定_Click 変数"
#End Region

    Private mTxtBox As NnsTextBox.NnsTextBox         'NnsTextBox は テキストボックスの拡張(Oracle SYSDATE 用)

    '汎用項目
    Dim mintTag As Integer                  'カレントのテキストTag 値入力チェック用

    ''' <summary>
    ''' Filled in Load from Command() before the definition is read, because subXml_to_項目Data splits
    ''' it on commas into gudtCommandData(1) to (5).
    ''' </summary>
    Dim mstrCommand As String           'コマンドライン
    Dim mintStepCo As Integer           '処理記録用

    Dim mintZan_S As Integer
    Dim mintSiire As Integer
    Dim mintHenpin As Integer
    Dim mintTax As Integer
    Dim mintSonota As Integer
    Dim mintHarai As Integer
    Dim mintZan_E As Integer

#End Region
#Region "定数定義"
    'FUNCTION KEY
    Const C_F終了 = 1  'F1
    ''' <summary>
    ''' These values index the CntFP key arrays and the dialog's Fkey array, and gFrmプリント範囲_Out
    ''' receives them as its argument e. Keys 13 and 17 get the labels "F1 " and "F5 " in Shown.
    ''' </summary>
    Const C_F中止 = 3  'F3
    Const C_F印刷 = 5  'F5
    Const C_F即印刷 = 6  'F6
    Const C_FＰＤＦ = 7  'F7
    Const C_FＣＳＶ = 8  'F8
    Const C_F実行 = 12  'F12
    Const C_F担当 = 13  'F13
    Const C_F設定 = 17  'F17

    'ラジオボタン
    Const C_RBN1_1 = 31
    ''' <summary>
    ''' In this class, C_RBN2_1 (41) is the value put to use, as an index into gPara取得 in sub前残高取得.
    ''' </summary>
    Const C_RBN1_2 = 32
    Const C_RBN1_3 = 33
    Const C_RBN1_4 = 34
    Const C_RBN1_5 = 35
    Const C_RBN1_6 = 36

    Const C_RBN2_1 = 41
    Const C_RBN2_2 = 42
    Const C_RBN2_3 = 43
    Const C_RBN2_4 = 44
    Const C_RBN2_5 = 45
    Const C_RBN2_6 = 46

    Const C_RBN3_1 = 51
    Const C_RBN3_2 = 52
    Const C_RBN3_3 = 53
    Const C_RBN3_4 = 54
    Const C_RBN3_5 = 55
    Const C_RBN3_6 = 56

    'Frmプリント範囲項目
    Const C_店舗 = 1               'lbl店舗
    ''' <summary>
    ''' Indexes into gudt項目Data: 0 is the title record, and 1 to 15 are filled from the XML item
    ''' records. C_担当者変更 and C_締日 are not filled by subXml_to_項目Data.
    ''' </summary>
    Const C_年月 = 2               'lbl年月
    Const C_日付 = 3               'lbl日付
    Const C_大分 = 4               'lbl大分
    Const C_分類 = 5               'lbl分類
    Const C_部門 = 6               'lbl部門
    Const C_仕入先 = 7               'lbl仕入先
    Const C_メーカー = 8               'lblメーカー
    Const C_商品 = 9               'lbl商品
    Const C_得意先 = 10              'lbl得意先
    Const C_担当者 = 11              'lbl担当者
    Const C_担当者変更 = 91              'lbl担当者
    Const C_クラス = 12              'lblクラス
    Const C_委託 = 13              'lbl委託
    Const C_レポート = 14              'lblレポート
    Const C_レジ = 15              'lblレジ
    Const C_締日 = 16              'lbl締日

    'FrmＱ項目
    Const C_店舗F = 1               'lbl店舗
    ''' <summary>
    ''' The F and T values run from 1 to 30. Besides numbering the dialog's range fields, 18 to 30
    ''' are used as plain token indexes in the three converters below. Several of them are also
    ''' passed to FncGET_MSG as message numbers, so C_委託T, for example, requests message 26.
    ''' </summary>
    Const C_年月F = 3               'lbl年月
    Const C_日付F = 5               'lbl日付
    Const C_大分F = 7               'lbl大分
    Const C_分類F = 9               'lbl分類
    Const C_部門F = 11               'lbl部門
    Const C_仕入先F = 13               'lbl仕入先
    Const C_メーカーF = 15               'lblメーカー
    Const C_商品F = 17               'lbl商品
    Const C_得意先F = 19              'lbl得意先
    Const C_担当者F = 21              'lbl担当者
    Const C_クラスF = 23              'lblクラス
    Const C_委託F = 25              'lbl委託
    Const C_レポートF = 27              'lblレポート
    Const C_レジF = 29              'lblレジ

    Const C_店舗T = 2               'lbl店舗
    Const C_年月T = 4               'lbl年月
    Const C_日付T = 6               'lbl日付
    Const C_大分T = 8               'lbl大分
    Const C_分類T = 10               'lbl分類
    Const C_部門T = 12               'lbl部門
    Const C_仕入先T = 14               'lbl仕入先
    Const C_メーカーT = 16               'lblメーカー
    Const C_商品T = 18               'lbl商品
    Const C_得意先T = 20              'lbl得意先
    Const C_担当者T = 22              'lbl担当者
    Const C_クラスT = 24              'lblクラス
    Const C_委託T = 26              'lbl委託
    Const C_レポートT = 28              'lblレポート
    Const C_レジT = 30              'lblレジ

    '= Chk BoxカウンタNo ============================================
    Const C_チェック1 = 1               '画面定義名 = mFrmMT0887 プレビュー帳票印刷 時 追加
    Const C_チェック2 = 2                   '画面定義名 = mFrmMT0887 プレビュー帳票印刷 時 追加

    '= ラジオボタンカウンタNo ============================================
    Const C_ラジオ1 = 1
    Const C_ラジオ2 = 2
    Const C_ラジオ3 = 3

    '= 帳票ヘッダー項目カウンタNo ============================================
    Const C_ヘッダー1 = 1
    Const C_ヘッダー2 = 2
    Const C_ヘッダー3 = 3
    Const C_ヘッダー4 = 4

    '= チェックボックス サブルーチン 引数========================================
    Const C_基本 = 0
    ''' <summary>
    ''' Passed as gintBaraType to gFrm買掛売掛明細. All three queries use C_基本.
    ''' </summary>
    Const C_バラ = 1

    Const C_P部門売上 = 1
    Const C_P商品売上 = 1
    Const C_Pメーカー売上 = 1

#End Region

    ''' <summary>
    ''' Entry point. Application.Run makes this form the main form, so the Me.Close at the end of
    ''' Shown, reached after the print-range dialog closes, ends the message loop and the program.
    ''' </summary>
    <STAThread()> Public Shared Sub Main()
        Application.Run(New mFrmMT0887)
    End Sub

#Region "mFrmMT0887_FormClosed"
    ''' <summary>
    ''' Writes the operator, the operator level and the last CSV folder back into the shared
    ''' settings object before psb共通終了 runs. A CSV folder chosen in subＣＳＶ書出処理 or an operator set on
    ''' F1 is therefore handed on at exit.
    ''' </summary>
    Private Sub mFrmMT0887_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast

        gobjCommDB.psb共通終了()

        ' Closes the connection only if this form opened it, as recorded in Load.
        If mblnDBOpen = True Then           'DB Close
            gobjCommDB.mcnnMate.Close()
        End If

        'サブシステムへのオブジェクト参照設定を解除
        gobjCommDB = Nothing
        ' The helper objects are released after the connection is closed, because they all hold
        ' the same connection reference that Load gave them.
        gobjTenpo = Nothing
        gobjBumon = Nothing
        gobjSiire = Nothing
        gobjSystm = Nothing
        gobjSname = Nothing

        gFrmMs_Get = Nothing

        gFrm買掛売掛明細 = Nothing
        gFrmプリント範囲 = Nothing

    End Sub
#End Region

#Region "mFrmMT0887_Load"
    ''' <summary>
    ''' Startup order matters. The common INI is loaded first, then the connection is opened or
    ''' adopted and handed to every helper object and dialog, the settings are copied into globals,
    ''' the command line is captured, the screen definition is read and converted, the system master
    ''' supplies the fiscal-year start and closing day, and gdtbMain gets its columns.
    ''' </summary>
    Private Sub mFrmMT0887_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        gstrVER = "Ver " & Me.ProductVersion
        gstrAPL_PATH = Application.StartupPath          'アプリケーションパスの取得
        gobjCommDB.mstrPATH = gstrAPL_PATH
        ' End stops the process at once, so FormClosed and its settings write-back do not run on
        ' this path.
        If gobjCommDB.pfc共通開始(Nothing) = False Then        '共通INIファイルのロード

            '--Message Call
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End
        End If
        '--OracleOpen
        If mcnnMate.State = ConnectionState.Closed Then
            ' Opens a new connection through gobjCommDB only when the shared connection is still
            ' closed. In that case this form owns the connection and mblnDBOpen becomes True.
            If gobjCommDB.pfcDBOpen() = False Then
                '--Message Call
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                End
            Else
                mcnnMate = gobjCommDB.mcnnMate
                mblnDBOpen = True       'DB OPEN
            End If
        Else                    'SIMMONメンテ 起動からの起動
            ' An already-open connection is adopted, and mblnDBOpen stays False so FormClosed does
            ' not close it.
            gobjCommDB.mcnnMate = mcnnMate
            mblnDBOpen = False      'DB CLOSE　SIMMONメンテ 起動時は CLOSEしない
        End If

        'サブシステムへのオブジェクト参照設定
        gobjTenpo.mcnnMate = gobjCommDB.mcnnMate
        ' Every helper and both dialogs get the same connection, so all the queries in a run go
        ' through one session.
        gobjBumon.mcnnMate = gobjCommDB.mcnnMate
        gobjSiire.mcnnMate = gobjCommDB.mcnnMate
        gobjSyohn.mcnnMate = gobjCommDB.mcnnMate
        gobjSname.mcnnMate = gobjCommDB.mcnnMate
        gobjSystm.mcnnMate = gobjCommDB.mcnnMate

        gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate

        gFrm買掛売掛明細.gcnnMate = gobjCommDB.mcnnMate
        gFrmプリント範囲.mcnnMate = gobjCommDB.mcnnMate

        gobjTenpo.mobjcommDB = gobjCommDB
        gobjBumon.mobjcommDB = gobjCommDB
        gobjSiire.mobjcommDB = gobjCommDB
        gobjSystm.mobjcommDB = gobjCommDB

        gobjSyohn.mobjcommDB = gobjCommDB
        gobjSname.mobjcommDB = gobjCommDB
        gFrmプリント範囲.gobjCommDB = gobjCommDB

        ' Fetches the database date and time and records them as the program's start date and
        ' time.
        gobjCommDB.pfcGetSysdate()
        gintSTART_Date = gobjCommDB.mintSYSDATE
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time

        '初期設定
        gintIni会社 = gobjCommDB.Xml初期設定.Xml会社
        ' Copies the shared settings into globals. Of these, glngIni担当者, gintIni担当Level and
        ' gstrIniCSV_WRITE_PATHLast are written back in FormClosed.
        gintIni店舗 = gobjCommDB.Xml初期設定.Xml店舗
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = gobjCommDB.Xml初期設定.Xml端末
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = gobjCommDB.Xml初期設定.Xml担当者
        gintInt複数起動 = gobjCommDB.Xml初期設定.Xml複数起動
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル
        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        gintIniCSV_READ_Last = gobjCommDB.Xml初期設定.XmlCSV_READ_Last
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast              'パフォーマンス低下回避のため
        gintIniCSV_WRITE_Last = gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last
        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG
        gintIni端末Level = gobjCommDB.Xml初期設定.Xml端末Level
        gintIni担当Level = gobjCommDB.Xml初期設定.Xml担当Level
        gintIniメンテMode = gobjCommDB.Xml初期設定.XmlメンテMode
        gblnIni実行chk = gobjCommDB.Xml初期設定.Xml実行チェック
        gintIniSuperPassWord = gobjCommDB.Xml初期設定.XmlSuperPassWord
        gintIniPrintNo = gobjCommDB.Xml初期設定.XmlPrintNo
        gintIni検索 = gobjCommDB.Xml初期設定.Xml検索
        gintIni処理店舗 = gobjCommDB.Xml初期設定.Xml処理店舗
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
        gintIni週開始曜日 = gobjCommDB.Xml初期設定.Xml週開始曜日

        gintIniTotalPage = gobjCommDB.Xml初期設定.XmlTotalPage

        ' This must run before subXml_画面定義_Read, which passes mstrCommand on to the command-line
        ' converter.
        mstrCommand = Command()              'コマンドラインのパラメータを取り込む 

        '---------------------------------------------------
        ' XML 関連
        '---------------------------------------------------
        'XML設定ファイルを読み込んで表示する
        Call subXml_画面定義_Read()                  '各項目定義読込

        '会社名の取得
        gobjSystm.subシステム_Clear_All()
        'ｼｽﾃﾑﾏｽﾀｰ
        gobjSystm.mudtSYSTM(0).mintKAISYA = gintIni会社               '会社
        ' Looks up the system master row for the configured company. gint期首 and gint締日 taken from
        ' it drive the year-start calculation in sub伝票年取得 and subDate_get.
        gobjSystm.fncシステム_get()
        gint期首 = gobjSystm.mudtSYSTM(0).mintHAJIME
        gint締日 = gobjSystm.mudtSYSTM(0).mintSIME
        ' Adds the columns and primary key to gdtbMain once per run of the program. The Set
        ' methods depend on that key for Rows.Find.
        Call subMainDataTable_Set()
    End Sub
#End Region

#Region "FrmMT0887_Shown"
    ''' <summary>
    ''' Hands the converted definition arrays to the print-range dialog, builds its header and
    ''' function keys, and sets the default selections. It then blocks on ShowDialog and closes this
    ''' form when the dialog returns. All the interactive work happens through the events wired on
    ''' the next two lines.
    ''' </summary>
    Private Sub FrmMT0887_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        With gFrmプリント範囲
            AddHandler gFrmプリント範囲.Frmプリント範囲_Out, AddressOf gFrmプリント範囲_Out
            AddHandler gFrmプリント範囲.Frmプリント範囲_TxtIn, AddressOf gFrmプリント範囲_TxtIn
            .mstr画面定義_File = mstr画面定義_File

            ' Each ReDim is replaced by the assignment after it. Array assignment shares the
            ' reference, so this form and the dialog work on the same arrays, and flags set below
            ' on the dialog's copy are the same data the globals hold.
            ReDim .gudtCommandData(gudtCommandData.Length)
            .gudtCommandData = gudtCommandData

            ReDim .gudtチェックボックス項目Data(gudtチェックボックス項目Data.Length)
            .gudtチェックボックス項目Data = gudtチェックボックス項目Data

            ReDim .gudtラジオボックス項目Data(gudtラジオボックス項目Data.Length)
            .gudtラジオボックス項目Data = gudtラジオボックス項目Data

            ReDim .gudt項目Data(gudt項目Data.Length)
            .gudt項目Data = gudt項目Data

            ' gHeaderTitle comes from the title record's Memo1 with trailing blanks trimmed. With
            ' the default definition it is "買 掛 管 理 表（帳合）", and removing the full-width and
            ' half-width spaces gives "買掛管理表（帳合）" after gstrPGMID in the caption.
            gHeaderTitle = gudt項目Data(0).mstrMemo1.TrimEnd
            .Text = gstrPGMID & Replace(Replace(gHeaderTitle, "　", ""), " ", "")
            .CntHP.mcntHP_Init()                '' Headerの初期化

            'HeaderNameの定義
            .CntHP.mcntHP_NAME(0) = gHeaderTitle       '' Title
            .CntHP.mcntHP_NAME(1) = gstrName         '' PRG Name
            .CntHP.mcntHP_NAME(2) = gstrVER         '' Version
            .CntHP.mcntHP_NAME(3) = "店舗番号:"
            .CntHP.mcntHP_NAME(4) = Format(gintIni店舗, "####0")
            .CntHP.mcntHP_NAME(5) = "端末番号:"
            .CntHP.mcntHP_NAME(6) = Format(gintIni端末, "####0")
            .CntHP.mcntHP_NAME(7) = "担当者:"
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0")

            ' Header slot 11 is set only for a non-blank printer name, so an empty definition
            ' keeps whatever mcntHP_Init put there.
            If Len(mXml画面定義.Xmlプリンター.Trim) > 0 Then
                .CntHP.mcntHP_NAME(11) = mXml画面定義.Xmlプリンター
            End If

            .CntHP.mcntHP_Disp()                '' Headerの初期化
            .CntFP.mcntFP_Init()                'プリント範囲（ボタンセット用）
            ' Each key index gets an enable flag, a label, a caption and two colours. The flags
            ' set False here are copied into Fkey by the loop below, and later assignments to Fkey
            ' then override them for the listed keys.
            .CntFP.mcntFPintF_FUNC(0) = True
            .CntFP.mcntFPintF_FUNC(C_F終了) = True
            .CntFP.mcntFPstrL_NAME(C_F終了) = "F1"
            .CntFP.mcntFPstrB_NAME(C_F終了) = "終了"
            .CntFP.mcntFPcolBColor(C_F終了) = Color.LightCoral
            .CntFP.mcntFPcolFColor(C_F終了) = Color.Black
            .CntFP.mcntFPintF_FUNC(C_F中止) = False
            .CntFP.mcntFPstrL_NAME(C_F中止) = "F3"
            .CntFP.mcntFPstrB_NAME(C_F中止) = "中止"
            .CntFP.mcntFPcolBColor(C_F中止) = Color.LightPink
            .CntFP.mcntFPcolFColor(C_F中止) = Color.Red
            .CntFP.mcntFPintF_FUNC(C_F印刷) = True
            .CntFP.mcntFPstrL_NAME(C_F印刷) = "F5"
            .CntFP.mcntFPstrB_NAME(C_F印刷) = "表示"
            .CntFP.mcntFPcolBColor(C_F印刷) = gcolB表示
            .CntFP.mcntFPcolFColor(C_F印刷) = gcolF表示
            .CntFP.mcntFPintF_FUNC(C_F即印刷) = True
            .CntFP.mcntFPstrL_NAME(C_F即印刷) = "F6"
            .CntFP.mcntFPstrB_NAME(C_F即印刷) = "即印字"
            .CntFP.mcntFPcolBColor(C_F即印刷) = gcolB即印字
            .CntFP.mcntFPcolFColor(C_F即印刷) = gcolF即印字
            .CntFP.mcntFPintF_FUNC(C_FＰＤＦ) = True
            .CntFP.mcntFPstrL_NAME(C_FＰＤＦ) = "F7"
            .CntFP.mcntFPstrB_NAME(C_FＰＤＦ) = "ＰＤＦ"
            .CntFP.mcntFPcolBColor(C_FＰＤＦ) = gcolBＰＤＦ
            .CntFP.mcntFPcolFColor(C_FＰＤＦ) = gcolFＰＤＦ
            .CntFP.mcntFPintF_FUNC(C_FＣＳＶ) = False
            .CntFP.mcntFPstrL_NAME(C_FＣＳＶ) = "F8"
            .CntFP.mcntFPstrB_NAME(C_FＣＳＶ) = "ＣＳＶ"
            .CntFP.mcntFPcolBColor(C_FＣＳＶ) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(C_FＣＳＶ) = gcolFＣＳＶ
            .CntFP.mcntFPintF_FUNC(C_F実行) = False
            .CntFP.mcntFPstrL_NAME(C_F実行) = "F12"
            .CntFP.mcntFPstrB_NAME(C_F実行) = "実行"
            .CntFP.mcntFPcolBColor(C_F実行) = Color.White
            .CntFP.mcntFPcolFColor(C_F実行) = Color.Black
            .CntFP.mcntFPintF_FUNC(C_F担当) = False
            .CntFP.mcntFPstrL_NAME(C_F担当) = "F1 "
            .CntFP.mcntFPstrB_NAME(C_F担当) = "担当者"
            .CntFP.mcntFPcolBColor(C_F担当) = Color.LightGray
            .CntFP.mcntFPcolFColor(C_F担当) = Color.Black
            .CntFP.mcntFPintF_FUNC(C_F設定) = False
            .CntFP.mcntFPstrL_NAME(C_F設定) = "F5 "
            .CntFP.mcntFPstrB_NAME(C_F設定) = "設定"
            .CntFP.mcntFPcolBColor(C_F設定) = Color.LightGray
            .CntFP.mcntFPcolFColor(C_F設定) = Color.Black

            Dim intI As Integer

            ' C_店舗 and C_クラスT (1 and 24) are used only as loop bounds here, copying the enable
            ' flags of key indexes 1 to 24 into the dialog's Fkey array.
            For intI = C_店舗 To C_クラスT
                .Fkey(intI) = .CntFP.mcntFPintF_FUNC(intI)
            Next intI

            .CntFP.cntsubFP_Disp(1)           'Function Key表示

            .mblnChk_Cancel = False

            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
            .CntHP.mcntHP_Disp()

            ' These assignments follow the copy loop, so F1, F3, F5 to F8, F13 and F17 end up
            ' enabled whatever their mcntFPintF_FUNC flag says.
            .Fkey(C_F終了) = True                   'F1
            .Fkey(C_F中止) = True                   'F3

            .Fkey(C_F印刷) = True                   'F5
            .Fkey(C_F即印刷) = True                  'F6
            .Fkey(C_FＰＤＦ) = True                  'F7
            .Fkey(C_FＣＳＶ) = True                  'F8


            .Fkey(C_F担当) = True                  'F13
            .Fkey(C_F設定) = True                  'F17

            .subFkey_Function()           'Function Key表示

            ' Pre-checks the second box of checkbox group 1, which the default definition labels
            ' 店舗合計, before subCommand_処理 and the dialog read the flags.
            .gudtチェックボックス項目Data(C_チェック1).mblnchkNm2_Chk = True
            ' Runs after the arrays are shared with the dialog, so the radio choice it makes is
            ' already set when the dialog is shown.
            Call subCommand_処理()

            'パフォーマンス低下回避のため
            .ShowDialog()           'プリント範囲を表示 
            ' Reached only after the dialog closes, for example through F1 in gFrmプリント範囲_Out.
            ' Closing the main form ends the program and triggers FormClosed.
            Me.Close()
        End With
    End Sub
#End Region

#Region "Command 処理"
    ''' <summary>
    ''' Applies the first command-line argument to radio group 2, and only when that group's flag
    ''' token is 1. The default definition sets the flag to 0, so with the default file nothing is
    ''' changed.
    ''' </summary>
    Private Sub subCommand_処理()
        With gFrmプリント範囲
            If .gudtラジオボックス項目Data(C_ラジオ2).mintFlag = 1 Then
                If gudtCommandData(1).mstrCommand = Nothing Then
                    .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm6_Chk = True
                ElseIf IsNumeric(gudtCommandData(1).mstrCommand) = False Then
                    .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm6_Chk = True
                Else
                    ' Arguments 1 to 5 select options 1 to 5. Anything else falls back to option
                    ' 6: an empty argument (VB treats "" as equal to Nothing), a non-numeric one,
                    ' 0, or an out-of-range number such as 9. For example, "3" selects option 3.
                    Select Case CInt(gudtCommandData(1).mstrCommand)
                        Case 0
                            .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm6_Chk = True
                        Case 1
                            .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm1_Chk = True
                        Case 2
                            .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm2_Chk = True
                        Case 3
                            .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm3_Chk = True
                        Case 4
                            .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm4_Chk = True
                        Case 5
                            .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm5_Chk = True
                        Case 6
                            .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm6_Chk = True
                        Case Else
                            .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm6_Chk = True
                    End Select
                End If
            End If
        End With
    End Sub
#End Region
#Region "subXml_画面定義_Read"
    ''' <summary>
    ''' If the definition file exists it is deserialized and converted. Otherwise subXML_NoFile
    ''' fills mXml画面定義 with defaults and writes them, and the same conversion follows.
    ''' mstrXml画面定義_File is built here first because subXML_NoFile writes to that path.
    ''' </summary>
    Private Sub subXml_画面定義_Read()

        '各項目定義読込
        mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File

        '存在チェック
        If File.Exists(mstrXml画面定義_File) = True Then
            'Xmlファイルから読みこみ 
            Dim stream As New StreamReader(mstrXml画面定義_File, Shift_JIS)

            ' Deserialization and conversion share one Try. A malformed file or a record with
            ' fewer tokens than its converter indexes throws, and ends up in the Catch.
            Try
                'Xml2を読み込む 
                mXml画面定義 = CType(serializer.Deserialize(stream), XmlData)


                'Xml2を閉じる 
                stream.Close()

                'Xml Dataをgudt項目Dataへコンバート処理
                Call subXml_to_項目Data()

            Catch ex As System.Exception
                ' On any failure it shows message 90 when that message can be fetched, closes the
                ' reader and closes the form. A later Close on a reader that is already closed
                ' does nothing.
                Dim objMsg As clsCommDB.mclsCommDB = gobjCommDB

                If objMsg.FncGET_MSG(90, 90) = True Then
                    '--Message Call
                    MsgBox(objMsg.mstrMsg_1)
                End If

                objMsg = Nothing

                'Xml2を閉じる 
                stream.Close()
                Me.Close()

            End Try
        Else
            '未定義の場合
            ' デフォルト押下時の初期化処理はここに記述
            Call subXML_NoFile()
            'XmlデータをgudtCtrlDataへコンバート処理
            Call subXml_to_項目Data()

        End If

    End Sub
#End Region
#Region "subXML_NoFile デフォルト内容書込"
    ''' <summary>
    ''' Builds a complete default definition in memory and saves it to mstrXml画面定義_File, so the next
    ''' start takes the file branch and the defaults can be edited in the file. The file is opened
    ''' with append False, so an existing file would be overwritten.
    ''' </summary>
    Private Sub subXML_NoFile()

        mXml画面定義.Xml名称 = "Dummy,Name              ,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents          ,ToTxtFlag,InitFrom,     InitTo       ,NnsMaxByte,CopyFlag,Memo1                                                      ,Meno2             ,"
        mXml画面定義.Xmlタイトル = "Use   ,             ,0001,000,0000,0000,0000,0000,0999,00000,0000,                      ,000000000,0000000000000,0000000000000,0000000000,00000000,買 掛 管 理 表（帳合）                                     ,                  ,"

        ' Traced through sub各項目定義変換処理: token 1 "店舗コード*: " is the name, "0001" gives flag 1, "001"
        ' key 1, "0220" and "0124" position 220,124, InitFrom 0 and InitTo 99999, NnsMaxByte 5,
        ' and Memo1 is the prompt. With flag 1 the store range takes part in sub買掛売掛明細_共通項目作成.
        mXml画面定義.Xml店舗 = "Use   　　,店舗コード*: ,0001,001,0220,0124,0001,0001,0003,00001,0000,店舗                  ,000000001,0000000000000,0000000099999,0000000005,00000001,店舗を設定してください。　０－９９９９９                   ,                  ,"
        mXml画面定義.Xml年月 = "Use       ,基準年月*:   ,0001,002,0220,0176,0002,0001,0900,00000,0002,年月                  ,000000000,0000000000000,0000000999999,0000000007,00000000,年月を設定してください。                                   ,                  ,"
        mXml画面定義.Xml日付 = "Use       ,基準日付*:   ,0001,003,0220,0201,0003,0001,0900,00000,0002,日付                  ,000000001,0000000000000,0000099999999,0000000010,00000000,日付を設定してください。                                   ,                  ,"
        mXml画面定義.Xml大分類 = "Notuse  ,大分類*:     ,0000,004,0220,0232,0000,0001,0007,00000,0000,大分類                ,000000001,0000000000000,0000000009999,0000000004,00000001,大分類を設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml分類 = "Notuse    ,分類*:       ,0000,005,0220,0232,0000,0001,0006,00000,0000,分類                  ,000000001,0000000000000,0000000009999,0000000004,00000001,分類を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml部門 = "Notuse    ,部門*:       ,0000,006,0220,0282,0000,0001,0005,00001,0000,部門                  ,000000000,0000000000000,0000000009999,0000000004,00000001,部門を設定してください。　０－９９９９                     ,                  ,"
        ' The supplier record is in use with a range of 0 to 999999 and six input bytes.
        ' Fnc実行条件チェック reads its From and To boxes as the supplier range.
        mXml画面定義.Xml仕入先 = "Use     ,帳合先*:     ,0001,007,0220,0293,0005,0001,0081,00001,0000,仕入先                ,000000001,0000000000000,0000000999999,0000000006,00000001,帳合先を設定してください。　０－９９９９９９               ,                  ,"
        mXml画面定義.Xmlメーカー = "Notuse,メーカー*:   ,0000,008,0220,0382,0000,0001,0009,00001,0000,メーカー              ,000000000,0000000000000,0000999999999,0000000009,00000001,メーカーを設定してください。　０－９９９９９９９９９       ,                  ,"
        mXml画面定義.Xml商品 = "Notuse    ,商品*:       ,0000,009,0220,0332,0000,0001,0101,00001,0000,商品　　              ,000000000,0000000000000,9999999999999,0000000013,00000001,商品を設定してください。　０－９９９９９９９９９           ,                  ,"
        mXml画面定義.Xml得意先 = "Notuse  ,得意先*:     ,0000,010,0220,0554,0000,0001,0022,00001,0000,得意先　              ,000000001,0000000000000,9999999999999,0000000013,00000001,得意先を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xml担当者 = "Notuse  ,担当者*:   　,0000,011,0220,0234,0000,0001,0014,00001,0000,担当者　　            ,000000001,0000000000000,0000000099999,0000000005,00000001,担当者を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xmlクラス = "Notuse  ,クラス*:   　,0000,012,0220,0432,0000,0001,0023,00001,0000,クラス　　            ,000000001,0000000000000,0000000009999,0000000004,00000001,クラスを設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml委託 = "Notuse    ,委託   :     ,0000,013,0220,0554,0000,0001,0999,00001,0000,委託　　　            ,000000001,0000000000000,0000000000009,0000000001,00000001,委託を設定してください。　０－９  　　               　　　,                  ,"
        ' The レポート record is the closing-day field, with a range of 0 to 9999 and two input bytes.
        ' Its From value becomes Report in sub対象仕入先条件取得, where 0 selects the plain date range and
        ' any other value is checked against each supplier's closing days.
        mXml画面定義.Xmlレポート = "Use　 ,締日 :    　 ,0001,015,0220,0236,0004,0001,0999,00001,0001,00-基準日付 ??-締日基準 ,000000000,0000000000000,0000000009999,0000000002,00000001,締日を設定してください。０＝基準日付範囲　？？＝締日　９９＝月末,                  ,"
        mXml画面定義.Xmlレジ = "NotUse    ,レジ番号 :   ,0000,015,0220,0480,0000,0001,0999,00001,0000,レジ番号　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レジ番号を設定してください。　０－９９９９  　　      　　 ,                  ,"

        ' Group 1 is in use: box 1 "個別店舗" and box 2 "店舗合計" have initial flag 1, and boxes 3 to 6
        ' have 0. Fnc実行条件チェック later reads the dialog's chk1_1 and chk1_2 as the per-store and
        ' all-store options.
        mXml画面定義.Xmlチェック1 = "Use     ,1,プリント店舗  ,220,430,590,062,1,152,024,個別店舗  ,1,388,024,店舗合計  ,0,588,024,NotUse    ,0,788,024,NotUse    ,0,588,024,NotUse    ,0,588,024,box6    ,,,"
        mXml画面定義.Xmlチェック2 = "NotUse  ,0,明細プリント  ,220,500,590,062,1,152,024,明細行プリントする,0,388,024,店舗合計  ,0,588,024,NotUse    ,0,788,024,NotUse    ,0,588,024,NotUse    ,0,588,024,box6    ,,,"

        ' All three radio groups carry flag 0 in token 1.
        mXml画面定義.Xmlラジオ1 = "　使用禁止,0,対象項目  　  ,020,114,190,180,1,040,040,部門別    ,1,040,080,商品別    ,1,040,120,メーカー別,0,040,150,クラス別  ,0,588,024,NotUse    ,0,588,024,NotUse  ,,,"
        mXml画面定義.Xmlラジオ2 = "　使用禁止,0,対象カレンダー,020,114,190,220,1,040,040,部　門    ,1,040,080,商　品    ,1,040,120,メーカー  ,0,040,160,４半期    ,0,040,200,年　次    ,1,040,240,期間指定,,,"
        mXml画面定義.Xmlラジオ3 = "　使用禁止,0,月範囲は      ,220,480,590,062,1,152,024,カレンダー,1,338,024,締日単位  ,0,040,110,NotUse    ,0,040,150,NotUse    ,0,040,190,NotUse    ,0,060,240,NotUse  ,,,"

        ' Tokens 1 to 10 name the report columns. They follow the same order as the CSV title row
        ' written by fncCSV_Write_Title, with 帳合先 standing for the supplier columns.
        mXml画面定義.Xml帳票ヘッダーA = "Dummy,帳合先,繰越残高,掛仕入,消費税,支払,買掛残高,掛返品仕入,現金仕入,当月仕入合計,当年仕入合計,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーB = "Dummy,    ,        ,         ,        ,        ,      ,      ,        ,        ,      ,      ,        ,        ,      ,      ,,,,,,,,,,,,,,,,,"

        mXml画面定義.Xml帳票ヘッダーC = "Dummy,商品,商品名称,売上数量,売上金額,構成比,前年比,売上数量,売上金額,構成比,前年比,売上数量,売上金額,構成比,前年比,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーD = "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xmlプリンター = ""

        'Xmlファイル書き込み
        Dim sw As New System.IO.StreamWriter(mstrXml画面定義_File, False, Shift_JIS)
        serializer.Serialize(sw, mXml画面定義)
        sw.Close()
    End Sub
#End Region
#Region "subXml_to_項目Data"
    ''' <summary>
    ''' Splits each record on commas and sends it to the converter for its kind and slot: the title
    ''' to item 0, items to 1 to 15, checkboxes to 1 and 2, radios to 1 to 3, and headers to 1 to 4.
    ''' The printer name and the command line are handled last.
    ''' </summary>
    Private Sub subXml_to_項目Data()
        Dim strData() As String

        ' Item 0's other fields, including mintHome, are then taken from the title record by the
        ' next converter call.
        gudt項目Data(0).mintHome = 14

        strData = Split(mXml画面定義.Xmlタイトル, ",")
        Call sub各項目定義変換処理(strData, 0)

        strData = Split(mXml画面定義.Xml店舗, ",")
        Call sub各項目定義変換処理(strData, C_店舗)
        strData = Split(mXml画面定義.Xml年月, ",")
        Call sub各項目定義変換処理(strData, C_年月)
        strData = Split(mXml画面定義.Xml日付, ",")
        Call sub各項目定義変換処理(strData, C_日付)
        strData = Split(mXml画面定義.Xml大分類, ",")
        Call sub各項目定義変換処理(strData, C_大分)
        strData = Split(mXml画面定義.Xml分類, ",")
        Call sub各項目定義変換処理(strData, C_分類)
        strData = Split(mXml画面定義.Xml部門, ",")
        Call sub各項目定義変換処理(strData, C_部門)
        strData = Split(mXml画面定義.Xml仕入先, ",")
        Call sub各項目定義変換処理(strData, C_仕入先)
        strData = Split(mXml画面定義.Xmlメーカー, ",")
        Call sub各項目定義変換処理(strData, C_メーカー)
        strData = Split(mXml画面定義.Xml商品, ",")
        Call sub各項目定義変換処理(strData, C_商品)
        strData = Split(mXml画面定義.Xml得意先, ",")
        Call sub各項目定義変換処理(strData, C_得意先)
        strData = Split(mXml画面定義.Xml担当者, ",")
        Call sub各項目定義変換処理(strData, C_担当者)
        strData = Split(mXml画面定義.Xmlクラス, ",")
        Call sub各項目定義変換処理(strData, C_クラス)
        strData = Split(mXml画面定義.Xml委託, ",")
        Call sub各項目定義変換処理(strData, C_委託)
        strData = Split(mXml画面定義.Xmlレポート, ",")
        Call sub各項目定義変換処理(strData, C_レポート)
        strData = Split(mXml画面定義.Xmlレジ, ",")
        Call sub各項目定義変換処理(strData, C_レジ)
        strData = Split(mXml画面定義.Xmlチェック1, ",")
        Call subチェックボックス定義変換処理(strData, C_チェック1)         '画面定義名 = mFrmMT0887 プレビュー帳票印刷 時 追加
        strData = Split(mXml画面定義.Xmlチェック2, ",")
        Call subチェックボックス定義変換処理(strData, C_チェック2)         '画面定義名 = mFrmMT0887 プレビュー帳票印刷 時 追加
        strData = Split(mXml画面定義.Xmlラジオ1, ",")
        Call subラジオボックス定義変換処理(strData, C_ラジオ1)
        strData = Split(mXml画面定義.Xmlラジオ2, ",")
        Call subラジオボックス定義変換処理(strData, C_ラジオ2)
        strData = Split(mXml画面定義.Xmlラジオ3, ",")
        Call subラジオボックス定義変換処理(strData, C_ラジオ3)
        strData = Split(mXml画面定義.Xml帳票ヘッダーA, ",")
        Call sub帳票ヘッダー項目定義変換処理(strData, C_ヘッダー1)
        strData = Split(mXml画面定義.Xml帳票ヘッダーB, ",")
        Call sub帳票ヘッダー項目定義変換処理(strData, C_ヘッダー2)
        strData = Split(mXml画面定義.Xml帳票ヘッダーC, ",")
        Call sub帳票ヘッダー項目定義変換処理(strData, C_ヘッダー3)
        strData = Split(mXml画面定義.Xml帳票ヘッダーD, ",")
        Call sub帳票ヘッダー項目定義変換処理(strData, C_ヘッダー4)
        gstrPrinterNm = mXml画面定義.Xmlプリンター

        ' Split on an empty command line returns one empty element, so gudtCommandData(1) becomes
        ' "" and subCommand_処理 falls back to option 6.
        strData = Split(mstrCommand, ",")       'コマンドライン定義
        Call subＣｏｍｍａｎｄ項目定義変換処理(strData)

    End Sub
#End Region
#Region "subＣｏｍｍａｎｄ項目定義変換処理"
    ''' <summary>
    ''' Copies up to five comma-separated arguments into gudtCommandData(1) to (5), one slot higher
    ''' than their position. Any arguments beyond the fifth are ignored.
    ''' </summary>
    Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)
        Dim intI As Integer

        For intI = 0 To strData.GetUpperBound(0)
            Select Case intI
                Case 0
                    gudtCommandData(1).mstrCommand = strData(0)
                Case 1
                    gudtCommandData(2).mstrCommand = strData(1)
                Case 2
                    gudtCommandData(3).mstrCommand = strData(2)
                Case 3
                    gudtCommandData(4).mstrCommand = strData(3)
                Case 4
                    gudtCommandData(5).mstrCommand = strData(4)
            End Select
        Next intI
    End Sub
#End Region
#Region "sub帳票ヘッダー項目定義変換処理   "
    ''' <summary>
    ''' Needs at least 31 tokens, since indexes 1 to 30 are read. The default header records have
    ''' more, and the extras are ignored.
    ''' </summary>
    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        With gudt帳票ヘッダー項目Data(intI)
            .mstrHeaderNm1 = strData(1)
            .mstrHeaderNm2 = strData(2)
            .mstrHeaderNm3 = strData(3)
            .mstrHeaderNm4 = strData(4)
            .mstrHeaderNm5 = strData(5)
            .mstrHeaderNm6 = strData(6)
            .mstrHeaderNm7 = strData(7)
            .mstrHeaderNm8 = strData(8)
            .mstrHeaderNm9 = strData(9)
            .mstrHeaderNm10 = strData(10)
            .mstrHeaderNm11 = strData(11)
            .mstrHeaderNm12 = strData(12)
            .mstrHeaderNm13 = strData(13)
            .mstrHeaderNm14 = strData(14)
            .mstrHeaderNm15 = strData(15)
            .mstrHeaderNm16 = strData(16)
            .mstrHeaderNm17 = strData(17)
            ' The constants used from here on evaluate to 18 through 30, so header names 18 to 30
            ' come from tokens 18 to 30 in order.
            .mstrHeaderNm18 = strData(C_商品T)
            .mstrHeaderNm19 = strData(C_得意先F)
            .mstrHeaderNm20 = strData(C_得意先T)
            .mstrHeaderNm21 = strData(C_担当者F)
            .mstrHeaderNm22 = strData(C_担当者T)
            .mstrHeaderNm23 = strData(C_クラスF)
            .mstrHeaderNm24 = strData(C_クラスT)
            .mstrHeaderNm25 = strData(C_委託F)
            .mstrHeaderNm26 = strData(C_委託T)
            .mstrHeaderNm27 = strData(C_レポートF)
            .mstrHeaderNm28 = strData(C_レポートT)
            .mstrHeaderNm29 = strData(C_レジF)
            .mstrHeaderNm30 = strData(C_レジT)
        End With
    End Sub
#End Region
#Region "subチェックボックス定義変換処理"
    ''' <summary>
    ''' Maps the 31-token checkbox layout onto one group. Flag, position and size fields rely on
    ''' implicit conversion, so "0220" becomes 220, and "1" or "0" become True or False for the
    ''' Boolean flags.
    ''' </summary>
    Private Sub subチェックボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        With gudtチェックボックス項目Data(intI)
            .mintFlag = strData(1)
            .mstrGbxNm = strData(2)
            .mintLocationX = strData(3)
            .mintLocationY = strData(4)
            .mintSizeWidth = strData(5)
            .mintSizeHeight = strData(6)
            .mblnchkNm1Flag = strData(7)      'Chk name1 初期Flag
            .mintchkNm1_X = strData(8)      'チェック1 Location X
            .mintchkNm1_Y = strData(9)      'チェック1 Location Y
            .mstrchkNm1 = strData(10)      'チェック1 name
            .mblnchkNm2Flag = strData(11)      'Chk name2 初期Flag
            .mintchkNm2_X = strData(12)      'チェック2 Location X
            .mintchkNm2_Y = strData(13)      'チェック2 Location Y
            .mstrchkNm2 = strData(14)      'チェック2 name
            .mblnchkNm3Flag = strData(15)      'Chk name3 初期Flag
            .mintchkNm3_X = strData(16)      'チェック3 Location X
            .mintchkNm3_Y = strData(17)      'チェック3 Location Y
            .mstrchkNm3 = strData(C_商品T)      'チェック3 name
            .mblnchkNm4Flag = strData(C_得意先F)      'Chk name4 初期Flag
            .mintchkNm4_X = strData(C_得意先T)      'チェック4 Location X
            .mintchkNm4_Y = strData(C_担当者F)      'チェック4 Location Y
            .mstrchkNm4 = strData(C_担当者T)      'チェック4 name
            .mblnchkNm5Flag = strData(C_クラスF)      'Chk name5 初期Flag
            .mintchkNm5_X = strData(C_クラスT)      'チェック5 Location X
            .mintchkNm5_Y = strData(C_委託F)      'チェック5 Location Y
            .mstrchkNm5 = strData(C_委託T)      'チェック5 name
            .mblnchkNm6Flag = strData(C_レポートF)      'Chk name6 初期Flag
            .mintchkNm6_X = strData(C_レポートT)      'チェック6 Location X
            .mintchkNm6_Y = strData(C_レジF)      'チェック6 Location Y
            .mstrchkNm6 = strData(C_レジT)      'チェック6 name

        End With
    End Sub
#End Region
#Region "subラジオボックス定義変換処理"
    ''' <summary>
    ''' The same token layout and conversion as the checkbox converter, written into
    ''' gudtラジオボックス項目Data. A record with fewer than 31 tokens throws IndexOutOfRangeException.
    ''' </summary>
    Private Sub subラジオボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        With gudtラジオボックス項目Data(intI)
            .mintFlag = strData(1)
            .mstrGbxNm = strData(2)
            .mintLocationX = strData(3)
            .mintLocationY = strData(4)
            .mintSizeWidth = strData(5)
            .mintSizeHeight = strData(6)
            .mblnchkNm1Flag = strData(7)      'ラジオ1 初期Flag
            .mintchkNm1_X = strData(8)      'ラジオ1 Location X
            .mintchkNm1_Y = strData(9)      'ラジオ1 Location Y
            .mstrchkNm1 = strData(10)      'ラジオ1 name
            .mblnchkNm2Flag = strData(11)      'ラジオ2 初期Flag
            .mintchkNm2_X = strData(12)      'ラジオ2 Location X
            .mintchkNm2_Y = strData(13)      'ラジオ2 Location Y
            .mstrchkNm2 = strData(14)      'ラジオ2 name
            .mblnchkNm3Flag = strData(15)      'ラジオ3 初期Flag
            .mintchkNm3_X = strData(16)      'ラジオ3 Location X
            .mintchkNm3_Y = strData(17)      'ラジオ3 Location Y
            .mstrchkNm3 = strData(C_商品T)      'ラジオ3 name
            .mblnchkNm4Flag = strData(C_得意先F)      'ラジオ4 初期Flag
            .mintchkNm4_X = strData(C_得意先T)      'ラジオ4 Location X
            .mintchkNm4_Y = strData(C_担当者F)      'ラジオ4 Location Y
            .mstrchkNm4 = strData(C_担当者T)      'ラジオ4 name
            .mblnchkNm5Flag = strData(C_クラスF)      'ラジオ5 初期Flag
            .mintchkNm5_X = strData(C_クラスT)      'ラジオ5 Location X
            .mintchkNm5_Y = strData(C_委託F)      'ラジオ5 Location Y
            .mstrchkNm5 = strData(C_委託T)      'ラジオ5 name
            .mblnchkNm6Flag = strData(C_レポートF)      'ラジオ6 初期Flag
            .mintchkNm6_X = strData(C_レポートT)      'ラジオ6 Location X
            .mintchkNm6_Y = strData(C_レジF)      'ラジオ6 Location Y
            .mstrchkNm6 = strData(C_レジT)      'ラジオ6 name

        End With
    End Sub
#End Region
#Region "sub各項目定義変換処理"
    ''' <summary>
    ''' Maps one item record onto gudt項目Data(intI). It needs at least 19 tokens, because Memo2 is
    ''' read from index 18. The defaults have 20, counting the empty token after the trailing comma.
    ''' </summary>
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        With gudt項目Data(intI)
            .mstrName = strData(1)                      '●Name
            .mintFlag = strData(2)                      '●Flag         
            .mintKey = strData(3)                       '●Key          
            .mintPosX = strData(4)                      '●PosX         
            .mintPosY = strData(5)                      '●PosY         
            .mintIndex = strData(6)                     '●Index        
            .mintTabStop = strData(7)                   '●TabStop      
            .mintHome = strData(8)                      '●Home         
            .mintOrder = strData(9)                     '●Order        
            .mintNoteFlag = strData(10)                 '●NoteFlag     
            .mstrNoteContents = strData(11)             '●NoteContents 
            .mintToTxtFlag = strData(12)                '●ToTxtFlag    
            ' InitFrom and InitTo are converted from zero-padded text, so "0000000099999" becomes
            ' 99999, the store's upper bound.
            .mlngInitFrom = strData(13)                 '●InitFrom     
            .mlngInitTo = strData(14)                   '●InitTo       
            .mintNnsMaxByte = strData(15)               '●NnsMaxByte   
            .mintCopyFlag = strData(16)                 '●CopyFlag     
            .mstrMemo1 = strData(17)                    '●Memo1        
            .mstrMemo2 = strData(C_商品T)                    '●Memo2       

        End With
    End Sub
#End Region

    ''' <summary>
    ''' Only builds the designer controls. All data setup happens in Load and Shown.
    ''' </summary>
    Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub


    ''' <summary>
    ''' Shows a progress message, sets the CSV title, folder, file name and filter on gobjCommDB,
    ''' and lets pfcCSV_Write_Main decide the target. Status 0 goes on to write the title line, the
    ''' column row and the data rows. Statuses 1 and 2 and any other value each show their own
    ''' message and write nothing.
    ''' </summary>
    Private Sub subＣＳＶ書出処理()
        Dim intResult As Integer

        With gobjCommDB
            If .FncGET_MSG(C_委託T, C_委託T) = True Then       '印刷中...
                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
        End With
        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        ' With the default title the file name becomes "買掛管理表（帳合）_" & gstrPGMID & ".csv", since
        ' both kinds of space are removed from gHeaderTitle.
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"          'データファイル名

        ' A setting of 1 starts from the folder remembered from the last successful export. Any
        ' other value uses the configured CSV folder.
        If gintIniCSV_WRITE_Last = 1 Then
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast       '書き出し先ディレクトリの指定
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH       '書き出し先ディレクトリの指定
        End If
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"     'データファイル名

        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"
        '------------------------------------------------
        ' ﾀｲﾄﾙ
        '------------------------------------------------
        gobjCommDB.pfcCSV_Write_Main()

        intResult = gobjCommDB.mintCSV_Write_Status

        If intResult = 0 Then

            If fncCSV_Write_Head() = True Then

                '------------------------------------------------
                'プリント処理
                '------------------------------------------------
                If fncCSV_Write_Item() = True Then

                    Dim objMsg As clsCommDB.mclsCommDB = gobjCommDB

                    If objMsg.FncGET_MSG(C_レポートF, C_レポートF) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = objMsg.mstrMsg_1
                    End If

                    objMsg = Nothing
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                    ' Saves the folder actually used. FormClosed writes it back to the settings,
                    ' where it becomes the starting folder next time if gintIniCSV_WRITE_Last is
                    ' 1.
                    gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path       '書き出し先ディレクトリを記憶
                End If
            End If
        ElseIf intResult = 1 Then
            Dim objMsg As clsCommDB.mclsCommDB = gobjCommDB

            If objMsg.FncGET_MSG(C_担当者F, C_担当者F) = True Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = objMsg.mstrMsg_1
            End If
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            objMsg = Nothing

        ElseIf intResult = 2 Then
            Dim objMsg As clsCommDB.mclsCommDB = gobjCommDB

            If objMsg.FncGET_MSG(C_担当者T, C_担当者T) = True Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = objMsg.mstrMsg_1
            End If
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            objMsg = Nothing
        Else
            Dim objMsg As clsCommDB.mclsCommDB = gobjCommDB

            If objMsg.FncGET_MSG(C_得意先T, C_得意先T) = True Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = objMsg.mstrMsg_1
            End If
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            objMsg = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Writes the title line, for example "買掛管理表（帳合）(" &amp; gstrPGMID &amp; ")" plus CRLF, and
    ''' then the column row. It returns False if either write fails, after showing message 20 when
    ''' the title-line write is the one that fails.
    ''' </summary>
    Private Function fncCSV_Write_Head() As Boolean
        Dim strHead As String

        'TITLE
        strHead = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(" & gstrPGMID & ")" & vbCrLf
        'HEAD OUT

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strHead) Then

            '------------------------------------------------
            'タイトル
            '------------------------------------------------
            If fncCSV_Write_Title() Then
                fncCSV_Write_Head = True
            Else
                fncCSV_Write_Head = False
            End If
        Else
            Dim objMsg As clsCommDB.mclsCommDB = gobjCommDB

            If objMsg.FncGET_MSG(C_得意先T, C_得意先T) = True Then
                '--Message Call
                MsgBox(objMsg.mstrMsg_1)
            End If
            objMsg = Nothing
            fncCSV_Write_Head = False
        End If
    End Function
    ''' <summary>
    ''' The 店舗 and 店舗名称 columns are followed by a two-column supplier heading, one column for the
    ''' code and one for the name. The nine amount columns follow in the same order that
    ''' fncCSV_Write_Item writes them.
    ''' </summary>
    Private Function fncCSV_Write_Title() As Boolean
        Dim strBuffer As String

        strBuffer = "店舗,店舗名称,仕　　入　　先,,"
        strBuffer = strBuffer + "繰越残高,掛仕入,消費税,支払,買掛残高,掛返品仕入,現金仕入,当月仕入合計,当年仕入合計"

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strBuffer) Then
            fncCSV_Write_Title = True
        Else
            Dim objMsg As clsCommDB.mclsCommDB = gobjCommDB

            If objMsg.FncGET_MSG(C_得意先T, C_得意先T) = True Then
                '--Message Call
                MsgBox(objMsg.mstrMsg_1)
            End If
            objMsg = Nothing
            fncCSV_Write_Title = False
        End If
    End Function
#Region "fncCSV_Write_Item 買掛管理データ書込み"
    ''' <summary>
    ''' Writes one line per row of the sorted gdtbMain and advances the progress bar for each. On
    ''' the first failed write it shows message 20, stops and returns False, and the rows already
    ''' written stay in the file. An empty table writes nothing and returns True.
    ''' </summary>
    Private Function fncCSV_Write_Item() As Boolean
        Dim strBuffer As String
        Dim intCo As Integer

        intCo = 0

        '------------------------------------------------
        'プリント処理
        '------------------------------------------------
        gFrmプリント範囲.CntFP.mcntFPintPbar(0) = gdtbMain.Rows.Count
        gFrmプリント範囲.CntFP.mcntFPintPbar(1) = intCo
        fncCSV_Write_Item = True

        For Each ROW As DataRow In gdtbMain.Rows
            intCo = intCo + 1
            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = intCo
            gFrmプリント範囲.CntFP.cntsubFP_Disp(6)


            strBuffer = ""


            ' Rows under store 99999 are the all-store totals made by the Set methods, so they
            ' print a blank store code and "店舗合計" in place of a store name.
            If CInt(ROW.Item("TENPO")) = 99999 Then
                strBuffer = strBuffer & ","
                strBuffer = strBuffer & "店舗合計,"
            Else
                strBuffer = strBuffer + ROW.Item("TENPO").ToString + ","
                strBuffer = strBuffer + gFnc店舗名称取得(CInt(ROW.Item("TENPO"))) + ","
            End If

            ' Each line ends with a comma after YEAR, which gives one more field than the column
            ' row.
            strBuffer = strBuffer + ROW.Item("SIIRECD").ToString + ","
            strBuffer = strBuffer + ROW.Item("SIIRENM").ToString + ","
            strBuffer = strBuffer + ROW.Item("ZENZAN").ToString + ","
            strBuffer = strBuffer + ROW.Item("SIIRE").ToString + ","
            strBuffer = strBuffer + ROW.Item("TAX").ToString + ","
            strBuffer = strBuffer + ROW.Item("HARAI").ToString + ","
            strBuffer = strBuffer + ROW.Item("ZAN").ToString + ","
            strBuffer = strBuffer + ROW.Item("HENPIN").ToString + ","
            strBuffer = strBuffer + ROW.Item("GENKIN").ToString + ","
            strBuffer = strBuffer + ROW.Item("MONTH").ToString + ","
            strBuffer = strBuffer + ROW.Item("YEAR").ToString + ","

            If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strBuffer) Then
            Else
                Dim objMsg As clsCommDB.mclsCommDB = gobjCommDB

                If objMsg.FncGET_MSG(C_得意先T, C_得意先T) = True Then
                    '--Message Call
                    MsgBox(objMsg.mstrMsg_1)
                End If
                objMsg = Nothing
                fncCSV_Write_Item = False
                Exit Function
            End If
        Next ROW
    End Function
#End Region

#Region "Table作成処理&Field定義"
    ''' <summary>
    ''' The key columns come first and become the primary key. Every amount is Decimal with a
    ''' default of 0, so rows created by NewRow start at zero even before the insert methods set the
    ''' fields explicitly.
    ''' </summary>
    Private Sub subMainDataTable_Set()
        gdtbMain.Clear()            '退避先Tabelのクリア
        Dim upk(1) As System.Data.DataColumn

        upk(0) = gdtbMain.Columns.Add("TENPO", GetType(Integer))        '店舗コード   '0
        gdtbMain.Columns("TENPO").DefaultValue = 0
        upk(1) = gdtbMain.Columns.Add("SIIRECD", GetType(Integer))        '帳合先 '1
        gdtbMain.Columns("SIIRECD").DefaultValue = 0
        ' The composite key (TENPO, SIIRECD) lets Rows.Find take a two-element array. Rows.Add
        ' rejects a second row with the same key, which is why every Set method looks the row up
        ' before inserting.
        gdtbMain.PrimaryKey = upk
        gdtbMain.Columns.Add("SIIRENM", GetType(String))        '仕入先   '2
        gdtbMain.Columns("SIIRENM").DefaultValue = ""

        gdtbMain.Columns.Add("ZENZAN", GetType(Decimal))        '繰越残高   '3
        gdtbMain.Columns("ZENZAN").DefaultValue = 0
        gdtbMain.Columns.Add("SIIRE", GetType(Decimal))        '掛仕入  '4
        gdtbMain.Columns("SIIRE").DefaultValue = 0
        gdtbMain.Columns.Add("TAX", GetType(Decimal))        '消費税  '5
        gdtbMain.Columns("TAX").DefaultValue = 0
        gdtbMain.Columns.Add("HARAI", GetType(Decimal))        '支払  '6
        gdtbMain.Columns("HARAI").DefaultValue = 0
        gdtbMain.Columns.Add("ZAN", GetType(Decimal))        '買掛残高 '7
        gdtbMain.Columns("ZAN").DefaultValue = 0
        gdtbMain.Columns.Add("HENPIN", GetType(Decimal))        '返品  '8
        gdtbMain.Columns("HENPIN").DefaultValue = 0
        gdtbMain.Columns.Add("GENKIN", GetType(Decimal))        '現金仕入  '9
        gdtbMain.Columns("GENKIN").DefaultValue = 0
        gdtbMain.Columns.Add("MONTH", GetType(Decimal))        '月仕入  '10
        gdtbMain.Columns("MONTH").DefaultValue = 0
        gdtbMain.Columns.Add("YEAR", GetType(Decimal))        '年仕入  '11
        gdtbMain.Columns("YEAR").DefaultValue = 0
    End Sub
#End Region

    '店舗単位のデータセット
#Region "Sub前残データ_Set"
    ''' <summary>
    ''' Feeds one opening-balance row into gdtbMain twice if needed: under its own store when
    ''' gblnTenpo_Item is set, and under store 99999 when gblnTenpo_All is set. For example, store 1
    ''' and store 2 with supplier 100 and TOT1_KURI 5000 and 3000 give rows (1,100)=5000,
    ''' (2,100)=3000 and (99999,100)=8000.
    ''' </summary>
    Private Sub Sub前残データ_Set(ByVal dROW As DataRow)
        Dim intTenpo As Integer
        Dim strKEY(1) As Object
        Dim rowFind As DataRow

        intTenpo = dROW("GTENPO")

        If gblnTenpo_Item = True Then
            strKEY(0) = intTenpo
            strKEY(1) = CInt(dROW("GCYOUAI"))

            rowFind = gdtbMain.Rows.Find(strKEY)
            If rowFind Is Nothing Then
                Call subMain_Insert_前残(dROW, intTenpo)
            Else
                Call subMain_Update_前残(rowFind, dROW)
            End If
        End If

        If gblnTenpo_All = True Then
            strKEY(0) = 99999
            strKEY(1) = CInt(dROW("GCYOUAI"))

            rowFind = gdtbMain.Rows.Find(strKEY)
            If rowFind Is Nothing Then
                Call subMain_Insert_前残(dROW, 99999)
            Else
                Call subMain_Update_前残(rowFind, dROW)
            End If
        End If
    End Sub
#End Region
#Region "subMain_Insert_前残"
    ''' <summary>
    ''' Creates a zeroed row for the store and supplier and looks up the supplier name, leaving it
    ''' blank when the lookup fails. It applies the amounts before adding the row, so a detached new
    ''' row is filled in the same way as one found by Find.
    ''' </summary>
    Private Sub subMain_Insert_前残(ByVal Row As DataRow, ByVal intTenpo As Integer)
        Dim drNew As DataRow

        drNew = gdtbMain.NewRow()
        drNew("TENPO") = intTenpo                                          '店舗番号
        drNew("SIIRECD") = CInt(Row("GCYOUAI"))

        With gobjSiire
            .mintKAISYA = gintIni会社                               '会社
            .mintCD = Row("GCYOUAI")
            If .fncSIIRE_Check = True Then
                drNew("SIIRENM") = .mstrSIIRE_Name
            Else
                drNew("SIIRENM") = ""
            End If
        End With

        drNew("ZENZAN") = 0
        drNew("SIIRE") = 0
        drNew("TAX") = 0
        drNew("HARAI") = 0
        drNew("ZAN") = 0
        drNew("HENPIN") = 0
        drNew("GENKIN") = 0
        drNew("MONTH") = 0
        drNew("YEAR") = 0

        Call subMain_Update_前残(drNew, Row)
        gdtbMain.Rows.Add(drNew)
    End Sub
#End Region
#Region "subMain_Update_前残"
    ''' <summary>
    ''' Adds the carried-forward balance and resets ZAN to it. This step must run before the slip
    ''' totals for the same supplier, because subMain_Update_伝票合計 rebuilds ZAN from ZENZAN, and a
    ''' later reset here would wipe out the period movement.
    ''' </summary>
    Private Sub subMain_Update_前残(ByVal rowFind As DataRow, ByVal ROW As DataRow)

        rowFind("ZENZAN") = CDec(rowFind("ZENZAN")) + CDec(ROW("TOT1_KURI"))
        rowFind("ZAN") = CDec(rowFind("ZENZAN"))

    End Sub
#End Region

    '店舗単位のデータセット
#Region "Sub伝票合計データ_Set"
    ''' <summary>
    ''' Same store and all-store routing as the opening-balance step, but for period slip totals.
    ''' </summary>
    Private Sub Sub伝票合計データ_Set(ByVal dROW As DataRow)

        Dim intTenpo As Integer
        Dim strKEY(1) As Object
        Dim rowFind As DataRow

        intTenpo = dROW("GTENPO")

        If gblnTenpo_Item = True Then
            strKEY(0) = intTenpo
            strKEY(1) = CInt(dROW("GCYOUAI"))

            rowFind = gdtbMain.Rows.Find(strKEY)
            If rowFind Is Nothing Then
                Call subMain_Insert_伝票合計(dROW, intTenpo)
            Else
                Call subMain_Update_伝票合計(rowFind, dROW)
            End If
        End If

        If gblnTenpo_All = True Then
            strKEY(0) = 99999
            strKEY(1) = CInt(dROW("GCYOUAI"))
            rowFind = gdtbMain.Rows.Find(strKEY)
            If rowFind Is Nothing Then
                Call subMain_Insert_伝票合計(dROW, 99999)
            Else
                Call subMain_Update_伝票合計(rowFind, dROW)
            End If
        End If
    End Sub
#End Region
    '店舗単位のデータセット
#Region "subMain_Insert_伝票合計"
    ''' <summary>
    ''' Same insert pattern, used when a supplier has slip totals but no opening-balance row yet for
    ''' this store key.
    ''' </summary>
    Private Sub subMain_Insert_伝票合計(ByVal Row As DataRow, ByVal intTenpo As Integer)

        Dim drNew As DataRow

        drNew = gdtbMain.NewRow()
        drNew("TENPO") = intTenpo                                          '店舗番号
        drNew("SIIRECD") = CInt(Row("GCYOUAI"))

        With gobjSiire
            .mintKAISYA = gintIni会社                               '会社
            .mintCD = Row("GCYOUAI")
            If .fncSIIRE_Check = True Then
                drNew("SIIRENM") = .mstrSIIRE_Name
            Else
                drNew("SIIRENM") = ""
            End If
        End With

        drNew("ZENZAN") = 0
        drNew("SIIRE") = 0
        drNew("TAX") = 0
        drNew("HARAI") = 0
        drNew("ZAN") = 0
        drNew("HENPIN") = 0
        drNew("GENKIN") = 0
        drNew("MONTH") = 0
        drNew("YEAR") = 0

        Call subMain_Update_伝票合計(drNew, Row)
        gdtbMain.Rows.Add(drNew)
    End Sub
#End Region
#Region "subMain_Update_伝票合計"
    ''' <summary>
    ''' Adds the period amounts. SIIRE includes the credit returns, and HENPIN also keeps the
    ''' returns separately, so the return amount appears in both columns.
    ''' </summary>
    Private Sub subMain_Update_伝票合計(ByVal rowFind As DataRow, ByVal ROW As DataRow)

        rowFind("SIIRE") = CDec(rowFind("SIIRE")) + CDec(ROW("K_MEISAI_SIIRE")) + CDec(ROW("K_MEISAI_HENPIN"))
        rowFind("TAX") = CDec(rowFind("TAX")) + CDec(ROW("K_MEISAI_TAX"))
        rowFind("HARAI") = CDec(rowFind("HARAI")) + CDec(ROW("K_MEISAI_HARAI"))

        ' The balance is recomputed from the totals so far rather than added to. With ZENZAN
        ' 10000, slip purchases 2500, returns 0, tax 200 and payments 3000, the result is SIIRE
        ' 2500, TAX 200, HARAI 3000 and ZAN 9700.
        rowFind("ZAN") = CDec(rowFind("ZENZAN")) + CDec(rowFind("SIIRE")) + CDec(rowFind("TAX")) - CDec(rowFind("HARAI"))


        rowFind("HENPIN") = CDec(rowFind("HENPIN")) + CDec(ROW("K_MEISAI_HENPIN"))

        rowFind("GENKIN") = CDec(rowFind("GENKIN")) + CDec(ROW("K_MEISAI_GSIIRE")) + CDec(ROW("K_MEISAI_GHENPIN"))
        ' MONTH adds cash purchases and cash returns to credit purchases and returns. With the
        ' numbers above and cash purchases of 400, MONTH is 2900, while GENKIN is 400.
        rowFind("MONTH") = CDec(rowFind("MONTH")) + CDec(ROW("K_MEISAI_SIIRE")) + CDec(ROW("K_MEISAI_HENPIN")) + CDec(ROW("K_MEISAI_GSIIRE")) + CDec(ROW("K_MEISAI_GHENPIN"))

    End Sub
#End Region

    '店舗単位のデータセット
#Region "Sub伝票年データ_Set"
    ''' <summary>
    ''' Same routing for the year-to-date query. Only the YEAR column changes.
    ''' </summary>
    Private Sub Sub伝票年データ_Set(ByVal dROW As DataRow)

        Dim intTenpo As Integer
        Dim strKEY(1) As Object
        Dim rowFind As DataRow

        intTenpo = dROW("GTENPO")

        If gblnTenpo_Item = True Then
            strKEY(0) = intTenpo
            strKEY(1) = CInt(dROW("GCYOUAI"))

            rowFind = gdtbMain.Rows.Find(strKEY)
            If rowFind Is Nothing Then
                Call subMain_Insert_伝票年(dROW, intTenpo)
            Else
                Call subMain_Update_伝票年(rowFind, dROW)
            End If
        End If

        If gblnTenpo_All = True Then
            strKEY(0) = 99999
            strKEY(1) = CInt(dROW("GCYOUAI"))
            rowFind = gdtbMain.Rows.Find(strKEY)
            If rowFind Is Nothing Then
                Call subMain_Insert_伝票年(dROW, 99999)
            Else
                Call subMain_Update_伝票年(rowFind, dROW)
            End If
        End If
    End Sub
#End Region
    '店舗単位のデータセット
#Region "subMain_Insert_伝票年"
    Private Sub subMain_Insert_伝票年(ByVal Row As DataRow, ByVal intTenpo As Integer)

        Dim drNew As DataRow

        drNew = gdtbMain.NewRow()
        drNew("TENPO") = intTenpo                                          '店舗番号
        drNew("SIIRECD") = CInt(Row("GCYOUAI"))
        With gobjSiire
            .mintKAISYA = gintIni会社                               '会社
            .mintCD = Row("GCYOUAI")
            If .fncSIIRE_Check = True Then
                drNew("SIIRENM") = .mstrSIIRE_Name
            Else
                drNew("SIIRENM") = ""
            End If
        End With

        drNew("ZENZAN") = 0
        drNew("SIIRE") = 0
        drNew("TAX") = 0
        drNew("HARAI") = 0
        drNew("ZAN") = 0
        drNew("HENPIN") = 0
        drNew("GENKIN") = 0
        drNew("MONTH") = 0
        drNew("YEAR") = 0

        Call subMain_Update_伝票年(drNew, Row)
        gdtbMain.Rows.Add(drNew)
    End Sub
#End Region
#Region "subMain_Update_伝票年"
    ''' <summary>
    ''' Adds the same four amount fields as MONTH, but taken from the year-to-date window set in
    ''' sub伝票年取得.
    ''' </summary>
    Private Sub subMain_Update_伝票年(ByVal rowFind As DataRow, ByVal ROW As DataRow)

        rowFind("YEAR") = CDec(rowFind("YEAR")) + CDec(ROW("K_MEISAI_SIIRE")) + CDec(ROW("K_MEISAI_HENPIN")) + CDec(ROW("K_MEISAI_GSIIRE")) + CDec(ROW("K_MEISAI_GHENPIN"))

    End Sub
#End Region

    ''' <summary>
    ''' Handles a key pressed in the print-range dialog. It first clears the progress bar and
    ''' message line. F5, F6, F7 and F8 all check the conditions and run the query first, then
    ''' produce output only when mdecRec_Cnt is above zero. gintPrintType is set to 1, 2 or 3 before
    ''' mFrmRptPrint is shown, which tells the F5, F6 and F7 paths apart.
    ''' </summary>
    Public Sub gFrmプリント範囲_Out(ByVal e As Integer)
        Dim intResult As Integer
        ' frmパス is created once per call and disposed and set to Nothing after its dialog, so each
        ' branch shows it at most once.
        Dim frmパス As mFrmRptPrint = New mFrmRptPrint()
        intResult = 0

        With gFrmプリント範囲
            .CntFP.mcntFPintPbar(1) = 0             'プログレスバーのクリア
            .CntFP.cntsubFP_Disp(6)
            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)

            Select Case e

                ' Opens the settings form modally, then redraws the function keys.
                Case C_F設定
                    Dim frmSet As New FrmMT0887_設定
                    frmSet.ShowDialog()
                    frmSet = Nothing
                    .CntFP.cntsubFP_Disp(1)
                ' Copies the operator from the dialog into glngIni担当者, which FormClosed saves,
                ' then closes the dialog. That returns control to Shown, which closes this form.
                Case C_F終了
                    glngIni担当者 = .glngIni担当者
                    .Close()
                Case C_F印刷
                    ' With no records, F5 shows message 15 on the dialog's message line instead of
                    ' opening the report form.
                    If Fnc実行条件チェック() = True Then
                        Call sub問合せ実行処理()
                        If mdecRec_Cnt > 0 Then
                            gintPrintType = 1
                            frmパス.ShowDialog()
                            frmパス.Dispose()
                            frmパス = Nothing
                        Else
                            Dim objMsg As clsCommDB.mclsCommDB = gobjCommDB

                            If objMsg.FncGET_MSG(15, 15) = True Then
                                '--Message Call
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = objMsg.mstrMsg_1
                            End If

                            objMsg = Nothing
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                        End If
                    End If
                ' The immediate-print path shows a message before and after the report form,
                ' refreshing the key panel each time so the text appears while the modal form is
                ' open.
                Case C_F即印刷
                    If Fnc実行条件チェック() = True Then
                        Call sub問合せ実行処理()
                        If mdecRec_Cnt > 0 Then
                            Dim objMsg As clsCommDB.mclsCommDB = gobjCommDB

                            If objMsg.FncGET_MSG(C_クラスT, C_クラスT) = True Then
                                '--Message Call
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = objMsg.mstrMsg_1
                            End If

                            objMsg = Nothing
                            .CntFP.cntsubFP_Disp(5)
                            .CntFP.Refresh()
                            gintPrintType = 2
                            frmパス.ShowDialog()
                            frmパス.Dispose()
                            frmパス = Nothing
                            objMsg = gobjCommDB

                            If objMsg.FncGET_MSG(C_委託F, C_委託F) = True Then
                                '--Message Call
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = objMsg.mstrMsg_1
                            End If

                            objMsg = Nothing
                            .CntFP.cntsubFP_Disp(5)
                            .CntFP.Refresh()
                        End If
                    End If
                ' The PDF path first asks subPDFFile_Out for a target, and opens the report form
                ' only when that returns status 0.
                Case C_FＰＤＦ
                    If Fnc実行条件チェック() = True Then
                        Call sub問合せ実行処理()
                        If mdecRec_Cnt > 0 Then

                            Dim objMsg As clsCommDB.mclsCommDB = gobjCommDB

                            If objMsg.FncGET_MSG(C_レポートT, C_レポートT) = True Then
                                '--Message Call
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = objMsg.mstrMsg_1
                            End If

                            objMsg = Nothing

                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

                            intResult = subPDFFile_Out()
                            If intResult = 0 Then
                                gintPrintType = 3
                                frmパス.ShowDialog()
                                frmパス.Dispose()
                                frmパス = Nothing


                                objMsg = gobjCommDB

                                If objMsg.FncGET_MSG(C_レジF, C_レジF) = True Then
                                    '--Message Call
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = objMsg.mstrMsg_1
                                End If
                                objMsg = Nothing
                                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                            End If
                        Else
                            gFrmプリント範囲.CntFP.mcntFPstrMsg = ""

                            .CntFP.cntsubFP_Disp(5)
                        End If
                    End If
                ' CSV output is written directly from gdtbMain by subＣＳＶ書出処理, without opening the
                ' report form.
                Case C_FＣＳＶ
                    If Fnc実行条件チェック() = True Then
                        Call sub問合せ実行処理()
                        If mdecRec_Cnt > 0 Then
                            Call subＣＳＶ書出処理()

                        Else
                            .CntFP.mcntFPstrMsg = ""
                            .CntFP.cntsubFP_Disp(5)

                        End If
                    End If
            End Select
            ' Resets the dialog's cancel flag after every key, including keys that did no work.
            .mblnChk_Cancel = False
        End With

    End Sub

    ''' <summary>
    ''' Wired to the dialog's text-input event in Shown. It takes no action.
    ''' </summary>
    Public Sub gFrmプリント範囲_TxtIn(ByVal e As Integer)
    End Sub

#Region "実行条件チェック"
    ''' <summary>
    ''' Reads the supplier range and the store and detail options from the dialog and requires at
    ''' least one store option. It then loads the suppliers in range into dtbSiire and builds the
    ''' per-supplier windows. It returns False if neither store option is set, if the supplier
    ''' lookup fails, or if no supplier is in range, and in that last case it also sets mdecRec_Cnt
    ''' to 0.
    ''' </summary>
    Private Function Fnc実行条件チェック() As Boolean
        Dim blnRtn As Boolean
        Dim intCnt As Integer
        Dim intSiireFrom As Integer
        Dim intSiireTo As Integer

        Fnc実行条件チェック = True
        ' The supplier From and To text is converted implicitly to Integer, so the dialog must
        ' hold numeric text there.
        intSiireFrom = gFrmプリント範囲.txt仕入先From.Text
        intSiireTo = gFrmプリント範囲.txt仕入先To.Text

        gblnTenpo_Item = gFrmプリント範囲.chk1_1.Checked
        gblnTenpo_All = gFrmプリント範囲.chk1_2.Checked

        gblnItem = gFrmプリント範囲.chk2_1.Checked

        ' With both store options off no row could be produced, so message 2 is shown on the
        ' message line and nothing is queried.
        If gblnTenpo_Item = False And gblnTenpo_All = False Then
            Dim objMsg As New clsCommDB.mclsCommDB

            If objMsg.FncGET_MSG(C_店舗T, C_店舗T) = True Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = objMsg.mstrMsg_1
            End If
            objMsg = Nothing
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

            Fnc実行条件チェック = False
        Else

            With gobjSiire
                .mintKAISYA = gintIni会社                            '会社

                ' Fills dtbSiire with the suppliers for the company between intSiireFrom and
                ' intSiireTo. The loop in sub対象仕入先条件取得 reads that table by row index.
                blnRtn = .Fnc帳合範囲_取得(dtbSiire, intSiireFrom, intSiireTo)
                If blnRtn Then
                    intCnt = dtbSiire.Rows.Count
                    If intCnt = 0 Then
                        mdecRec_Cnt = 0
                        Dim objMsg As New clsCommDB.mclsCommDB

                        If objMsg.FncGET_MSG(C_得意先T, C_得意先T) = True Then
                            '--Message Call
                            MsgBox(objMsg.mstrMsg_1)
                        End If
                        objMsg = Nothing
                        Fnc実行条件チェック = False
                        Exit Function
                    End If
                    Call sub対象仕入先条件取得(intCnt)
                Else
                    Fnc実行条件チェック = False
                End If
            End With
        End If

    End Function
#End Region

#Region "対象仕入先条件取得"
    ''' <summary>
    ''' Turns each supplier in dtbSiire into a gSiire_Item entry holding its code and date window,
    ''' and sets gSiire_Max and mdecRec_Cnt to the number kept. With Report 0 every supplier is kept
    ''' with the dialog's date range. Otherwise only suppliers for which Fnc締日のチェック returns a
    ''' non-zero slot are kept, with windows from sub範囲日付を取得する.
    ''' </summary>
    Private Sub sub対象仕入先条件取得(ByVal intMax As Integer)
        Dim intI As Integer
        Dim intj As Integer
        Dim intSime As Integer
        Dim rowSIIRE As DataRow
        Dim Report As Integer
        Dim ReportStart As Integer
        Dim ReportEnd As Integer

        Report = gFrmプリント範囲.txtレポートFrom.Text
        ' Removing the slashes turns a date such as "2001/07/01" into 20010701, the yyyymmdd form
        ' stored in intSime_DateS and intSime_DateE.
        ReportStart = CInt(Replace(gFrmプリント範囲.txt日付From.Text, "/", "")) '20010700
        ReportEnd = CInt(Replace(gFrmプリント範囲.txt日付To.Text, "/", "")) '20010700

        intj = -1

        For intI = 0 To intMax - 1
            rowSIIRE = dtbSiire.Rows(intI)
            ' In this branch every row is kept, so intj rises with intI and the ReDim size matches
            ' the index written.
            If Report = 0 Then
                intj = intj + 1
                ReDim Preserve gSiire_Item(intI)
                gSiire_Item(intj).intSiire = rowSIIRE("SIIRE")          '帳合先CD
                gSiire_Item(intj).intSime_DateS = ReportStart
                gSiire_Item(intj).intSime_DateE = ReportEnd

            Else

                With gobjSiire
                    .sub_Clear_All()
                    .mudtSIIRE(0).mintKAISYA = gintIni会社               '会社
                    .mudtSIIRE(0).mintCD = rowSIIRE("SIIRE")          '帳合先CD
                    ' The returned slot number is passed to sub範囲日付を取得する as intNo, and 0 means the
                    ' supplier has no matching closing day and is skipped.
                    intSime = .Fnc締日のチェック(Report)
                    'Reportが8ならばintSimeは8のみ True
                    'Reportが1ならばintSimeは1.6 True
                    If intSime Then
                        intj = intj + 1
                        ReDim Preserve gSiire_Item(intj)
                        gSiire_Item(intj).intSiire = rowSIIRE("SIIRE")          '帳合先CD
                        Call sub範囲日付を取得する(intSime, intj)
                    End If
                End With
            End If
        Next intI
        ' Only the first gSiire_Max entries are valid for this run. sub問合せ実行処理 loops to gSiire_Max
        ' - 1, so entries left from an earlier, larger run are not read.
        gSiire_Max = intj + 1
        mdecRec_Cnt = gSiire_Max
    End Sub
#End Region

#Region "sub範囲日付を取得する"
    ''' <summary>
    ''' Computes the supplier's window for the month in txt年月From from its closing-day slots 1 to 6
    ''' in mintSime_date, where 99 means month end. The end is that month plus the slot's day. The
    ''' start is the day after the previous slot's day, or, for the first slot, a day in the
    ''' previous month taken from the last non-zero slot.
    ''' </summary>
    Private Sub sub範囲日付を取得する(ByVal intNo As Integer, ByVal intJ As Integer)
        '締日範囲の開始・終了日付のセット

        Dim intStart As Integer
        Dim dtmStart As Date
        Dim intI As Integer
        Dim intWk As Integer

        ' For "2009/04", intStart is 20090400 and dtmStart is 2009/04/01. A slot day of 20 gives
        ' an end of 20090420, and a slot of 99 gives 20090430 from DaysInMonth.
        intStart = CInt(Replace(gFrmプリント範囲.txt年月From.Text, "/", "")) * 100
        dtmStart = Format(CInt(Replace(gFrmプリント範囲.txt年月From.Text, "/", "")) * 100 + 1, "0000/00/00")

        If gobjSiire.mintSime_date(intNo) = 99 Then
            intWk = Date.DaysInMonth(dtmStart.Year(), dtmStart.Month())
            gSiire_Item(intJ).intSime_DateE = intStart + intWk
        Else
            gSiire_Item(intJ).intSime_DateE = intStart + gobjSiire.mintSime_date(intNo)
        End If

        ' For a later slot the window starts inside the same month. With slot 1 on day 10 and slot
        ' 2 on day 20, intNo 2 gives a start of 20090411 and an end of 20090420.
        If intNo > 1 Then
            intNo = intNo - 1
            If gobjSiire.mintSime_date(intNo) = 99 Then
                intWk = Date.DaysInMonth(dtmStart.Year(), dtmStart.Month())
                gSiire_Item(intJ).intSime_DateS = intStart + intWk
            Else
                gSiire_Item(intJ).intSime_DateS = intStart + gobjSiire.mintSime_date(intNo) + 1
            End If
        Else
            ' For slot 1 it searches slots 6 down to 1 for the last non-zero day and steps
            ' dtmStart back a month. With a single slot of 20 the start is 2009/03/01 plus 20
            ' days, which is 20090321. With a last slot of 99 it is 2009/03/01 plus 31 days, which
            ' is 20090401.
            For intI = 6 To 1 Step -1
                If gobjSiire.mintSime_date(intI) Then
                    intNo = intI
                    dtmStart = dtmStart.AddMonths(-1)
                    If gobjSiire.mintSime_date(intNo) = 99 Then
                        intWk = Date.DaysInMonth(dtmStart.Year(), dtmStart.Month())
                        gSiire_Item(intJ).intSime_DateS = CInt(Format(dtmStart.AddDays(intWk), "yyyyMMdd"))
                    Else
                        gSiire_Item(intJ).intSime_DateS = CInt(Format(dtmStart.AddDays(gobjSiire.mintSime_date(intNo)), "yyyyMMdd"))
                    End If
                    Exit For
                End If
            Next intI

        End If
    End Sub
#End Region
#Region "sub買掛売掛明細_共通項目作成"
    ''' <summary>
    ''' Sets the store filter shared by all three queries. When the store item has flag 1,
    ''' processing store 99999 together with a range of 0 to at least 99999 means no store filter.
    ''' Processing store 99999 with a narrower range filters on that range. Any other processing
    ''' store filters on that single store.
    ''' </summary>
    Private Sub sub買掛売掛明細_共通項目作成()

        With gFrm買掛売掛明細
            'with-------------------------------------------------------
            .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_1) */ "
            '引数からの対象項目選択
            '処理店舗 
            If gudt項目Data(C_店舗).mintFlag = 1 Then

                'Menuから200で実行された場合
                If gintIni処理店舗 = 99999 Then
                    If CLng(gFrmプリント範囲.txt店舗From.Text) = 0 And CLng(gFrmプリント範囲.txt店舗To.Text) >= 99999 Then
                        .gPara基本(2).blnWhereFlag = False   '対象セットはしない
                    Else
                        .gPara基本(2).blnWhereFlag = True   '対象セットする
                        .gPara基本(2).lngFrom = gFrmプリント範囲.txt店舗From.Text   '
                        .gPara基本(2).lngTo = gFrmプリント範囲.txt店舗To.Text   '
                    End If
                Else
                    .gPara基本(2).blnWhereFlag = True   '対象セットする
                    .gPara基本(2).lngFrom = gintIni処理店舗   '
                    .gPara基本(2).lngTo = gintIni処理店舗   '
                End If
            End If
        End With    'with-------------------------------------------------------
    End Sub
#End Region

#Region "Sub PDFファイル出力"
    ''' <summary>
    ''' Prepares a PDF target in the configured PDF folder, with a name such as "買掛管理表（帳合）_" &amp;
    ''' gstrPGMID &amp; ".PDF", and runs the same file selection as the CSV path. It returns the
    ''' status, and gFrmプリント範囲_Out continues to the report form only on 0.
    ''' </summary>
    Private Function subPDFFile_Out() As Integer
        Dim intResult As Integer

        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し"          'データファイル名
        gobjCommDB.mstrCSV_Write_Path = gstrIniPDF_PATH       '書き出し先ディレクトリの指定

        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".PDF"     'データファイル名

        gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"

        '------------------------------------------------
        ' ﾀｲﾄﾙ
        '------------------------------------------------
        gobjCommDB.pfcCSV_Write_Main()

        intResult = gobjCommDB.mintCSV_Write_Status

        If intResult = 0 Then
            Dim objMsg As clsCommDB.mclsCommDB = gobjCommDB

            If objMsg.FncGET_MSG(C_レジF, C_レジF) = True Then
                '--Message Call
                gFrmプリント範囲.CntFP.mcntFPstrMsg = objMsg.mstrMsg_1
            End If
            objMsg = Nothing
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        ElseIf intResult = 1 Then

            Dim objMsg As clsCommDB.mclsCommDB = gobjCommDB

            If objMsg.FncGET_MSG(C_担当者F, C_担当者F) = True Then
                '--Message Call
                gFrmプリント範囲.CntFP.mcntFPstrMsg = objMsg.mstrMsg_1
            End If
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            objMsg = Nothing
        ElseIf intResult = 2 Then
            Dim objMsg As clsCommDB.mclsCommDB = gobjCommDB

            If objMsg.FncGET_MSG(C_クラスF, C_クラスF) = True Then
                '--Message Call
                gFrmプリント範囲.CntFP.mcntFPstrMsg = objMsg.mstrMsg_1
            End If
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            objMsg = Nothing
        Else
            Dim objMsg As clsCommDB.mclsCommDB = gobjCommDB

            If objMsg.FncGET_MSG(C_得意先T, C_得意先T) = True Then
                '--Message Call
                gFrmプリント範囲.CntFP.mcntFPstrMsg = objMsg.mstrMsg_1
            End If
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            objMsg = Nothing
        End If

        subPDFFile_Out = intResult
    End Function
#End Region

#Region "sub問合せ実行処理"
    ''' <summary>
    ''' Rebuilds gdtbMain for the suppliers chosen in Fnc実行条件チェック. For each supplier it runs the
    ''' opening-balance, period and year-to-date queries in that order, then re-creates the table
    ''' sorted by store and supplier so the outputs list rows in that order.
    ''' </summary>
    Private Sub sub問合せ実行処理()
        Dim strOrder As String
        Dim intI As Integer

        strOrder = "TENPO , SIIRECD  "
        mintStepCo = 1
        Dim dtbSTWork As DataTable
        Dim dtvSTView As DataView
        Dim drSTRow As DataRowView
        With gFrmプリント範囲
            With gobjCommDB
                If .FncGET_MSG(37, 37) = True Then         '問合せ中...
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            End With
            .CntFP.mcntFPintPbar(0) = gSiire_Max
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)
            ' The table is emptied before the loop, so amounts are summed again from scratch on
            ' every run.
            gdtbMain.Clear()                '現在のDataをクリアーする

            ' A failed query resets mdecRec_Cnt through subErr_Syori, but the loop goes on, and a
            ' later successful query sets it back to 1. The value left at the end therefore
            ' reflects the last query made.
            For intI = 0 To gSiire_Max - 1
                .CntFP.mcntFPintPbar(1) = intI
                .CntFP.cntsubFP_Disp(6)                 'REPORT処理１

                Call sub前残高取得(intI)
                Call sub伝票合計取得(intI)
                Call sub伝票年取得(intI)
            Next intI

            ' Sorting the default view and importing its rows into a clone gives a table whose
            ' physical order is TENPO then SIIRECD. Clone keeps the primary key, so Find still
            ' works on the next run.
            dtvSTView = gdtbMain.DefaultView
            dtbSTWork = gdtbMain.Clone

            dtvSTView.Sort = strOrder

            For Each drSTRow In dtvSTView
                'WorkDBへ順次書込み
                dtbSTWork.ImportRow(drSTRow.Row)
            Next drSTRow
            gdtbMain.Clear()
            gdtbMain = dtbSTWork

            .CntFP.mcntFPintPbar(1) = 0            'プログレスバーのクリア
            .CntFP.cntsubFP_Disp(6)
            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)
            ' mdecRec_Cnt is 0 only if no supplier was selected or the last query failed. Focus
            ' then returns to the store field, or to the date field when the store field is
            ' disabled.
            If mdecRec_Cnt = 0 Then

                Dim objMsg As clsCommDB.mclsCommDB = gobjCommDB

                If objMsg.FncGET_MSG(15, 15) = True Then
                    '--Message Call
                    MsgBox(objMsg.mstrMsg_1)
                End If

                objMsg = Nothing
                If .txt店舗From.Enabled = True Then
                    .txt店舗From.Focus()
                Else
                    .txt日付From.Focus()
                End If

                .CntFP.mcntFPintPbar(1) = 0
                .CntFP.cntsubFP_Disp(6)
            End If
        End With


    End Sub
#End Region


#Region "Date_get(引数は、年月 例: 1999/04月 ---> '199904'  "
    ''' <summary>
    ''' Sets the date helper to the given yyyymm for both ends and stores the resulting month range
    ''' in gdtmS_Date and gdtmE_Date. For example, a start of 20090401 is formatted as "2009/04/01"
    ''' and then converted implicitly to a Date.
    ''' </summary>
    Private Sub subDate_get(ByVal intSouYyyyMm As Integer)

        Dim objCls日付管理P As cls共通.mCls日付管理
        objCls日付管理P = gobj日付管理

        '初期値セット
        objCls日付管理P.mint期首 = gint期首
        objCls日付管理P.mint締日 = gint締日
        objCls日付管理P.mintStart年月度 = intSouYyyyMm
        objCls日付管理P.mintEnd年月度 = intSouYyyyMm
        objCls日付管理P.Fnc年月範囲取得()

        gdtmS_Date = Format(objCls日付管理P.mintStart月日付, "0000/00/00")        'Date
        gdtmE_Date = Format(objCls日付管理P.mintEnd月日付, "0000/00/00")        'Date

        objCls日付管理P = Nothing        'Class 破棄

    End Sub
#End Region

#Region "subMain_Table_Date_set"
    ''' <summary>
    ''' Fills gdtbMain with the stores in the dialog's store range for the configured company, using
    ''' the store helper.
    ''' </summary>
    Private Sub subMain_Table_Date_set()

        gobjTenpo.mintKAISYA = gintIni会社
        gobjTenpo.Fnc店舗をDataTableへ(gdtbMain, gFrmプリント範囲.txt店舗From.Text, gFrmプリント範囲.txt店舗To.Text)

    End Sub
#End Region
#Region "sub前残高取得"
    ''' <summary>
    ''' Queries opening balances for one supplier over its window, with the dialog hidden and
    ''' minimized. gPara基本(1) holds the date window and gPara基本(12) the single supplier, and results
    ''' are grouped by supplier, not by store. The query runs inside gFrm買掛売掛明細's ShowDialog, and
    ''' its rows are read back from gudtOutTable_1.
    ''' </summary>
    Private Sub sub前残高取得(ByVal intI As Integer)
        With gFrm買掛売掛明細
            .subPara_new()      'Para初期化
            .gintDataTableNo = 1
            .gintBaraType = C_基本
            .gblnFrmDisp = False
            .gbln帳合Type = True
            .WindowState = FormWindowState.Minimized
            .gParaヒント(7).strHinto = " /* +INDEX(sitzt_idx_1) */ "

            Call sub買掛売掛明細_共通項目作成()
            '処理対象項目 
            .gPara基本(1).blnWhereFlag = True   '対象セットをする
            .gPara基本(1).lngFrom = gSiire_Item(intI).intSime_DateS
            .gPara基本(1).lngTo = gSiire_Item(intI).intSime_DateE
            .gPara基本(12).blnWhereFlag = True   '対象セットをする
            .gPara基本(12).lngFrom = gSiire_Item(intI).intSiire
            .gPara基本(12).lngTo = gSiire_Item(intI).intSiire
            'GROUP設定
            .gPara基本(2).intGroup = 0            'No Set
            .gPara基本(12).intGroup = 1
            '取得項目
            .gPara取得(1).blnGetFlag = True
            .gPara取得(1).intTotal41 = 1
            .gPara取得(2).blnGetFlag = True
            .gPara取得(2).intTotal41 = 1
            ' C_RBN2_1 is 41 here, so retrieval slot 41 is turned on along with slots 1 and 2.
            .gPara取得(C_RBN2_1).blnGetFlag = True
            '明細取得項目
            .gPara明細(1).blnGetFlag = True

            ' ShowDialog blocks until the query finishes. gblnCancel False counts as success, and
            ' anything else shows the error and skips this supplier's balance rows.
            .ShowDialog()
            If .gblnCancel = False Then
                mdecRec_Cnt = 1
                Call sub前残取得処理_1()
            Else

                Call subErr_Syori()
                Exit Sub
            End If

        End With

    End Sub
#End Region
#Region "Sub前残日取得処理_1"
    ''' <summary>
    ''' Sends every result row with a non-zero GCYOUAI to Sub前残データ_Set. Rows with supplier code 0
    ''' are dropped. An empty result adds nothing.
    ''' </summary>
    Private Sub sub前残取得処理_1()
        Dim intROW As Integer
        Dim intI As Integer
        Dim ROW As DataRow

        intROW = gFrm買掛売掛明細.gudtOutTable_1.Rows.Count
        If intROW Then  '１件以上の時
            With gFrm買掛売掛明細
                For intI = 0 To intROW - 1
                    ROW = .gudtOutTable_1.Rows(intI)

                    If CInt(ROW("GCYOUAI")) <> 0 Then
                        Call Sub前残データ_Set(ROW)
                    End If
                Next intI
            End With

        End If
    End Sub
#End Region
#Region "sub伝票合計取得"
    ''' <summary>
    ''' Queries the period slip totals for the same window and supplier, asking for the purchase,
    ''' return, tax, payment and cash fields that subMain_Update_伝票合計 reads. This call sets
    ''' gblnFrmDisp to True.
    ''' </summary>
    Private Sub sub伝票合計取得(ByVal intI As Integer)

        With gFrm買掛売掛明細
            .subPara_new()      'Para初期化
            .gintDataTableNo = 1
            .gintBaraType = C_基本
            .gblnFrmDisp = True
            .gParaヒント(7).strHinto = " /* +INDEX(sitzt_idx_1) */ "

            Call sub買掛売掛明細_共通項目作成()
            '処理対象項目 
            .gPara基本(1).blnWhereFlag = True   '対象セットをする
            .gPara基本(1).lngFrom = gSiire_Item(intI).intSime_DateS
            .gPara基本(1).lngTo = gSiire_Item(intI).intSime_DateE
            .gPara基本(12).blnWhereFlag = True   '対象セットをする
            .gPara基本(12).lngFrom = gSiire_Item(intI).intSiire
            .gPara基本(12).lngTo = gSiire_Item(intI).intSiire
            'GROUP設定
            .gPara基本(2).intGroup = 0            'No Set
            .gPara基本(12).intGroup = 1
            '取得項目
            .gPara取得(3).blnGetFlag = True
            '明細取得項目
            .gPara明細(2).blnGetFlag = True
            .gPara明細(3).blnGetFlag = True
            .gPara明細(4).blnGetFlag = True
            .gPara明細(6).blnGetFlag = True
            .gPara明細(13).blnGetFlag = True
            .gPara明細(14).blnGetFlag = True

            .ShowDialog()
            If .gblnCancel = False Then
                mdecRec_Cnt = 1
                Call sub伝票合計取得処理_1()
            Else
                Call subErr_Syori()
                Exit Sub
            End If

        End With

    End Sub
#End Region
#Region "Sub伝票合計日取得処理_1"
    ''' <summary>
    ''' Passes every result row, including one with supplier code 0, to Sub伝票合計データ_Set.
    ''' </summary>
    Private Sub sub伝票合計取得処理_1()
        Dim intROW As Integer
        Dim intI As Integer
        Dim ROW As DataRow

        intROW = gFrm買掛売掛明細.gudtOutTable_1.Rows.Count
        If intROW Then  '１件以上の時
            With gFrm買掛売掛明細
                For intI = 0 To intROW - 1
                    ROW = .gudtOutTable_1.Rows(intI)
                    Call Sub伝票合計データ_Set(ROW)
                Next intI
            End With

        End If
    End Sub
#End Region
#Region "sub伝票年取得"
    ''' <summary>
    ''' Queries year-to-date slip totals. The From date is the year start that the date helper
    ''' derives from the window's start date, and the To date is the window's end. A window of
    ''' 20090321 to 20090420, for example, is widened to run from that year start up to 20090420.
    ''' </summary>
    Private Sub sub伝票年取得(ByVal intI As Integer)
        Dim Cls日 As cls共通.mCls日付管理

        With gFrm買掛売掛明細
            .subPara_new()      'Para初期化
            .gintDataTableNo = 1
            .gintBaraType = C_基本
            .gblnFrmDisp = True

            Call sub買掛売掛明細_共通項目作成()
            '処理対象項目 
            .gPara基本(1).blnWhereFlag = True   '対象セットをする
            .gPara基本(1).blnWhereFlag = True   '対象セットをする

            ' The helper is the shared gobj日付管理. Both its start and end are set to intSime_DateS,
            ' since only the year start returned in mintStart年日付 is used.
            Cls日 = gobj日付管理
            Cls日.mint期首 = gint期首
            Cls日.mint締日 = gint締日               '
            Cls日.mint週開始 = gintIni週開始曜日
            Cls日.mintStartDate = gSiire_Item(intI).intSime_DateS
            Cls日.mintEndDate = gSiire_Item(intI).intSime_DateS
            Cls日.Fnc日付範囲取得()

            Cls日.Fnc年月範囲取得() 'mintStart年日付にstartが入る
            gFrm買掛売掛明細.gPara基本(1).lngFrom = Cls日.mintStart年日付    '年度開始から


            Cls日 = Nothing
            ' The upper bound stays the window's end date, so the year-to-date total stops at the
            ' same day as the period totals.
            .gPara基本(1).lngTo = gSiire_Item(intI).intSime_DateE

            .gPara基本(12).blnWhereFlag = True   '対象セットをする
            .gPara基本(12).lngFrom = gSiire_Item(intI).intSiire
            .gPara基本(12).lngTo = gSiire_Item(intI).intSiire
            'GROUP設定
            .gPara基本(2).intGroup = 0            'No Set
            .gPara基本(12).intGroup = 1
            '取得項目
            .gPara取得(3).blnGetFlag = True
            '明細取得項目
            .gPara明細(2).blnGetFlag = True
            .gPara明細(3).blnGetFlag = True
            .gPara明細(13).blnGetFlag = True
            .gPara明細(14).blnGetFlag = True

            .ShowDialog()
            If .gblnCancel = False Then
                mdecRec_Cnt = 1
                Call sub伝票年取得処理_1()
            Else
                Call subErr_Syori()
                Exit Sub
            End If

        End With

    End Sub
#End Region
#Region "sub伝票年取得(伝票年取得処理_1)"
    ''' <summary>
    ''' Passes every result row to Sub伝票年データ_Set, which only adds to YEAR.
    ''' </summary>
    Private Sub sub伝票年取得処理_1()
        Dim intROW As Integer
        Dim intI As Integer
        Dim ROW As DataRow

        intROW = gFrm買掛売掛明細.gudtOutTable_1.Rows.Count
        If intROW Then  '１件以上の時
            With gFrm買掛売掛明細
                For intI = 0 To intROW - 1
                    ROW = .gudtOutTable_1.Rows(intI)
                    Call Sub伝票年データ_Set(ROW)
                Next intI
            End With

        End If
    End Sub
#End Region

#Region "Sub ErrorMessage"
    ''' <summary>
    ''' Shows the error, zeroes mdecRec_Cnt, and clears the progress bar and message line. Callers
    ''' return right after it.
    ''' </summary>
    Private Sub subErr_Syori()

        MsgBox("エラーが発生しましたので、処理を中止してください。")
        mdecRec_Cnt = 0         '処理件数の初期化
        With gFrmプリント範囲
            .CntFP.mcntFPintPbar(1) = 0            'プログレスバーのクリア
            .CntFP.cntsubFP_Disp(6)
            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)
        End With

    End Sub
#End Region

End Class
