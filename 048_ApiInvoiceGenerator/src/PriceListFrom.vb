''' <summary>
''' Tells the lookup and its log messages which source supplied a price list.
''' </summary>
Friend Enum PriceListFrom
	DocParam = 0
	Address = 1
	InvoiceAddress = 2
End Enum
