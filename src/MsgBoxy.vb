' Message box helpers whose three public entry points differ only in icon, each passing a type
' code to one private routine that joins up to three lines and captions the box with the
' application's product name.
Imports System.Windows.Forms

Module MsgBoxy
	Private Sub MBxvi(Typ As Integer, Riadok1 as  string, Riadok2 as  string, Riadok3 as  string)
		Dim lText = ""
		If Not string.IsNullOrEmpty(Riadok1) Then lText=Riadok1
		' Skipped lines leave no gap, but when Riadok1 is empty the text starts with a line break:
		' MBx("", "b") shows CRLF then b.
		If Not string.IsNullOrEmpty(Riadok2) Then lText=string.Format("{0}{1}{2}", lText, vbcrlf, Riadok2)
		If Not string.IsNullOrEmpty(Riadok3) Then lText=string.Format("{0}{1}{2}", lText, vbcrlf, Riadok3)
		' Any Typ other than 0, 1 or 2 shows no box.
		Select Case Typ
		Case 0
		MessageBox.Show(lText, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.ERROR)
		Case 1
		MessageBox.Show(lText, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.WARNING)
		case 2
		MessageBox.Show(lText, Application.ProductName, MessageBoxButtons.Ok, MessageBoxIcon.INFORMATION)

		End Select
	End Sub
	Public Sub MBx (Riadok1 as string, Optional Riadok2 as string = "", Optional Riadok3 as string = "")
		MbxVi(0, Riadok1, Riadok2, Riadok3)
	End Sub
	Public Sub MBv (Riadok1 as string, Optional Riadok2 as string = "", Optional Riadok3 as string = "")
		MbxVi(1, Riadok1, Riadok2, Riadok3)
	End Sub
	Public Sub MBi (Riadok1 as string, Optional Riadok2 as string = "", Optional Riadok3 as string = "")
		MbxVi(2, Riadok1, Riadok2, Riadok3)
	End Sub

End Module
