'====================================================================================================
' 買掛売掛明細 問合せ実行画面のデザイナ部分
'====================================================================================================
Namespace Frm買掛売掛明細

    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class mFrm買掛売掛明細
        Inherits System.Windows.Forms.Form

        'フォームは CTORLS などの後処理をクリーンアップするために dispose をオーバーライドします。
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
        'Windows フォーム デザイナを使用して変更できます。  
        'コード エディタを使って変更しないでください。
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container
            Me.lbl問合せ中 = New System.Windows.Forms.Label
            Me.tmr実行 = New System.Windows.Forms.Timer(Me.components)
            Me.SuspendLayout()
            '
            'lbl問合せ中
            '
            Me.lbl問合せ中.Dock = System.Windows.Forms.DockStyle.Fill
            Me.lbl問合せ中.Name = "lbl問合せ中"
            Me.lbl問合せ中.Text = "問合せ中..."
            Me.lbl問合せ中.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            '
            'tmr実行
            '
            Me.tmr実行.Interval = 10
            '
            'mFrm買掛売掛明細
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.ClientSize = New System.Drawing.Size(240, 60)
            Me.ControlBox = False
            Me.Controls.Add(Me.lbl問合せ中)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "mFrm買掛売掛明細"
            Me.ShowIcon = False
            Me.ShowInTaskbar = False
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.Text = "買掛売掛明細"
            Me.ResumeLayout(False)

        End Sub

        Friend WithEvents lbl問合せ中 As System.Windows.Forms.Label
        Friend WithEvents tmr実行 As System.Windows.Forms.Timer

    End Class

End Namespace
