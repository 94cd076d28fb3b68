'==============================================================================
' スタンドイン: DataDynamics ActiveReports の Document (組み上がったページ) の代用品です。
' プリンターは装置なので、Print は本物の印刷の代わりに、プログラムの横の PRINT フォルダの
' 「プリンター名.txt」へ印刷したページを書き足します(ページの終わりに改ページ文字)。
'==============================================================================
Namespace DataDynamics.ActiveReports

    ''' <summary>1 ページ = 文字の行</summary>
    Public Class Page
        Public ReadOnly Property Lines As New List(Of String)
        Public ReadOnly Property Bookmarks As New List(Of String)
    End Class

    Public Class Printer
        Public Property PrinterName As String = ""     '空 = 通常使うプリンター
    End Class

    Public Class Document
        Public ReadOnly Property Pages As New List(Of Page)
        Public ReadOnly Property Printer As New Printer

        ''' <summary>PRINT\プリンター名.txt へ全ページを書き足す(ダイアログは出さない)</summary>
        Public Function Print(ByVal blnShowPrintDialog As Boolean, ByVal blnShowStatusDialog As Boolean) As Boolean
            Dim strName As String = Printer.PrinterName
            If strName = "" Then strName = "default"
            'ネットワークプリンター名(\\サーバー\名前)などもファイル名にする
            For Each ch As Char In "\/:*?""<>|"
                strName = strName.Replace(ch, "_"c)
            Next

            Dim strDir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PRINT")
            Directory.CreateDirectory(strDir)

            Dim sb As New System.Text.StringBuilder
            For Each pag As Page In Pages
                For Each strLine As String In pag.Lines
                    sb.Append(strLine).Append(vbCrLf)
                Next
                sb.Append(vbFormFeed)
            Next
            File.AppendAllText(Path.Combine(strDir, strName & ".txt"), sb.ToString, System.Text.Encoding.UTF8)
            ' True is returned even when no pages were written; ActiveReports' Print returns False
            ' when printing is cancelled at its dialog.
            Return True
        End Function
    End Class

End Namespace
