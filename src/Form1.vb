' Creates three DBF tables (customers, orders, computers) in the working directory when the form
' loads, then runs timed operations on them along two paths: record-level ApolloTable calls, and
' SQL through the ApolloConnection, ApolloCommand and ApolloDataAdapter provider. btnExecute_Click
' picks the path from the actions list and the operation from the matching sub-list by index, so
' item order in those lists must match the Select Case branches. Every operation is wrapped in
' StartTimerSub and EndTimerSub. LastCompID and NextCustID carry ID counters between runs so
' primary keys stay unique, and CreateNewDatabaseDDA resets both when it rebuilds the tables.
Imports Apollo
Imports System.IO

''' <summary>
''' Summary description for Form1.
''' </summary>
Public Class Form1
	''' <summary>
	''' Aliases under which the tables are opened; each ApolloTable sets one before Open or
	''' CreateNew.
	''' </summary>
	Const CUSTOMER_ALIAS As String = "CUSTOMER"
	Const ORDERS_ALIAS As String = "ORDERS"
	Const COMPUTER_ALIAS As String = "COMPUTER"
	' app specific vars
	Private DatabaseName As String
	''' <summary>
	''' Full paths built in Form1_Load; the record-level methods open tables only through these, so
	''' they must be set before any action runs.
	''' </summary>
	Private TableCustName As String
	Private TableOrdName As String
	Private TableCompName As String
	' The last ID_Comp that AddRows gave out since the Computer table was created.
	Private LastCompID As Integer = 0
	' The ID_Cust that the next AddRecordsDDA starts from.
	Private NextCustID As Integer = 0
	''' <summary>
	''' Shared by StartTimerSub and EndTimerSub; only one timing can run at once, since starting
	''' another resets StartTimer.
	''' </summary>
	Private ElapsedTime As Double = 0
	Private StartTimer As DateTime = DateTime.Now
	Private EndTimer As DateTime = DateTime.Now

	Public Sub New()
		'
		' Required for Windows Form Designer support
		'
		InitializeComponent()
	End Sub

	''' <summary>
	''' Selects the first item of each list so Execute always has a valid choice, then rebuilds the
	''' tables, so each launch starts with empty tables and both ID counters at zero.
	''' </summary>
	Private Sub Form1_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
		actions.SelectedIndex = 0
		actionsProvider.SelectedIndex = 0
		actionsDDA.SelectedIndex = 0
		' app specific init code
		DatabaseName = Directory.GetCurrentDirectory() & "\\"
		' These paths are fixed at load, while PackTable and DisplayProvider's connection read the
		' current directory again each time they run.
		TableCustName = DatabaseName & "Customer.dbf"
		TableOrdName = DatabaseName & "Orders.dbf"
		TableCompName = DatabaseName & "Computer.dbf"
		' Create database and tables
		CreateNewDatabaseDDA()
	End Sub

	''' <summary>
	''' Replaces the status text, so EndTimerSub's append yields e.g. "Adding 1000 rows... completed
	''' in 1.234 seconds".
	''' </summary>
	Private Sub StartTimerSub(status As String)
		' app specific start timer code
		ElapsedTime = 0
		EndTimer = System.DateTime.Now
		StartTimer = System.DateTime.Now
		' app specific code
		statusBar.Text = status
	End Sub

	' Ends timer and prints elapsed time to the statusBar.text
	Private Sub EndTimerSub()
		' app specific end timer code
		ElapsedTime = TimeSpan.FromTicks(DateTime.Now.Ticks - StartTimer.Ticks).TotalSeconds
		' app specific code
		statusBar.Text += String.Format(" completed in {0:0.000} seconds", ElapsedTime)
	End Sub

	' Pack table
	Private Sub PackTable()
		' Opened exclusively because Pack rewrites the file; DeleteRows and DeleteAllRows close
		' their provider connection before calling this.
		Dim pack As New ApolloTable()
		pack.DatabaseName = Directory.GetCurrentDirectory() & "\\"
		pack.TableName = "Computer.dbf"
		pack.TableAlias = COMPUTER_ALIAS
		pack.OpenMode = ApolloOpenMode.Exclusive
		pack.Open()
		' Pack table
		pack.Pack()
		pack.Close()
	End Sub

	' Execute selected action
	Private Sub btnExecute_Click(sender As System.Object, e As System.EventArgs) Handles btnExecute.Click
		' Index 0 is the provider path, 1 the record-level path; any other index does nothing.
		If actions.SelectedIndex = 0 Then
			ExecuteActionsProvider()
		ElseIf actions.SelectedIndex = 1 Then
			ExecuteActionsDDA()
		End If
	End Sub

	''' <summary>
	''' Keeps the visible output tab and its label in step with the chosen path.
	''' </summary>
	Private Sub actions_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles actions.SelectedIndexChanged
		Select Case actions.SelectedIndex
			Case 0
				' Note lbOutput corresponds to active output tab
				lbOutput.Text = "ADO.NET Provider Output"
				output.SelectedIndex = 0
			Case 1
				lbOutput.Text = "DDA Objects Output"
				output.SelectedIndex = 1
		End Select
	End Sub

	Private Sub ExecuteActionsProvider()
		Select Case actionsProvider.SelectedIndex
			Case 0
				AddRows()
			Case 1
				SelectRows()
			Case 2
				DeleteRows()
			Case 3
				DeleteAllRows()
		End Select
	End Sub

	Private Sub ExecuteActionsDDA()
		' DisplayDataDDA takes 1 to show orders through a scope and 2 through a filter.
		Select Case actionsDDA.SelectedIndex
			Case 0
				CreateNewDatabaseDDA()
			Case 1
				AddRecordsDDA()
			Case 2
				DisplayDataDDA(1)
			Case 3
				DisplayDataDDA(2)
			Case 4
				UpdateRecordsDDA()
			Case 5
				FindRow()
			Case 6
				DeleteRecordsDDA()
			Case 7
				AddBLOBData()
			Case 8
				UpdateBLOBData()
			Case 9
				EncryptDatabase()
		End Select
	End Sub

	Private Sub CreateNewDatabaseDDA()
		StartTimerSub("Creating database and tables...")

		Dim tblCust As New ApolloTable()
		Dim tblOrders As New ApolloTable()
		Dim tblComputer As New ApolloTable()

		' Old tables are removed first so every call starts from empty tables, matching the
		' counter resets below.
		If File.Exists(TableCustName) Then
			File.Delete(TableCustName)
		End If
		If File.Exists(TableOrdName) Then
			File.Delete(TableOrdName)
		End If
		If File.Exists(TableCompName) Then
			File.Delete(TableCompName)
		End If

		' Create Customer table
		tblCust.CreateNew(TableCustName, CUSTOMER_ALIAS, ApolloTableType.Dbfvfp, 10)
		tblCust.CreateField("ID_Cust", ApolloDBType.Numeric, 10, 0)
		tblCust.CreateField("FName", ApolloDBType.Char, 20, 0)
		tblCust.CreateField("LName", ApolloDBType.Char, 20, 0)
		tblCust.CreateField("Age", ApolloDBType.Numeric, 10, 0)
		tblCust.CreateField("State", ApolloDBType.Char, 2, 0)
		tblCust.CreateField("Zip", ApolloDBType.Char, 10, 0)
		tblCust.CreateField("Descr", ApolloDBType.Memo, 10, 0)
		tblCust.CreateField("IDate", ApolloDBType.Date, 8, 0)
		' Blb is the memo field that AddBLOBData and UpdateBLOBData fill through PutBlob.
		tblCust.CreateField("Blb", ApolloDBType.Memo, 10, 0)
		tblCust.CreateField("Data", ApolloDBType.Memo, 10, 0)
		tblCust.CreateExec()
		' The new table is empty, so customer IDs restart at 0.
		NextCustID = 0

		' Create index tags
		tblCust.IndexTag("", "PKey", "ID_Cust", ApolloIndexOptions.Primary, False, "")
		' PKey is why AddRecordsDDA must never reuse an ID_Cust; the State tag is what FindRow
		' seeks on.
		tblCust.IndexTag("", "State", "State", ApolloIndexOptions.Default, False, "")
		' Close table
		tblCust.Close()

		' Create Orders table
		tblOrders.CreateNew(TableOrdName, ORDERS_ALIAS, ApolloTableType.Dbfvfp, 4)
		' ID_Cust links each order to its customer, and its tag lets DisplayDataDDA scope or
		' filter orders per customer.
		tblOrders.CreateField("ID_Ord", ApolloDBType.Numeric, 10, 0)
		tblOrders.CreateField("ID_Cust", ApolloDBType.Numeric, 10, 0)
		tblOrders.CreateField("Name", ApolloDBType.Char, 20, 0)
		tblOrders.CreateField("Quant", ApolloDBType.Numeric, 10, 0)
		tblOrders.CreateExec()
		' Create index tags
		tblOrders.IndexTag("", "ID_Cust", "ID_Cust", ApolloIndexOptions.Default, False, "")
		' Close table
		tblOrders.Close()

		' Create Computer table
		tblComputer.CreateNew(TableCompName, COMPUTER_ALIAS, ApolloTableType.Dbfvfp, 10)
		tblComputer.CreateField("ID_Comp", ApolloDBType.Numeric, 12, 0)
		tblComputer.CreateField("Name", ApolloDBType.Char, 30, 0)
		tblComputer.CreateField("Manufact", ApolloDBType.Date, 8, 0)
		' Two decimals in a width of nine; SelectRows and DeleteRows compare this field against
		' 200.
		tblComputer.CreateField("Price", ApolloDBType.Float, 9, 2)
		tblComputer.CreateField("Count", ApolloDBType.Numeric, 12, 0)
		tblComputer.CreateField("Present", ApolloDBType.Logical, 1, 0)

		tblComputer.CreateExec()
		' The table is empty, so AddRows starts again from ID 1.
		LastCompID = 0

		' Create index tags
		tblComputer.IndexTag("", "PKey", "ID_Comp", ApolloIndexOptions.Primary, False, "")
		tblComputer.IndexTag("", "Name", "Name", ApolloIndexOptions.Default, False, "")

		' Close table
		tblComputer.Close()

		EndTimerSub()
	End Sub

	Private Sub AddRecordsDDA()
		Dim tblCust As New ApolloTable()
		Dim tblOrders As New ApolloTable()

		tblCust.TableName = TableCustName
		tblCust.TableAlias = CUSTOMER_ALIAS
		tblCust.Open()

		tblOrders.TableName = TableOrdName
		tblOrders.TableAlias = ORDERS_ALIAS
		tblOrders.Open()

		' The timer starts after both tables are open, so open time is not counted.
		StartTimerSub("Adding 5,000 records to tables...")

		' IDs go on from the last run's, so each stays unique in the PKey tag.
		For i As Integer = NextCustID To NextCustID + 999
			' Each run appends 1,000 customers and five orders for each, 5,000 orders in all.
			Dim idx As String = i.ToString()
			tblCust.AppendBlank()
			tblCust.PutInteger("ID_Cust", i)
			tblCust.PutString("FName", idx & " as string")
			tblCust.PutString("LName", idx & " as char")
			tblCust.PutInteger("Age", i)
			tblCust.PutString("State", "CA")
			tblCust.PutString("Zip", "zip" & idx)
			tblCust.PutMemo("Descr", idx & " This is big memo")
			tblCust.PutDate("IDate", System.DateTime.Today)
			' Commit writes the record before the next AppendBlank starts another.
			tblCust.Commit()
			For j As Integer = 0 To 4
				tblOrders.AppendBlank()
				' Order IDs are i*5+j, e.g. customer 1002 gets orders 5010 to 5014; since customer
				' IDs advance by 1000 per run, order IDs never overlap either.
				tblOrders.PutInteger("ID_Ord", i * 5 + j)
				tblOrders.PutInteger("ID_Cust", i)
				tblOrders.PutString("Name", idx)
				tblOrders.PutInteger("Quant", i)
				tblOrders.Commit()
			Next
		Next
		NextCustID += 1000

		tblCust.Close()
		tblOrders.Close()

		EndTimerSub()
	End Sub

	''' <summary>
	''' Walks both tables in physical order, as no index order is set: every fourth customer and
	''' every third order is rewritten.
	''' </summary>
	Private Sub UpdateRecordsDDA()
		Dim tblCust As New ApolloTable()
		Dim tblOrders As New ApolloTable()

		tblCust.TableName = TableCustName
		tblCust.TableAlias = CUSTOMER_ALIAS
		tblCust.Open()

		tblOrders.TableName = TableOrdName
		tblOrders.TableAlias = ORDERS_ALIAS
		tblOrders.Open()

		tblCust.GoTop()
		Dim idx As String = "Updated"
		Dim i As Integer = 0

		' The count shown is every record in both tables, not the number rewritten.
		StartTimerSub("Updating " & String.Format("{0:0,0}", tblCust.RecCount() + tblOrders.RecCount()) & " records...")
		While Not tblCust.EOF()
			i += 1
			If i Mod 4 = 0 Then
				tblCust.PutString("FName", idx & " as string")
				tblCust.PutString("LName", idx & " as char")
				' Age gets the running position, e.g. 4, 8, 12, not the old value.
				tblCust.PutInteger("Age", i)
				' Rewritten customers leave "CA", which FindRow seeks.
				tblCust.PutString("State", "S")
				tblCust.PutString("Zip", "zip" & idx)
				tblCust.PutMemo("Descr", idx & " This is big memo")
				tblCust.PutDate("IDate", System.DateTime.Today)
				tblCust.Commit()
			End If
			tblCust.Skip(1)
		End While
		idx = "Updated "
		i = 0
		While Not tblOrders.EOF()
			i += 1
			If i Mod 3 = 0 Then
				' Names become "Updated 3", "Updated 6" and so on.
				tblOrders.PutString("Name", idx & i.ToString())
				tblOrders.PutInteger("Quant", i)
				tblOrders.Commit()
			End If
			tblOrders.Skip(1)
		End While
		' Timing stops before the tables close, so close time is not counted.
		EndTimerSub()
		tblCust.Close()
		tblOrders.Close()
	End Sub

	Private Sub DeleteRecordsDDA()
		Dim tblCust As New ApolloTable()
		Dim tblOrders As New ApolloTable()

		tblCust.TableName = TableCustName
		tblCust.TableAlias = CUSTOMER_ALIAS
		tblCust.Open()

		tblOrders.TableName = TableOrdName
		tblOrders.TableAlias = ORDERS_ALIAS
		tblOrders.Open()

		tblCust.GoTop()

		' "/" divides as Double, so 6,000 records show as "600" and 6,005 as "601" after rounding
		' by the format.
		StartTimerSub("Deleting " & String.Format("{0:0,0}", (tblCust.RecCount() + tblOrders.RecCount()) / 10) & " records...")
		Dim counter As Integer = 0
		While Not tblCust.EOF()
			counter += 1
			' Delete does not move on, so the skip follows it too: records 10, 20, 30 and so
			' on are deleted, e.g. 100 of 1,000 customers.
			If counter = 10 Then
				tblCust.Delete()
				counter = 0
			End If
			tblCust.Skip(1)
		End While
		counter = 0
		While Not tblOrders.EOF()
			counter += 1
			' Orders use their own counter, so every tenth order goes too; no pack follows, unlike
			' the provider deletes.
			If counter = 10 Then
				tblOrders.Delete()
				counter = 0
			End If
			tblOrders.Skip(1)
		End While
		EndTimerSub()
		tblCust.Close()
		tblOrders.Close()
	End Sub

	Private Sub DisplayDataDDA(detailMethod As Integer)
		Dim tblCust As New ApolloTable()
		Dim tblOrders As New ApolloTable()
		tblCust.TableName = TableCustName
		tblCust.TableAlias = CUSTOMER_ALIAS
		tblCust.Open()

		tblOrders.TableName = TableOrdName
		tblOrders.TableAlias = ORDERS_ALIAS
		tblOrders.Open()

		' Orders are ordered by the ID_Cust tag, which the scope below works on.
		tblOrders.SetOrder(tblOrders.TagArea("ID_Cust"))

		' The list is disabled while it fills and enabled again once timing ends.
		listDDA.Enabled = False
		listDDA.Items.Clear()
		StartTimerSub("Displaying " & String.Format("{0:0,0}", tblCust.RecCount() + tblOrders.RecCount()) & " records...")
		While Not tblCust.EOF()
			' Each customer line is marked with an arrow prefix and followed by its orders.
			listDDA.Items.Add("------->" & tblCust.GetInteger("ID_Cust").ToString() & " " & tblCust.GetString("FName") & " " & tblCust.GetString("LName"))
			If detailMethod = 1 Then
				' Using Scope to display master/detail
				tblOrders.SetScope(tblCust.GetInteger("ID_Cust").ToString(), tblCust.GetInteger("ID_Cust").ToString())
			Else
				' Using Filter
				tblOrders.SetFilter("ID_Cust = " & tblCust.GetInteger("ID_Cust").ToString())
			End If
			' Neither moves the record pointer, which the last customer's loop left at EOF.
			tblOrders.GoTop()
			While Not tblOrders.EOF()
				listDDA.Items.Add(tblOrders.GetInteger("ID_Ord").ToString() & " " & tblOrders.GetInteger("ID_Cust") & " " & tblOrders.GetString("Name"))
				tblOrders.Skip(1)
			End While
			' The filter is cleared after each customer; in scope mode each pass sets a new scope
			' anyway.
			tblOrders.SetFilter("")
			tblCust.Skip(1)
		End While
		EndTimerSub()
		listDDA.Enabled = True
		tblCust.Close()
		tblOrders.Close()
	End Sub

	Private Sub FindRow()
		Dim tblCust As New ApolloTable()
		listDDA.Items.Clear()
		StartTimerSub("Finding row...")
		tblCust.TableName = TableCustName
		tblCust.TableAlias = CUSTOMER_ALIAS
		tblCust.Open()
		' The seek runs on the State tag; AddRecordsDDA sets "CA" on every customer it adds, so
		' the row is found while any of those keeps it.
		tblCust.SetOrder(tblCust.TagArea("State"))
		If tblCust.Seek("CA") Then
			listDDA.Items.Add("Row found")
		Else
			listDDA.Items.Add("Row not found")
		End If
		tblCust.Close()
		EndTimerSub()
	End Sub

	Private Sub AddBLOBData()
		' A VB array bound of 100 gives 101 bytes; the loop fills 0 to 99 and the last byte stays
		' zero.
		Dim rawData(100) As Byte
		Dim tblCust As New ApolloTable()
		For i As Integer = 0 To 99
			rawData(i) = CByte(i)
		Next

		StartTimerSub("Add row with BLOB data...")
		tblCust.TableName = TableCustName
		tblCust.TableAlias = CUSTOMER_ALIAS

		tblCust.Open()
		' The appended row gets no ID_Cust, State or other fields beyond these three.
		tblCust.AppendBlank()
		tblCust.PutString("FName", "Row with blob data")
		tblCust.PutInteger("Age", 25)
		tblCust.PutBlob("Blb", rawData)
		tblCust.Commit()
		' Close table
		tblCust.Close()

		EndTimerSub()
	End Sub

	Private Sub UpdateBLOBData()
		Dim rawData(100) As Byte
		Dim tblCust As New ApolloTable()
		For i As Integer = 0 To 99
			rawData(i) = CByte(i)
		Next

		StartTimerSub("Update BLOB data...")
		tblCust.TableName = TableCustName
		tblCust.TableAlias = CUSTOMER_ALIAS

		tblCust.Open()
		' With no order set, GoTop lands on the first record in physical order, which is the one
		' overwritten.
		tblCust.GoTop()
		tblCust.PutString("FName", "Row with blob data")
		tblCust.PutBlob("Blb", rawData)
		tblCust.Commit()
		' Close table
		tblCust.Close()

		EndTimerSub()
	End Sub

	Private Sub EncryptDatabase()
		Dim tblCust As New ApolloTable()

		' Only the customer table is encrypted; orders and computers are left as they are.
		StartTimerSub("Encrypt database...")
		tblCust.TableName = TableCustName
		tblCust.TableAlias = CUSTOMER_ALIAS
		tblCust.Open()
		' Set password for DBC
		tblCust.SetPassword("password")
		' Encrypt DBC
		tblCust.DbfEncrypt()
		tblCust.Close()
		EndTimerSub()
	End Sub

	''' <summary>
	''' Shared by every provider action to reload the grid's data after a change.
	''' </summary>
	Private Sub DisplayProvider(sql As String)
		Dim conn As New ApolloConnection(Directory.GetCurrentDirectory())
		Dim adapter As New ApolloDataAdapter()
		conn.Database = DatabaseName
		adapter.SelectCommand = New ApolloCommand(sql, conn)
		' Clearing first makes each result replace the previous one in "Table1" instead of adding
		' to it.
		dataSet1.Clear()
		conn.Open()
		adapter.Fill(dataSet1, "Table1")
		conn.Close()
	End Sub

	Private Sub AddRows()
		Dim rand As New Random()
		Dim conn As New ApolloConnection()
		' One command is reused for all rows, with only parameter values changing; Count is
		' bracketed so it is read as a column name.
		Dim cmd As New ApolloCommand("insert into computer(ID_Comp, Name, Manufact, Price, [Count], Present) values (@ID_Comp, @Name, @Manufact, @Price, @Cnt, @Present)", conn)
		conn.Database = DatabaseName

		StartTimerSub("Adding 1000 rows...")
		cmd.Parameters.Add(New ApolloParameter("@ID_Comp", ApolloDBType.Numeric))
		cmd.Parameters.Add(New ApolloParameter("@Name", ApolloDBType.Char))
		cmd.Parameters.Add(New ApolloParameter("@Manufact", ApolloDBType.Date))
		cmd.Parameters.Add(New ApolloParameter("@Price", ApolloDBType.Float))
		cmd.Parameters.Add(New ApolloParameter("@Cnt", ApolloDBType.Numeric))
		cmd.Parameters.Add(New ApolloParameter("@Present", ApolloDBType.Logical))
		conn.Open()
		For i As Integer = 1 To 1000
			' IDs go on from the last run's, so each stays unique in the PKey tag.
			cmd.Parameters("@ID_Comp").Value = CDbl(LastCompID + i)
			' Names range from "SuperComp0" to "SuperComp99".
			cmd.Parameters("@Name").Value = "SuperComp" + rand.Next(100).ToString()
			cmd.Parameters("@Manufact").Value = DateTime.Now
			' Prices fall in 0 up to 1000, so about a fifth end under 200, the rows SelectRows and
			' DeleteRows act on.
			cmd.Parameters("@Price").Value = 1000 * rand.NextDouble()
			cmd.Parameters("@Cnt").Value = CDbl(rand.Next(100))
			cmd.Parameters("@Present").Value = True
			cmd.ExecuteNonQuery()
		Next
		LastCompID += 1000
		conn.Close()
		' The reload runs inside the timing, so the time shown includes it.
		DisplayProvider("select * from computer")
		EndTimerSub()
	End Sub

	''' <summary>
	''' Runs no command of its own; the filtering happens in the SQL passed to DisplayProvider.
	''' </summary>
	Private Sub SelectRows()
		StartTimerSub("Select all rows where price < 200...")

		DisplayProvider("select * from computer where price < 200")
		EndTimerSub()
	End Sub

	''' <summary>
	''' LastCompID is left alone, so later AddRows calls keep giving out higher IDs.
	''' </summary>
	Private Sub DeleteRows()
		Dim conn As New ApolloConnection()
		Dim cmd As New ApolloCommand("delete from computer where price < 200", conn)

		StartTimerSub("Delete all rows where price < 200...")
		conn.Database = DatabaseName
		conn.Open()
		cmd.ExecuteNonQuery()
		conn.Close()

		' Pack file after delete
		PackTable()
		' Reloading after the pack shows the rows that remain.
		DisplayProvider("select * from computer")
		EndTimerSub()
	End Sub

	''' <summary>
	''' As in DeleteRows, LastCompID is kept, so IDs do not restart after the table is emptied.
	''' </summary>
	Private Sub DeleteAllRows()
		Dim conn As New ApolloConnection()
		Dim cmd As New ApolloCommand("delete from computer", conn)

		StartTimerSub("Delete all rows...")
		conn.Database = DatabaseName
		conn.Open()
		cmd.ExecuteNonQuery()
		conn.Close()

		' Pack file after delete
		PackTable()
		DisplayProvider("select * from computer")
		EndTimerSub()
	End Sub

End Class
