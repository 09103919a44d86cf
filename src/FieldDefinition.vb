' Describes one record field: its name, type, length, display placement and behaviour flags.
Option Strict On

Public Class FieldDefinition
	Public Name As String
	Public PluralName As String
	Public Lookup As Boolean
	Public AllowMultiple As Boolean
	''' <summary>
	''' Backup treats the value "image" as a field that holds an image filename.
	''' </summary>
	Public Type As String
	Public Len As Integer
	Public DisplayOrder As Object
	Public DisplayPage As Integer
	Public DisplayColumn As Integer
	Public DisplayName As String
	Public StatusMessage As String
	Public Defaults As String
	Public UpperCase As Boolean
	Public Required As Boolean
	Public Searchable As Boolean
	Public ImageIndex As Integer
End Class
