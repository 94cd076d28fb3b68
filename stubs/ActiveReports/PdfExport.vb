'==============================================================================
' スタンドイン: DataDynamics ActiveReports の PDF 出力クラスの代用品です。
' Document のページの文字を、そのまま本物の PDF ファイルに書きます
' (A4 横、標準の日本語 CID フォント KozMinPro-Regular-Acro / UniJIS-UCS2-H、埋め込みなし)。
'==============================================================================
Namespace DataDynamics.ActiveReports.Export.Pdf

    Public Class PdfExport

        Private Const C_幅 As Integer = 842         'A4 横(pt)
        Private Const C_高さ As Integer = 595
        Private Const C_文字 As Integer = 10        '文字の大きさ(半角=5pt)
        Private Const C_行送り As Integer = 12

        Private mstm As MemoryStream
        Private mlstOffset As List(Of Long)

        ''' <summary>objDocument の全ページを strFile へ PDF で書く</summary>
        Public Sub Export(ByVal objDocument As Document, ByVal strFile As String)
            Dim intPages As Integer = objDocument.Pages.Count
            Dim sbKids As New System.Text.StringBuilder

            mstm = New MemoryStream
            mlstOffset = New List(Of Long)

            subWrite("%PDF-1.4" & vbLf & "%" & ChrW(&HE2) & ChrW(&HE3) & ChrW(&HCF) & ChrW(&HD3) & vbLf)
            'オブジェクト番号: 1 カタログ, 2 ページ群, 3-5 フォント, 6 以降 ページと内容の組
            For intP As Integer = 0 To intPages - 1
                sbKids.Append(6 + intP * 2).Append(" 0 R ")
            Next
            subObj(1, "<< /Type /Catalog /Pages 2 0 R >>")
            subObj(2, "<< /Type /Pages /Kids [" & sbKids.ToString & "] /Count " & intPages & " >>")
            subObj(3, "<< /Type /Font /Subtype /Type0 /BaseFont /KozMinPro-Regular-Acro /Encoding /UniJIS-UCS2-H /DescendantFonts [4 0 R] >>")
            subObj(4, "<< /Type /Font /Subtype /CIDFontType0 /BaseFont /KozMinPro-Regular-Acro" &
                      " /CIDSystemInfo << /Registry (Adobe) /Ordering (Japan1) /Supplement 4 >>" &
                      " /FontDescriptor 5 0 R /DW 1000 /W [1 95 500 231 632 500] >>")
            subObj(5, "<< /Type /FontDescriptor /FontName /KozMinPro-Regular-Acro /Flags 6 /FontBBox [-195 -272 1110 1075]" &
                      " /ItalicAngle 0 /Ascent 880 /Descent -120 /CapHeight 740 /StemV 86 >>")

            For intP As Integer = 0 To intPages - 1
                Dim strContent As String = fnc内容(objDocument.Pages(intP))
                subObj(6 + intP * 2, "<< /Type /Page /Parent 2 0 R /MediaBox [0 0 " & C_幅 & " " & C_高さ & "]" &
                                     " /Resources << /Font << /F1 3 0 R >> >> /Contents " & (7 + intP * 2) & " 0 R >>")
                subObj(7 + intP * 2, "<< /Length " & strContent.Length & " >>" & vbLf & "stream" & vbLf & strContent & vbLf & "endstream")
            Next

            '相互参照表
            Dim lngXref As Long = mstm.Position
            Dim sb As New System.Text.StringBuilder
            sb.Append("xref" & vbLf & "0 " & (mlstOffset.Count + 1) & vbLf & "0000000000 65535 f " & vbLf)
            For Each lngOffset As Long In mlstOffset
                sb.Append(lngOffset.ToString("0000000000")).Append(" 00000 n " & vbLf)
            Next
            sb.Append("trailer" & vbLf & "<< /Size " & (mlstOffset.Count + 1) & " /Root 1 0 R >>" & vbLf)
            sb.Append("startxref" & vbLf & lngXref & vbLf & "%%EOF" & vbLf)
            subWrite(sb.ToString)

            File.WriteAllBytes(strFile, mstm.ToArray)
        End Sub

        ''' <summary>1 ページの内容(各行を 16 進の UCS-2 で)</summary>
        Private Function fnc内容(ByVal pag As Page) As String
            Dim sb As New System.Text.StringBuilder
            ' Each line is placed from a fixed point 30pt from the left and 45pt below the top,
            ' 12pt apart, with no wrapping or page breaks, whereas ActiveReports draws every
            ' report control at its laid-out position on the report's own page size.
            sb.Append("BT /F1 " & C_文字 & " Tf " & C_行送り & " TL 30 " & (C_高さ - 45) & " Td" & vbLf)
            For Each strLine As String In pag.Lines
                sb.Append("<")
                For Each ch As Char In strLine
                    sb.Append(AscW(ch).ToString("X4"))
                Next
                sb.Append("> Tj T*" & vbLf)
            Next
            sb.Append("ET")
            Return sb.ToString
        End Function

        Private Sub subObj(ByVal intNo As Integer, ByVal strBody As String)
            mlstOffset.Add(mstm.Position)
            subWrite(intNo & " 0 obj" & vbLf & strBody & vbLf & "endobj" & vbLf)
        End Sub

        Private Sub subWrite(ByVal strText As String)
            'ASCII だけ(先頭の 2 行目のみ 1 バイト文字)
            Dim byt() As Byte = System.Text.Encoding.GetEncoding(28591).GetBytes(strText)
            mstm.Write(byt, 0, byt.Length)
        End Sub

    End Class

End Namespace
