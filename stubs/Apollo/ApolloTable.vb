' Stand-in for the xBase database library behind the namespace Apollo, which cannot be had: it
' keeps only the members that Form1 calls, and does their work on real .dbf files in the dBASE
' layout.

Public Enum ApolloTableType
	Dbfvfp
End Enum

' Each value is the type letter that the field descriptor holds.
Public Enum ApolloDBType
	[Char] = 67
	[Date] = 68
	Float = 70
	Logical = 76
	Memo = 77
	Numeric = 78
End Enum

Public Enum ApolloIndexOptions
	[Default]
	Primary
End Enum

Public Enum ApolloOpenMode
	[Shared]
	Exclusive
End Enum

''' <summary>
''' One field of a table: its place in the record and its descriptor.
''' </summary>
Friend Class ApolloField
	Public Name As String
	Public Type As Char
	Public Width As Integer
	Public Decimals As Integer
	Public Offset As Integer
End Class

''' <summary>
''' A .dbf table, read whole on Open; each Commit writes its own record back. Memo fields go to
''' a memo file beside it, index tags are kept as "tag field" lines in a .tag file beside it and
''' ordered in memory.
''' </summary>
Public Class ApolloTable
	Public Property DatabaseName As String = ""
	Public Property TableName As String
	Public Property TableAlias As String
	' No locking is done, so the mode is only kept.
	Public Property OpenMode As ApolloOpenMode

	Friend Fields As New List(Of ApolloField)
	Private FieldsByName As New Dictionary(Of String, ApolloField)(StringComparer.OrdinalIgnoreCase)
	Private Tags As New List(Of String())
	Private Header As Byte()
	Private RecordLength As Integer = 1
	Private Records As New List(Of Byte())
	' The record numbers in the active order, and the place in it.
	Private Order As New List(Of Integer)
	Private Position As Integer
	Private KeyField As ApolloField
	Private ScopeLow As String
	Private ScopeHigh As String
	Private FilterField As ApolloField
	Private FilterOp As String
	Private FilterValue As String
	Private Password As String
	Private Dirty As Boolean
	Private Stream As FileStream
	Private MemoStream As FileStream

	Private ReadOnly Property FileName As String
		Get
			Return DatabaseName & TableName
		End Get
	End Property

	Private ReadOnly Property TagFileName As String
		Get
			Return Path.ChangeExtension(FileName, "tag")
		End Get
	End Property

	Public Sub CreateNew(fileName As String, tableAlias As String, tableType As ApolloTableType, fieldCount As Short)
		TableName = fileName
		Me.TableAlias = tableAlias
	End Sub

	Public Sub CreateField(name As String, fieldType As ApolloDBType, width As Short, decimals As Short)
		AddField(name, ChrW(fieldType), width, decimals)
	End Sub

	Private Sub AddField(name As String, fieldType As Char, width As Integer, decimals As Integer)
		Dim field As New ApolloField With {.Name = name, .Type = fieldType, .Width = width, .Decimals = decimals, .Offset = RecordLength}
		Fields.Add(field)
		FieldsByName(name) = field
		RecordLength += width
	End Sub

	''' <summary>
	''' Writes the empty table and an empty tag file, and keeps the table open.
	''' </summary>
	Public Sub CreateExec()
		Header = New Byte(32 * Fields.Count + 32) {}
		Header(0) = 3
		Header(1) = CByte(DateTime.Today.Year - 1900)
		Header(2) = CByte(DateTime.Today.Month)
		Header(3) = CByte(DateTime.Today.Day)
		BitConverter.GetBytes(CShort(Header.Length)).CopyTo(Header, 8)
		BitConverter.GetBytes(CShort(RecordLength)).CopyTo(Header, 10)
		For i As Integer = 0 To Fields.Count - 1
			Dim at As Integer = 32 * (i + 1)
			Text.Encoding.ASCII.GetBytes(Fields(i).Name).CopyTo(Header, at)
			Header(at + 11) = CByte(AscW(Fields(i).Type))
			Header(at + 16) = CByte(Fields(i).Width)
			Header(at + 17) = CByte(Fields(i).Decimals)
		Next
		Header(Header.Length - 1) = 13
		File.WriteAllText(TagFileName, "")
		Stream = New FileStream(FileName, FileMode.Create, FileAccess.ReadWrite)
		WriteAll()
		SetOrder(0)
	End Sub

	Public Sub IndexTag(fileName As String, tagName As String, keyField As String, options As ApolloIndexOptions, descending As Boolean, condition As String)
		Tags.Add({tagName, keyField})
		File.AppendAllText(TagFileName, tagName & " " & keyField & vbLf)
	End Sub

	''' <summary>
	''' Reads the table and its tags, and goes to the first record in natural order.
	''' </summary>
	Public Sub Open()
		Stream = New FileStream(FileName, FileMode.Open, FileAccess.ReadWrite)
		Dim data(CInt(Stream.Length) - 1) As Byte
		Stream.Read(data, 0, data.Length)
		Header = data.Take(BitConverter.ToInt16(data, 8)).ToArray()
		Dim at As Integer = 32
		While data(at) <> 13
			AddField(Text.Encoding.ASCII.GetString(data, at, 11).TrimEnd(ChrW(0)), ChrW(data(at + 11)), data(at + 16), data(at + 17))
			at += 32
		End While
		For i As Integer = 0 To BitConverter.ToInt32(data, 4) - 1
			Dim record(RecordLength - 1) As Byte
			Array.Copy(data, Header.Length + i * RecordLength, record, 0, RecordLength)
			Records.Add(record)
		Next
		For Each line As String In File.ReadAllLines(TagFileName)
			Tags.Add(line.Split(" "c))
		Next
		SetOrder(0)
	End Sub

	Public Sub Close()
		If Dirty Then Commit()
		Stream.Close()
		If MemoStream IsNot Nothing Then MemoStream.Close()
	End Sub

	Public Sub AppendBlank()
		Records.Add(Enumerable.Repeat(CByte(32), RecordLength).ToArray())
		Order.Add(Records.Count - 1)
		Position = Order.Count - 1
		Dirty = True
	End Sub

	Public Sub PutInteger(fieldName As String, value As Integer)
		PutValue(fieldName, value)
	End Sub

	Public Sub PutString(fieldName As String, value As String)
		PutValue(fieldName, value)
	End Sub

	Public Sub PutMemo(fieldName As String, value As String)
		PutValue(fieldName, value)
	End Sub

	Public Sub PutDate(fieldName As String, value As DateTime)
		PutValue(fieldName, value)
	End Sub

	Public Sub PutBlob(fieldName As String, value As Byte())
		PutValue(fieldName, value)
	End Sub

	''' <summary>
	''' Sets a field of the current record, written as its type is stored: numbers right-aligned
	''' with their decimals, dates as yyyyMMdd, logicals as T or F, memos as their block number.
	''' </summary>
	Friend Sub PutValue(fieldName As String, value As Object)
		Dim field As ApolloField = FieldsByName(fieldName)
		Dim content As String
		Select Case field.Type
			Case "N"c, "F"c
				content = CDbl(value).ToString("F" & field.Decimals, CultureInfo.InvariantCulture).PadLeft(field.Width)
			Case "D"c
				content = CDate(value).ToString("yyyyMMdd")
			Case "L"c
				content = If(CBool(value), "T", "F")
			Case "M"c
				content = WriteMemo(value).ToString().PadLeft(field.Width)
			Case Else
				content = CStr(value)
		End Select
		Text.Encoding.ASCII.GetBytes(content.PadRight(field.Width), 0, field.Width, Records(Order(Position)), field.Offset)
		Dirty = True
	End Sub

	''' <summary>
	''' Appends a memo, text or bytes, to the memo file in 64-byte blocks after its 512-byte
	''' header, and returns its first block.
	''' </summary>
	Private Function WriteMemo(value As Object) As Integer
		If MemoStream Is Nothing Then MemoStream = New FileStream(Path.ChangeExtension(FileName, "fpt"), FileMode.OpenOrCreate)
		Dim data As Byte() = If(TypeOf value Is Byte(), DirectCast(value, Byte()), Text.Encoding.ASCII.GetBytes(CStr(value)))
		Dim block As Integer = CInt(Math.Max(8, (MemoStream.Length + 63) \ 64))
		MemoStream.Position = block * 64
		MemoStream.Write(BigEndian(If(TypeOf value Is Byte(), 0, 1)), 0, 4)
		MemoStream.Write(BigEndian(data.Length), 0, 4)
		MemoStream.Write(data, 0, data.Length)
		' The header holds the next free block and the block size.
		Dim nextBlock As Integer = CInt((MemoStream.Position + 63) \ 64)
		MemoStream.Position = 0
		MemoStream.Write(BigEndian(nextBlock), 0, 4)
		MemoStream.Write(BigEndian(64), 0, 4)
		Return block
	End Function

	Private Shared Function BigEndian(value As Integer) As Byte()
		Return BitConverter.GetBytes(value).Reverse().ToArray()
	End Function

	''' <summary>
	''' Writes the current record and the record count.
	''' </summary>
	Public Sub Commit()
		Stream.Position = Header.Length + Order(Position) * RecordLength
		Stream.Write(Records(Order(Position)), 0, RecordLength)
		WriteHeader()
		Dirty = False
	End Sub

	Private Sub WriteHeader()
		BitConverter.GetBytes(Records.Count).CopyTo(Header, 4)
		Stream.Position = 0
		Stream.Write(Header, 0, Header.Length)
	End Sub

	Private Sub WriteAll()
		Stream.SetLength(0)
		WriteHeader()
		For Each record As Byte() In Records
			Stream.Write(record, 0, RecordLength)
		Next
	End Sub

	Public Sub GoTop()
		MoveFrom(0)
	End Sub

	Public Sub Skip(count As Integer)
		For i As Integer = 1 To count
			MoveFrom(Position + 1)
		Next
	End Sub

	''' <summary>
	''' Goes to the first record from place start on in the active order that is not deleted and
	''' lies in the scope and the filter.
	''' </summary>
	Private Sub MoveFrom(start As Integer)
		Position = start
		While Position < Order.Count AndAlso Not Visible(Records(Order(Position)))
			' The order is sorted by the scope's key, so nothing after its high end is in it.
			If ScopeLow IsNot Nothing AndAlso Compare(Records(Order(Position)), KeyField, ScopeHigh) > 0 Then Position = Order.Count
			Position += 1
		End While
		Position = Math.Min(Position, Order.Count)
	End Sub

	Private Function Visible(record As Byte()) As Boolean
		If record(0) = 42 Then Return False
		If ScopeLow IsNot Nothing AndAlso (Compare(record, KeyField, ScopeLow) < 0 OrElse Compare(record, KeyField, ScopeHigh) > 0) Then Return False
		If FilterField Is Nothing Then Return True
		Dim result As Integer = Compare(record, FilterField, FilterValue)
		Select Case FilterOp
			Case "="
				Return result = 0
			Case "<>"
				Return result <> 0
			Case "<"
				Return result < 0
			Case ">"
				Return result > 0
			Case "<="
				Return result <= 0
			Case Else
				Return result >= 0
		End Select
	End Function

	''' <summary>
	''' Compares a field with a value: numbers as numbers, text on the value's length.
	''' </summary>
	Private Function Compare(record As Byte(), field As ApolloField, value As String) As Integer
		Dim content As String = FieldText(record, field)
		If field.Type = "N"c OrElse field.Type = "F"c Then Return Val(content).CompareTo(Val(value))
		Return String.CompareOrdinal(Left(content, value.Length), value)
	End Function

	Private Shared Function FieldText(record As Byte(), field As ApolloField) As String
		Return Text.Encoding.ASCII.GetString(record, field.Offset, field.Width)
	End Function

	Public Function EOF() As Boolean
		Return Position >= Order.Count
	End Function

	Public Function RecCount() As Integer
		Return Records.Count
	End Function

	Public Function GetString(fieldName As String) As String
		Dim field As ApolloField = FieldsByName(fieldName)
		Return FieldText(Records(Order(Position)), field).Trim()
	End Function

	Public Function GetInteger(fieldName As String) As Integer
		Return CInt(Val(GetString(fieldName)))
	End Function

	''' <summary>
	''' Reads a field of the current record as the type its column in a DataTable has.
	''' </summary>
	Friend Function GetValue(field As ApolloField) As Object
		Dim content As String = GetString(field.Name)
		Select Case field.Type
			Case "N"c
				Return CDec(Val(content))
			Case "F"c
				Return Val(content)
			Case "D"c
				Return DateTime.ParseExact(content, "yyyyMMdd", CultureInfo.InvariantCulture)
			Case "L"c
				Return content = "T"
			Case Else
				Return content
		End Select
	End Function

	''' <summary>
	''' Flags the current record deleted; the pointer stays on it.
	''' </summary>
	Public Sub Delete()
		Records(Order(Position))(0) = 42
		Commit()
	End Sub

	''' <summary>
	''' Rewrites the table without its deleted records.
	''' </summary>
	Public Sub Pack()
		Records.RemoveAll(Function(record) record(0) = 42)
		WriteAll()
		SetOrder(0)
	End Sub

	Public Function TagArea(tagName As String) As Integer
		Return Tags.FindIndex(Function(tag) String.Equals(tag(0), tagName, StringComparison.OrdinalIgnoreCase)) + 1
	End Function

	''' <summary>
	''' Makes tag number tagNumber the active order (0: natural order) and goes to its first
	''' record.
	''' </summary>
	Public Sub SetOrder(tagNumber As Integer)
		Order = Enumerable.Range(0, Records.Count).ToList()
		KeyField = Nothing
		If tagNumber > 0 Then
			KeyField = FieldsByName(Tags(tagNumber - 1)(1))
			' Equal keys stay in record order.
			Order.Sort(Function(a, b)
				Dim result As Integer = Compare(Records(a), KeyField, FieldText(Records(b), KeyField))
				Return If(result <> 0, result, a.CompareTo(b))
			End Function)
		End If
		GoTop()
	End Sub

	''' <summary>
	''' Keeps to the records whose key in the active order lies from low to high; the record
	''' pointer stays where it is until the next move.
	''' </summary>
	Public Sub SetScope(low As String, high As String)
		ScopeLow = low
		ScopeHigh = high
	End Sub

	''' <summary>
	''' Keeps to the records for which "Field op value" holds, the value a number or a quoted
	''' string; an empty expression clears the filter. The record pointer stays where it is.
	''' </summary>
	Public Sub SetFilter(expression As String)
		FilterField = Nothing
		Dim parts As Match = Regex.Match(expression, "^\s*(\w+)\s*(<>|<=|>=|=|<|>)\s*['""]?(.*?)['""]?\s*$")
		If parts.Success Then
			FilterField = FieldsByName(parts.Groups(1).Value)
			FilterOp = parts.Groups(2).Value
			FilterValue = parts.Groups(3).Value
		End If
	End Sub

	''' <summary>
	''' Goes to the first record in the active order whose key equals value.
	''' </summary>
	Public Function Seek(value As String) As Boolean
		GoTop()
		While Not EOF() AndAlso Compare(Records(Order(Position)), KeyField, value) <> 0
			MoveFrom(Position + 1)
		End While
		Return Not EOF()
	End Function

	Public Sub SetPassword(password As String)
		Me.Password = password
	End Sub

	''' <summary>
	''' Scrambles every record after its deletion flag with the password and marks the header
	''' encrypted; a table so marked is left as it is.
	''' </summary>
	Public Sub DbfEncrypt()
		If Header(15) = 1 Then Return
		Dim key As Byte() = Text.Encoding.ASCII.GetBytes(Password)
		For Each record As Byte() In Records
			For i As Integer = 1 To RecordLength - 1
				record(i) = record(i) Xor key((i - 1) Mod key.Length)
			Next
		Next
		Header(15) = 1
		WriteAll()
	End Sub
End Class
