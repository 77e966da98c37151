''' <summary>
''' Drives Form1 as a user does: each test starts the form in a new empty folder, picks a tab
''' and a line in its list, presses Execute, then reads the output and the files.
''' </summary>
Public Class Form1Tests
	Implements IDisposable

	''' <summary>
	''' Every test shares one working directory: the constructor makes it current before Form1 is
	''' built, and the helpers then open the tables, tag and memo files by bare name, so paths
	''' resolve only while that folder stays current. Showing the form already runs the table
	''' creation whose status StartCreatesEmptyTables checks. Execute is the one way the tests press
	''' buttons, and it asserts the status line before any test reads the grid, the list or the
	''' files.
	''' </summary>
	Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
	Private ReadOnly Form As Form1

	Public Sub New()
		Directory.CreateDirectory(Folder)
		Directory.SetCurrentDirectory(Folder)
		Form = New Form1()
		Form.Show()
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose
		Form.Close()
		' The folder stops being current before it is deleted, and the delete is recursive because
		' the .dbf, .tag and .fpt files are still in it.
		Directory.SetCurrentDirectory(Path.GetTempPath())
		Directory.Delete(Folder, True)
	End Sub

	Private Function Find(Of T As Control)(name As String) As T
		' Passing True searches nested controls such as tab pages; a missing name throws on index
		' 0 and a control of another type throws on the cast.
		Return DirectCast(Form.Controls.Find(name, True)(0), T)
	End Function

	Private ReadOnly Property Status As String
		Get
			Return Find(Of StatusBar)("statusBar").Text
		End Get
	End Property

	Private ReadOnly Property Grid As DataTable
		Get
			Return DirectCast(Find(Of DataGrid)("dataGrid1").DataSource, DataTable)
		End Get
	End Property

	Private ReadOnly Property Lines As String()
		Get
			Return Find(Of ListBox)("listDDA").Items.Cast(Of String)().ToArray()
		End Get
	End Property

	' Tab 0 is the ADO.NET Provider, tab 1 the DDA Objects; every action ends its status with
	' the time it took.
	Private Sub Execute(tab As Integer, action As Integer, status As String)
		Find(Of TabControl)("actions").SelectedIndex = tab
		Find(Of ListBox)(If(tab = 0, "actionsProvider", "actionsDDA")).SelectedIndex = action
		Find(Of Button)("btnExecute").PerformClick()
		' Escaping keeps the dots of "..." and the comma of "5,000" literal; the [0-9.,] class
		' accepts the seconds with either decimal separator.
		Assert.Matches("^" & Text.RegularExpressions.Regex.Escape(status) & " completed in [0-9.,]+ seconds$", Me.Status)
	End Sub

	' The record count in a .dbf header, deleted records included.
	Private Function RecordCount(fileName As String) As Integer
		' Offset 4 of the header holds the count as a 32-bit little-endian integer, which
		' BitConverter reads directly on little-endian machines.
		Return BitConverter.ToInt32(File.ReadAllBytes(fileName), 4)
	End Function

	Private Function Prices() As Double()
		' CDbl reads the Price column whether the grid typed it Decimal or Double.
		Return Grid.Rows.Cast(Of DataRow)().Select(Function(row) CDbl(row("Price"))).ToArray()
	End Function

	<Fact>
	Public Sub StartCreatesEmptyTables()
		Assert.Matches("^Creating database and tables\.\.\. completed in [0-9.,]+ seconds$", Status)
		For Each name As String In {"Customer.dbf", "Orders.dbf", "Computer.dbf"}
			Assert.Equal(0, RecordCount(name))
		Next
	End Sub

	<Fact>
	Public Sub SwitchingTheTabSwitchesTheOutput()
		Find(Of TabControl)("actions").SelectedIndex = 1
		Assert.Equal("DDA Objects Output", Find(Of Label)("lbOutput").Text)
		' Selecting an actions tab also moves the output tab to the same index and relabels
		' lbOutput.
		Assert.Equal(1, Find(Of TabControl)("output").SelectedIndex)
		Find(Of TabControl)("actions").SelectedIndex = 0
		Assert.Equal("ADO.NET Provider Output", Find(Of Label)("lbOutput").Text)
		Assert.Equal(0, Find(Of TabControl)("output").SelectedIndex)
	End Sub

	<Fact>
	Public Sub AddRowsFillsTheGridAndAddsOnEachRun()
		Execute(0, 0, "Adding 1000 rows...")
		' The columns come out in the field order of Computer.dbf.
		Assert.Equal({"ID_Comp", "Name", "Manufact", "Price", "Count", "Present"}, Grid.Columns.Cast(Of DataColumn)().Select(Function(column) column.ColumnName))
		Assert.Equal(1000, Grid.Rows.Count)
		Assert.Equal(Enumerable.Range(1, 1000).Select(Function(i) CDec(i)), Grid.Rows.Cast(Of DataRow)().Select(Function(row) CDec(row("ID_Comp"))))
		Assert.True(Grid.Rows.Cast(Of DataRow)().All(Function(row) CBool(row("Present")) AndAlso CDate(row("Manufact")) = DateTime.Today))
		Execute(0, 0, "Adding 1000 rows...")
		Assert.Equal(2000, Grid.Rows.Count)
		' The second run's IDs go on after the first's, so none repeats in the PKey tag.
		Assert.Equal(Enumerable.Range(1, 2000).Select(Function(i) CDec(i)), Grid.Rows.Cast(Of DataRow)().Select(Function(row) CDec(row("ID_Comp"))))
		Assert.Equal(2000, RecordCount("Computer.dbf"))
	End Sub

	<Fact>
	Public Sub SelectShowsOnlyRowsUnder200()
		Execute(0, 0, "Adding 1000 rows...")
		' Prices differ from run to run, so the expected count comes from the grid before the
		' select rather than from a fixed number.
		Dim under200 As Integer = Prices().Count(Function(price) price < 200)
		Execute(0, 1, "Select all rows where price < 200...")
		Assert.Equal(under200, Grid.Rows.Count)
		Assert.True(Prices().All(Function(price) price < 200))
	End Sub

	<Fact>
	Public Sub DeleteUnder200PacksThemAway()
		Execute(0, 0, "Adding 1000 rows...")
		Dim under200 As Integer = Prices().Count(Function(price) price < 200)
		Execute(0, 2, "Delete all rows where price < 200...")
		' The header count equals the survivors, so the deleted rows were packed out of the file,
		' not just flagged.
		Assert.Equal(1000 - under200, RecordCount("Computer.dbf"))
		Assert.Equal(1000 - under200, Grid.Rows.Count)
		Assert.True(Prices().All(Function(price) price >= 200))
	End Sub

	<Fact>
	Public Sub DeleteAllEmptiesTheTable()
		Execute(0, 0, "Adding 1000 rows...")
		Execute(0, 3, "Delete all rows...")
		Assert.Equal(0, RecordCount("Computer.dbf"))
		Assert.Equal(0, Grid.Rows.Count)
	End Sub

	<Fact>
	Public Sub CreateRecreatesEmptyTables()
		Execute(1, 1, "Adding 5,000 records to tables...")
		Execute(1, 0, "Creating database and tables...")
		Assert.Equal(0, RecordCount("Customer.dbf"))
		Assert.Equal(0, RecordCount("Orders.dbf"))
	End Sub

	<Fact>
	Public Sub AddWritesCustomersAndTheirOrders()
		Execute(1, 1, "Adding 5,000 records to tables...")
		Assert.Equal(1000, RecordCount("Customer.dbf"))
		Assert.Equal(5000, RecordCount("Orders.dbf"))
		' A second run goes on with customer 1000 and its orders 5000 to 5004.
		Execute(1, 1, "Adding 5,000 records to tables...")
		' ID_Cust 1000 fills its 10-wide field as six spaces and "1000", and FName "1000 as
		' string" follows at once.
		Assert.Contains("      10001000 as string", File.ReadAllText("Customer.dbf"))
		' Order 5000 and customer 1000 stand next to each other, each right-aligned in 10
		' characters.
		Assert.Contains("      5000      1000", File.ReadAllText("Orders.dbf"))
	End Sub

	' Customer id's line followed by its own orders alone.
	Private Sub AssertCustomerWithOrders(id As Integer, name As String, ParamArray orders As String())
		Dim at As Integer = Array.IndexOf(Lines, "------->" & id & " " & name)
		Assert.True(at >= 0, "no line for customer " & id)
		Assert.Equal(orders, Lines.Skip(at + 1).Take(orders.Length))
		' The line after the orders has to be another customer's, which proves the customer owns
		' no further orders.
		Assert.StartsWith("------->", Lines(at + orders.Length + 1))
	End Sub

	<Fact>
	Public Sub ScopeShowsEachCustomerWithItsOrders()
		Execute(1, 1, "Adding 5,000 records to tables...")
		Execute(1, 2, "Displaying 6,000 records...")
		' 1000 customer lines plus 5000 order lines give the 6000.
		Assert.Equal(6000, Lines.Length)
		' Customer n owns orders 5n to 5n+4, so customer 7 has orders 35 to 39.
		AssertCustomerWithOrders(7, "7 as string 7 as char", "35 7 7", "36 7 7", "37 7 7", "38 7 7", "39 7 7")
	End Sub

	' Mono's ListBox measures every line on each Add, so a list of 6,000 lines takes minutes:
	' only the tests of the list jobs fill it.
	<Fact>
	Public Sub FilterShowsEachCustomerWithItsOrders()
		Execute(1, 1, "Adding 5,000 records to tables...")
		Execute(1, 3, "Displaying 6,000 records...")
		Assert.Equal(6000, Lines.Length)
		AssertCustomerWithOrders(7, "7 as string 7 as char", "35 7 7", "36 7 7", "37 7 7", "38 7 7", "39 7 7")
	End Sub

	<Fact>
	Public Sub UpdateChangesEveryFourthCustomerAndThirdOrder()
		Execute(1, 1, "Adding 5,000 records to tables...")
		Execute(1, 4, "Updating 6,000 records...")
		' FName, LName, Age and State of customers 3, 7, 11 and so on.
		Dim customers As String = File.ReadAllText("Customer.dbf")
		' 250 is every fourth of the 1000 customers; 1666 below is 5000 orders divided by three,
		' rounded down.
		Assert.Equal(250, Text.RegularExpressions.Regex.Matches(customers, "Updated as string {3}Updated as char {5}[ 0-9]{10}S ").Count)
		Assert.Contains("         00 as string", customers)
		Dim orders As String = File.ReadAllText("Orders.dbf")
		Assert.Equal(1666, Text.RegularExpressions.Regex.Matches(orders, "Updated [0-9]+").Count)
		' Order 2 of customer 0 carries "Updated 3", while order 3 keeps its original text.
		Assert.Contains("         2         0Updated 3 ", orders)
		Assert.Contains("         3         00 ", orders)
	End Sub

	<Fact>
	Public Sub FindRowNeedsACustomerInCA()
		Execute(1, 5, "Finding row...")
		' Each run clears the list first, so a single line is the whole output; only after the
		' update does a customer in CA exist.
		Assert.Equal({"Row not found"}, Lines)
		Execute(1, 1, "Adding 5,000 records to tables...")
		Execute(1, 4, "Updating 6,000 records...")
		Execute(1, 5, "Finding row...")
		Assert.Equal({"Row found"}, Lines)
	End Sub

	<Fact>
	Public Sub DeleteRemovesEveryTenthRecord()
		Execute(1, 1, "Adding 5,000 records to tables...")
		Execute(1, 6, "Deleting 600 records...")
		Execute(1, 2, "Displaying 6,000 records...")
		' The tenth record of each table goes: customer 9 leaves 900 customer lines, and order 9
		' is why customer 1 keeps only four orders.
		Assert.Equal(900, Lines.Count(Function(line) line.StartsWith("------->")))
		Assert.DoesNotContain("------->9 9 as string 9 as char", Lines)
		AssertCustomerWithOrders(8, "8 as string 8 as char", "40 8 8", "41 8 8", "42 8 8", "43 8 8", "44 8 8")
		AssertCustomerWithOrders(1, "1 as string 1 as char", "5 1 1", "6 1 1", "7 1 1", "8 1 1")
		AssertCustomerWithOrders(10, "10 as string 10 as char", "50 10 10", "51 10 10", "52 10 10", "53 10 10", "54 10 10")
	End Sub

	' The BLOB that Form1 writes, bytes 0 to 99 then a 0, stands in the memo file.
	Private Function BlobInMemoFile() As Boolean
		Dim latin1 As Text.Encoding = Text.Encoding.GetEncoding(28591)
		' Index 100 is already 0 from i Mod 100, so the blob is 0 to 99 followed by 0.
		Dim blob As Byte() = Enumerable.Range(0, 101).Select(Function(i) CByte(i Mod 100)).ToArray()
		blob(100) = 0
		' Latin-1 maps each byte to exactly one character, so a string Contains matches the raw
		' byte sequence.
		Return latin1.GetString(File.ReadAllBytes("Customer.fpt")).Contains(latin1.GetString(blob))
	End Function

	<Fact>
	Public Sub AddBlobAppendsACustomerWithIt()
		Execute(1, 1, "Adding 5,000 records to tables...")
		Execute(1, 7, "Add row with BLOB data...")
		Assert.Equal(1001, RecordCount("Customer.dbf"))
		' A blank ID_Cust, FName, an empty LName, then Age.
		Assert.Contains(Space(10) & "Row with blob data" & Space(30) & "25", File.ReadAllText("Customer.dbf"))
		Assert.True(BlobInMemoFile())
	End Sub

	<Fact>
	Public Sub UpdateBlobChangesTheFirstCustomer()
		Execute(1, 1, "Adding 5,000 records to tables...")
		Execute(1, 8, "Update BLOB data...")
		Dim customers As String = File.ReadAllText("Customer.dbf")
		Assert.Contains("         0Row with blob data  0 as char", customers)
		' Splitting on the text and subtracting one counts its occurrences; exactly one means only
		' the first customer was changed and none was added.
		Assert.Equal(1, customers.Split({"Row with blob data"}, StringSplitOptions.None).Length - 1)
		Assert.True(BlobInMemoFile())
	End Sub

	<Fact>
	Public Sub EncryptHidesTheNamesOnce()
		Execute(1, 1, "Adding 5,000 records to tables...")
		Assert.Contains("as string", File.ReadAllText("Customer.dbf"))
		Execute(1, 9, "Encrypt database...")
		Dim encrypted As Byte() = File.ReadAllBytes("Customer.dbf")
		Assert.DoesNotContain("as string", File.ReadAllText("Customer.dbf"))
		Execute(1, 9, "Encrypt database...")
		' The second run finds the header already marked encrypted, so the file stays byte for
		' byte the same.
		Assert.Equal(encrypted, File.ReadAllBytes("Customer.dbf"))
	End Sub
End Class
