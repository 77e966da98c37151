' Stand-in for the ADO.NET provider of the xBase database library behind the namespace Apollo,
' which cannot be had: the members that Form1 calls, running the three statement forms it sends
' on ApolloTable.

''' <summary>
''' The folder of the tables; a command runs only while its connection is open.
''' </summary>
Public Class ApolloConnection
	Public Property Database As String
	Public Property State As ConnectionState = ConnectionState.Closed

	Public Sub New()
	End Sub

	Public Sub New(database As String)
		Me.Database = database
	End Sub

	Public Sub Open()
		State = ConnectionState.Open
	End Sub

	Public Sub Close()
		State = ConnectionState.Closed
	End Sub
End Class

''' <summary>
''' A named value; it is written as the type of the field it goes to, so dbType is not kept.
''' </summary>
Public Class ApolloParameter
	Public Property ParameterName As String
	Public Property Value As Object

	Public Sub New(parameterName As String, dbType As ApolloDBType)
		Me.ParameterName = parameterName
	End Sub
End Class

''' <summary>
''' A command's parameters, found by their names.
''' </summary>
Public Class ApolloParameterCollection
	Inherits KeyedCollection(Of String, ApolloParameter)

	Protected Overrides Function GetKeyForItem(item As ApolloParameter) As String
		Return item.ParameterName
	End Function
End Class

''' <summary>
''' Runs "insert into T(col, ...) values (@p, ...)", "delete from T [where Field op value]" and
''' "select * from T [where ...]", the table T being the file Database & T & ".dbf".
''' </summary>
Public Class ApolloCommand
	Public Property CommandText As String
	Public Property Connection As ApolloConnection
	Public ReadOnly Property Parameters As New ApolloParameterCollection()

	Public Sub New(commandText As String, connection As ApolloConnection)
		Me.CommandText = commandText
		Me.Connection = connection
	End Sub

	''' <summary>
	''' Matches the statement against pattern and opens the table it names, filtered by its WHERE.
	''' </summary>
	Friend Function OpenTable(pattern As String, ByRef parts As Match) As ApolloTable
		parts = Regex.Match(CommandText.Trim(), "^" & pattern & "(\s+where\s+(?<where>.+))?$", RegexOptions.IgnoreCase)
		If Not parts.Success Then Throw New NotSupportedException("Statement not supported: " & CommandText)
		If Connection.State <> ConnectionState.Open Then Throw New InvalidOperationException("The connection is not open.")
		Dim table As New ApolloTable()
		table.TableName = Connection.Database & parts.Groups("table").Value & ".dbf"
		table.Open()
		table.SetFilter(parts.Groups("where").Value)
		table.GoTop()
		Return table
	End Function

	''' <summary>
	''' Inserts a record or deletes the matching ones, and returns how many.
	''' </summary>
	Public Function ExecuteNonQuery() As Integer
		Dim parts As Match = Nothing
		Dim table As ApolloTable = OpenTable("(insert\s+into\s+(?<table>\w+)\s*\((?<columns>[^)]*)\)\s*values\s*\((?<values>[^)]*)\)|delete\s+from\s+(?<table>\w+))", parts)
		Dim count As Integer = 0
		If parts.Groups("columns").Success Then
			Dim columns As String() = parts.Groups("columns").Value.Split(","c)
			Dim values As String() = parts.Groups("values").Value.Split(","c)
			table.AppendBlank()
			For i As Integer = 0 To columns.Length - 1
				table.PutValue(columns(i).Trim(" "c, "["c, "]"c), Parameters(values(i).Trim()).Value)
			Next
			table.Commit()
			count = 1
		Else
			While Not table.EOF()
				table.Delete()
				count += 1
				table.Skip(1)
			End While
		End If
		table.Close()
		Return count
	End Function
End Class

Public Class ApolloDataAdapter
	Public Property SelectCommand As ApolloCommand
	' The column type of each field type; Char and Memo are String.
	Private Shared ReadOnly ColumnTypes As New Dictionary(Of Char, Type) From {{"N"c, GetType(Decimal)}, {"F"c, GetType(Double)}, {"D"c, GetType(DateTime)}, {"L"c, GetType(Boolean)}}

	''' <summary>
	''' Adds the selected records as rows to the set's table of that name, and a column for each
	''' field that it lacks; returns the number of rows.
	''' </summary>
	Public Function Fill(dataSet As DataSet, srcTable As String) As Integer
		Dim parts As Match = Nothing
		Dim table As ApolloTable = SelectCommand.OpenTable("select\s+\*\s+from\s+(?<table>\w+)", parts)
		Dim target As DataTable = If(dataSet.Tables.Contains(srcTable), dataSet.Tables(srcTable), dataSet.Tables.Add(srcTable))
		For Each field As ApolloField In table.Fields
			If Not target.Columns.Contains(field.Name) Then
				target.Columns.Add(field.Name, If(ColumnTypes.ContainsKey(field.Type), ColumnTypes(field.Type), GetType(String)))
			End If
		Next
		Dim count As Integer = 0
		While Not table.EOF()
			Dim row As DataRow = target.NewRow()
			For Each field As ApolloField In table.Fields
				row(field.Name) = table.GetValue(field)
			Next
			target.Rows.Add(row)
			count += 1
			table.Skip(1)
		End While
		table.Close()
		Return count
	End Function
End Class
