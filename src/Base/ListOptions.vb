' List options (the per-row links and the export links) and the pager.
Partial Public Class AspNetMaker9_Travel_System_Centralized

    ''' <summary>
    ''' One option: Body is the cell content filled for each row, Visible hides it, and OnLeft
    ''' chooses the side Render keeps for a given Pos.
    ''' </summary>
    Public Class cListOption
        Public Name As String
        Public Body As String = ""
        Public CssStyle As String = ""
        Public Visible As Boolean = True
        Public OnLeft As Boolean = False

        Public Sub New(ByVal AName As String)
            Name = AName
        End Sub
    End Class

    Public Class cListOptions
        Public Items As New ArrayList()
        Public Tag As String = "td"
        Public Separator As String = ""

        Public Function Add(ByVal Name As String) As cListOption
            Dim item As New cListOption(Name)
            Items.Add(item)
            Return item
        End Function

        ''' <summary>
        ''' Returns the first item whose Name matches, or Nothing; Add does not refuse a repeated
        ''' name, so later duplicates are never found here.
        ''' </summary>
        Public Function GetItem(ByVal Name As String) As cListOption
            For Each item As cListOption In Items
                If item.Name = Name Then Return item
            Next
            Return Nothing
        End Function

        ' Clear the bodies before a row is rendered
        Public Sub LoadDefault()
            ' Only the bodies are reset; Visible and the other settings carry over from row to
            ' row.
            For Each item As cListOption In Items
                item.Body = ""
            Next
        End Sub

        Public Sub HideAllOptions()
            For Each item As cListOption In Items
                item.Visible = False
            Next
        End Sub

        ' Write the visible options: "header" cells or "body" cells, on the "left" or "right" side
        ' ("" for all), each inside Tag and joined by Separator
        Public Sub Render(ByVal Part As String, Optional ByVal Pos As String = "")
            Dim parts As New List(Of String)
            For Each item As cListOption In Items
                If Not item.Visible Then Continue For
                ' With Pos "left" only OnLeft items are kept; any other non-empty Pos, such as
                ' "right", keeps the items with OnLeft False.
                If Pos <> "" AndAlso item.OnLeft <> (Pos = "left") Then Continue For
                Dim sAttrs As String = ""
                If item.CssStyle <> "" Then sAttrs = " style=""" & item.CssStyle & """"
                ' Header cells get a non-breaking space instead of the body, so the header row has
                ' one empty cell per visible option.
                Dim sBody As String = IIf(Part = "header", "&nbsp;", item.Body)
                parts.Add("<" & Tag & sAttrs & ">" & sBody & "</" & Tag & ">")
            Next
            ew_Write(String.Join(Separator, parts.ToArray()))
        End Sub
    End Class

    Public Class cPagerButton
        Public Enabled As Boolean
        Public Start As Integer

        Public Sub New(ByVal AStart As Integer, ByVal AEnabled As Boolean)
            Start = AStart
            Enabled = AEnabled
        End Sub
    End Class

    ' Pager with first, previous, next and last buttons
    Public Class cPrevNextPager
        Public RecordCount As Integer
        Public PageSize As Integer
        Public FromIndex As Integer
        Public ToIndex As Integer
        Public CurrentPage As Integer
        Public PageCount As Integer
        Public FirstButton, PrevButton, NextButton, LastButton As cPagerButton

        Public Sub New(ByVal StartRec As Integer, ByVal DisplayRecs As Integer, ByVal TotalRecs As Integer)
            RecordCount = TotalRecs
            ' With no page size every record fits on one page; Math.Max keeps the size at least 1
            ' so the divisions below never divide by zero.
            PageSize = IIf(DisplayRecs > 0, DisplayRecs, Math.Max(TotalRecs, 1))
            FromIndex = StartRec
            ToIndex = Math.Min(StartRec + PageSize - 1, RecordCount)
            ' Example: StartRec 21, DisplayRecs 10, TotalRecs 45 give ToIndex 30, CurrentPage 3,
            ' PageCount 5 and LastStart 41; Next starts at 31 and Last at 41, both enabled.
            CurrentPage = (StartRec - 1) \ PageSize + 1
            ' With no records Math.Max keeps PageCount at 1, so LastStart is 1 and the Last button
            ' is disabled when StartRec is 1.
            PageCount = Math.Max((RecordCount - 1) \ PageSize + 1, 1)
            Dim LastStart As Integer = (PageCount - 1) * PageSize + 1
            FirstButton = New cPagerButton(1, StartRec > 1)
            PrevButton = New cPagerButton(Math.Max(StartRec - PageSize, 1), StartRec > 1)
            NextButton = New cPagerButton(StartRec + PageSize, StartRec + PageSize <= RecordCount)
            LastButton = New cPagerButton(LastStart, StartRec < LastStart)
        End Sub
    End Class
End Class
