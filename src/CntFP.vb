' 社内共通のファンクションキー部品 CntFP。MT0887 が使うメンバーだけを持つ。
''' <summary>
''' 画面下部のファンクションキー。1..12 = F1..F12、13..24 = Shift+F1..F12。
''' cntsubFP_Disp(1) キー表示、(5) メッセージ表示、(6) プログレスバー表示。
''' </summary>
Public Class CntFP
    Inherits UserControl

#Region "変数定義"
    ''' <summary>ボタンが押された時、そのキー番号(1..24)を通知する。</summary>
    Public Event CntFP_Click(ByVal intKey As Integer)

    ''' <summary>
    ''' Enabled flag for each key, indexed 1..24 like the buttons. Index 0 is cleared by mcntFP_Init
    ''' but never shown. Changes to this and the other key arrays reach the buttons only when
    ''' cntsubFP_Disp(1) is called.
    ''' </summary>
    Public mcntFPintF_FUNC(24) As Boolean
    Public mcntFPstrL_NAME(24) As String
    Public mcntFPstrB_NAME(24) As String
    Public mcntFPcolBColor(24) As Color
    Public mcntFPcolFColor(24) As Color
    Public mcntFPstrMsg As String
    ''' <summary>
    ''' cntsubFP_Disp(6) sets Maximum before Value. ProgressBar throws if Value falls outside
    ''' Minimum..Maximum, so the caller must keep (1) between 0 and (0).
    ''' </summary>
    Public mcntFPintPbar(1) As Integer          '0=最大値 1=現在値

    ''' <summary>
    ''' Buttons use indexes 1..24; index 0 stays Nothing.
    ''' </summary>
    Private mbtnKey(24) As Button
    Private mlblMsg As New Label
    Private mpbrBar As New ProgressBar
#End Region

#Region "New"
    Public Sub New()
        Dim intI As Integer
        Dim lblShift As New Label

        Me.Size = New Size(1000, 112)
        With mlblMsg                        'メッセージ行
            .SetBounds(6, 4, 700, 22)
            .BorderStyle = BorderStyle.Fixed3D
            .BackColor = Color.White
            .ForeColor = Color.Blue
            .TextAlign = ContentAlignment.MiddleLeft
        End With
        mpbrBar.SetBounds(716, 4, 278, 22)
        lblShift.SetBounds(2, 82, 40, 16)
        lblShift.Text = "Shift"
        Me.Controls.AddRange(New Control() {mlblMsg, mpbrBar, lblShift})

        For intI = 1 To 24
            mbtnKey(intI) = New Button
            With mbtnKey(intI)
                ' The key number is kept in Tag so the one shared handler, subBtn_Click, can tell
                ' which key was pressed.
                .Tag = intI
                ' Keeps the keys out of the tab order, so focus stays on the host form's input
                ' controls.
                .TabStop = False
                ' Keys 1..12 go on the top row (y 32) and keys 13..24 on the bottom row (y 72).
                ' Every block of four gets an extra 10 px gap. For example, key 7: column 6, x =
                ' 44 + 6*78 + (6\4)*10 = 522, y = 32. Key 13: column 0, x = 44, y = 72.
                .SetBounds(44 + ((intI - 1) Mod 12) * 78 + (((intI - 1) Mod 12) \ 4) * 10, IIf(intI <= 12, 32, 72), 74, 38)
            End With
            AddHandler mbtnKey(intI).Click, AddressOf subBtn_Click
            Me.Controls.Add(mbtnKey(intI))
        Next intI
        ' Init only resets the arrays. Until cntsubFP_Disp(1) runs, the buttons show no text and
        ' stay enabled (the Button default).
        Call mcntFP_Init()
    End Sub
#End Region

#Region "mcntFP_Init"
    Public Sub mcntFP_Init()
        Dim intI As Integer

        For intI = 0 To 24
            mcntFPintF_FUNC(intI) = False
            mcntFPstrL_NAME(intI) = ""
            mcntFPstrB_NAME(intI) = ""
            mcntFPcolBColor(intI) = SystemColors.Control
            mcntFPcolFColor(intI) = SystemColors.ControlText
        Next intI
        mcntFPstrMsg = ""
        mcntFPintPbar(0) = 0
        mcntFPintPbar(1) = 0
    End Sub
#End Region

#Region "cntsubFP_Disp"
    Public Sub cntsubFP_Disp(ByVal intMode As Integer)
        Dim intI As Integer

        Select Case intMode
            Case 1                  'ファンクションキー表示
                For intI = 1 To 24
                    With mbtnKey(intI)
                        ' The upper and lower names become two lines of the button text.
                        .Text = mcntFPstrL_NAME(intI) & vbCrLf & mcntFPstrB_NAME(intI)
                        .BackColor = mcntFPcolBColor(intI)
                        .ForeColor = mcntFPcolFColor(intI)
                        ' A disabled key raises no Click, so CntFP_Click never fires for keys
                        ' whose flag is False.
                        .Enabled = mcntFPintF_FUNC(intI)
                    End With
                Next intI
            Case 5                  'メッセージ表示
                mlblMsg.Text = mcntFPstrMsg
                ' Refresh repaints at once, so the message appears even while the caller is busy
                ' and the message loop is not running.
                mlblMsg.Refresh()
            Case 6                  'プログレスバー表示
                mpbrBar.Maximum = mcntFPintPbar(0)
                mpbrBar.Value = mcntFPintPbar(1)
                mpbrBar.Refresh()
        End Select
    End Sub
#End Region

#Region "subBtn_Click"
    Private Sub subBtn_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Tag holds the Integer stored in New, and it is passed as the key number 1..24.
        RaiseEvent CntFP_Click(CType(sender, Button).Tag)
    End Sub
#End Region

End Class
