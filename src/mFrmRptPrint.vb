''' <summary>
''' 帳票 RptMT0887_Out を作って流し、gintPrintType に従って
''' 1=プレビュー表示 / 2=即印字(gstrPrinterNm) / 3=PDF 書出し(gobjCommDB.mstrCSV_Write_File_Name) を行う。
''' </summary>
Public Class mFrmRptPrint

    Private mrptMT0887 As RptMT0887_Out

#Region "mFrmRptPrint_Load"
    ' 帳票は Load で作る(New の時点では gdtbMain がまだ出来ていない)
    Private Sub mFrmRptPrint_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        mrptMT0887 = New RptMT0887_Out
        ' Run has to finish before the Select, because all three branches read the pages it leaves
        ' in mrptMT0887.Document.
        mrptMT0887.Run()

        ' Any value other than 1, 2 or 3 leaves the viewer empty and DialogResult unset, so the
        ' form stays open.
        Select Case gintPrintType
            Case 1
                '*** プレビュー ***
                Me.ARViewer.Document = mrptMT0887.Document

            Case 2
                '*** 即印字 ***
                With mrptMT0887.Document
                    .Printer.PrinterName = gstrPrinterNm        '空なら通常使うプリンター
                    .Print(False, False)
                End With
                ' On a form opened with ShowDialog, setting DialogResult closes it right after
                ' printing, so no window stays on screen.
                Me.DialogResult = DialogResult.OK

            Case 3
                '*** ＰＤＦ ***
                Dim objPdf As New DataDynamics.ActiveReports.Export.Pdf.PdfExport
                objPdf.Export(mrptMT0887.Document, gobjCommDB.mstrCSV_Write_File_Name)
                objPdf = Nothing
                Me.DialogResult = DialogResult.OK
        End Select

    End Sub
#End Region

End Class
