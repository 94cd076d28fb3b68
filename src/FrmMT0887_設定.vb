''' <summary>
''' 設定(F17)。この帳票のプリンターを画面定義ファイルの Xmlプリンター に書き込む。
''' </summary>
Public Class FrmMT0887_設定

#Region "FrmMT0887_設定_Load"
    Private Sub FrmMT0887_設定_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'インストール済みプリンター
        For Each strPrinter As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters
            ' The list offers every printer installed on this machine.
            cboプリンター.Items.Add(strPrinter)
        Next
        ' Setting Text shows the current name even when it is not one of the listed printers.
        cboプリンター.Text = gstrPrinterNm          '現在のプリンター
    End Sub
#End Region

#Region "btnOK_Click"
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim strFile As String = gstrAPL_PATH & gFrmプリント範囲.mstr画面定義_File
        Dim Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(mFrmMT0887.XmlData))
        Dim udtXml As mFrmMT0887.XmlData

        '画面定義を読み、プリンターだけ書き換える
        Dim sr As New StreamReader(strFile, Shift_JIS)
        ' The whole definition is read and written back; only Xmlプリンター is changed between the two
        ' steps.
        udtXml = CType(serializer.Deserialize(sr), mFrmMT0887.XmlData)
        sr.Close()
        udtXml.Xmlプリンター = cboプリンター.Text.Trim

        ' False overwrites the file rather than appending, written in the same Shift_JIS encoding
        ' it was read with.
        Dim sw As New StreamWriter(strFile, False, Shift_JIS)
        serializer.Serialize(sw, udtXml)
        sw.Close()

        ' The global and the header's printer label (index 11) are updated at once, so the main
        ' screen shows the new printer without reloading.
        gstrPrinterNm = udtXml.Xmlプリンター
        gFrmプリント範囲.CntHP.mcntHP_NAME(11) = gstrPrinterNm
        gFrmプリント範囲.CntHP.mcntHP_Disp()
        Me.Close()
    End Sub
#End Region

End Class
