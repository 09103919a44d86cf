' Pairs a loaded image with its file name, extension and index.
Option Strict On

Public Class FieldImage
	Public oBitmap As Drawing.Image
	Public ImageIndex As Integer = -1
	Public Filename As String = ""
	Public Extension As String = ""
	Public CopyFromTempRequired As Boolean = False
End Class
