'**********************************************************************************
'* STAND-IN for Microsoft Access's database engine (Jet) behind System.Data.OleDb.
'* Neither Jet nor a working OleDb provider can be had on this machine, so these
'* classes, compiled into the program, take the place of System.Data's OleDb types
'* and hand the work on to SQLite (Mono.Data.Sqlite) on the file that the
'* connection string's Data Source names. They turn the parts of Jet's SQL that the
'* program uses and SQLite lacks into SQLite's: #yyyy/MM/dd# date literals,
'* TRANSFORM ... PIVOT crosstabs, and dates (Date parameters, date literals and
'* 'yyyy/MM/dd HH:mm:ss' text, which Jet stores as a date) stored and compared as
'* 'yyyy-MM-dd HH:mm:ss' and read back as Date.
'**********************************************************************************
Namespace Global.System.Data.OleDb
    Public Enum OleDbType
        [Date] = 7
    End Enum

    Public Class OleDbException
        Inherits Exception
        Public Sub New(ByVal strMessage As String, ByVal objInner As Exception)
            MyBase.New(strMessage, objInner)
        End Sub
    End Class

    Public Class OleDbConnection
        Implements IDisposable
        Friend Db As Global.Mono.Data.Sqlite.SqliteConnection
        Public Property ConnectionString As String

        Public Sub New(ByVal strConnectionString As String)
            ConnectionString = strConnectionString
        End Sub
        Public Sub Open()
            Dim objBuilder As New Global.System.Data.Common.DbConnectionStringBuilder With {.ConnectionString = ConnectionString}
            ' Only Data Source is read from the connection string; Provider and every other key
            ' are ignored in this stub, whereas the OleDb provider uses them.
            Db = New Global.Mono.Data.Sqlite.SqliteConnection("Data Source=" & objBuilder("Data Source").ToString & ";FailIfMissing=True")
            Db.Open()
        End Sub
        Public Sub Close()
            If Db IsNot Nothing Then Db.Close()
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

    Public Class OleDbParameter
        Public Property ParameterName As String
        Public Property OleDbType As OleDbType
        Public Property Value As Object
    End Class

    Public Class OleDbParameterCollection
        Inherits List(Of OleDbParameter)
        Public Function AddWithValue(ByVal strName As String, ByVal objValue As Object) As OleDbParameter
            Dim objParam As New OleDbParameter With {.ParameterName = strName, .Value = objValue}
            Add(objParam)
            Return objParam
        End Function
        Public Overloads Function Add(ByVal strName As String, ByVal intType As OleDbType) As OleDbParameter
            Dim objParam As New OleDbParameter With {.ParameterName = strName, .OleDbType = intType}
            Add(objParam)
            Return objParam
        End Function
    End Class

    Public Class OleDbCommand
        Implements IDisposable
        Public Property Connection As OleDbConnection
        Public Property CommandText As String
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        Public Function ExecuteNonQuery() As Integer
            Using objCmd = JetSql.Prepare(Connection, CommandText, Parameters)
                Try
                    Return objCmd.ExecuteNonQuery()
                Catch ex As Global.Mono.Data.Sqlite.SqliteException
                    Throw New OleDbException(ex.Message, ex)
                End Try
            End Using
        End Function
        Public Function ExecuteReader() As OleDbDataReader
            ' All rows are read into memory before this returns, while an OleDb reader streams
            ' them from the open connection.
            Return New OleDbDataReader(JetSql.Query(Connection, CommandText, Parameters))
        End Function
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class OleDbDataReader
        Private ReadOnly mTable As DataTable
        Private mRow As Integer = -1
        Friend Sub New(ByVal objTable As DataTable)
            mTable = objTable
        End Sub
        Public ReadOnly Property HasRows As Boolean
            Get
                Return mTable.Rows.Count > 0
            End Get
        End Property
        Public Function Read() As Boolean
            mRow += 1
            Return mRow < mTable.Rows.Count
        End Function
        ''' <summary>
        ''' Only column names are accepted in this stub; OleDbDataReader also takes a column
        ''' ordinal.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal strName As String) As Object
            Get
                Return mTable.Rows(mRow)(strName)
            End Get
        End Property
        ''' <summary>
        ''' Empty in this stub because the rows are already in memory; OleDb's Close releases the
        ''' reader's hold on the connection.
        ''' </summary>
        Public Sub Close()
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Private ReadOnly mSql As String
        Private ReadOnly mConn As OleDbConnection
        Public Sub New(ByVal strSql As String, ByVal objConn As OleDbConnection)
            mSql = strSql
            mConn = objConn
        End Sub
        Public Function Fill(ByVal objTable As DataTable) As Integer
            objTable.Merge(JetSql.Query(mConn, mSql, New OleDbParameterCollection))
            ' Returns every row now in the table, including rows that were there before the call,
            ' where OleDb's Fill returns the number of rows added or refreshed.
            Return objTable.Rows.Count
        End Function
    End Class

    ''' <summary>Jet's SQL in SQLite's terms.</summary>
    Friend Module JetSql
        Private Const DB_DATE As String = "yyyy-MM-dd HH:mm:ss"
        Private ReadOnly DateLiteral As New Text.RegularExpressions.Regex("#(\d{4}/\d{1,2}/\d{1,2}(?: \d{1,2}:\d{2}:\d{2})?)#|'(\d{4}/\d{2}/\d{2}(?: \d{2}:\d{2}:\d{2})?)'")
        Private ReadOnly DbDate As New Text.RegularExpressions.Regex("^\d{4}-\d{2}-\d{2} \d{2}:\d{2}:\d{2}$")
        Private ReadOnly Crosstab As New Text.RegularExpressions.Regex(
            "^\s*TRANSFORM\s+(?<agg>.+?)(?:\s+AS\s+\S+)?\s+SELECT\s+(?<sel>.+?)\s+FROM\s+(?<from>.+?)\s+GROUP\s+BY\s+(?<grp>.+?)\s+PIVOT\s+(?<piv>.+?)\s*$",
            Text.RegularExpressions.RegexOptions.IgnoreCase Or Text.RegularExpressions.RegexOptions.Singleline)

        Private Function ToDb(ByVal dtValue As Date) As String
            Return dtValue.ToString(DB_DATE, Globalization.CultureInfo.InvariantCulture)
        End Function

        ''' <summary>The command with Jet's date literals in the stored form and each ? bound in order.</summary>
        Friend Function Prepare(ByVal objConn As OleDbConnection, ByVal strSql As String, ByVal objParams As OleDbParameterCollection) As Global.Mono.Data.Sqlite.SqliteCommand
            Dim objCmd As New Global.Mono.Data.Sqlite.SqliteCommand(objConn.Db)
            Dim objText As New Text.StringBuilder
            Dim bolQuoted As Boolean = False
            strSql = DateLiteral.Replace(strSql, Function(m) "'" & ToDb(Date.Parse(m.Groups(1).Value & m.Groups(2).Value, Globalization.CultureInfo.InvariantCulture)) & "'")
            For Each chr As Char In strSql
                If chr = "'"c Then bolQuoted = Not bolQuoted
                If chr = "?"c AndAlso Not bolQuoted Then
                    ' A parameter's OleDbType is not read in this stub; the value is bound by its
                    ' own type, with Date values turned into text, whereas OleDb converts it to
                    ' the declared type.
                    Dim objValue As Object = objParams(objCmd.Parameters.Count).Value
                    If TypeOf objValue Is Date Then objValue = ToDb(CDate(objValue))
                    objText.Append("@p" & objCmd.Parameters.Count)
                    objCmd.Parameters.AddWithValue("@p" & objCmd.Parameters.Count, objValue)
                Else
                    objText.Append(chr)
                End If
            Next
            objCmd.CommandText = objText.ToString
            Return objCmd
        End Function

        ''' <summary>The rows of a SELECT or a TRANSFORM, with stored dates as Date.</summary>
        Friend Function Query(ByVal objConn As OleDbConnection, ByVal strSql As String, ByVal objParams As OleDbParameterCollection) As DataTable
            Dim m = Crosstab.Match(strSql)
            Try
                If m.Success Then Return Transform(objConn, m)
                Return Load(Prepare(objConn, strSql, objParams))
            Catch ex As Global.Mono.Data.Sqlite.SqliteException
                Throw New OleDbException(ex.Message, ex)
            End Try
        End Function

        Private Function Load(ByVal objCmd As Global.Mono.Data.Sqlite.SqliteCommand) As DataTable
            Dim objTable As New DataTable
            Dim objRows As New List(Of Object())
            Using objCmd
                Using objRd = objCmd.ExecuteReader()
                    For i As Integer = 0 To objRd.FieldCount - 1
                        objTable.Columns.Add(objRd.GetName(i), objRd.GetFieldType(i))
                    Next
                    While objRd.Read()
                        Dim objValues(objRd.FieldCount - 1) As Object
                        objRd.GetValues(objValues)
                        For i As Integer = 0 To objValues.Length - 1
                            If TypeOf objValues(i) Is String AndAlso DbDate.IsMatch(CStr(objValues(i))) Then
                                objValues(i) = Date.ParseExact(CStr(objValues(i)), DB_DATE, Globalization.CultureInfo.InvariantCulture)
                            End If
                        Next
                        objRows.Add(objValues)
                    End While
                End Using
            End Using
            'a column takes the type of its first value (Max(日付) and other columns with no declared type)
            For i As Integer = 0 To objTable.Columns.Count - 1
                Dim intCol As Integer = i
                Dim objFirst = objRows.Select(Function(r) r(intCol)).FirstOrDefault(Function(v) v IsNot Nothing AndAlso Not IsDBNull(v))
                If objFirst IsNot Nothing Then objTable.Columns(i).DataType = objFirst.GetType
            Next
            For Each objValues In objRows
                objTable.Rows.Add(objValues)
            Next
            Return objTable
        End Function

        ''' <summary>
        ''' TRANSFORM agg SELECT heads FROM src GROUP BY keys PIVOT col: a row per key with the heads,
        ''' then a column per distinct col value in ascending order holding agg, empty where there is none.
        ''' </summary>
        Private Function Transform(ByVal objConn As OleDbConnection, ByVal m As Text.RegularExpressions.Match) As DataTable
            Dim strFrom As String = m.Groups("from").Value
            Dim strKeyList() As String = m.Groups("grp").Value.Split(","c)
            Dim intKeys As Integer = strKeyList.Length
            Dim strKeys As String = String.Join(", ", strKeyList.Select(Function(k, i) k & " AS [key" & i & "]"))
            Dim strGroup As String = m.Groups("grp").Value
            Dim objNone As New OleDbParameterCollection
            Dim objHeads = Load(Prepare(objConn, "SELECT " & m.Groups("sel").Value & ", " & strKeys & " FROM " & strFrom & " GROUP BY " & strGroup & " ORDER BY " & strGroup, objNone))
            Dim objCells = Load(Prepare(objConn, "SELECT " & strKeys & ", " & m.Groups("piv").Value & ", " & m.Groups("agg").Value & " FROM " & strFrom & " GROUP BY " & strGroup & ", " & m.Groups("piv").Value, objNone))
            Dim intHeads As Integer = objHeads.Columns.Count - intKeys
            Dim KeyOf = Function(r As DataRow, intFirst As Integer) String.Join(ChrW(0), Enumerable.Range(intFirst, intKeys).Select(Function(k) r(k).ToString))
            Dim objTable As New DataTable
            For i As Integer = 0 To intHeads - 1
                objTable.Columns.Add(objHeads.Columns(i).ColumnName, objHeads.Columns(i).DataType)
            Next
            Dim objPivots = objCells.Rows.Cast(Of DataRow).Select(Function(r) r(intKeys)).Where(Function(v) Not IsDBNull(v)).Distinct.OrderBy(Function(v) v).ToList
            For Each objPivot In objPivots
                objTable.Columns.Add(objPivot.ToString, objCells.Columns(intKeys + 1).DataType)
            Next
            Dim objRowOf As New Dictionary(Of String, DataRow)
            For Each objHead As DataRow In objHeads.Rows
                Dim objRow = objTable.Rows.Add(objHead.ItemArray.Take(intHeads).ToArray)
                objRowOf(KeyOf(objHead, intHeads)) = objRow
            Next
            For Each objCell As DataRow In objCells.Rows
                If Not IsDBNull(objCell(intKeys)) Then objRowOf(KeyOf(objCell, 0))(objCell(intKeys).ToString) = objCell(intKeys + 1)
            Next
            Return objTable
        End Function
    End Module
End Namespace
