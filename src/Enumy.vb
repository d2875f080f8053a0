' Enumerations for country selection, per-operation communication results and device maker, where
' each member carries a DescriptionAttribute holding its user-facing text.
Imports System.ComponentModel

Public Enum eCountryCode
	<Description("SK - Slovenská republika")> SK
	<Description("CZ - Česká republika")> CZ
End Enum

''' <summary>
''' Every IRp operation returns one of these members; AllRight signals success and the others name
''' the failure.
''' </summary>
Public Enum eCommunicationState
	<Description("Komunikácia prebehla v poriadku")> AllRight
	<Description("Vybraná nesprávna RP")> IncorrectRPSelected
	<Description("Chyba pri komunikácii cez vybraný port")> PortOpenningError
	<Description("Zlyhalo pripojenie ku RP")> ConnectionFailed
	<Description("Túto tabuľku vybraná RP nepodporuje")> TableNotSupported
	<Description("Zlyhalo načítanie požadovaných údajov")> TableNotReaded
	<Description("Nepodarilo sa nastaviť hodnoty - najprv spravte uzávierku")> MakeFinalReport
	<Description("Nepodarilo sa vynulovať tržbu v pokladni")> ReportMakingError
	<Description("Pokladňa bola úspešne inicializovaná (RP nie je fiškalizovaná)")> DkpNotExist
	<Description("RP neeviduje predaje na PLU")> TrzbaNulova
	<Description("Neuvedený port!")> PortNeuvedeny
End Enum


Public Enum eVyrobcaRP
#Region "Zoznam výrobcov"
	''' <summary>
	''' Explicitly zero, so an unassigned eVyrobcaRP variable holds Elcom.
	''' </summary>
	<Description("Elcom")> Elcom = 0
#End Region
End Enum
