'====================================================================================================
' 共通DBクラス
'   本来は別の共通部品が持つクラス。MT0887 が呼ぶメンバーだけをここに持つ。
'   共通初期設定ファイル・DB接続・メッセージ・保存ダイアログ・CSV書込み。
'====================================================================================================
Namespace clsCommDB

    ''' <summary>
    ''' Call order: set mstrPATH, then pfc共通開始 to read the settings, then pfcDBOpen, then the
    ''' queries. psb共通終了 writes the settings back.
    ''' </summary>
    Public Class mclsCommDB

#Region "変数定義"
        ''' <summary>
        ''' 共通初期設定ファイルの内容。全て文字列で持ち、数値の項目は読む側で変換する。
        ''' </summary>
        Public Structure XmlData
            Public Xml会社 As String
            Public Xml店舗 As String
            Public Xml名称 As String
            Public Xml端末 As String
            Public Xml端末名称 As String
            Public Xml担当者 As String
            Public Xml複数起動 As String
            ''' <summary>
            ''' Despite the name, it holds the Npgsql connection string used by pfcDBOpen.
            ''' </summary>
            Public Xmlオラクル As String            'DB接続文字列
            Public XmlCSV_READ_PATH As String
            Public XmlCSV_READ_PATHLast As String
            Public XmlCSV_READ_Last As String
            Public XmlCSV_WRITE_PATH As String
            Public XmlCSV_WRITE_PATHLast As String
            Public XmlCSV_WRITE_Last As String
            Public XmlEXCEL_PATH As String
            Public XmlPDF_PATH As String
            Public XmlLOG_PATH As String
            Public XmlLOG As String
            Public Xml端末Level As String
            Public Xml担当Level As String
            Public XmlメンテMode As String
            Public Xml実行チェック As String
            Public XmlSuperPassWord As String
            Public XmlPrintNo As String
            Public Xml検索 As String
            Public Xml処理店舗 As String
            Public Xmlプリンター As String
            Public Xml週開始曜日 As String
            Public XmlTotalPage As String
        End Structure
        ''' <summary>
        ''' Filled by pfc共通開始 and saved as-is by psb共通終了, so changes made between those calls are
        ''' persisted.
        ''' </summary>
        Public Xml初期設定 As XmlData

        Public mstrPATH As String                               'プログラムのフォルダ
        Public mcnnMate As Npgsql.NpgsqlConnection              'DB接続

        ''' <summary>
        ''' Both are integers, so a time like 09:30:15 is held as 93015, with the leading zero lost.
        ''' </summary>
        Public mintSYSDATE As Integer                           'サーバー日付 yyyymmdd
        Public mintSYSDATE_Time As Integer                      'サーバー時刻 HHmmss
        Public mstrMsg_1 As String                              'メッセージ
        Public mintPrintSEQ_999 As Integer                      '印刷連番

        'CSV書出し
        Public mstrCSV_Write_Title As String
        Public mstrCSV_Write_Path As String
        Public mstrCSV_Write_Name As String
        Public mstrCSV_Write_Filter As String
        Public mstrCSV_Write_Filter_Chk As String
        Public mstrCSV_Write_File_Name As String
        ''' <summary>
        ''' Set by pfcCSV_Write_Main; only 0 means mstrCSV_Write_File_Name is a newly chosen file
        ''' with the expected extension.
        ''' </summary>
        Public mintCSV_Write_Status As Integer                  '0=選択 1=取消 2=拡張子違い 9=失敗

        ''' <summary>
        ''' Appended to mstrPATH, so mstrPATH must be set before the settings file is read or
        ''' written.
        ''' </summary>
        Private mstr初期設定_File As String = "\INI\共通初期設定.xml"
        Private Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        Private serializer As New System.Xml.Serialization.XmlSerializer(GetType(XmlData))
#End Region

#Region "pfc共通開始 / psb共通終了"
        ''' <summary>
        ''' 共通初期設定ファイルを読む。読めない時は False。
        ''' </summary>
        Public Function pfc共通開始(ByVal objPara As Object) As Boolean
            Try
                Using stream As New StreamReader(mstrPATH & mstr初期設定_File, Shift_JIS)
                    ' On any failure (missing file, bad XML, wrong encoding), Xml初期設定 keeps its
                    ' previous contents and False is returned.
                    Xml初期設定 = CType(serializer.Deserialize(stream), XmlData)
                End Using
                Return True
            Catch ex As System.Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' 共通初期設定をファイルへ書き戻す。
        ''' </summary>
        Public Sub psb共通終了()
            ' This call has no Try, so a write error reaches the caller. False overwrites the
            ' whole file.
            Using sw As New StreamWriter(mstrPATH & mstr初期設定_File, False, Shift_JIS)
                serializer.Serialize(sw, Xml初期設定)
            End Using
        End Sub
#End Region

#Region "DB"
        ''' <summary>
        ''' Xmlオラクル の接続文字列で DB を開く。失敗時 False。
        ''' </summary>
        Public Function pfcDBOpen() As Boolean
            Try
                ' Each call creates and opens a new connection and replaces the reference held in
                ' mcnnMate.
                mcnnMate = New Npgsql.NpgsqlConnection(Xml初期設定.Xmlオラクル)
                mcnnMate.Open()
                Return True
            Catch ex As System.Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' サーバーの日付・時刻を取得する。
        ''' </summary>
        Public Function pfcGetSysdate() As Boolean
            ' Date and time come from the database server's now(), so the client clock plays no
            ' part.
            Using cmd As New Npgsql.NpgsqlCommand("SELECT to_char(now(), 'YYYYMMDD'), to_char(now(), 'HH24MISS')", fnc接続())
                Using rdr As Npgsql.NpgsqlDataReader = cmd.ExecuteReader()
                    If rdr.Read() = False Then Return False
                    ' to_char returns text, converted to an integer, for example "20240525" →
                    ' 20240525.
                    mintSYSDATE = CInt(rdr.GetString(0))
                    mintSYSDATE_Time = CInt(rdr.GetString(1))
                End Using
            End Using
            Return True
        End Function

        ''' <summary>
        ''' 自分の接続。後から New したインスタンスはプログラムの接続を使う。
        ''' </summary>
        Private Function fnc接続() As Npgsql.NpgsqlConnection
            ' An instance that never ran pfcDBOpen uses the module's shared connection instead of
            ' its own.
            If mcnnMate Is Nothing Then
                Return mdlMT0887.mcnnMate
            End If
            Return mcnnMate
        End Function
#End Region

#Region "FncGET_MSG"
        ''' <summary>
        ''' メッセージ番号 From～To を読み、最初の文言を mstrMsg_1 へ。見つかれば True。
        ''' </summary>
        Public Function FncGET_MSG(ByVal intFrom As Integer, ByVal intTo As Integer) As Boolean
            ' Cleared first so that when no message is found, mstrMsg_1 is empty.
            mstrMsg_1 = ""
            Using cmd As New Npgsql.NpgsqlCommand("SELECT msg_text FROM msg WHERE msg_no BETWEEN @FROM AND @TO ORDER BY msg_no", fnc接続())
                cmd.Parameters.AddWithValue("FROM", intFrom)
                cmd.Parameters.AddWithValue("TO", intTo)
                Using rdr As Npgsql.NpgsqlDataReader = cmd.ExecuteReader()
                    If rdr.Read() = False Then Return False
                    ' Because of ORDER BY, this is the text with the lowest msg_no in the range;
                    ' the other rows are ignored.
                    mstrMsg_1 = rdr.GetString(0)
                End Using
            End Using
            Return True
        End Function
#End Region

#Region "CSV書出し"
        ''' <summary>
        ''' 保存ダイアログで書出し先を選ぶ。結果は mintCSV_Write_Status。
        ''' </summary>
        Public Sub pfcCSV_Write_Main()
            Try
                Using dlg As New SaveFileDialog
                    With dlg
                        .Title = mstrCSV_Write_Title
                        .InitialDirectory = mstrCSV_Write_Path
                        .FileName = mstrCSV_Write_Name
                        .Filter = mstrCSV_Write_Filter
                        If .ShowDialog() <> DialogResult.OK Then
                            ' On cancel, mstrCSV_Write_File_Name keeps whatever value it had
                            ' before.
                            mintCSV_Write_Status = 1            '取消
                            Exit Sub
                        End If
                        mstrCSV_Write_File_Name = .FileName
                        ' Saved so the next dialog opens in the folder that was just chosen.
                        mstrCSV_Write_Path = Path.GetDirectoryName(.FileName)
                    End With
                End Using
                '拡張子チェック
                If String.Compare(Path.GetExtension(mstrCSV_Write_File_Name), mstrCSV_Write_Filter_Chk, True) <> 0 Then
                    ' The comparison ignores case (".CSV" equals ".csv"). GetExtension returns the
                    ' dot, so mstrCSV_Write_Filter_Chk must include it.
                    mintCSV_Write_Status = 2
                Else
                    mintCSV_Write_Status = 0
                End If
            Catch ex As System.Exception
                mintCSV_Write_Status = 9                        '失敗
            End Try
        End Sub

        ''' <summary>
        ''' 1行を Shift_JIS で書く。blnAppend False は新規作成。失敗時 False。
        ''' </summary>
        Public Function pfcCSV_Write_Item(ByVal strPGM As String, ByVal blnAppend As Boolean, ByVal strText As String) As Boolean
            Try
                ' Each call opens and closes the file. Write the first line with blnAppend False
                ' to start a fresh file, then True for every later line.
                Using sw As New StreamWriter(mstrCSV_Write_File_Name, blnAppend, Shift_JIS)
                    sw.Write(strText & vbCrLf)
                End Using
                Return True
            Catch ex As System.Exception
                Return False
            End Try
        End Function
#End Region

    End Class

End Namespace
