'====================================================================================================
' マスタクラス
'   本来は別の共通部品が持つマスタクラス。MT0887 が呼ぶメンバーだけをここに持つ。
'   テーブルは db/schema.sql の tenpo, siire, systm。
'====================================================================================================

''' <summary>
''' マスタ共通の接続だけを持つ。部門・名称・商品・マスタ検索はこれで足りる。
''' </summary>
Public Class mClsマスタ接続
    ''' <summary>
    ''' Must be set by the caller before any query. The subclasses use it directly, with no fallback
    ''' connection.
    ''' </summary>
    Public mcnnMate As Npgsql.NpgsqlConnection
    Public mobjcommDB As clsCommDB.mclsCommDB
End Class

''' <summary>
''' 店舗マスタ (tenpo)
''' </summary>
Public Class mCls店舗マスタ
    Inherits mClsマスタ接続

    Public mintKAISYA As Integer            '会社
    Public mintCD As Integer                '店舗
    Public mstrTENPO_Name As String         '店舗名称

#Region "fncTENPO_Check"
    ''' <summary>
    ''' mintKAISYA / mintCD の店舗名称を取得する。無い時は False。
    ''' </summary>
    Public Function fncTENPO_Check() As Boolean
        ' Cleared first so a failed lookup leaves the name empty.
        mstrTENPO_Name = ""
        Using cmd As New Npgsql.NpgsqlCommand("SELECT tenpo_name FROM tenpo WHERE kaisya = @KAISYA AND tenpo = @CD", mcnnMate)
            cmd.Parameters.AddWithValue("KAISYA", mintKAISYA)
            cmd.Parameters.AddWithValue("CD", mintCD)
            Using rdr As Npgsql.NpgsqlDataReader = cmd.ExecuteReader()
                If rdr.Read() = False Then Return False
                mstrTENPO_Name = rdr.GetString(0)
            End Using
        End Using
        Return True
    End Function
#End Region

#Region "Fnc店舗をDataTableへ"
    ''' <summary>
    ''' mintKAISYA の店舗 From～To を 1 店舗 1 行で dtb (列 TENPO) へ追加する。
    ''' </summary>
    Public Function Fnc店舗をDataTableへ(ByVal dtb As DataTable, ByVal intFrom As Integer, ByVal intTo As Integer) As Boolean
        Dim drNew As DataRow

        ' Rows are appended without clearing dtb, which must already have a TENPO column. The
        ' result is always True, because database errors are thrown rather than returned.
        Using cmd As New Npgsql.NpgsqlCommand("SELECT tenpo FROM tenpo WHERE kaisya = @KAISYA AND tenpo BETWEEN @FROM AND @TO ORDER BY tenpo", mcnnMate)
            cmd.Parameters.AddWithValue("KAISYA", mintKAISYA)
            cmd.Parameters.AddWithValue("FROM", intFrom)
            cmd.Parameters.AddWithValue("TO", intTo)
            Using rdr As Npgsql.NpgsqlDataReader = cmd.ExecuteReader()
                While rdr.Read()
                    drNew = dtb.NewRow()
                    drNew("TENPO") = rdr.GetInt32(0)
                    dtb.Rows.Add(drNew)
                End While
            End Using
        End Using
        Return True
    End Function
#End Region

End Class

''' <summary>
''' 仕入先マスタ (siire)
''' </summary>
Public Class mCls仕入先マスタ
    Inherits mClsマスタ接続

    Public Structure SIIRE_Data
        Public mintKAISYA As Integer        '会社
        Public mintCD As Integer            '仕入先(帳合先)
    End Structure
    ''' <summary>
    ''' Holds one element; Fnc締日のチェック reads its key from index 0.
    ''' </summary>
    Public mudtSIIRE(0) As SIIRE_Data

    Public mintKAISYA As Integer            '会社
    Public mintCD As Integer                '仕入先
    Public mstrSIIRE_Name As String         '仕入先名称
    ''' <summary>
    ''' Index 0 is unused; slots 1..6 hold the six closing-day columns.
    ''' </summary>
    Public mintSime_date(6) As Integer      '締日 1～6 (0=未使用 99=月末)

#Region "fncSIIRE_Check"
    ''' <summary>
    ''' mintKAISYA / mintCD の仕入先名称を取得する。無い時は False。
    ''' </summary>
    Public Function fncSIIRE_Check() As Boolean
        mstrSIIRE_Name = ""
        Using cmd As New Npgsql.NpgsqlCommand("SELECT siire_name FROM siire WHERE kaisya = @KAISYA AND siire = @CD", mcnnMate)
            cmd.Parameters.AddWithValue("KAISYA", mintKAISYA)
            cmd.Parameters.AddWithValue("CD", mintCD)
            Using rdr As Npgsql.NpgsqlDataReader = cmd.ExecuteReader()
                If rdr.Read() = False Then Return False
                mstrSIIRE_Name = rdr.GetString(0)
            End Using
        End Using
        Return True
    End Function
#End Region

#Region "Fnc帳合範囲_取得"
    ''' <summary>
    ''' mintKAISYA の帳合先コード From～To を 1 コード 1 行 (列 SIIRE) で dtb に入れ直す。
    ''' </summary>
    Public Function Fnc帳合範囲_取得(ByVal dtb As DataTable, ByVal intFrom As Integer, ByVal intTo As Integer) As Boolean
        Try
            ' Cleared before filling, so each call replaces the earlier list rather than adding to
            ' it.
            dtb.Clear()
            ' DISTINCT lists each 帳合先 once, even when several suppliers share it. The alias makes
            ' the column SIIRE.
            Using cmd As New Npgsql.NpgsqlCommand("SELECT DISTINCT cyouai AS ""SIIRE"" FROM siire WHERE kaisya = @KAISYA AND cyouai BETWEEN @FROM AND @TO ORDER BY cyouai", mcnnMate)
                cmd.Parameters.AddWithValue("KAISYA", mintKAISYA)
                cmd.Parameters.AddWithValue("FROM", intFrom)
                cmd.Parameters.AddWithValue("TO", intTo)
                Using da As New Npgsql.NpgsqlDataAdapter(cmd)
                    da.Fill(dtb)
                End Using
            End Using
            Return True
        Catch ex As System.Exception
            ' On error dtb may already be cleared, so it can be empty when False is returned.
            Return False
        End Try
    End Function
#End Region

#Region "sub_Clear_All"
    Public Sub sub_Clear_All()
        ' ReDim without Preserve resets the key in mudtSIIRE(0) to 0.
        ReDim mudtSIIRE(0)
    End Sub
#End Region

#Region "Fnc締日のチェック"
    ''' <summary>
    ''' mudtSIIRE(0) の締日 1～6 を mintSime_date へ読み、intDay と同じ最初の番号を返す。無い時は 0。
    ''' </summary>
    Public Function Fnc締日のチェック(ByVal intDay As Integer) As Integer
        Dim intI As Integer

        ' Cleared first so that when no supplier is found, all six days read as 0 and 0 is
        ' returned.
        Array.Clear(mintSime_date, 0, mintSime_date.Length)
        Using cmd As New Npgsql.NpgsqlCommand("SELECT sime_date1, sime_date2, sime_date3, sime_date4, sime_date5, sime_date6 FROM siire WHERE kaisya = @KAISYA AND siire = @CD", mcnnMate)
            cmd.Parameters.AddWithValue("KAISYA", mudtSIIRE(0).mintKAISYA)
            cmd.Parameters.AddWithValue("CD", mudtSIIRE(0).mintCD)
            Using rdr As Npgsql.NpgsqlDataReader = cmd.ExecuteReader()
                If rdr.Read() = False Then Return 0
                For intI = 1 To 6
                    ' Slot intI comes from result column intI - 1, for example sime_date1 →
                    ' mintSime_date(1).
                    mintSime_date(intI) = rdr.GetInt32(intI - 1)
                Next intI
            End Using
        End Using

        For intI = 1 To 6
            ' The first match wins. Example: days 10, 20, 99, 0, 0, 0 give 2 for intDay 20 and 3
            ' for 99. intDay 0 gives 4, because unused slots hold 0.
            If mintSime_date(intI) = intDay Then
                Return intI
            End If
        Next intI
        Return 0
    End Function
#End Region

End Class

''' <summary>
''' システムマスタ (systm)
''' </summary>
Public Class mClsシステムマスタ
    Inherits mClsマスタ接続

    Public Structure SYSTM_Data
        Public mintKAISYA As Integer        '会社
        Public mintHAJIME As Integer        '期首月
        Public mintSIME As Integer          '締日 (99=月末)
    End Structure
    Public mudtSYSTM(0) As SYSTM_Data

#Region "subシステム_Clear_All"
    Public Sub subシステム_Clear_All()
        ' Resets mudtSYSTM(0), so mintKAISYA must be set again before fncシステム_get.
        ReDim mudtSYSTM(0)
    End Sub
#End Region

#Region "fncシステム_get"
    ''' <summary>
    ''' mudtSYSTM(0).mintKAISYA の期首・締日を読む。無い時は False。
    ''' </summary>
    Public Function fncシステム_get() As Boolean
        Using cmd As New Npgsql.NpgsqlCommand("SELECT hajime, sime FROM systm WHERE kaisya = @KAISYA", mcnnMate)
            cmd.Parameters.AddWithValue("KAISYA", mudtSYSTM(0).mintKAISYA)
            Using rdr As Npgsql.NpgsqlDataReader = cmd.ExecuteReader()
                ' When no row is found, mintHAJIME and mintSIME keep their earlier values.
                If rdr.Read() = False Then Return False
                mudtSYSTM(0).mintHAJIME = rdr.GetInt32(0)
                mudtSYSTM(0).mintSIME = rdr.GetInt32(1)
            End Using
        End Using
        Return True
    End Function
#End Region

End Class
