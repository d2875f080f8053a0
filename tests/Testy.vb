Imports System.Globalization
Imports System.Reflection
Imports System.Threading

''' <summary>
''' Each test runs Hlavne as its timer does, in a new folder, against the stand-in register of a port
''' of its own, whose memory lies beside the tests as ECR_port.txt.
''' </summary>
Public Class Testy
	''' <summary>
	''' xUnit builds a new Testy for every test, so each test gets a fresh temporary folder as the
	''' program's working path, where WPLU.TXT is read and PLU.TXT is written.
	''' </summary>
	Private ReadOnly Cesta As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString)).FullName
	Private Const Predaj As String = "PLU|1|0.15|Rožok|111|2|1|1|1|0|2.5|0.38"
	Private Const BezPredaja As String = "PLU|2|1.50|Mlieko|222|1|3|2|0|5|0|0"
	Private Const Dan As String = "TAXGROUP|1|23.00|1"
	''' <summary>
	''' Not constant, so a test can rerun under en-US and show that no file depends on the decimal
	''' separator (comma in sk-SK).
	''' </summary>
	Private Kultura As String = "sk-SK"

	Private Function Spusti(ParamArray pArgumenty As String()) As Hlavne
		Thread.CurrentThread.CurrentCulture = New CultureInfo(Kultura)
		Dim lHlavne As New Hlavne With {.AktualnaCesta = Cesta}
		' The program name comes first, as in a real command line, before the switches.
		GetType(Hlavne).GetField("_Argumenty", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(lHlavne, {"TxtECR.exe"}.Concat(pArgumenty).ToArray)
		GetType(Hlavne).GetMethod("Inicializacia", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(lHlavne, Nothing)
		Return lHlavne
	End Function

	Private Function Prikaz(pPort As String, pPrikaz As String, Optional pTyp As String = "363") As Hlavne
		Return Spusti($"/port={pPort}", $"/prikaz={pPrikaz}", $"/typ={pTyp}")
	End Function

	Private Shared Function Text(pHlavne As Hlavne, pLabel As String) As String
		Return pHlavne.Controls(pLabel).Text
	End Function

	Private Shared Function Pamat(pPort As String) As String
		Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, $"ECR_{pPort}.txt")
	End Function

	''' <summary>
	''' The register on pPort holds just these records, written with "|" between the fields.
	''' </summary>
	Private Shared Sub Register(pPort As String, ParamArray pZaznamy As String())
		' Overwriting the whole file leaves the register with exactly these records and none of
		' its default tax groups or units.
		File.WriteAllLines(Pamat(pPort), pZaznamy.Select(Function(z) z.Replace("|", vbTab)))
	End Sub

	Private Shared Function Zaznamy(pPort As String) As String()
		Return File.ReadAllLines(Pamat(pPort)).Where(Function(l) l.StartsWith("PLU" & vbTab)).Select(Function(l) l.Replace(vbTab, "|")).ToArray
	End Function

	Private Sub Wplu(ParamArray pRiadky As String())
		File.WriteAllLines(Path.Combine(Cesta, "WPLU.TXT"), pRiadky)
	End Sub

	<Fact>
	Sub ZapisPLU_ZapiseKartyDoRP()
		' Deleting the memory makes the register start from its defaults, with no PLU.
		File.Delete(Pamat("COM11"))
		Wplu("1;111;Rožok;0.15;1;1;2;1;0", "2;222;Mlieko;1.5;2;3;1;2;5")
		Dim lHlavne = Prikaz("COM11", "ZapisPLU")
		Assert.Equal("2 / 2", Text(lHlavne, "LabelPlu2"))
		' The price 1.5 is stored as 1.50, and the sales of new cards start at 0.
		Assert.Equal({"PLU|1|0.15|Rožok|111|2|1|1|1|0|0|0", "PLU|2|1.50|Mlieko|222|1|3|2|0|5|0|0"}, Zaznamy("COM11"))
		Kultura = "en-US"
		File.Delete(Pamat("COM21"))
		Prikaz("COM21", "ZapisPLU")
		Assert.Equal(Zaznamy("COM11"), Zaznamy("COM21"))
	End Sub

	<Fact>
	Sub ZapisPLU_OdmietnutePLU_ZastaviPrenos()
		File.Delete(Pamat("COM12"))
		Wplu("1;111;Rožok;0.15;1;1;2;1;0", "51;222;Mlieko;1.5;2;3;1;2;5", "3;333;Syr;2;1;1;1;1;0")
		Dim lHlavne = Prikaz("COM12", "ZapisPLU")
		Assert.Equal("1 / 3", Text(lHlavne, "LabelPlu2"))
		Assert.StartsWith("PLU 51-", Text(lHlavne, "LabelChyba2"))
		Assert.Equal("MakeFinalReport", Text(lHlavne, "LabelVysledok"))
		Assert.Equal({"PLU|1|0.15|Rožok|111|2|1|1|1|0|0|0"}, Zaznamy("COM12"))
	End Sub

	<Fact>
	Sub ZapisPLU_BezSuboruAleboSNeuplnymRiadkom()
		Dim lHlavne = Prikaz("COM13", "ZapisPLU")
		Assert.Equal($"Pozor, chýba súbor {Path.Combine(Cesta, "WPLU.TXT")} ", Text(lHlavne, "LabelVysledok"))
		' The empty second line is enough to fail the transfer.
		Wplu("1;111;Rožok;0.15;1;1;2;1;0", "")
		Assert.StartsWith("Zlyhal zápis PLU do RP: ", Text(Prikaz("COM13", "ZapisPLU"), "LabelVysledok"))
	End Sub

	<Fact>
	Sub NahrajPLU_ZapiseLenPredanePLU()
		Register("COM14", Predaj, BezPredaja, Dan)
		Prikaz("COM14", "NahrajPLU")
		' Only PLU 1 has sales; its line carries the number, barcode, name, tax rate 2, quantity
		' 2.5 and amount 0.38.
		Assert.Equal({"1;111;Rožok;0;0;2;2.5;0.38"}, File.ReadAllLines(Path.Combine(Cesta, "PLU.TXT")))
		Kultura = "en-US"
		' The same sales are read again, so NahrajPLU leaves them in the register.
		Prikaz("COM14", "NahrajPLU")
		Assert.Equal({"1;111;Rožok;0;0;2;2.5;0.38"}, File.ReadAllLines(Path.Combine(Cesta, "PLU.TXT")))
	End Sub

	<Fact>
	Sub PredajPLU_BezPredaja_ZmazePLUTXT()
		Register("COM15", BezPredaja, Dan)
		File.WriteAllText(Path.Combine(Cesta, "PLU.TXT"), "starý")
		Dim lHlavne = Prikaz("COM15", "PredajPLU")
		Assert.Equal("Čítanie predaja ukončené. V RP nie je zaregistrovaný predaj!", Text(lHlavne, "LabelVysledok"))
		Assert.False(File.Exists(Path.Combine(Cesta, "PLU.TXT")))
	End Sub

	<Fact>
	Sub ZmazPredajPLU_VynulujePredaj()
		Register("COM16", Predaj, BezPredaja, Dan)
		Dim lHlavne = Prikaz("COM16", "ZmazPredajPLU")
		Assert.Equal("Tržby v pokladni boli vymazané", Text(lHlavne, "LabelVysledok"))
		' Only quantity and amount are zeroed; every other column of both cards stays.
		Assert.Equal({"PLU|1|0.15|Rožok|111|2|1|1|1|0|0|0", BezPredaja}, Zaznamy("COM16"))
	End Sub

	<Fact>
	Sub VymazatPLU_PrepiseVsetkyPLU()
		Register("COM17", Predaj, Dan)
		Dim lHlavne = Prikaz("COM17", "VymazatPLU")
		Assert.Equal("PLU v pokladni boli vymazané", Text(lHlavne, "LabelVysledok"))
		' All 50 slots the register reports as programmable are overwritten, each with the name
		' "PLU n", a zero price and no sales.
		Assert.Equal(Enumerable.Range(1, 50).Select(Function(n) $"PLU|{n}|0|PLU {n}|0|1|1|1|True|0|0|0"), Zaznamy("COM17"))
	End Sub

	<Fact>
	Sub NespravnyPrikaz()
		Assert.Equal("Zadaný nesprávny príkaz!", Text(Prikaz("COM18", "Zapis"), "LabelVysledok"))
	End Sub

	<Fact>
	Sub Argumenty_LubovolnePismenaAPoradie()
		' Because "port=COM1" lacks the slash, it does not replace the tcp port.
		Dim lHlavne = Spusti("/TYP=363", "/Prikaz=ZmazPredajPLU", "/PORT=tcp://127.0.0.1:49999", "port=COM1")
		Assert.Equal("tcp://127.0.0.1:49999", Text(lHlavne, "LabelPort2"))
		Assert.Equal("ZmazPredajPLU", Text(lHlavne, "LabelPrikaz2"))
		Assert.Equal("Tržby v pokladni boli vymazané", Text(lHlavne, "LabelVysledok"))
	End Sub

	<Fact>
	Sub ChybyRP_SaUkazuSvojimMenom()
		Assert.Equal("IncorrectRPSelected", Text(Prikaz("COM19", "ZmazPredajPLU", "999"), "LabelChyba2"))
		Assert.Equal("PortOpenningError", Text(Prikaz("LPT1", "ZmazPredajPLU"), "LabelChyba2"))
		' The key "jeden" is not a number, so reading the memory fails and Connect reports a
		' failed connection.
		Register("COM20", "PLU|jeden")
		Assert.Equal("ConnectionFailed", Text(Prikaz("COM20", "ZmazPredajPLU"), "LabelChyba2"))
		Assert.Equal("ConnectionFailed", Text(Prikaz("COM20", "NahrajPLU"), "LabelVysledok"))

		Dim lPokladnica As New Pokladnica("COM19", "363")
		Dim lResult = eCommunicationState.AllRight
		Assert.True(lPokladnica.Inicializacia(New tRp With {.Typ = "363", .Port = "COM19", .Krajina = eCountryCode.SK}, lResult))
		Dim lTyp = GetType(Pokladnica)
		Assert.True(lTyp.GetMethod("ConnectToRP", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(lPokladnica, {lResult}))
		Dim lArgumenty As Object() = {"DPT", lResult}
		Assert.False(lTyp.GetMethod("OpenTable", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(lPokladnica, lArgumenty))
		Assert.Equal(eCommunicationState.TableNotSupported, lArgumenty(1))
	End Sub

	<Fact>
	Sub GetListRP_PodporovanePokladnice()
		Dim lPokladnica As New Pokladnica("COM1", "363")
		Assert.Contains(363, lPokladnica.GetListRP("SK").Select(Function(r) r.ID))
		Assert.Empty(lPokladnica.GetListRP("XX"))
	End Sub
End Class
