' Stand-in for the cash register maker's communication library (namespace Elcom.ElcommLib), with
' only the members that TxtECR calls. It is not that library and drives no device: it emulates one
' register type whose memory, the tables PLU, TAXGROUP and MEASUREUNIT, lasts between program
' starts in a tab-separated text file per port beside the program (ECR_<port>.txt), one record a
' line: table, key, then the values in the order of the table's columns below.
Imports System.Text.RegularExpressions

Public Enum eGRetVal
	RET_OK = 0
	ALREADY_CONNECTED = 4097
	EMPTY_SET
	TABLE_ALREADY_OPEN
	NO_FILTER_COLUMN
	TABLE_UNKNOWN
	COUNTRY_UNKNOWN
	CASH_REGISTER_UNKNOWN
	PORT_INVALID
	CONNECTION_FAILED
	COLUMN_UNKNOWN
	RECORD_OUT_OF_RANGE
	PARAMETER_UNKNOWN
End Enum

Public Enum eCashRegisterUID
	ECR_363 = 363
End Enum

Public Class CCommLib
	Private Shared ReadOnly Columns As New Dictionary(Of String, String()) From {
		{"PLU", {"PLU_PRICE", "PLU_NAME", "PLU_BARCODE", "PLU_TAXRATE", "PLU_DPT", "PLU_UNIT", "PLU_OTHERPRICE", "PLU_LINK", "PLU_QUANTITY", "PLU_AMOUNT"}},
		{"TAXGROUP", {"TAXGROUP_RATE", "TAXGROUP_TYPE"}},
		{"MEASUREUNIT", {"MEASUREUNIT_NAME"}}}
	' Records of every table are numbered from 1 to this count.
	Private Const Programmable As Integer = 50
	Private Shared ReadOnly NewRegister As String() = {"TAXGROUP 1 23.00 1", "TAXGROUP 2 19.00 1", "TAXGROUP 3 5.00 1", "TAXGROUP 4 0.00 1", "MEASUREUNIT 1 ks", "MEASUREUNIT 2 kg", "MEASUREUNIT 3 l"}

	Private mPort As String
	Private mMemory As Dictionary(Of String, SortedDictionary(Of Integer, String()))
	Private mTable As String
	Private mHeader As String()
	Private mCursor As Integer

	Public Function Initialize(pCountryCode As String) As eGRetVal
		Return If(pCountryCode = "SK" OrElse pCountryCode = "CZ", eGRetVal.RET_OK, eGRetVal.COUNTRY_UNKNOWN)
	End Function

	Public Function GetCashRegisterCount() As Integer
		Return [Enum].GetValues(GetType(eCashRegisterUID)).Length
	End Function

	Public Function GetCashRegisterName(pIndex As Integer, ByRef pUID As eCashRegisterUID, ByRef pName As String) As eGRetVal
		If pIndex < 1 OrElse pIndex > GetCashRegisterCount() Then Return eGRetVal.CASH_REGISTER_UNKNOWN
		pUID = CType([Enum].GetValues(GetType(eCashRegisterUID)).GetValue(pIndex - 1), eCashRegisterUID)
		pName = pUID.ToString
		Return eGRetVal.RET_OK
	End Function

	Public Function SetActiveCashRegister(pType As String) As eGRetVal
		Dim lUID As Integer
		If Not Integer.TryParse(pType, lUID) OrElse Not [Enum].IsDefined(GetType(eCashRegisterUID), lUID) Then Return eGRetVal.CASH_REGISTER_UNKNOWN
		Return eGRetVal.RET_OK
	End Function

	''' <summary>
	''' "port" takes a serial port (COMn) or tcp://host:port; the port names the register.
	''' </summary>
	Public Function SetConfigValue(pName As String, pValue As String) As eGRetVal
		If pName <> "port" Then Return eGRetVal.PARAMETER_UNKNOWN
		If Not Regex.IsMatch(pValue, "^(COM[0-9]+|tcp://[^:/]+:[0-9]+)$", RegexOptions.IgnoreCase) Then Return eGRetVal.PORT_INVALID
		mPort = pValue
		Return eGRetVal.RET_OK
	End Function

	''' <summary>
	''' Reads the memory of the register on the configured port; the parameters are not used.
	''' </summary>
	Public Function Connect(pAddress As String, pOptions As String) As eGRetVal
		If mMemory IsNot Nothing Then Return eGRetVal.ALREADY_CONNECTED
		Try
			Dim lPath = MemoryFile()
			Dim lLines = If(File.Exists(lPath), File.ReadAllLines(lPath), NewRegister.Select(Function(l) l.Replace(" ", vbTab)).ToArray)
			Dim lMemory = Columns.Keys.ToDictionary(Function(t) t, Function(t) New SortedDictionary(Of Integer, String()))
			For Each lLine In lLines.Where(Function(l) l.Trim <> "")
				Dim lFields = lLine.Split(CChar(vbTab))
				lMemory(lFields(0))(CInt(lFields(1))) = lFields.Skip(2).ToArray
			Next
			mMemory = lMemory
		Catch ex As Exception
			Return eGRetVal.CONNECTION_FAILED
		End Try
		Return eGRetVal.RET_OK
	End Function

	Public Function Disconnect() As eGRetVal
		mMemory = Nothing
		mTable = Nothing
		Return eGRetVal.RET_OK
	End Function

	''' <summary>
	''' A table opens with all its columns and no filter.
	''' </summary>
	Public Function OpenTable(pName As String) As eGRetVal
		If Not mMemory.ContainsKey(pName) Then Return eGRetVal.TABLE_UNKNOWN
		If mTable = pName Then Return eGRetVal.TABLE_ALREADY_OPEN
		mTable = pName
		mHeader = Columns(pName)
		Return eGRetVal.NO_FILTER_COLUMN
	End Function

	Public Function CloseTable() As eGRetVal
		mTable = Nothing
		Return eGRetVal.RET_OK
	End Function

	''' <summary>
	''' Chooses the tab-separated columns that records are written and read with.
	''' </summary>
	Public Function SetHeader(pColumns As String) As eGRetVal
		Dim lColumns = pColumns.Split(CChar(vbTab))
		If lColumns.Except(Columns(mTable)).Any Then Return eGRetVal.COLUMN_UNKNOWN
		mHeader = lColumns
		Return eGRetVal.RET_OK
	End Function

	Public Function GetHeader(ByRef pColumns As String) As eGRetVal
		pColumns = String.Join(vbTab, mHeader)
		Return eGRetVal.RET_OK
	End Function

	''' <summary>
	''' Filters are not emulated: every record of the table is read.
	''' </summary>
	Public Function SetFilter(pColumn As String, pValue As String, pEnable As Boolean) As eGRetVal
		Return eGRetVal.RET_OK
	End Function

	Public Function GetRecordCount() As Integer
		Return mMemory(mTable).Count
	End Function

	Public Function GetFirstRecord(ByRef pKey As String, ByRef pValues As String) As eGRetVal
		mCursor = 0
		Return ReadRecord(pKey, pValues)
	End Function

	Public Function GetNextRecord(ByRef pKey As String, ByRef pValues As String) As eGRetVal
		mCursor += 1
		Return ReadRecord(pKey, pValues)
	End Function

	Private Function ReadRecord(ByRef pKey As String, ByRef pValues As String) As eGRetVal
		If mCursor >= mMemory(mTable).Count Then Return eGRetVal.EMPTY_SET
		Dim lRecord = mMemory(mTable).ElementAt(mCursor)
		pKey = lRecord.Key.ToString
		pValues = String.Join(vbTab, mHeader.Select(Function(c) lRecord.Value(Array.IndexOf(Columns(mTable), c))))
		Return eGRetVal.RET_OK
	End Function

	''' <summary>
	''' Adds or overwrites record pKey with the values of the header's columns; the other columns of
	''' a new record are 0.
	''' </summary>
	Public Function SetRecord(pKey As String, pValues As String) As eGRetVal
		Dim lKey As Integer
		If Not Integer.TryParse(pKey, lKey) OrElse lKey < 1 OrElse lKey > Programmable Then Return eGRetVal.RECORD_OUT_OF_RANGE
		Dim lRecord As String() = Nothing
		If Not mMemory(mTable).TryGetValue(lKey, lRecord) Then
			lRecord = Columns(mTable).Select(Function(c) "0").ToArray
			mMemory(mTable).Add(lKey, lRecord)
		End If
		Dim lValues = pValues.Split(CChar(vbTab))
		For i = 0 To mHeader.Length - 1
			lRecord(Array.IndexOf(Columns(mTable), mHeader(i))) = lValues(i)
		Next
		Save()
		Return eGRetVal.RET_OK
	End Function

	Public Function GetTableInfo(pName As String, ByRef pValue As String) As eGRetVal
		If pName <> "programmable" Then Return eGRetVal.PARAMETER_UNKNOWN
		pValue = Programmable.ToString
		Return eGRetVal.RET_OK
	End Function

	''' <summary>
	''' Nothing is printed. A Z report of table PLU resets the sales of every PLU; the period is not
	''' emulated.
	''' </summary>
	Public Function MakeReport(pTable As String, pOptions As String, pFrom As String, pTo As String) As eGRetVal
		If pTable <> "PLU" Then Return eGRetVal.TABLE_UNKNOWN
		If pOptions.Split(CChar(vbTab)).Contains("Z_Report") Then
			For Each lRecord In mMemory(pTable).Values
				lRecord(Array.IndexOf(Columns(pTable), "PLU_QUANTITY")) = "0"
				lRecord(Array.IndexOf(Columns(pTable), "PLU_AMOUNT")) = "0"
			Next
			Save()
		End If
		Return eGRetVal.RET_OK
	End Function

	Private Function MemoryFile() As String
		Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ECR_" & Regex.Replace(mPort, "[^A-Za-z0-9.]", "_") & ".txt")
	End Function

	Private Sub Save()
		File.WriteAllLines(MemoryFile(), mMemory.SelectMany(Function(t) t.Value.Select(Function(r) String.Join(vbTab, {t.Key, r.Key.ToString}.Concat(r.Value)))))
	End Sub
End Class
