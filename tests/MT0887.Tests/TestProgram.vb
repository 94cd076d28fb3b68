Imports Npgsql

'The tests share one database and the program's folder.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the real program: data from db/schema.sql, then Load and Shown of mFrmMT0887 in a child process
''' started from the program's folder, with the test's steps run inside the print-range dialog.
''' </summary>
Public Module TestProgram

    ''' <summary>Entry of the child process: runs one test method in the program's folder.</summary>
    Public Sub Main(ByVal args() As String)
        Dim intExit As Integer = 0
        Try
            Dim typ As Type = GetType(TestProgram).Assembly.GetType(args(0))
            typ.GetMethod(args(1)).Invoke(Activator.CreateInstance(typ), Nothing)
        Catch ex As Exception
            Console.Error.WriteLine(If(ex.InnerException, ex).ToString)
            intExit = 1
        End Try
        Environment.Exit(intExit)
    End Sub

    ''' <summary>
    ''' True inside the child process. In the test host (whose folder is not the program's), runs the calling
    ''' test method in a child process started from the program's folder, checks that it passed, returns False.
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Public Function InProgramFolder() As Boolean
        If Environment.GetEnvironmentVariable("MT0887_TEST_CHILD") = "1" Then Return True
        Dim mth As Reflection.MethodBase = New Diagnostics.StackFrame(1).GetMethod()
        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MT0887.Tests.exe") & """ " & mth.DeclaringType.FullName & " " & mth.Name)
        Dim sbErr As New System.Text.StringBuilder
        psi.UseShellExecute = False
        psi.RedirectStandardError = True
        psi.EnvironmentVariables("MT0887_TEST_CHILD") = "1"
        Using prc As Process = Process.Start(psi)
            AddHandler prc.ErrorDataReceived, Sub(s, e) sbErr.AppendLine(e.Data)
            prc.BeginErrorReadLine()
            If prc.WaitForExit(120000) = False Then
                prc.Kill()
                Throw New Exception("the program did not end")
            End If
            prc.WaitForExit()
            Assert.True(prc.ExitCode = 0, sbErr.ToString)
        End Using
        Return False
    End Function

    Public Function Sql(ByVal strSQL As String) As Object
        Using cnn As New NpgsqlConnection("Host=localhost;Username=mt0887;Password=mt0887;Database=mt0887")
            cnn.Open()
            Using cmd As New NpgsqlCommand(strSQL, cnn)
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Schema; stores 1 and 2; 帳合先 100 (closes on the 20th, with supplier 300 under it) and 200 (10th and
    ''' month end); fiscal year from April.
    ''' </summary>
    Public Sub LoadData()
        Dim strDir As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until File.Exists(Path.Combine(strDir, "db", "schema.sql"))
            strDir = Path.GetDirectoryName(strDir)
        Loop
        Sql(File.ReadAllText(Path.Combine(strDir, "db", "schema.sql")))
        Sql("DELETE FROM sitzt; DELETE FROM siire; DELETE FROM tenpo; DELETE FROM systm;" &
            "INSERT INTO systm VALUES (1, 4, 99);" &
            "INSERT INTO tenpo VALUES (1, 1, '本店'), (1, 2, '二号店');" &
            "INSERT INTO siire (kaisya, siire, siire_name, cyouai, sime_date1, sime_date2) VALUES" &
            " (1, 100, '東京商事', 100, 20, 0), (1, 200, '大阪物産', 200, 10, 99), (1, 300, '横浜物流', 100, 20, 0);" &
            "INSERT INTO sitzt VALUES (1, 1, 100, 20240410, 1000, 0, 80, 0, 0, 0)," &
            " (1, 1, 100, 20240510, 800, -50, 60, 300, 200, 0), (1, 2, 300, 20240515, 500, 0, 40, 0, 0, 0)," &
            " (1, 1, 200, 20240505, 700, 0, 56, 0, 0, 0), (1, 1, 200, 20240525, 300, 0, 24, 100, 0, 0);")
    End Sub

    ''' <summary>
    ''' Starts the program as Sub Main does, runs steps when the print-range dialog is shown, then presses F1.
    ''' </summary>
    Public Sub RunProgram(ByVal steps As Action(Of mFrmプリント範囲))
        Dim exError As Exception = Nothing
        Dim frm As mFrmプリント範囲 = gFrmプリント範囲
        AddHandler frm.Shown,
            Sub()
                Try
                    steps(frm)
                Catch ex As Exception
                    exError = ex
                End Try
                Press(frm, 1)
            End Sub
        Application.Run(New mFrmMT0887)
        If exError IsNot Nothing Then Throw New Exception(exError.Message, exError)
    End Sub

    ''' <summary>Clicks the dialog's function-key button n (13-24 are Shift+F1-F12).</summary>
    Public Sub Press(ByVal frm As mFrmプリント範囲, ByVal intKey As Integer)
        Controls(Of Button)(frm.CntFP).Find(Function(b) CInt(b.Tag) = intKey).PerformClick()
    End Sub

    ''' <summary>When a window titled strTitle opens (a modal one included), runs answer on it once.</summary>
    Public Sub WhenOpen(ByVal strTitle As String, ByVal answer As Action(Of Form))
        Dim tmr As New System.Windows.Forms.Timer With {.Interval = 200}
        AddHandler tmr.Tick,
            Sub()
                For Each frm As Form In Application.OpenForms
                    If frm.Text = strTitle AndAlso frm.Visible Then
                        tmr.Stop()
                        answer(frm)
                        Exit Sub
                    End If
                Next
            End Sub
        tmr.Start()
    End Sub

    Public Function Controls(Of T As Control)(ByVal ctl As Control) As List(Of T)
        Dim lst As New List(Of T)
        For Each c As Control In ctl.Controls
            If TypeOf c Is T Then lst.Add(CType(c, T))
            lst.AddRange(Controls(Of T)(c))
        Next
        Return lst
    End Function

End Module
