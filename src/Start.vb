''' <summary>
''' Creates Hlavne, keeps it in oHlavne and runs it as the application's main window.
''' </summary>
Module Start
	Public oHlavne As Hlavne

	<STAThread>
	Sub Main()
		oHlavne = new Hlavne
		Application.EnableVisualStyles()
		Application.Run(oHlavne)
	End Sub

End Module
