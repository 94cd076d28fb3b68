'==============================================================================
' スタンドイン: DataDynamics ActiveReports (帳票エンジン) の代用品です。
' 本物はどのレジストリからも入手できないため、RptMT0887_Out と mFrmRptPrint が
' 呼ぶメンバーだけを持つ素朴なレンダラーとして作っています。
' レイアウト(.rpx)は独自の単純な XML、ページは文字の行(1インチ=14桁、全角=2桁)です。
'==============================================================================
Imports System.Collections.ObjectModel
Imports System.Globalization
Imports System.Linq
Imports System.Xml

Namespace DataDynamics.ActiveReports

    ''' <summary>集計の累計範囲</summary>
    Public Enum SummaryRunning
        None
        Group
        All
    End Enum

    ''' <summary>集計の種類 (SubTotal=合計, PageCount=ページ数)</summary>
    Public Enum SummaryType
        ''' <summary>
        ''' This stub's SummaryType has only None, SubTotal and PageCount. ActiveReports also has
        ''' GrandTotal and PageTotal, and a layout naming either makes Enum.Parse in LoadLayout
        ''' throw here.
        ''' </summary>
        None
        SubTotal
        PageCount
    End Enum

#Region "帳票本体"
    ''' <summary>
    ''' 帳票。LoadLayout でレイアウトを読み、Run で DataInitialize → FetchData(EOF まで) →
    ''' セクションの Format → ページ組みを行い、Document にページを作る。
    ''' </summary>
    Public Class ActiveReport

        Public Event DataInitialize(ByVal sender As Object, ByVal e As EventArgs)
        Public Event FetchData(ByVal sender As Object, ByVal eArgs As FetchEventArgs)

        Public Class FetchEventArgs
            Inherits EventArgs
            Public Property EOF As Boolean
        End Class

        Public ReadOnly Property Sections As New SectionCollection
        Public ReadOnly Property Fields As New FieldCollection
        Public ReadOnly Property Document As New Document

        Friend Const C_桁数 As Integer = 14     '1インチの桁数
        ''' <summary>
        ''' Every page holds a fixed 40 text lines whatever the paper size or margins, while
        ''' ActiveReports takes the page size from the report's PageSettings.
        ''' </summary>
        Private Const C_行数 As Integer = 40    '1ページの行数

        'ページ組みの作業域
        Private mlstPage As List(Of List(Of List(Of ARCell)))
        Private mlstBookmark As List(Of List(Of String))
        Private mintLine As Integer
        Private mblnBody As Boolean
        Private mlstHead As List(Of GroupHeader)
        Private mlstFoot As List(Of GroupFooter)
        Private mlstActive As List(Of GroupHeader)
        Private mdicInst As Dictionary(Of String, Integer)
        Private mdicInstPage As Dictionary(Of String, List(Of Integer))
        Private mdicTotal As Dictionary(Of TextBox, Decimal)

#Region "LoadLayout"
        ''' <summary>objType のアセンブリに埋め込まれたレイアウト strName を読む</summary>
        Public Sub LoadLayout(ByVal objType As Type, ByVal strName As String)
            Dim xmlDoc As New XmlDocument

            Using stm As Stream = objType.Assembly.GetManifestResourceStream(strName)
                xmlDoc.Load(stm)
            End Using

            Sections.Clear()
            For Each nodSec As XmlElement In xmlDoc.DocumentElement.SelectNodes("Section")
                Dim sec As Section = Nothing
                Select Case nodSec.GetAttribute("Type")
                    Case "ReportHeader" : sec = New ReportHeader
                    Case "PageHeader" : sec = New PageHeader
                    Case "GroupHeader"
                        Dim grp As New GroupHeader
                        grp.DataField = nodSec.GetAttribute("DataField")
                        ' Only "Before" breaks the page here. After and BeforeAfter, which
                        ' ActiveReports also honours, are treated as no break.
                        grp.NewPage = (nodSec.GetAttribute("NewPage") = "Before")
                        ' Only OnPage repeats the header; other RepeatStyle values such as All are
                        ' treated as no repeat, unlike ActiveReports.
                        grp.RepeatOnPage = (nodSec.GetAttribute("RepeatStyle") = "OnPage")
                        sec = grp
                    Case "Detail" : sec = New Detail
                    Case "GroupFooter" : sec = New GroupFooter
                    Case "PageFooter" : sec = New PageFooter
                    Case "ReportFooter" : sec = New ReportFooter
                End Select
                sec.Name = nodSec.GetAttribute("Name")

                For Each nodCtl As XmlElement In nodSec.SelectNodes("*")
                    Dim ctl As ARControl = Nothing
                    Select Case nodCtl.Name
                        Case "Label" : ctl = New Label
                        Case "Line" : ctl = New Line
                        Case "TextBox"
                            Dim txt As New TextBox
                            If nodCtl.HasAttribute("SummaryType") Then txt.SummaryType = [Enum].Parse(GetType(SummaryType), nodCtl.GetAttribute("SummaryType"))
                            If nodCtl.HasAttribute("SummaryRunning") Then txt.SummaryRunning = [Enum].Parse(GetType(SummaryRunning), nodCtl.GetAttribute("SummaryRunning"))
                            txt.SummaryGroup = nodCtl.GetAttribute("SummaryGroup")
                            txt.OutputFormat = nodCtl.GetAttribute("OutputFormat")
                            ctl = txt
                    End Select
                    With ctl
                        .Name = nodCtl.GetAttribute("Name")
                        .Left = fncSingle(nodCtl, "Left")
                        .Top = fncSingle(nodCtl, "Top")
                        .Width = fncSingle(nodCtl, "Width")
                        .Text = nodCtl.GetAttribute("Text")
                        .DataField = nodCtl.GetAttribute("DataField")
                        .Visible = (nodCtl.GetAttribute("Visible") <> "False")
                        If nodCtl.HasAttribute("Alignment") Then .Alignment = [Enum].Parse(GetType(HorizontalAlignment), nodCtl.GetAttribute("Alignment"))
                    End With
                    sec.Controls.Add(ctl)
                Next
                Sections.Add(sec)
            Next
        End Sub

        Private Function fncSingle(ByVal nod As XmlElement, ByVal strName As String) As Single
            If nod.HasAttribute(strName) = False Then Return 0
            Return Single.Parse(nod.GetAttribute(strName), CultureInfo.InvariantCulture)
        End Function
#End Region

#Region "Run"
        ''' <summary>データを読み、ページを組んで Document に入れる</summary>
        Public Sub Run()
            Dim lstRec As New List(Of Dictionary(Of String, Object))

            RaiseEvent DataInitialize(Me, EventArgs.Empty)
            'EOF まで 1 件ずつ取り込み、その時点の Fields を控える
            Do
                Dim eArgs As New FetchEventArgs
                RaiseEvent FetchData(Me, eArgs)
                If eArgs.EOF Then Exit Do
                Dim dicRec As New Dictionary(Of String, Object)
                For Each fld As Field In Fields
                    dicRec(fld.Name) = fld.Value
                Next
                lstRec.Add(dicRec)
            Loop

            subページ組み(lstRec)
        End Sub

        Private Sub subページ組み(ByVal lstRec As List(Of Dictionary(Of String, Object)))
            Dim dicPrev As Dictionary(Of String, Object) = Nothing

            mlstPage = New List(Of List(Of List(Of ARCell)))
            mlstBookmark = New List(Of List(Of String))
            mlstHead = New List(Of GroupHeader)
            mlstFoot = New List(Of GroupFooter)
            mlstActive = New List(Of GroupHeader)
            mdicInst = New Dictionary(Of String, Integer)
            mdicInstPage = New Dictionary(Of String, List(Of Integer))
            mdicTotal = New Dictionary(Of TextBox, Decimal)

            For Each sec As Section In Sections
                If TypeOf sec Is GroupHeader Then mlstHead.Add(sec)
                If TypeOf sec Is GroupFooter Then mlstFoot.Add(sec)
                For Each ctl As ARControl In sec.Controls
                    If TypeOf ctl Is TextBox AndAlso CType(ctl, TextBox).SummaryType = SummaryType.SubTotal Then mdicTotal(ctl) = 0
                Next
            Next

            subNewPage()
            sub印字(fncSection(GetType(ReportHeader)), Nothing)

            For Each dicRec As Dictionary(Of String, Object) In lstRec
                'グループの切れ目(外側で変われば内側も全て切れる)
                Dim intBreak As Integer = mlstHead.Count
                If dicPrev Is Nothing Then
                    intBreak = 0
                Else
                    For intH As Integer = 0 To mlstHead.Count - 1
                        Dim strKey As String = mlstHead(intH).DataField
                        If strKey <> "" AndAlso fncStr(dicPrev, strKey) <> fncStr(dicRec, strKey) Then
                            intBreak = intH
                            Exit For
                        End If
                    Next
                    'フッターは内側から
                    For intH As Integer = mlstHead.Count - 1 To intBreak Step -1
                        subグループ終了(intH, dicPrev)
                    Next
                End If

                'ヘッダーは外側から
                For intH As Integer = intBreak To mlstHead.Count - 1
                    Dim grp As GroupHeader = mlstHead(intH)
                    If grp.NewPage AndAlso mblnBody Then subNewPage()
                    mdicInst(grp.Name) = fncInst(grp.Name) + 1
                    For Each txt As TextBox In New List(Of TextBox)(mdicTotal.Keys)
                        If txt.SummaryGroup = grp.Name AndAlso txt.SummaryRunning <> SummaryRunning.All Then mdicTotal(txt) = 0
                    Next
                    sub印字(grp, dicRec)
                    mlstActive.Add(grp)
                    subページ記録()
                Next

                '合計の加算
                For Each txt As TextBox In New List(Of TextBox)(mdicTotal.Keys)
                    ' Every SubTotal box here sums its DataField. There is no SummaryFunc, which
                    ' in ActiveReports can also count, average or take minimum and maximum.
                    mdicTotal(txt) += fncNum(dicRec, txt.DataField)
                Next
                sub印字(fncSection(GetType(Detail)), dicRec)
                dicPrev = dicRec
            Next

            For intH As Integer = mlstHead.Count - 1 To 0 Step -1
                subグループ終了(intH, dicPrev)
            Next
            sub印字(fncSection(GetType(ReportFooter)), dicPrev)
            subページ終了()

            subページ出力()
        End Sub

        Private Sub subグループ終了(ByVal intH As Integer, ByVal dicRec As Dictionary(Of String, Object))
            mlstActive.Remove(mlstHead(intH))
            If mlstFoot.Count - 1 - intH >= 0 Then
                sub印字(mlstFoot(mlstFoot.Count - 1 - intH), dicRec)
            End If
        End Sub

        ''' <summary>値を入れ、Format を起こし、表示なら行にしてページに置く</summary>
        Private Sub sub印字(ByVal sec As Section, ByVal dicRec As Dictionary(Of String, Object))
            If sec Is Nothing Then Exit Sub

            For Each ctl As ARControl In sec.Controls
                If TypeOf ctl Is TextBox AndAlso CType(ctl, TextBox).SummaryType = SummaryType.SubTotal Then
                    ctl.Text = fncFormat(mdicTotal(ctl), CType(ctl, TextBox).OutputFormat)
                ElseIf ctl.DataField <> "" AndAlso (TypeOf ctl IsNot TextBox OrElse CType(ctl, TextBox).SummaryType = SummaryType.None) Then
                    ctl.Text = fncStr(dicRec, ctl.DataField)
                End If
            Next

            sec.subFormat()
            If sec.Visible = False Then Exit Sub

            Dim lstRow As List(Of List(Of ARCell)) = fnc行作成(sec)
            '入りきらなければ改ページ(見出しの繰り返し付き)
            If mintLine + lstRow.Count > C_行数 - fnc行作成(fncSection(GetType(PageFooter))).Count AndAlso mblnBody Then
                subNewPage()
            End If
            sub行追加(lstRow)
            If lstRow.Count > 0 Then mblnBody = True
            If TypeOf sec Is Detail Then
                mlstBookmark(mlstBookmark.Count - 1).AddRange(CType(sec, Detail).mlstBookmark)
                CType(sec, Detail).mlstBookmark.Clear()
            End If
        End Sub

        Private Sub subNewPage()
            If mlstPage.Count > 0 Then subページ終了()
            mlstPage.Add(New List(Of List(Of ARCell)))
            mlstBookmark.Add(New List(Of String))
            mintLine = 0
            mblnBody = False

            Dim secPH As Section = fncSection(GetType(PageHeader))
            If secPH IsNot Nothing Then
                secPH.subFormat()
                If secPH.Visible Then sub行追加(fnc行作成(secPH))
            End If
            '繰り返し指定のグループヘッダー
            For Each grp As GroupHeader In mlstActive
                If grp.RepeatOnPage AndAlso grp.Visible Then sub行追加(fnc行作成(grp))
            Next
            subページ記録()
        End Sub

        Private Sub subページ終了()
            Dim secPF As Section = fncSection(GetType(PageFooter))
            If secPF IsNot Nothing Then
                secPF.subFormat()
                If secPF.Visible Then sub行追加(fnc行作成(secPF))
            End If
        End Sub

        ''' <summary>今のページを表示中のグループ(インスタンス)に記録する</summary>
        Private Sub subページ記録()
            For Each grp As GroupHeader In mlstActive
                Dim strKey As String = grp.Name & "#" & mdicInst(grp.Name)
                If mdicInstPage.ContainsKey(strKey) = False Then mdicInstPage(strKey) = New List(Of Integer)
                If mdicInstPage(strKey).Contains(mlstPage.Count - 1) = False Then mdicInstPage(strKey).Add(mlstPage.Count - 1)
            Next
        End Sub

        Private Sub sub行追加(ByVal lstRow As List(Of List(Of ARCell)))
            For Each lstCell As List(Of ARCell) In lstRow
                For Each cel As ARCell In lstCell
                    cel.intPage = mlstPage.Count - 1
                Next
            Next
            mlstPage(mlstPage.Count - 1).AddRange(lstRow)
            mintLine += lstRow.Count
        End Sub

        ''' <summary>表示コントロールを Top → Left の順に並べ、同じ Top を 1 行にする</summary>
        Private Function fnc行作成(ByVal sec As Section) As List(Of List(Of ARCell))
            Dim lstRow As New List(Of List(Of ARCell))
            If sec Is Nothing Then Return lstRow

            Dim lstCtl As New List(Of ARControl)
            For Each ctl As ARControl In sec.Controls
                If ctl.Visible Then lstCtl.Add(ctl)
            Next
            lstCtl = lstCtl.OrderBy(Function(c) c.Top).ThenBy(Function(c) c.Left).ToList

            Dim lstCell As List(Of ARCell) = Nothing
            Dim sngTop As Single = -1
            Dim blnText As Boolean = False
            For Each ctl As ARControl In lstCtl
                If ctl.Top <> sngTop Then
                    If blnText Then lstRow.Add(lstCell)
                    lstCell = New List(Of ARCell)
                    sngTop = ctl.Top
                    blnText = False
                End If
                Dim cel As New ARCell
                cel.intLeft = CInt(Math.Round(ctl.Left * C_桁数))
                cel.intRight = CInt(Math.Round((ctl.Left + ctl.Width) * C_桁数))
                cel.Alignment = ctl.Alignment
                If TypeOf ctl Is Line Then
                    cel.strText = New String("-"c, Math.Max(cel.intRight - cel.intLeft, 1))
                ElseIf TypeOf ctl Is TextBox AndAlso CType(ctl, TextBox).SummaryType = SummaryType.PageCount Then
                    'ページ数は組み終わってから決める
                    Dim txt As TextBox = ctl
                    cel.txtPage = txt
                    If txt.SummaryGroup <> "" Then cel.strInst = txt.SummaryGroup & "#" & fncInst(txt.SummaryGroup)
                Else
                    cel.strText = ctl.Text
                End If
                If cel.txtPage IsNot Nothing OrElse cel.strText <> "" Then blnText = True
                lstCell.Add(cel)
            Next
            If blnText Then lstRow.Add(lstCell)

            Return lstRow
        End Function

        ''' <summary>ページ数を決め、各行を文字列にして Document に入れる</summary>
        Private Sub subページ出力()
            Document.Pages.Clear()
            For intP As Integer = 0 To mlstPage.Count - 1
                Dim pag As New Page
                For Each lstCell As List(Of ARCell) In mlstPage(intP)
                    For Each cel As ARCell In lstCell
                        If cel.txtPage IsNot Nothing Then
                            Dim intNo As Integer
                            Dim lstInst As List(Of Integer) = Nothing
                            If cel.strInst <> "" Then lstInst = mdicInstPage(cel.strInst)
                            Select Case cel.txtPage.SummaryRunning
                                Case SummaryRunning.All
                                    intNo = cel.intPage + 1
                                Case SummaryRunning.Group
                                    intNo = If(lstInst Is Nothing, cel.intPage + 1, cel.intPage - lstInst.Min + 1)
                                Case Else
                                    intNo = If(lstInst Is Nothing, mlstPage.Count, lstInst.Count)
                            End Select
                            cel.strText = fncFormat(intNo, cel.txtPage.OutputFormat)
                        End If
                    Next
                    pag.Lines.Add(fnc行文字列(lstCell))
                Next
                pag.Bookmarks.AddRange(mlstBookmark(intP))
                Document.Pages.Add(pag)
            Next
        End Sub

        Private Function fnc行文字列(ByVal lstCell As List(Of ARCell)) As String
            Dim sb As New System.Text.StringBuilder
            Dim intW As Integer = 0

            For Each cel As ARCell In lstCell
                Select Case cel.Alignment
                    Case HorizontalAlignment.Right
                        cel.intStart = cel.intRight - fncWidth(cel.strText)
                    Case HorizontalAlignment.Center
                        cel.intStart = (cel.intLeft + cel.intRight - fncWidth(cel.strText)) \ 2
                    Case Else
                        cel.intStart = cel.intLeft
                End Select
            Next
            For Each cel As ARCell In lstCell.OrderBy(Function(c) c.intStart)
                If cel.strText = "" Then Continue For
                If intW > cel.intStart Then
                    '重なる時は 1 桁空ける
                    sb.Append(" ")
                    intW += 1
                ElseIf intW < cel.intStart Then
                    sb.Append(Space(cel.intStart - intW))
                    intW = cel.intStart
                End If
                sb.Append(cel.strText)
                intW += fncWidth(cel.strText)
            Next
            Return sb.ToString.TrimEnd
        End Function

        ''' <summary>表示桁数(全角=2桁、半角カナ=1桁)</summary>
        Friend Shared Function fncWidth(ByVal strText As String) As Integer
            Dim intW As Integer = 0
            For Each ch As Char In strText
                If AscW(ch) < &H100 OrElse (AscW(ch) >= &HFF61 AndAlso AscW(ch) <= &HFF9F) Then
                    intW += 1
                Else
                    intW += 2
                End If
            Next
            Return intW
        End Function

        Private Function fncSection(ByVal typ As Type) As Section
            For Each sec As Section In Sections
                If sec.GetType Is typ Then Return sec
            Next
            Return Nothing
        End Function

        Private Function fncInst(ByVal strName As String) As Integer
            If mdicInst.ContainsKey(strName) Then Return mdicInst(strName)
            Return 0
        End Function

        Private Function fncStr(ByVal dicRec As Dictionary(Of String, Object), ByVal strField As String) As String
            If dicRec Is Nothing OrElse dicRec.ContainsKey(strField) = False Then Return ""
            Dim objVal As Object = dicRec(strField)
            If objVal Is Nothing OrElse IsDBNull(objVal) Then Return ""
            Return CStr(objVal)
        End Function

        Private Function fncNum(ByVal dicRec As Dictionary(Of String, Object), ByVal strField As String) As Decimal
            Dim strVal As String = fncStr(dicRec, strField).Replace(",", "").Trim
            If strVal = "" Then Return 0
            Return CDec(strVal)
        End Function

        Private Function fncFormat(ByVal decVal As Decimal, ByVal strFormat As String) As String
            If strFormat = "" Then Return decVal.ToString
            Return Format(decVal, strFormat)
        End Function
#End Region

    End Class

    ''' <summary>1 行の中の 1 コントロール分</summary>
    Friend Class ARCell
        Public intLeft As Integer
        Public intRight As Integer
        Public intStart As Integer
        Public Alignment As HorizontalAlignment
        Public strText As String = ""
        Public txtPage As TextBox
        Public intPage As Integer
        Public strInst As String = ""
    End Class
#End Region

#Region "フィールド"
    Public Class Field
        Public Property Name As String
        Public Property Value As Object
    End Class

    Public Class FieldCollection
        Inherits KeyedCollection(Of String, Field)

        Public Overloads Sub Add(ByVal strName As String)
            MyBase.Add(New Field With {.Name = strName})
        End Sub

        Protected Overrides Function GetKeyForItem(ByVal item As Field) As String
            Return item.Name
        End Function
    End Class
#End Region

#Region "セクション"
    Public Class Section
        Public Event Format(ByVal sender As Object, ByVal e As EventArgs)

        Public Property Name As String
        Public Property Visible As Boolean = True
        ''' <summary>
        ''' Kept but never drawn, since pages here are text lines, while ActiveReports paints the
        ''' section background with it.
        ''' </summary>
        Public Property BackColor As Color
        Public ReadOnly Property Controls As New List(Of ARControl)

        Friend Sub subFormat()
            RaiseEvent Format(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class SectionCollection
        Inherits KeyedCollection(Of String, Section)

        Protected Overrides Function GetKeyForItem(ByVal item As Section) As String
            Return item.Name
        End Function
    End Class

    Public Class ReportHeader
        Inherits Section
    End Class

    Public Class PageHeader
        Inherits Section
    End Class

    Public Class GroupHeader
        Inherits Section
        Public Property DataField As String = ""     'この値が変わると新しいグループ
        Public Property NewPage As Boolean           'True = グループの前で改ページ
        Public Property RepeatOnPage As Boolean      'True = 各ページの頭に繰り返す
    End Class

    Public Class Detail
        Inherits Section
        Friend mlstBookmark As New List(Of String)

        ''' <summary>この明細を置いたページにしおりを付ける</summary>
        Public Sub AddBookmark(ByVal strText As String)
            mlstBookmark.Add(strText)
        End Sub
    End Class

    Public Class GroupFooter
        Inherits Section
    End Class

    Public Class PageFooter
        Inherits Section
    End Class

    Public Class ReportFooter
        Inherits Section
    End Class
#End Region

#Region "コントロール"
    ''' <summary>コントロールの共通部分(位置はインチ)</summary>
    Public Class ARControl
        Public Property Name As String
        Public Property Left As Single
        Public Property Top As Single
        Public Property Width As Single
        Public Property Visible As Boolean = True
        Public Property Text As String = ""
        Public Property DataField As String = ""
        Public Property Alignment As HorizontalAlignment = HorizontalAlignment.Left
    End Class

    Public Class Label
        Inherits ARControl
    End Class

    Public Class TextBox
        Inherits ARControl
        Public Property SummaryType As SummaryType = SummaryType.None
        Public Property SummaryRunning As SummaryRunning = SummaryRunning.None
        Public Property SummaryGroup As String = ""
        Public Property OutputFormat As String = ""
    End Class

    Public Class Line
        Inherits ARControl
    End Class
#End Region

End Namespace
