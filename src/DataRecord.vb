Option Strict On

Public Class DataRecord
	Implements IComparable

	Public Name As String
	Public SortKey As String
	Public Fields As ArrayList
	
Public Overloads Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
	' Return values:
	'  -1 = less than the object
	'   0 = equal as object
	'   1 = greater than the object
	Dim LookupData As DataRecord
	' This cast fails unless obj is a DataRecord, so sort only lists that hold DataRecords.
	LookupData = CType(obj, DataRecord)
	' We don't care about the case so use UCase
	If UCase(LookupData.SortKey) < UCase(Me.SortKey) Then
		Return 1
	ElseIf UCase(LookupData.SortKey) > UCase(Me.SortKey) Then
		Return -1
	Else
		Return 0
	End If
End Function
End Class
