''' <summary>
''' Registračná pokladnica, s ktorou sa komunikuje: typ podľa knižnice, port a krajina.
''' </summary>
Public Class tRp
	Public Property Typ As String
	Public Property Port As String
	Public Property Krajina As eCountryCode
End Class

''' <summary>
''' Typ RP, ktorý knižnica podporuje.
''' </summary>
Public Class ItemRP
	Public Property ID As Integer
	Public Property Nazov As String
End Class

''' <summary>
''' Záznam číselníka RP (daňová hladina, merná jednotka): kľúč a hodnoty stĺpcov.
''' </summary>
Public Class ItemInfo
	Public ReadOnly Property ID As String
	Public ReadOnly Property Hodnoty As String()

	Sub New(pID As String, pHodnoty As String, pPocetStlpcov As Integer)
		ID = pID
		Hodnoty = pHodnoty.Split(New Char() {CChar(vbTab)}, pPocetStlpcov)
	End Sub
End Class

Public Class PLU
	Public Property NUMBER As Integer
	Public Property BARCODE As String
	Public Property NAME As String
	Public Property PRICE As Decimal
	Public Property OTHERPRICE As Integer
	Public Property DPT As Integer
	Public Property TAXRATE As Integer
	Public Property UNIT As Integer
	Public Property PLU_LINK As Integer
	Public Property QUANTITY As Decimal
	Public Property AMOUNT As Decimal

	Sub New()
	End Sub

	''' <summary>
	''' PLU s predajom, ako ho vracia RP.
	''' </summary>
	Sub New(pNumber As Integer, pName As String, pBarcode As String, pQuantity As Decimal, pAmount As Decimal, pTaxRate As Integer)
		NUMBER = pNumber
		NAME = pName
		BARCODE = pBarcode
		QUANTITY = pQuantity
		AMOUNT = pAmount
		TAXRATE = pTaxRate
	End Sub
End Class

Public Class PLU_RecordState
End Class

Public Class RpInfo
End Class
