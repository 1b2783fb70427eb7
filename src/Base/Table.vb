' The table and field base classes that the table classes (src/Tables) build on, the attribute
' set they render, and the helper that fills such a set.
Partial Public Class AspNetMaker9_Travel_System_Centralized

    ' Sets each name/value pair of values (one row per pair) in attrs, replacing a value already there
    Public Shared Sub ew_SetAttr(ByVal attrs As cAttributes, ByVal values As String(,))
        If attrs Is Nothing OrElse values Is Nothing Then Return
        For i As Integer = 0 To values.GetUpperBound(0)
            attrs(values(i, 0)) = values(i, 1)
        Next
    End Sub

    '
    ' HTML attributes of a row, cell or element, rendered as ` name="value"` pairs
    '
    Public Class cAttributes
        Private m_Items As New OrderedDictionary(StringComparer.OrdinalIgnoreCase)

        ' Value of an attribute ("" when not set); setting "" removes it from the output
        Default Public Property Item(ByVal name As String) As String
            Get
                Return Convert.ToString(m_Items(name))
            End Get
            Set(ByVal value As String)
                m_Items(name) = value
            End Set
        End Property

        Public Sub Clear()
            m_Items.Clear()
        End Sub

        ' The attributes with a value, each as ` name="value"` with the value encoded
        Public Overrides Function ToString() As String
            Dim sb As New System.Text.StringBuilder()
            For Each entry As DictionaryEntry In m_Items
                Dim v As String = Convert.ToString(entry.Value)
                If v <> "" Then
                    sb.Append(" ").Append(Convert.ToString(entry.Key)).Append("=""").Append(HttpUtility.HtmlAttributeEncode(v)).Append("""")
                End If
            Next
            Return sb.ToString()
        End Function
    End Class

    '
    ' Field of a table: its values during one request and the attributes it renders with
    '
    Public Class cField
        Private m_Table As cTable
        Public FldName As String
        Public FldExpression As String
        Public FldType As TypeCode
        Public FldIsDetailKey As Boolean = False
        Public FldDefaultErrMsg As String = ""
        Public Visible As Boolean = True

        ' Values
        Public CurrentValue As Object
        Public OldValue As Object
        Public ViewValue As Object
        Public EditValue As Object
        Public HrefValue As String = ""
        Public TooltipValue As String = ""
        Public CustomMsg As String = ""
        Private m_DbValue As Object
        Private m_FormValue As String
        Private m_QueryStringValue As String

        ' Attributes
        Public CellAttrs As New cAttributes()
        Public ViewAttrs As New cAttributes()
        Public EditAttrs As New cAttributes()
        Public LinkAttrs As New cAttributes()
        Public ViewCustomAttributes As String = ""
        Public EditCustomAttributes As String = ""
        Public LinkCustomAttributes As String = ""

        Public Sub New(ByVal table As cTable, ByVal name As String, ByVal type As TypeCode)
            m_Table = table
            FldName = name
            FldExpression = "[" & name & "]"
            FldType = type
        End Sub

        ' Value read from the database; also becomes the current value
        Public Property DbValue() As Object
            Get
                Return m_DbValue
            End Get
            Set(ByVal value As Object)
                m_DbValue = value
                CurrentValue = value
            End Set
        End Property

        ' Value posted in the form; also becomes the current value
        Public Property FormValue() As String
            Get
                Return m_FormValue
            End Get
            Set(ByVal value As String)
                m_FormValue = value
                CurrentValue = value
            End Set
        End Property

        ' Value from the query string; also becomes the current value
        Public Property QueryStringValue() As String
            Get
                Return m_QueryStringValue
            End Get
            Set(ByVal value As String)
                m_QueryStringValue = value
                CurrentValue = value
            End Set
        End Property

        ' View value for a list cell, HTML-encoded; "&nbsp;" when empty
        Public ReadOnly Property ListViewValue() As String
            Get
                If ViewValue Is Nothing OrElse IsDBNull(ViewValue) Then Return "&nbsp;"
                Dim s As String = Convert.ToString(ViewValue)
                If s.Trim() = "" Then Return "&nbsp;"
                Return HttpUtility.HtmlEncode(s)
            End Get
        End Property

        ' Sort state of the column ("ASC", "DESC" or ""), kept in session
        Public Property Sort() As String
            Get
                Return Convert.ToString(ew_Session(m_Table.SessionPrefix & FldName & "_Sort"))
            End Get
            Set(ByVal value As String)
                ew_Session(m_Table.SessionPrefix & FldName & "_Sort") = value
            End Set
        End Property

        ' Caption from the language file (the field name when it has none)
        Public ReadOnly Property FldCaption() As String
            Get
                Dim s As String = m_Table.FieldPhrase(FldName, "FldCaption")
                If s = "" Then s = FldName
                Return s
            End Get
        End Property

        ' Tag caption i (e.g. of a check box's values) from the language file, "" when absent
        Public Function FldTagCaption(ByVal i As Integer) As String
            Return m_Table.FieldPhrase(FldName, "FldTagCaption" & i)
        End Function

        ' Title from the language file, "" when absent
        Public ReadOnly Property FldTitle() As String
            Get
                Return m_Table.FieldPhrase(FldName, "FldTitle")
            End Get
        End Property

        ' Validation message from the language file, else the field's default message
        Public ReadOnly Property FldErrMsg() As String
            Get
                Dim s As String = m_Table.FieldPhrase(FldName, "FldErrMsg")
                If s = "" Then s = FldDefaultErrMsg
                Return s
            End Get
        End Property

        Public ReadOnly Property CellAttributes() As String
            Get
                Return CellAttrs.ToString()
            End Get
        End Property

        Public ReadOnly Property ViewAttributes() As String
            Get
                Return JoinAttributes(ViewAttrs, ViewCustomAttributes)
            End Get
        End Property

        Public ReadOnly Property EditAttributes() As String
            Get
                Return JoinAttributes(EditAttrs, EditCustomAttributes)
            End Get
        End Property

        Private Shared Function JoinAttributes(ByVal attrs As cAttributes, ByVal custom As String) As String
            Dim s As String = attrs.ToString()
            If Convert.ToString(custom).Trim() <> "" Then s &= " " & custom.Trim()
            Return s
        End Function

        Public Sub ResetAttrs()
            CellAttrs.Clear()
            ViewAttrs.Clear()
            EditAttrs.Clear()
            LinkAttrs.Clear()
        End Sub

        ' Puts value (converted to the field's type; def when empty or not convertible) into rs
        ' under the field's name, unless skip
        Public Sub SetDbValue(ByVal rs As OrderedDictionary, ByVal value As Object, ByVal def As Object, ByVal skip As Boolean)
            If skip Then Return
            Dim v As Object = ConvertValue(value, def)
            m_DbValue = v
            rs(FldName) = v
        End Sub

        Private Function ConvertValue(ByVal value As Object, ByVal def As Object) As Object
            If value Is Nothing OrElse IsDBNull(value) Then Return def
            If TypeOf value Is String AndAlso CStr(value).Trim() = "" Then Return def
            Dim s As String = Convert.ToString(value).Trim()
            Select Case FldType
                Case TypeCode.Int32
                    Dim i As Integer
                    If Integer.TryParse(s, i) Then Return i
                    Return def
                Case TypeCode.Int64
                    Dim n As Long
                    If Long.TryParse(s, n) Then Return n
                    Return def
                Case TypeCode.Double
                    Dim d As Double
                    If Double.TryParse(s, d) Then Return d
                    Return def
                Case TypeCode.DateTime
                    If TypeOf value Is DateTime Then Return value
                    If IsDate(s) Then Return CDate(s)
                    Return def
                Case TypeCode.Boolean
                    Return ew_ConvertToBool(value)
                Case Else
                    Return Convert.ToString(value)
            End Select
        End Function
    End Class

    '
    ' Table: the per-table state (kept in session under the table's name), its SQL and its page URLs
    '
    Public Class cTable
        Private m_Page As AspNetMakerPage
        Private m_TableVar As String
        Private m_SqlFrom As String
        Private m_Fields As New ArrayList()
        Protected KeyField As cField
        Protected SqlOrderByDefault As String = ""

        ' Request state
        Public CurrentFilter As String = ""
        Public CurrentAction As String = ""
        Public CurrentOrder As String = ""
        Public CurrentOrderType As String = ""
        Public Export As String = ""
        Public ExportAll As Boolean = True
        Public UseTokenInUrl As Boolean = False
        Public RowType As Integer ' 1 view, 2 add, 3 edit, 4 search, 6 aggregate init
        Public CssClass As String = ""
        Public RowAttrs As New cAttributes()
        Public GridAddRowCount As Integer = 5
        Public AllowAddDeleteRow As Boolean = True
        Public TableCustomInnerHtml As String = ""

        Public Sub New(ByVal page As AspNetMakerPage, ByVal tableVar As String)
            m_Page = page
            m_TableVar = tableVar
            m_SqlFrom = "[dbo].[" & tableVar & "]"
        End Sub

        ' Adds a field (used by the table classes' constructors)
        Protected Function AddField(ByVal name As String, ByVal type As TypeCode) As cField
            Dim fld As New cField(Me, name, type)
            m_Fields.Add(fld)
            Return fld
        End Function

        Private Function FieldByName(ByVal name As String) As cField
            For Each fld As cField In m_Fields
                If String.Equals(fld.FldName, name, StringComparison.OrdinalIgnoreCase) Then Return fld
            Next
            Return Nothing
        End Function

        Public ReadOnly Property TableVar() As String
            Get
                Return m_TableVar
            End Get
        End Property

        Friend ReadOnly Property SessionPrefix() As String
            Get
                Return "Travel_System_Centralized_" & m_TableVar & "_"
            End Get
        End Property

        Friend ReadOnly Property Language() As cLanguage
            Get
                Return m_Page.Language
            End Get
        End Property

        Friend ReadOnly Property Conn() As cConnection
            Get
                Return m_Page.Conn
            End Get
        End Property

        Friend Function FieldPhrase(ByVal fldName As String, ByVal id As String) As String
            Return Language.FieldPhrase(m_TableVar, fldName, id)
        End Function

        ' Caption from the language file (the table name when it has none)
        Public ReadOnly Property TableCaption() As String
            Get
                Dim s As String = Language.TablePhrase(m_TableVar, "TblCaption")
                If s = "" Then s = m_TableVar
                Return s
            End Get
        End Property

        '
        ' Session-kept state
        '
        Private Property SessionValue(ByVal name As String) As Object
            Get
                Return ew_Session(SessionPrefix & name)
            End Get
            Set(ByVal value As Object)
                ew_Session(SessionPrefix & name) = value
            End Set
        End Property

        ' Records per page (-1 all, 0 not set)
        Public Property RecordsPerPage() As Integer
            Get
                Return ew_ConvertToInt(SessionValue("RecPerPage"))
            End Get
            Set(ByVal value As Integer)
                SessionValue("RecPerPage") = value
            End Set
        End Property

        ' First record of the page shown (0 not set)
        Public Property StartRecordNumber() As Integer
            Get
                Return ew_ConvertToInt(SessionValue("start"))
            End Get
            Set(ByVal value As Integer)
                SessionValue("start") = value
            End Set
        End Property

        ' ORDER BY of the list (without the keywords)
        Public Property SessionOrderBy() As String
            Get
                Return Convert.ToString(SessionValue("OrderBy"))
            End Get
            Set(ByVal value As String)
                SessionValue("OrderBy") = value
            End Set
        End Property

        ' WHERE of the list (without the keyword)
        Public Property SessionWhere() As String
            Get
                Return Convert.ToString(SessionValue("Where"))
            End Get
            Set(ByVal value As String)
                SessionValue("Where") = value
            End Set
        End Property

        Public Function GetKey(ByVal fld As String) As Object
            Return SessionValue("Key_" & fld)
        End Function

        Public Sub SetKey(ByVal fld As String, ByVal value As Object)
            SessionValue("Key_" & fld) = value
        End Sub

        ' Page to go back to; the list page when none was kept
        Public Property ReturnUrl() As String
            Get
                Dim s As String = Convert.ToString(SessionValue("ReturnUrl"))
                If s = "" Then s = ListPage
                Return s
            End Get
            Set(ByVal value As String)
                SessionValue("ReturnUrl") = value
            End Set
        End Property

        Public Property ExportReturnUrl() As String
            Get
                Dim s As String = Convert.ToString(SessionValue("ExportReturnUrl"))
                If s = "" Then s = ListPage
                Return s
            End Get
            Set(ByVal value As String)
                SessionValue("ExportReturnUrl") = value
            End Set
        End Property

        '
        ' Sorting
        '
        ' Sets the sort of fld from CurrentOrder/CurrentOrderType: the field named by CurrentOrder
        ' gets CurrentOrderType (ASC unless DESC) and becomes the session's ORDER BY; others are cleared
        Public Sub UpdateSort(ByVal fld As cField)
            If String.Equals(CurrentOrder, fld.FldName, StringComparison.OrdinalIgnoreCase) Then
                Dim sSortType As String = "ASC"
                If String.Equals(Convert.ToString(CurrentOrderType).Trim(), "DESC", StringComparison.OrdinalIgnoreCase) Then sSortType = "DESC"
                fld.Sort = sSortType
                SessionOrderBy = fld.FldExpression & " " & sSortType
            Else
                fld.Sort = ""
            End If
        End Sub

        ' URL that sorts the list by fld: ascending unless it is sorted ascending now; "" in grid modes
        Public Function SortUrl(ByVal fld As cField) As String
            If CurrentAction = "gridadd" OrElse CurrentAction = "gridedit" Then Return ""
            Dim sNext As String = IIf(fld.Sort = "ASC", "DESC", "ASC")
            Return ListPage & "?order=" & HttpUtility.UrlEncode(fld.FldName) & "&ordertype=" & sNext
        End Function

        '
        ' SQL
        '
        ' The table's default ORDER BY ("" when none)
        Public ReadOnly Property SqlOrderBy() As String
            Get
                Return SqlOrderByDefault
            End Get
        End Property

        Private ReadOnly Property SqlSelect() As String
            Get
                Return "SELECT * FROM " & m_SqlFrom
            End Get
        End Property

        Private Shared Function WhereClause(ByVal sWhere As String) As String
            If Convert.ToString(sWhere) = "" Then Return ""
            Return " WHERE " & sWhere
        End Function

        ' The ORDER BY clause: orderBy, then the key so that paging is stable
        Private Function OrderByClause(ByVal orderBy As String) As String
            Dim s As String = Convert.ToString(orderBy)
            If KeyField IsNot Nothing AndAlso s.IndexOf(KeyField.FldExpression, StringComparison.OrdinalIgnoreCase) < 0 Then
                If s <> "" Then s &= ", "
                s &= KeyField.FldExpression & " ASC"
            End If
            If s = "" Then Return ""
            Return " ORDER BY " & s
        End Function

        Private ReadOnly Property ListWhere() As String
            Get
                Dim sWhere As String = SessionWhere
                ew_AddFilter(sWhere, CurrentFilter)
                Return sWhere
            End Get
        End Property

        ' Rows matching CurrentFilter
        Public ReadOnly Property SQL() As String
            Get
                Return SqlSelect & WhereClause(CurrentFilter) & OrderByClause(SqlOrderBy)
            End Get
        End Property

        ' All rows of the list (SessionWhere and CurrentFilter) in the list's order
        Public ReadOnly Property ListSQL() As String
            Get
                Return SqlSelect & WhereClause(ListWhere) & OrderByClause(SessionOrderBy)
            End Get
        End Property

        ' Number of rows of the list
        Public ReadOnly Property SelectCountSQL() As String
            Get
                Return "SELECT COUNT(*) FROM " & m_SqlFrom & WhereClause(ListWhere)
            End Get
        End Property

        ' Filter on the key field's current value (integer key; matches nothing when not an integer)
        Public ReadOnly Property KeyFilter() As String
            Get
                Dim n As Long
                If KeyField IsNot Nothing AndAlso Long.TryParse(Convert.ToString(KeyField.CurrentValue).Trim(), n) Then
                    Return KeyField.FldExpression & " = " & n.ToString()
                End If
                Return "(0=1)"
            End Get
        End Property

        ' Inserts the row rs (field name -> value) with parameters; returns the rows affected
        Public Function Insert(ByVal rs As OrderedDictionary) As Integer
            Dim sNames As String = ""
            Dim sValues As String = ""
            Dim params As New OrderedDictionary()
            For Each entry As DictionaryEntry In rs
                Dim fld As cField = FieldByName(Convert.ToString(entry.Key))
                If fld Is Nothing Then Continue For
                If sNames <> "" Then
                    sNames &= ", "
                    sValues &= ", "
                End If
                sNames &= fld.FldExpression
                sValues &= "@" & fld.FldName
                params("@" & fld.FldName) = IIf(entry.Value Is Nothing, DBNull.Value, entry.Value)
            Next
            If sNames = "" Then Throw New InvalidOperationException("No field to insert into " & m_TableVar)
            Return Conn.Execute("INSERT INTO " & m_SqlFrom & " (" & sNames & ") VALUES (" & sValues & ")", params)
        End Function

        '
        ' Page URLs
        '
        Protected ReadOnly Property ListPage() As String
            Get
                Return m_TableVar & "list.aspx"
            End Get
        End Property

        Private ReadOnly Property KeyUrl() As String
            Get
                If KeyField Is Nothing Then Return ""
                Return KeyField.FldName & "=" & HttpUtility.UrlEncode(Convert.ToString(KeyField.CurrentValue))
            End Get
        End Property

        Public ReadOnly Property ViewUrl() As String
            Get
                Return m_TableVar & "view.aspx?" & KeyUrl
            End Get
        End Property

        Public ReadOnly Property EditUrl() As String
            Get
                Return m_TableVar & "edit.aspx?" & KeyUrl
            End Get
        End Property

        Public ReadOnly Property CopyUrl() As String
            Get
                Return m_TableVar & "add.aspx?" & KeyUrl
            End Get
        End Property

        Public ReadOnly Property DeleteUrl() As String
            Get
                Return m_TableVar & "delete.aspx?" & KeyUrl
            End Get
        End Property

        Public ReadOnly Property InlineEditUrl() As String
            Get
                Return ListPage & "?a=edit&" & KeyUrl
            End Get
        End Property

        Public ReadOnly Property InlineCopyUrl() As String
            Get
                Return ListPage & "?a=copy&" & KeyUrl
            End Get
        End Property

        '
        ' Row attributes
        '
        ' The row's attributes, with CssClass as its class
        Public ReadOnly Property RowAttributes() As String
            Get
                Dim s As String = ""
                If CssClass <> "" Then s = " class=""" & HttpUtility.HtmlAttributeEncode(CssClass) & """"
                Return s & RowAttrs.ToString()
            End Get
        End Property

        Public Sub ResetAttrs()
            RowAttrs.Clear()
            For Each fld As cField In m_Fields
                fld.ResetAttrs()
            Next
        End Sub

        Public Sub Dispose()
        End Sub

        '
        ' Recordset and row events (hooks)
        '
        Public Overridable Sub Recordset_Selecting(ByRef filter As String)
        End Sub

        Public Overridable Sub Recordset_Selected(ByVal rs As SqlDataReader)
        End Sub

        Public Overridable Sub Row_Selecting(ByRef filter As String)
        End Sub

        Public Overridable Sub Row_Selected(ByVal rs As OrderedDictionary)
        End Sub

        Public Overridable Sub Row_Rendering()
        End Sub

        Public Overridable Sub Row_Rendered()
        End Sub

        ' Returns False to cancel the insert
        Public Overridable Function Row_Inserting(ByVal rsold As OrderedDictionary, ByRef rsnew As OrderedDictionary) As Boolean
            Return True
        End Function

        Public Overridable Sub Row_Inserted(ByVal rsold As OrderedDictionary, ByVal rsnew As OrderedDictionary)
        End Sub
    End Class
End Class
