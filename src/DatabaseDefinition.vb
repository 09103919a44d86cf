' Holds a database's name, path and backup path, all empty by default.
Option Strict On

Public Class DatabaseDefinition
	Public Name As String = ""
	Public Path As String = ""
	Public BackupPath As String = ""
End Class
