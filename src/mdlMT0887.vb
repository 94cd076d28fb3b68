''' <summary>
''' MT0887 買掛管理表 の共通変数・構造体定義。
''' mFrmMT0887 と RptMT0887_Out が読み書きするグローバルだけを持つ。
''' </summary>
Public Module mdlMT0887

#Region "サブシステム・オブジェクト"
    ''' <summary>
    ''' Module fields are set up when the module is first used, so the first access to any member
    ''' here constructs all these objects, both forms included.
    ''' </summary>
    Public gobjCommDB As New clsCommDB.mclsCommDB              '共通DBクラス
    Public gobjTenpo As New mCls店舗マスタ                     '店舗マスタ
    Public gobjBumon As New mClsマスタ接続                     '部門マスタ(接続のみ)
    Public gobjSiire As New mCls仕入先マスタ                   '仕入先マスタ
    Public gobjSystm As New mClsシステムマスタ                 'システムマスタ
    Public gobjSname As New mClsマスタ接続                     '名称マスタ(接続のみ)
    Public gobjSyohn As New mClsマスタ接続                     '商品マスタ(接続のみ)
    Public gFrmMs_Get As New mClsマスタ接続                    'マスタ検索(接続のみ)
    Public gFrm買掛売掛明細 As New Frm買掛売掛明細.mFrm買掛売掛明細  '問合せ実行
    ''' <summary>
    ''' Its own gudt fields are separate from the arrays declared below until those arrays are
    ''' assigned to them.
    ''' </summary>
    Public gFrmプリント範囲 As New mFrmプリント範囲            'プリント範囲
    Public gobj日付管理 As New cls共通.mCls日付管理             '日付管理

    Public mcnnMate As New Npgsql.NpgsqlConnection             'DB接続(Load で Open)

    ''' <summary>
    ''' 帳票の進捗表示先。プリント範囲画面の CntFP そのもの。
    ''' </summary>
    Public ReadOnly Property gcntFP As CntFP
        Get
            ' Returns the form's control itself, not a new one, so whatever is shown through
            ' gcntFP appears on the range screen.
            Return gFrmプリント範囲.CntFP
        End Get
    End Property
#End Region

#Region "プログラム情報"
    Public gstrVER As String
    Public gstrAPL_PATH As String
    ''' <summary>
    ''' Only gstrPGMID and gstrName start with fixed values; the other fields in this region stay
    ''' Nothing or 0 until assigned.
    ''' </summary>
    Public gstrPGMID As String = "MT0887"
    Public gstrName As String = "買掛管理表"
    Public gHeaderTitle As String
    ''' <summary>
    ''' mFrmRptPrint gives this to the printer when gintPrintType is 2.
    ''' </summary>
    Public gstrPrinterNm As String
    ''' <summary>
    ''' The range screen reads this as an eight-digit date: \100 gives the year and month for the 年月
    ''' boxes.
    ''' </summary>
    Public gintSTART_Date As Integer
    Public gintSTART_Time As Integer
#End Region

#Region "共通初期設定"
    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gstrIni名称 As String
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String
    ''' <summary>
    ''' mFrmプリント範囲 copies this at Load, and F13 there changes only the form's copy, so this value is
    ''' not updated from that screen.
    ''' </summary>
    Public glngIni担当者 As Long
    Public gintInt複数起動 As Integer
    Public gstrIniオラクル As String
    Public gstrIniCSV_READ_PATH As String
    Public gstrIniCSV_READ_PATHLast As String
    Public gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH As String
    Public gstrIniCSV_WRITE_PATHLast As String
    Public gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH As String
    Public gstrIniPDF_PATH As String
    Public gstrIniLOG_PATH As String
    Public gstrIniLOG As String
    Public gintIni端末Level As Integer
    Public gintIni担当Level As Integer
    Public gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord As Integer
    Public gintIniPrintNo As Integer
    Public gintIni検索 As Integer
    Public gintIni処理店舗 As Integer
    Public gstrIniプリンター As String
    Public gintIni週開始曜日 As Integer
    Public gintIniTotalPage As Integer
#End Region

#Region "処理条件"
    Public gint期首 As Integer
    Public gint締日 As Integer
    Public gdtmS_Date As Date
    Public gdtmE_Date As Date
    ''' <summary>
    ''' mFrmRptPrint acts on 1, 2 and 3 only; any other value leaves that form open with nothing
    ''' shown.
    ''' </summary>
    Public gintPrintType As Integer             '1=プレビュー 2=即印字 3=PDF
    Public gblnTenpo_Item As Boolean            '個別店舗
    Public gblnTenpo_All As Boolean             '店舗合計
    Public gblnItem As Boolean

    'ファンクションキーの色
    Public gcolB表示 As Color = Color.LightSkyBlue
    Public gcolF表示 As Color = Color.Black
    Public gcolB即印字 As Color = Color.LightGreen
    Public gcolF即印字 As Color = Color.Black
    Public gcolBＰＤＦ As Color = Color.Khaki
    Public gcolFＰＤＦ As Color = Color.Black
    Public gcolBＣＳＶ As Color = Color.PaleTurquoise
    Public gcolFＣＳＶ As Color = Color.Black
#End Region

#Region "テーブル"
    Public gdtbMain As New DataTable               '帳票データ
    Public dtbSiire As New DataTable               '対象帳合先

    Public Structure Siire_Item
        Public intSiire As Integer                 '帳合先CD
        Public intSime_DateS As Integer            '開始日付 yyyymmdd
        Public intSime_DateE As Integer            '終了日付 yyyymmdd
    End Structure
    ''' <summary>
    ''' Declared without bounds, so it stays Nothing until it is resized.
    ''' </summary>
    Public gSiire_Item() As Siire_Item
    Public gSiire_Max As Integer
#End Region

#Region "画面定義データ"
    Public Structure CommandData
        Public mstrCommand As String
    End Structure

    ''' <summary>
    ''' One range item of the screen definition. mFrmプリント範囲 shows the label and From box when
    ''' mintFlag is 1, and the To box only when mintToTxtFlag is also 1. mintPosX/mintPosY place the
    ''' From box in pixels, mintNnsMaxByte sets MaxLength and width (x10+14), and mlngInitFrom/To
    ''' give the starting texts.
    ''' </summary>
    Public Structure 項目Data
        Public mstrName As String
        Public mintFlag As Integer
        Public mintKey As Integer
        Public mintPosX As Integer
        Public mintPosY As Integer
        Public mintIndex As Integer
        Public mintTabStop As Integer
        Public mintHome As Integer
        Public mintOrder As Integer
        Public mintNoteFlag As Integer
        Public mstrNoteContents As String
        Public mintToTxtFlag As Integer
        Public mlngInitFrom As Long
        Public mlngInitTo As Long
        Public mintNnsMaxByte As Integer
        Public mintCopyFlag As Integer
        Public mstrMemo1 As String
        Public mstrMemo2 As String
    End Structure

    ''' <summary>
    ''' チェックボックス・ラジオボタン群の定義。_Chk は選択状態。
    ''' </summary>
    Public Structure チェックボックス項目Data
        ''' <summary>
        ''' Six option slots are laid out flat, each as Flag (visible), _X/_Y (position inside the
        ''' group box), name and _Chk. The group box shows only when mintFlag is 1, and the same
        ''' structure serves both check and radio groups.
        ''' </summary>
        Public mintFlag As Integer
        Public mstrGbxNm As String
        Public mintLocationX As Integer
        Public mintLocationY As Integer
        Public mintSizeWidth As Integer
        Public mintSizeHeight As Integer
        Public mblnchkNm1Flag As Boolean
        Public mintchkNm1_X As Integer
        Public mintchkNm1_Y As Integer
        Public mstrchkNm1 As String
        ''' <summary>
        ''' The range form writes every _Chk back on each change, into whichever array it was given.
        ''' </summary>
        Public mblnchkNm1_Chk As Boolean
        Public mblnchkNm2Flag As Boolean
        Public mintchkNm2_X As Integer
        Public mintchkNm2_Y As Integer
        Public mstrchkNm2 As String
        Public mblnchkNm2_Chk As Boolean
        Public mblnchkNm3Flag As Boolean
        Public mintchkNm3_X As Integer
        Public mintchkNm3_Y As Integer
        Public mstrchkNm3 As String
        Public mblnchkNm3_Chk As Boolean
        Public mblnchkNm4Flag As Boolean
        Public mintchkNm4_X As Integer
        Public mintchkNm4_Y As Integer
        Public mstrchkNm4 As String
        Public mblnchkNm4_Chk As Boolean
        Public mblnchkNm5Flag As Boolean
        Public mintchkNm5_X As Integer
        Public mintchkNm5_Y As Integer
        Public mstrchkNm5 As String
        Public mblnchkNm5_Chk As Boolean
        Public mblnchkNm6Flag As Boolean
        Public mintchkNm6_X As Integer
        Public mintchkNm6_Y As Integer
        Public mstrchkNm6 As String
        Public mblnchkNm6_Chk As Boolean
    End Structure

    Public Structure 帳票ヘッダー項目Data
        Public mstrHeaderNm1 As String
        Public mstrHeaderNm2 As String
        Public mstrHeaderNm3 As String
        Public mstrHeaderNm4 As String
        Public mstrHeaderNm5 As String
        Public mstrHeaderNm6 As String
        Public mstrHeaderNm7 As String
        Public mstrHeaderNm8 As String
        Public mstrHeaderNm9 As String
        Public mstrHeaderNm10 As String
        Public mstrHeaderNm11 As String
        Public mstrHeaderNm12 As String
        Public mstrHeaderNm13 As String
        Public mstrHeaderNm14 As String
        Public mstrHeaderNm15 As String
        Public mstrHeaderNm16 As String
        Public mstrHeaderNm17 As String
        Public mstrHeaderNm18 As String
        Public mstrHeaderNm19 As String
        Public mstrHeaderNm20 As String
        Public mstrHeaderNm21 As String
        Public mstrHeaderNm22 As String
        Public mstrHeaderNm23 As String
        Public mstrHeaderNm24 As String
        Public mstrHeaderNm25 As String
        Public mstrHeaderNm26 As String
        Public mstrHeaderNm27 As String
        Public mstrHeaderNm28 As String
        Public mstrHeaderNm29 As String
        Public mstrHeaderNm30 As String
    End Structure

    Public Structure FromToData
        Public strFrom As String
        Public strTo As String
    End Structure

    ''' <summary>
    ''' Each array has one more element than its bound: gudt項目Data(15) holds 0..15. The range form
    ''' uses items 1..15, check groups 1..2 and radio groups 1..3, so slot 0 is not used there.
    ''' </summary>
    Public gudtCommandData(5) As CommandData
    ''' <summary>
    ''' mFrmプリント範囲 declares public fields with these same names and reads its own fields. These
    ''' arrays take effect there only once assigned to them; arrays are reference types, so both
    ''' names then share the elements and the form's write-backs show here.
    ''' </summary>
    Public gudt項目Data(15) As 項目Data
    Public gudtチェックボックス項目Data(2) As チェックボックス項目Data
    Public gudtラジオボックス項目Data(3) As チェックボックス項目Data
    Public gudt帳票ヘッダー項目Data(4) As 帳票ヘッダー項目Data
#End Region

#Region "gFnc店舗名称取得"
    ''' <summary>
    ''' 店舗マスタから店舗名称を返す。無い時は空文字。
    ''' </summary>
    Public Function gFnc店舗名称取得(ByVal int店舗 As Integer) As String
        ' The key is written into the one shared gobjTenpo, so after a call that object holds this
        ' company and store. gintIni会社 has to be set before the first call.
        With gobjTenpo
            .mintKAISYA = gintIni会社
            .mintCD = int店舗
            ' Only a True check reads mstrTENPO_Name, so a name left over from an earlier hit is
            ' never returned for a miss.
            If .fncTENPO_Check() = True Then
                Return .mstrTENPO_Name
            End If
        End With
        Return ""
    End Function
#End Region

End Module
