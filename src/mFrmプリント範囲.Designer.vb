<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class mFrmプリント範囲
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    ' 項目・チェック・ラジオの位置と表示は画面定義から Load で設定する。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.CntHP = New Global.MT0887.CntHP With {.Name = "CntHP", .Dock = System.Windows.Forms.DockStyle.Top}
        Me.CntFP = New Global.MT0887.CntFP With {.Name = "CntFP", .Dock = System.Windows.Forms.DockStyle.Bottom, .TabIndex = 9999}
        Me.txt店舗From = New NnsTextBox.NnsTextBox With {.Name = "txt店舗From"}
        Me.txt店舗To = New NnsTextBox.NnsTextBox With {.Name = "txt店舗To"}
        Me.txt年月From = New NnsTextBox.NnsTextBox With {.Name = "txt年月From"}
        Me.txt年月To = New NnsTextBox.NnsTextBox With {.Name = "txt年月To"}
        Me.txt日付From = New NnsTextBox.NnsTextBox With {.Name = "txt日付From"}
        Me.txt日付To = New NnsTextBox.NnsTextBox With {.Name = "txt日付To"}
        Me.txt大分類From = New NnsTextBox.NnsTextBox With {.Name = "txt大分類From"}
        Me.txt大分類To = New NnsTextBox.NnsTextBox With {.Name = "txt大分類To"}
        Me.txt分類From = New NnsTextBox.NnsTextBox With {.Name = "txt分類From"}
        Me.txt分類To = New NnsTextBox.NnsTextBox With {.Name = "txt分類To"}
        Me.txt部門From = New NnsTextBox.NnsTextBox With {.Name = "txt部門From"}
        Me.txt部門To = New NnsTextBox.NnsTextBox With {.Name = "txt部門To"}
        Me.txt仕入先From = New NnsTextBox.NnsTextBox With {.Name = "txt仕入先From"}
        Me.txt仕入先To = New NnsTextBox.NnsTextBox With {.Name = "txt仕入先To"}
        Me.txtメーカーFrom = New NnsTextBox.NnsTextBox With {.Name = "txtメーカーFrom"}
        Me.txtメーカーTo = New NnsTextBox.NnsTextBox With {.Name = "txtメーカーTo"}
        Me.txt商品From = New NnsTextBox.NnsTextBox With {.Name = "txt商品From"}
        Me.txt商品To = New NnsTextBox.NnsTextBox With {.Name = "txt商品To"}
        Me.txt得意先From = New NnsTextBox.NnsTextBox With {.Name = "txt得意先From"}
        Me.txt得意先To = New NnsTextBox.NnsTextBox With {.Name = "txt得意先To"}
        Me.txt担当者From = New NnsTextBox.NnsTextBox With {.Name = "txt担当者From"}
        Me.txt担当者To = New NnsTextBox.NnsTextBox With {.Name = "txt担当者To"}
        Me.txtクラスFrom = New NnsTextBox.NnsTextBox With {.Name = "txtクラスFrom"}
        Me.txtクラスTo = New NnsTextBox.NnsTextBox With {.Name = "txtクラスTo"}
        Me.txt委託From = New NnsTextBox.NnsTextBox With {.Name = "txt委託From"}
        Me.txt委託To = New NnsTextBox.NnsTextBox With {.Name = "txt委託To"}
        Me.txtレポートFrom = New NnsTextBox.NnsTextBox With {.Name = "txtレポートFrom"}
        Me.txtレポートTo = New NnsTextBox.NnsTextBox With {.Name = "txtレポートTo"}
        Me.txtレジFrom = New NnsTextBox.NnsTextBox With {.Name = "txtレジFrom"}
        Me.txtレジTo = New NnsTextBox.NnsTextBox With {.Name = "txtレジTo"}
        Me.lbl店舗 = New System.Windows.Forms.Label With {.Name = "lbl店舗"}
        Me.lbl年月 = New System.Windows.Forms.Label With {.Name = "lbl年月"}
        Me.lbl日付 = New System.Windows.Forms.Label With {.Name = "lbl日付"}
        Me.lbl大分類 = New System.Windows.Forms.Label With {.Name = "lbl大分類"}
        Me.lbl分類 = New System.Windows.Forms.Label With {.Name = "lbl分類"}
        Me.lbl部門 = New System.Windows.Forms.Label With {.Name = "lbl部門"}
        Me.lbl仕入先 = New System.Windows.Forms.Label With {.Name = "lbl仕入先"}
        Me.lblメーカー = New System.Windows.Forms.Label With {.Name = "lblメーカー"}
        Me.lbl商品 = New System.Windows.Forms.Label With {.Name = "lbl商品"}
        Me.lbl得意先 = New System.Windows.Forms.Label With {.Name = "lbl得意先"}
        Me.lbl担当者 = New System.Windows.Forms.Label With {.Name = "lbl担当者"}
        Me.lblクラス = New System.Windows.Forms.Label With {.Name = "lblクラス"}
        Me.lbl委託 = New System.Windows.Forms.Label With {.Name = "lbl委託"}
        Me.lblレポート = New System.Windows.Forms.Label With {.Name = "lblレポート"}
        Me.lblレジ = New System.Windows.Forms.Label With {.Name = "lblレジ"}
        Me.gbxチェック1 = New System.Windows.Forms.GroupBox With {.Name = "gbxチェック1"}
        Me.gbxチェック2 = New System.Windows.Forms.GroupBox With {.Name = "gbxチェック2"}
        Me.gbxラジオ1 = New System.Windows.Forms.GroupBox With {.Name = "gbxラジオ1"}
        Me.gbxラジオ2 = New System.Windows.Forms.GroupBox With {.Name = "gbxラジオ2"}
        Me.gbxラジオ3 = New System.Windows.Forms.GroupBox With {.Name = "gbxラジオ3"}
        Me.chk1_1 = New System.Windows.Forms.CheckBox With {.Name = "chk1_1", .AutoSize = True}
        Me.chk1_2 = New System.Windows.Forms.CheckBox With {.Name = "chk1_2", .AutoSize = True}
        Me.chk1_3 = New System.Windows.Forms.CheckBox With {.Name = "chk1_3", .AutoSize = True}
        Me.chk1_4 = New System.Windows.Forms.CheckBox With {.Name = "chk1_4", .AutoSize = True}
        Me.chk1_5 = New System.Windows.Forms.CheckBox With {.Name = "chk1_5", .AutoSize = True}
        Me.chk1_6 = New System.Windows.Forms.CheckBox With {.Name = "chk1_6", .AutoSize = True}
        Me.chk2_1 = New System.Windows.Forms.CheckBox With {.Name = "chk2_1", .AutoSize = True}
        Me.chk2_2 = New System.Windows.Forms.CheckBox With {.Name = "chk2_2", .AutoSize = True}
        Me.chk2_3 = New System.Windows.Forms.CheckBox With {.Name = "chk2_3", .AutoSize = True}
        Me.chk2_4 = New System.Windows.Forms.CheckBox With {.Name = "chk2_4", .AutoSize = True}
        Me.chk2_5 = New System.Windows.Forms.CheckBox With {.Name = "chk2_5", .AutoSize = True}
        Me.chk2_6 = New System.Windows.Forms.CheckBox With {.Name = "chk2_6", .AutoSize = True}
        Me.rbn1_1 = New System.Windows.Forms.RadioButton With {.Name = "rbn1_1", .AutoSize = True}
        Me.rbn1_2 = New System.Windows.Forms.RadioButton With {.Name = "rbn1_2", .AutoSize = True}
        Me.rbn1_3 = New System.Windows.Forms.RadioButton With {.Name = "rbn1_3", .AutoSize = True}
        Me.rbn1_4 = New System.Windows.Forms.RadioButton With {.Name = "rbn1_4", .AutoSize = True}
        Me.rbn1_5 = New System.Windows.Forms.RadioButton With {.Name = "rbn1_5", .AutoSize = True}
        Me.rbn1_6 = New System.Windows.Forms.RadioButton With {.Name = "rbn1_6", .AutoSize = True}
        Me.rbn2_1 = New System.Windows.Forms.RadioButton With {.Name = "rbn2_1", .AutoSize = True}
        Me.rbn2_2 = New System.Windows.Forms.RadioButton With {.Name = "rbn2_2", .AutoSize = True}
        Me.rbn2_3 = New System.Windows.Forms.RadioButton With {.Name = "rbn2_3", .AutoSize = True}
        Me.rbn2_4 = New System.Windows.Forms.RadioButton With {.Name = "rbn2_4", .AutoSize = True}
        Me.rbn2_5 = New System.Windows.Forms.RadioButton With {.Name = "rbn2_5", .AutoSize = True}
        Me.rbn2_6 = New System.Windows.Forms.RadioButton With {.Name = "rbn2_6", .AutoSize = True}
        Me.rbn3_1 = New System.Windows.Forms.RadioButton With {.Name = "rbn3_1", .AutoSize = True}
        Me.rbn3_2 = New System.Windows.Forms.RadioButton With {.Name = "rbn3_2", .AutoSize = True}
        Me.rbn3_3 = New System.Windows.Forms.RadioButton With {.Name = "rbn3_3", .AutoSize = True}
        Me.rbn3_4 = New System.Windows.Forms.RadioButton With {.Name = "rbn3_4", .AutoSize = True}
        Me.rbn3_5 = New System.Windows.Forms.RadioButton With {.Name = "rbn3_5", .AutoSize = True}
        Me.rbn3_6 = New System.Windows.Forms.RadioButton With {.Name = "rbn3_6", .AutoSize = True}
        Me.SuspendLayout()
        Me.gbxチェック1.Controls.AddRange(New System.Windows.Forms.Control() {Me.chk1_1, Me.chk1_2, Me.chk1_3, Me.chk1_4, Me.chk1_5, Me.chk1_6})
        Me.gbxチェック2.Controls.AddRange(New System.Windows.Forms.Control() {Me.chk2_1, Me.chk2_2, Me.chk2_3, Me.chk2_4, Me.chk2_5, Me.chk2_6})
        Me.gbxラジオ1.Controls.AddRange(New System.Windows.Forms.Control() {Me.rbn1_1, Me.rbn1_2, Me.rbn1_3, Me.rbn1_4, Me.rbn1_5, Me.rbn1_6})
        Me.gbxラジオ2.Controls.AddRange(New System.Windows.Forms.Control() {Me.rbn2_1, Me.rbn2_2, Me.rbn2_3, Me.rbn2_4, Me.rbn2_5, Me.rbn2_6})
        Me.gbxラジオ3.Controls.AddRange(New System.Windows.Forms.Control() {Me.rbn3_1, Me.rbn3_2, Me.rbn3_3, Me.rbn3_4, Me.rbn3_5, Me.rbn3_6})
        '
        'mFrmプリント範囲
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1000, 720)
        Me.ControlBox = False
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.Name = "mFrmプリント範囲"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.CntHP, Me.CntFP})
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.txt店舗From, Me.txt店舗To, Me.txt年月From, Me.txt年月To, Me.txt日付From, Me.txt日付To, Me.txt大分類From, Me.txt大分類To, Me.txt分類From, Me.txt分類To, _
            Me.txt部門From, Me.txt部門To, Me.txt仕入先From, Me.txt仕入先To, Me.txtメーカーFrom, Me.txtメーカーTo, Me.txt商品From, Me.txt商品To, Me.txt得意先From, Me.txt得意先To, _
            Me.txt担当者From, Me.txt担当者To, Me.txtクラスFrom, Me.txtクラスTo, Me.txt委託From, Me.txt委託To, Me.txtレポートFrom, Me.txtレポートTo, Me.txtレジFrom, Me.txtレジTo, _
            Me.lbl店舗, Me.lbl年月, Me.lbl日付, Me.lbl大分類, Me.lbl分類, Me.lbl部門, Me.lbl仕入先, Me.lblメーカー, _
            Me.lbl商品, Me.lbl得意先, Me.lbl担当者, Me.lblクラス, Me.lbl委託, Me.lblレポート, Me.lblレジ, _
            Me.gbxチェック1, Me.gbxチェック2, Me.gbxラジオ1, Me.gbxラジオ2, Me.gbxラジオ3})
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents CntHP As Global.MT0887.CntHP
    Friend WithEvents CntFP As Global.MT0887.CntFP
    Friend WithEvents txt店舗From, txt店舗To, txt年月From, txt年月To, txt日付From, txt日付To As NnsTextBox.NnsTextBox
    Friend WithEvents txt大分類From, txt大分類To, txt分類From, txt分類To, txt部門From, txt部門To As NnsTextBox.NnsTextBox
    Friend WithEvents txt仕入先From, txt仕入先To, txtメーカーFrom, txtメーカーTo, txt商品From, txt商品To As NnsTextBox.NnsTextBox
    Friend WithEvents txt得意先From, txt得意先To, txt担当者From, txt担当者To, txtクラスFrom, txtクラスTo As NnsTextBox.NnsTextBox
    Friend WithEvents txt委託From, txt委託To, txtレポートFrom, txtレポートTo, txtレジFrom, txtレジTo As NnsTextBox.NnsTextBox
    Friend WithEvents lbl店舗, lbl年月, lbl日付, lbl大分類, lbl分類, lbl部門 As System.Windows.Forms.Label
    Friend WithEvents lbl仕入先, lblメーカー, lbl商品, lbl得意先, lbl担当者, lblクラス As System.Windows.Forms.Label
    Friend WithEvents lbl委託, lblレポート, lblレジ As System.Windows.Forms.Label
    Friend WithEvents gbxチェック1, gbxチェック2, gbxラジオ1, gbxラジオ2, gbxラジオ3 As System.Windows.Forms.GroupBox
    Friend WithEvents chk1_1, chk1_2, chk1_3, chk1_4, chk1_5, chk1_6 As System.Windows.Forms.CheckBox
    Friend WithEvents chk2_1, chk2_2, chk2_3, chk2_4, chk2_5, chk2_6 As System.Windows.Forms.CheckBox
    Friend WithEvents rbn1_1, rbn1_2, rbn1_3, rbn1_4, rbn1_5, rbn1_6 As System.Windows.Forms.RadioButton
    Friend WithEvents rbn2_1, rbn2_2, rbn2_3, rbn2_4, rbn2_5, rbn2_6 As System.Windows.Forms.RadioButton
    Friend WithEvents rbn3_1, rbn3_2, rbn3_3, rbn3_4, rbn3_5, rbn3_6 As System.Windows.Forms.RadioButton
End Class
