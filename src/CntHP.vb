' 社内共通のヘッダー部品 CntHP。MT0887 が使うメンバーだけを持つ。
''' <summary>
''' 画面上部のヘッダー。mcntHP_NAME(0..11) に文字を入れて mcntHP_Disp で表示する。
''' 0=タイトル 1=プログラム名 2=バージョン 3..10=見出しと値の組 11=プリンター。
''' </summary>
Public Class CntHP
    Inherits UserControl

#Region "変数定義"
    ''' <summary>
    ''' Fill these strings, then call mcntHP_Disp. Assigning them alone changes nothing on screen.
    ''' </summary>
    Public mcntHP_NAME(11) As String
    Private mlblHP(11) As Label
#End Region

#Region "New"
    Public Sub New()
        Dim intI As Integer

        Me.Size = New Size(1000, 64)
        Me.BackColor = Color.SteelBlue
        For intI = 0 To 11
            mlblHP(intI) = New Label
            With mlblHP(intI)
                .ForeColor = Color.White
                .AutoSize = False
                Select Case intI
                    Case 0              'タイトル
                        .SetBounds(300, 4, 400, 28)
                        .Font = New Font(Me.Font.FontFamily, 14, FontStyle.Bold)
                        .TextAlign = ContentAlignment.MiddleCenter
                    Case 1              'プログラム名
                        .SetBounds(8, 8, 280, 20)
                    Case 2              'バージョン
                        .SetBounds(790, 8, 200, 20)
                        .TextAlign = ContentAlignment.MiddleRight
                    Case 11             'プリンター
                        .SetBounds(700, 38, 290, 20)
                        .TextAlign = ContentAlignment.MiddleRight
                    Case Else           '見出しと値の組
                        ' Indexes 3..10 form pairs on one row at y 38: each odd index is a heading
                        ' and the next even index is its value, 80 px to the right, with each pair
                        ' 170 px apart. Example: 3 → x 8, 4 → x 88, 5 → x 178, 10 → x 8 + 3*170 +
                        ' 80 = 598.
                        .SetBounds(8 + ((intI - 3) \ 2) * 170 + ((intI - 3) Mod 2) * 80, 38, 78, 20)
                End Select
            End With
            Me.Controls.Add(mlblHP(intI))
        Next intI
        ' mcntHP_Init also calls mcntHP_Disp, so every label starts blank.
        Call mcntHP_Init()
    End Sub
#End Region

#Region "mcntHP_Init"
    Public Sub mcntHP_Init()
        Dim intI As Integer

        For intI = 0 To 11
            mcntHP_NAME(intI) = ""
        Next intI
        Call mcntHP_Disp()
    End Sub
#End Region

#Region "mcntHP_Disp"
    Public Sub mcntHP_Disp()
        Dim intI As Integer

        For intI = 0 To 11
            ' Copies every entry, including ones that are Nothing, which show as empty text.
            mlblHP(intI).Text = mcntHP_NAME(intI)
        Next intI
    End Sub
#End Region

End Class
