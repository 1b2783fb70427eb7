' Database connection: SQL Server through System.Data.SqlClient, connection string from web.config.
Partial Public Class AspNetMaker9_Travel_System_Centralized

    Public Class cConnection
        Implements IDisposable

        Private Conn As SqlConnection
        Private TempConn As SqlConnection ' Second connection, for readers opened while the main one is busy
        Private TempDr As SqlDataReader

        Public Sub New()
            Conn = OpenConnection()
        End Sub

        Private Shared Function OpenConnection() As SqlConnection
            Dim c As New SqlConnection(System.Configuration.ConfigurationManager.ConnectionStrings("Travel_System_Centralized").ConnectionString)
            c.Open()
            Return c
        End Function

        Private Shared Function NewCommand(ByVal c As SqlConnection, ByVal Sql As String, ByVal Params As OrderedDictionary) As SqlCommand
            Dim cmd As New SqlCommand(Sql, c)
            If Params IsNot Nothing Then
                For Each p As DictionaryEntry In Params
                    cmd.Parameters.AddWithValue(p.Key, IIf(p.Value Is Nothing, DBNull.Value, p.Value))
                Next
            End If
            Return cmd
        End Function

        ' Reader on the main connection
        Public Function GetDataReader(ByVal Sql As String) As SqlDataReader
            Return NewCommand(Conn, Sql, Nothing).ExecuteReader()
        End Function

        ' Reader on the second connection; one at a time
        Public Function GetTempDataReader(ByVal Sql As String, Optional ByVal Params As OrderedDictionary = Nothing) As SqlDataReader
            CloseTempDataReader()
            If TempConn Is Nothing Then TempConn = OpenConnection()
            TempDr = NewCommand(TempConn, Sql, Params).ExecuteReader()
            Return TempDr
        End Function

        Public Sub CloseTempDataReader()
            If TempDr IsNot Nothing Then
                TempDr.Close()
                TempDr = Nothing
            End If
        End Sub

        Public Function ExecuteScalar(ByVal Sql As String, Optional ByVal Params As OrderedDictionary = Nothing) As Object
            Return NewCommand(Conn, Sql, Params).ExecuteScalar()
        End Function

        ' Run a statement; Params maps "@name" to its value
        Public Function Execute(ByVal Sql As String, Optional ByVal Params As OrderedDictionary = Nothing) As Integer
            Return NewCommand(Conn, Sql, Params).ExecuteNonQuery()
        End Function

        ' The current row of a reader by column name; empty for no reader or a reader without rows
        Public Function GetRow(ByVal dr As SqlDataReader) As OrderedDictionary
            Dim row As New OrderedDictionary()
            If dr Is Nothing OrElse Not dr.HasRows Then Return row
            For i As Integer = 0 To dr.FieldCount - 1
                Dim name As String = dr.GetName(i)
                If row.Contains(name) Then name &= "_" & i
                row.Add(name, dr.GetValue(i))
            Next
            Return row
        End Function

        ' All rows of a query, each an OrderedDictionary that can also be read by position
        Public Function GetRows(ByVal Sql As String) As ArrayList
            Dim rows As New ArrayList()
            Using dr As SqlDataReader = GetDataReader(Sql)
                Do While dr.Read()
                    rows.Add(GetRow(dr))
                Loop
            End Using
            Return rows
        End Function

        ' Identity of the last row inserted on the main connection
        Public Function GetLastInsertId() As Object
            Return ExecuteScalar("SELECT @@IDENTITY")
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            CloseTempDataReader()
            If TempConn IsNot Nothing Then TempConn.Dispose()
            TempConn = Nothing
            If Conn IsNot Nothing Then Conn.Dispose()
            Conn = Nothing
        End Sub
    End Class
End Class
