''' <summary>
''' Contract for a cash-register driver: GetListRP returns a list of ItemRP for a country code
''' string, and the other operations take a tRp naming the target device and report their outcome as
''' an eCommunicationState. Reads come back through ByRef parameters or by filling a caller-supplied
''' list, as GetRPDanoveHladiny and GetRPMerneJednotky do. SetRP_PLUs also reports per-record
''' outcomes through lLogResult, and ClearPLUSales can return extra text in lAdditionalMessage.
''' </summary>
Interface IRp
Property Initialized As Boolean
Function GetListRP(lCountryCode As String) As List(Of ItemRP)
Function GetDKP(lRP As tRp) As eCommunicationState
Function GetRPInfo(lRP As tRp, ByRef lErpInfo As RpInfo) As eCommunicationState
Function GetRPUpTextLogo(lRP As tRp, ByRef lHeaderRows As List(Of String)) As eCommunicationState
Function GetRPDownTextLogo(lRP As tRp, ByRef lHeaderRows As List(Of String)) As eCommunicationState
Function SetRPUpTextLogo(lRP As tRp, lLogoRows As List(Of String)) As eCommunicationState
Function SetRPDownTextLogo(lRP As tRp, lLogoRows As List(Of String)) As eCommunicationState
Function GetRPUpGraphicLogo(lRP As tRp) As eCommunicationState
Function GetRPDownGraphicLogo(lRP As tRp) As eCommunicationState
Function SetRPUpGraphicLogo(lRP As tRp) As eCommunicationState
Function SetRPDownGraphicLogo(lRP As tRp) As eCommunicationState
Function GetRP_DPT(lRP As tRp) As eCommunicationState
Function SetRP_DPT(lRP As tRp) As eCommunicationState
Function GetRPDanoveHladiny(lRP As tRp, lResult As List(Of ItemInfo)) As eCommunicationState
Function GetRPMerneJednotky(lRP As tRp, lResult As List(Of ItemInfo)) As eCommunicationState
Function SetRP_PLUs(lRP As tRp, lPluList As List(Of PLU), ByRef lLogResult As List(Of PLU_RecordState)) As eCommunicationState
Function GetRP_PLUs(lRP As tRp, ByRef lPluList As List(Of PLU)) As eCommunicationState
Function ClearPLUSales(lRP As tRp, ByRef lAdditionalMessage As String) As eCommunicationState
Function ClearPLU(lRP As tRp) As eCommunicationState

End Interface
