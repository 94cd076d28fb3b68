' 社内共通のプリント範囲画面。MT0887 が使うメンバーだけを持つ。
''' <summary>
''' プリント範囲画面。画面定義(gudt項目Data 等)から項目・チェック・ラジオを Load で組み立て、
''' ファンクションキーは Frmプリント範囲_Out、テキストの Enter は Frmプリント範囲_TxtIn で通知する。
''' </summary>
Public Class mFrmプリント範囲

#Region "変数定義"
    ''' <summary>
    ''' Raised from subFkey_Exec with the key number 1..24 (Shift adds 12). It fires only for
    ''' enabled keys other than 3 and 13, which the form handles itself.
    ''' </summary>
    Public Event Frmプリント範囲_Out(ByVal e As Integer)
    ''' <summary>
    ''' Raised on Enter in any NnsTextBox. It carries that box's Tag, the item number 1..15 set in
    ''' subTxt_Set; focus moves on only after the handlers return.
    ''' </summary>
    Public Event Frmプリント範囲_TxtIn(ByVal e As Integer)

    Public mcnnMate As Npgsql.NpgsqlConnection
    Public gobjCommDB As clsCommDB.mclsCommDB
    Public mstr画面定義_File As String

    '画面定義データ(Shown で呼出し側の配列が渡される)
    Public gudtCommandData() As CommandData
    ''' <summary>
    ''' Inside this form these fields hide the module arrays of the same names. Load indexes them
    ''' from 1 (items 1..15, check groups 1..2, radio groups 1..3), so they must be assigned before
    ''' the form loads or Load throws.
    ''' </summary>
    Public gudtチェックボックス項目Data() As チェックボックス項目Data
    Public gudtラジオボックス項目Data() As チェックボックス項目Data
    Public gudt項目Data() As 項目Data

    ''' <summary>
    ''' Slot 0 is never read. subFkey_Exec ignores a key whose slot is False, and subFkey_Function
    ''' has to be called after a change so that CntFP shows it.
    ''' </summary>
    Public Fkey(24) As Boolean                  'ファンクションキー有効(1..24)
    ''' <summary>
    ''' Set only by F3 and never cleared in this form, so a caller that polls it must reset it.
    ''' </summary>
    Public mblnChk_Cancel As Boolean            'F3 中止
    ''' <summary>
    ''' Copied from the module at Load; F13 changes only this copy, never mdlMT0887.glngIni担当者.
    ''' </summary>
    Public glngIni担当者 As Long                 '担当者(F13 で変更)

    '項目番号(C_店舗=1 .. C_レジ=15)順のコントロール
    Private mtxtFrom() As NnsTextBox.NnsTextBox
    ''' <summary>
    ''' Slot 0 of each array is Nothing, so an item number indexes its controls directly. mchk and
    ''' mrbn are indexed [group][option], both from 1.
    ''' </summary>
    Private mtxtTo() As NnsTextBox.NnsTextBox
    Private mlbl項目() As Label
    Private mchk()() As CheckBox
    Private mrbn()() As RadioButton
#End Region

#Region "New"
    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        mtxtFrom = New NnsTextBox.NnsTextBox() {Nothing, txt店舗From, txt年月From, txt日付From, txt大分類From, txt分類From, txt部門From, _
            txt仕入先From, txtメーカーFrom, txt商品From, txt得意先From, txt担当者From, txtクラスFrom, txt委託From, txtレポートFrom, txtレジFrom}
        mtxtTo = New NnsTextBox.NnsTextBox() {Nothing, txt店舗To, txt年月To, txt日付To, txt大分類To, txt分類To, txt部門To, _
            txt仕入先To, txtメーカーTo, txt商品To, txt得意先To, txt担当者To, txtクラスTo, txt委託To, txtレポートTo, txtレジTo}
        mlbl項目 = New Label() {Nothing, lbl店舗, lbl年月, lbl日付, lbl大分類, lbl分類, lbl部門, _
            lbl仕入先, lblメーカー, lbl商品, lbl得意先, lbl担当者, lblクラス, lbl委託, lblレポート, lblレジ}
        mchk = New CheckBox()() {Nothing, _
            New CheckBox() {Nothing, chk1_1, chk1_2, chk1_3, chk1_4, chk1_5, chk1_6}, _
            New CheckBox() {Nothing, chk2_1, chk2_2, chk2_3, chk2_4, chk2_5, chk2_6}}
        mrbn = New RadioButton()() {Nothing, _
            New RadioButton() {Nothing, rbn1_1, rbn1_2, rbn1_3, rbn1_4, rbn1_5, rbn1_6}, _
            New RadioButton() {Nothing, rbn2_1, rbn2_2, rbn2_3, rbn2_4, rbn2_5, rbn2_6}, _
            New RadioButton() {Nothing, rbn3_1, rbn3_2, rbn3_3, rbn3_4, rbn3_5, rbn3_6}}
    End Sub
#End Region

#Region "mFrmプリント範囲_Load"
    Private Sub mFrmプリント範囲_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim intI As Integer
        Dim intN As Integer
        Dim blnChk() As Boolean

        glngIni担当者 = mdlMT0887.glngIni担当者       'F13 が無ければそのまま

        '項目 1..15
        For intI = 1 To 15
            With gudt項目Data(intI)
                ' Box width in pixels comes from the byte limit: mintNnsMaxByte = 4 gives 4*10+14
                ' = 54. The To box then starts at PosX+54+30 = PosX+84, which leaves the 30-pixel
                ' gap where Paint draws the tilde.
                Dim intW As Integer = .mintNnsMaxByte * 10 + 14
                ' The label starts 190 pixels left of the From box and is 180 wide, so it ends 10
                ' pixels before the box.
                mlbl項目(intI).SetBounds(.mintPosX - 190, .mintPosY + 3, 180, 18)
                mlbl項目(intI).TextAlign = ContentAlignment.MiddleRight
                mlbl項目(intI).Text = .mstrName.Trim
                mlbl項目(intI).Visible = (.mintFlag = 1)
                ' TabIndex is PosY*2 for From and PosY*2+1 for To, so a row at PosY 40 tabs 80
                ' then 81, and rows follow from top to bottom.
                Call subTxt_Set(mtxtFrom(intI), intI, .mintPosX, .mintPosY * 2, intW, .mlngInitFrom, .mintFlag = 1)
                ' = binds tighter than And, so this reads (mintFlag = 1) And (mintToTxtFlag = 1):
                ' the To box shows only when the item itself is shown.
                Call subTxt_Set(mtxtTo(intI), intI, .mintPosX + intW + 30, .mintPosY * 2 + 1, intW, .mlngInitTo, .mintFlag = 1 And .mintToTxtFlag = 1)
            End With
        Next intI

        '年月・日付は当日(DB の日付)
        txt年月From.Text = Format(gintSTART_Date \ 100, "0000/00")
        txt年月To.Text = txt年月From.Text
        txt日付From.Text = Format(gintSTART_Date, "0000/00/00")
        txt日付To.Text = txt日付From.Text

        'チェック 1..2、ラジオ 1..3
        For intI = 1 To 2
            ' The GroupBox is taken from option 1's parent, so all six options of a group must be
            ' children of that box.
            Call subGroup_Set(CType(mchk(intI)(1).Parent, GroupBox), gudtチェックボックス項目Data(intI), mchk(intI))
            blnChk = fncChk_Get(gudtチェックボックス項目Data(intI))
            For intN = 1 To 6
                ' Checked is set before the handler is attached, so loading the saved state does
                ' not start a write-back.
                mchk(intI)(intN).Checked = blnChk(intN)
                AddHandler mchk(intI)(intN).CheckedChanged, AddressOf subChk_Changed
            Next intN
        Next intI
        For intI = 1 To 3
            Call subGroup_Set(CType(mrbn(intI)(1).Parent, GroupBox), gudtラジオボックス項目Data(intI), mrbn(intI))
            blnChk = fncChk_Get(gudtラジオボックス項目Data(intI))
            For intN = 1 To 6
                ' With AutoCheck on (the default), checking a radio button unchecks its siblings.
                ' If several _Chk flags are True, the last one in order 1..6 stays checked.
                mrbn(intI)(intN).Checked = blnChk(intN)
                AddHandler mrbn(intI)(intN).CheckedChanged, AddressOf subChk_Changed
            Next intN
        Next intI
    End Sub
#End Region

#Region "項目・グループの設定"
    Private Sub subTxt_Set(ByVal txt As NnsTextBox.NnsTextBox, ByVal intI As Integer, ByVal intX As Integer, ByVal intTab As Integer, _
                           ByVal intW As Integer, ByVal lngInit As Long, ByVal blnVisible As Boolean)
        With txt
            ' Both boxes take Y from the definition; intTab only sets TabIndex.
            .SetBounds(intX, gudt項目Data(intI).mintPosY, intW, 20)
            .MaxLength = gudt項目Data(intI).mintNnsMaxByte
            .Text = CStr(lngInit)
            .Tag = intI                     '項目番号
            .TabIndex = intTab              'タブ順は画面の上から
            .Visible = blnVisible
        End With
    End Sub

    Private Sub subGroup_Set(ByVal gbx As GroupBox, ByVal udt As チェックボックス項目Data, ByVal ctl() As ButtonBase)
        With udt
            gbx.Visible = (.mintFlag = 1)
            gbx.Text = .mstrGbxNm.Trim
            gbx.SetBounds(.mintLocationX, .mintLocationY, .mintSizeWidth, .mintSizeHeight)
            ' This uses the same scale as the text boxes' PosY*2, so a group falls into the tab
            ' order by its vertical position.
            gbx.TabIndex = .mintLocationY * 2
            Call subOption_Set(ctl(1), .mblnchkNm1Flag, .mintchkNm1_X, .mintchkNm1_Y, .mstrchkNm1)
            Call subOption_Set(ctl(2), .mblnchkNm2Flag, .mintchkNm2_X, .mintchkNm2_Y, .mstrchkNm2)
            Call subOption_Set(ctl(3), .mblnchkNm3Flag, .mintchkNm3_X, .mintchkNm3_Y, .mstrchkNm3)
            Call subOption_Set(ctl(4), .mblnchkNm4Flag, .mintchkNm4_X, .mintchkNm4_Y, .mstrchkNm4)
            Call subOption_Set(ctl(5), .mblnchkNm5Flag, .mintchkNm5_X, .mintchkNm5_Y, .mstrchkNm5)
            Call subOption_Set(ctl(6), .mblnchkNm6Flag, .mintchkNm6_X, .mintchkNm6_Y, .mstrchkNm6)
        End With
    End Sub

    Private Sub subOption_Set(ByVal ctl As ButtonBase, ByVal blnFlag As Boolean, ByVal intX As Integer, ByVal intY As Integer, ByVal strNm As String)
        ctl.Visible = blnFlag
        ' Location is relative to the GroupBox that holds the option, not to the form.
        ctl.Location = New Point(intX, intY)
        ctl.Text = strNm.Trim
    End Sub

    Private Function fncChk_Get(ByVal udt As チェックボックス項目Data) As Boolean()
        With udt
            ' Slot 0 is a False placeholder so that the array indexes like the option controls.
            Return New Boolean() {False, .mblnchkNm1_Chk, .mblnchkNm2_Chk, .mblnchkNm3_Chk, .mblnchkNm4_Chk, .mblnchkNm5_Chk, .mblnchkNm6_Chk}
        End With
    End Function

    ''' <summary>
    ''' ByRef on an array element writes into the stored structure itself; ByVal would change only a
    ''' copy of the value type.
    ''' </summary>
    Private Sub subChk_Put(ByRef udt As チェックボックス項目Data, ByVal blnChk() As Boolean)
        udt.mblnchkNm1_Chk = blnChk(1)
        udt.mblnchkNm2_Chk = blnChk(2)
        udt.mblnchkNm3_Chk = blnChk(3)
        udt.mblnchkNm4_Chk = blnChk(4)
        udt.mblnchkNm5_Chk = blnChk(5)
        udt.mblnchkNm6_Chk = blnChk(6)
    End Sub

    '選択状態を _Chk へ書き戻す
    Private Sub subChk_Changed(ByVal sender As Object, ByVal e As EventArgs)
        ' Any change in any group rewrites all five definitions from the controls, whatever the
        ' sender. A radio click fires this twice (old off, new on), and both passes give the same
        ' result.
        Dim intI As Integer
        Dim intN As Integer
        Dim blnChk(6) As Boolean

        For intI = 1 To 2
            For intN = 1 To 6
                blnChk(intN) = mchk(intI)(intN).Checked
            Next intN
            Call subChk_Put(gudtチェックボックス項目Data(intI), blnChk)
        Next intI
        For intI = 1 To 3
            For intN = 1 To 6
                blnChk(intN) = mrbn(intI)(intN).Checked
            Next intN
            Call subChk_Put(gudtラジオボックス項目Data(intI), blnChk)
        Next intI
    End Sub

    'From と To の間の「～」
    Private Sub mFrmプリント範囲_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles Me.Paint
        Dim intI As Integer

        For intI = 1 To 15
            ' The tilde is drawn 22 pixels left of the To box, inside the 30-pixel gap that Load
            ' leaves.
            If mtxtTo(intI).Visible = True Then
                e.Graphics.DrawString("～", Me.Font, Brushes.Black, mtxtTo(intI).Left - 22, mtxtTo(intI).Top + 3)
            End If
        Next intI
    End Sub
#End Region

#Region "ファンクションキー"
    Public Sub subFkey_Function()
        Dim intI As Integer

        ' Copies the enable flags 1..24 into CntFP and redraws it.
        For intI = 1 To 24
            CntFP.mcntFPintF_FUNC(intI) = Fkey(intI)
        Next intI
        CntFP.cntsubFP_Disp(1)
    End Sub

    Private Sub mFrmプリント範囲_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        Dim intKey As Integer

        ' KeyCode carries no modifiers, so Ctrl+F5 and Alt+F5 also map to 5. Keys typed in child
        ' controls reach this handler only when KeyPreview is True.
        If e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F12 Then
            ' Keys.F1..F12 are consecutive, so F5 gives 5 and Shift+F5 gives 17.
            intKey = e.KeyCode - Keys.F1 + 1
            If e.Shift = True Then
                intKey = intKey + 12            'Shift+F1..F12 = 13..24
            End If
            e.Handled = True
            Call subFkey_Exec(intKey)
        ElseIf e.KeyCode = Keys.Enter And TypeOf Me.ActiveControl Is NnsTextBox.NnsTextBox Then
            ' Stops the Enter from reaching the text box as a key press.
            e.SuppressKeyPress = True
            RaiseEvent Frmプリント範囲_TxtIn(Me.ActiveControl.Tag)
            ' Focus moves after the event, so handlers still see the text box as ActiveControl.
            ' Wrap is True, so the last box leads back to the first.
            Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
        End If
    End Sub

    Private Sub CntFP_CntFP_Click(ByVal intKey As Integer) Handles CntFP.CntFP_Click
        Call subFkey_Exec(intKey)
    End Sub

    Private Sub subFkey_Exec(ByVal intKey As Integer)
        ' Keyboard and CntFP clicks both pass through here, so a disabled key does nothing either
        ' way.
        If Fkey(intKey) = False Then
            Exit Sub
        End If
        Select Case intKey
            Case 3                  'F3 中止
                mblnChk_Cancel = True
            Case 13                 'F13 担当者
                Call sub担当者変更()
            Case Else
                RaiseEvent Frmプリント範囲_Out(intKey)
        End Select
    End Sub

    Private Sub sub担当者変更()
        Dim strIn As String

        ' Cancel returns an empty string, which the length test rejects, so the value stays as it
        ' was.
        strIn = InputBox("担当者コードを入力してください。", "担当者", Format(glngIni担当者, "00000"))
        '数字 5 桁まで
        If Len(strIn) > 0 And Len(strIn) <= 5 And Not strIn Like "*[!0-9]*" Then
            glngIni担当者 = CLng(strIn)
            CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
            CntHP.mcntHP_Disp()
        End If
    End Sub
#End Region

End Class
