'==============================================================================
' スタンドイン: DataDynamics ActiveReports のビューアーコントロールの代用品です。
' Document の全ページの文字を、読み取り専用の複数行テキストで見せるだけです。
'==============================================================================
Namespace DataDynamics.ActiveReports.Viewer

    Public Class Viewer
        Inherits System.Windows.Forms.TextBox

        Private mdoc As Document

        Public Sub New()
            Me.Multiline = True
            Me.ReadOnly = True
            Me.WordWrap = False
            Me.ScrollBars = System.Windows.Forms.ScrollBars.Both
            Me.BackColor = Color.White
            '全角=半角 2 文字幅の等幅フォントがあれば使う
            Dim strFont As String = FontFamily.GenericMonospace.Name
            For Each ff As FontFamily In FontFamily.Families
                If ff.Name = "ＭＳ ゴシック" OrElse ff.Name = "MS Gothic" OrElse ff.Name = "IPAGothic" OrElse ff.Name = "IPAゴシック" Then
                    strFont = ff.Name
                    Exit For
                End If
            Next
            Me.Font = New Font(strFont, 9.0!)
        End Sub

        ''' <summary>見せるページ。入れるとページを並べて表示する</summary>
        Public Property Document As Document
            Get
                Return mdoc
            End Get
            Set(ByVal value As Document)
                mdoc = value
                Dim sb As New System.Text.StringBuilder
                For intP As Integer = 0 To mdoc.Pages.Count - 1
                    ' Each page gets a banner with its number and the page count ("―――― 2 / 3
                    ' ――――" above page 2) and a trailing blank line, text that the ActiveReports
                    ' viewer does not add, since it renders the laid-out pages.
                    sb.Append("―――― " & (intP + 1) & " / " & mdoc.Pages.Count & " ――――" & vbCrLf)
                    For Each strLine As String In mdoc.Pages(intP).Lines
                        sb.Append(strLine).Append(vbCrLf)
                    Next
                    sb.Append(vbCrLf)
                Next
                Me.Text = sb.ToString
            End Set
        End Property

        '入った時に全選択にしない
        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            MyBase.OnGotFocus(e)
            Me.Select(0, 0)
        End Sub

    End Class

End Namespace
