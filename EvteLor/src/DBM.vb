' Keeps one open SQLite connection for each data-source name in DSMap, opening it on the first
' GetConnection call and reusing it after that. The name DS_MBP maps to a library database in the
' data folder; any other name is taken as a book id, and that book's text-content database is
' opened. The query helpers lock on the connection and bind either named parameters from a
' dictionary or positional ones from a ParamArray. They return each row as a dictionary keyed by
' upper-cased column name. The update helpers return affected-row counts. CloseContent and Cleanup
' close connections and empty the map, so a later GetConnection opens them again.
Imports System.Data.SQLite

Module DBM
	Public Const DS_MBP As String = "DS_MBP"
    ''' <summary>
    ''' Shared cache of data-source name to connection; GetConnection adds entries, while
    ''' CloseContent and Cleanup remove them.
    ''' </summary>
    Public DSMap As IDictionary(Of String, SQLiteConnection) = New Dictionary(Of String, SQLiteConnection)

	Public Function GetConnection(ByVal dsName As String) As SQLiteConnection
		If dsName = DS_MBP Then
			If Not DSMap.ContainsKey(DS_MBP) Then
				Dim conn As SQLiteConnection
				' The library file lives under GM.dataPath; it is copied from the executable's
				' folder only when missing, so an existing database is never overwritten.
				Dim file As String = IO.Path.Combine(GM.dataPath, "mbp.db3")
                If Not IO.File.Exists(file) Then
                    IO.File.Copy(String.Format("{0}\mbp.db3", IO.Path.GetDirectoryName(Application.ExecutablePath)), file)
                End If
                conn = New SQLiteConnection(String.Format("Data Source={0};Pooling=true;", file))
				conn.Open()
				DSMap(DS_MBP) = conn
			End If
		Else
			If Not DSMap.ContainsKey(dsName) Then
                ' The name is treated as a book id, and the connection targets
                ' META-INF/text-content.db inside that book's directory, with pooling turned off.
                Dim b As Book = Book.GetById(dsName)
                Dim conn As SQLiteConnection = New SQLiteConnection(String.Format("Data Source={0};Pooling=false;", IO.Path.Combine(b.GetBookDirectory(), "META-INF", "text-content.db")))
				conn.Open()
				Dim r As Boolean = conn.State = System.Data.ConnectionState.Open
				DSMap.Add(dsName, conn)
			End If
		End If
		' Both branches leave an open connection under dsName, so this lookup returns the cached
		' one on every later call.
		Return DSMap(dsName)
	End Function

    Public Sub CloseContent(dsName As String)
        If Not DSMap.ContainsKey(dsName) Then
            Exit Sub
        End If
        Using sql_conn As SQLiteConnection = DSMap(dsName)
            If sql_conn IsNot Nothing Then
                ' The pool is cleared, the connection closed, and the map entry removed, so the
                ' next GetConnection for this name opens a fresh connection.
                SQLiteConnection.ClearPool(sql_conn)
                sql_conn.Close()
                sql_conn.Dispose()
                GC.Collect()
                DSMap.Remove(dsName)
                Threading.Thread.Sleep(100)
            End If
        End Using
    End Sub

	Public Function DBQuery(ByRef conn As SQLiteConnection, ByVal sql As String, Optional ByRef params As IDictionary(Of String, Object) = Nothing) As IList(Of IDictionary(Of String, Object))
		Dim result As IList(Of IDictionary(Of String, Object)) = New List(Of IDictionary(Of String, Object))
		' Locking on the shared connection keeps commands from different threads from running on
		' it at the same time.
		SyncLock conn
			Dim cmd As SQLiteCommand = conn.CreateCommand()
			cmd.CommandType = System.Data.CommandType.Text
			cmd.CommandText = sql
			' add query parameter
			If params IsNot Nothing Then
				For Each key As String In params.Keys
					cmd.Parameters.Add(New SQLiteParameter(key, params(key)))
				Next
			End If

			Dim dr As SQLiteDataReader = cmd.ExecuteReader()
			' With no rows the result is an empty list, not Nothing.
			If dr.HasRows Then
				While dr.Read()
					Dim row As IDictionary(Of String, Object) = New Dictionary(Of String, Object)
					For i As Integer = 0 To dr.FieldCount - 1
						If Not dr.IsDBNull(i) Then

							Dim type As Type = dr.GetFieldType(i)
							If "System.String".Equals(type.FullName) Then
								row(dr.GetName(i).ToUpper) = dr.GetString(i)
							ElseIf "System.Int16".Equals(type.FullName) Then
								row(dr.GetName(i).ToUpper) = dr.GetInt16(i)
							ElseIf "System.Int32".Equals(type.FullName) Then
								row(dr.GetName(i).ToUpper) = dr.GetInt32(i)
							ElseIf "System.Int64".Equals(type.FullName) Then
								row(dr.GetName(i).ToUpper) = dr.GetInt64(i)
							End If
						End If

					Next
					result.Add(row)
				End While
            End If
			dr.Close()
			cmd.Dispose()

		End SyncLock
		Return result
	End Function

	''' <summary>
	''' A row is returned only when the query yields exactly one; zero rows or two or more rows give
	''' Nothing.
	''' </summary>
	Public Function DBQueryForOneRow(ByRef conn As SQLiteConnection, ByVal sql As String, Optional ByRef params As IDictionary(Of String, Object) = Nothing) As IDictionary(Of String, Object)
		Dim result As IList(Of IDictionary(Of String, Object)) = New List(Of IDictionary(Of String, Object))
		result = DBQuery(conn, sql, params)
		If result IsNot Nothing AndAlso result.Count() = 1 Then
			Return result(0)
		End If
		Return Nothing
	End Function

	''' <summary>
	''' Unnamed parameters bind by position to "?" placeholders. For example, (conn, "SELECT * FROM
	''' t WHERE a=? AND b=?", 1, "x") binds 1 then "x". The copied column types here are String,
	''' Int32, Decimal and Int64.
	''' </summary>
	Public Function DBQueryV(ByRef conn As SQLiteConnection, ByVal sql As String, ByVal ParamArray params As Object()) As IList(Of IDictionary(Of String, Object))
		Dim result As IList(Of IDictionary(Of String, Object)) = New List(Of IDictionary(Of String, Object))
		SyncLock conn
			Dim cmd As SQLiteCommand = conn.CreateCommand()
			cmd.CommandType = System.Data.CommandType.Text
            cmd.CommandText = sql

			If params IsNot Nothing AndAlso params.Length > 0 Then
				For i As Integer = 0 To params.Length - 1
					Dim param As SQLiteParameter = New SQLiteParameter()
					param.Value = params(i)
					cmd.Parameters.Add(param)
				Next
			End If
			Dim dr As SQLiteDataReader = cmd.ExecuteReader()
            If dr.HasRows Then
                While dr.Read()
                    Dim row As IDictionary(Of String, Object) = New Dictionary(Of String, Object)
                    For i As Integer = 0 To dr.FieldCount - 1
                        If Not dr.IsDBNull(i) Then
                            Dim type As Type = dr.GetFieldType(i)
                            If "System.String".Equals(type.FullName) Then
                                row(dr.GetName(i).ToUpper) = dr.GetString(i)
                            ElseIf "System.Int32".Equals(type.FullName) Then
                                row(dr.GetName(i).ToUpper) = dr.GetInt32(i)
                            ElseIf "System.Decimal".Equals(type.FullName) Then
                                row(dr.GetName(i).ToUpper) = dr.GetDecimal(i)
                            ElseIf "System.Int64".Equals(type.FullName) Then
                                row(dr.GetName(i).ToUpper) = dr.GetInt64(i)
                            End If
                        End If
                    Next
                    result.Add(row)
                End While
            End If
			dr.Close()
			cmd.Dispose()
		End SyncLock
		Return result
	End Function

	Public Function DBQueryVForOneRow(ByRef conn As SQLiteConnection, ByVal sql As String, ByVal ParamArray params As Object()) As IDictionary(Of String, Object)
		Dim result As IList(Of IDictionary(Of String, Object)) = New List(Of IDictionary(Of String, Object))
		result = DBQueryV(conn, sql, params)
		If result IsNot Nothing AndAlso result.Count() = 1 Then
			Return result(0)
		End If
		Return Nothing
	End Function

	''' <summary>
	''' Returns the count reported by ExecuteNonQuery; named parameters bind as in DBQuery.
	''' </summary>
	Public Function DBUpdate(ByRef conn As SQLiteConnection, ByVal sql As String, Optional ByRef params As IDictionary(Of String, Object) = Nothing) As Integer
		Dim result As Integer = -1
		SyncLock conn
			Dim cmd As SQLiteCommand = conn.CreateCommand()
			cmd.CommandType = System.Data.CommandType.Text
			cmd.CommandText = sql
			' add query parameters
			If params IsNot Nothing Then
				For Each de As KeyValuePair(Of String, Object) In params
					cmd.Parameters.Add(New SQLiteParameter(de.Key, de.Value))
				Next
			End If
            result = cmd.ExecuteNonQuery()
			cmd.Dispose()
		End SyncLock
		Return result
	End Function

	''' <summary>
	''' Positional counterpart of DBUpdate, binding values in order to "?" placeholders.
	''' </summary>
	Public Function DBUpdateV(ByRef conn As SQLiteConnection, ByVal sql As String, ByVal ParamArray params As Object()) As Integer
		Dim result As Integer = -1
		SyncLock conn
			Dim cmd As SQLiteCommand = conn.CreateCommand()
			cmd.CommandType = System.Data.CommandType.Text
			cmd.CommandText = sql
			If params IsNot Nothing AndAlso params.Length > 0 Then
				For i As Integer = 0 To params.Length - 1
					Dim param As SQLiteParameter = New SQLiteParameter
					param.Value = params(i)
					cmd.Parameters.Add(param)
				Next
			End If
            result = cmd.ExecuteNonQuery()
			cmd.Dispose()
		End SyncLock
		Return result
	End Function

    ''' <summary>
    ''' Every cached connection is closed first, then the whole map is emptied in one step.
    ''' </summary>
    Public Sub Cleanup()

        For Each de As KeyValuePair(Of String, SQLiteConnection) In DSMap
            de.Value.Close()
        Next
        DSMap.Clear()
    End Sub

    ''' <summary>
    ''' True begins a transaction on the library connection and stores it in GM.transaction. False
    ''' commits that stored transaction. An exception from either step reaches the caller.
    ''' </summary>
    Public Sub OpenOneTransaction(BeginOrEnd As Boolean)
        Try
            If BeginOrEnd Then
                GM.transaction = GetConnection(DS_MBP).BeginTransaction
            Else
                ' This commits the transaction stored by an earlier call with True, so a True call
                ' must come before a False one.
                GM.transaction.Commit()
            End If
        Catch ex As Exception
            ' The bare Throw rethrows the exception with its original stack trace.
            Throw
        End Try
    End Sub

End Module
