' Declares the cash desk control class, which adds no members here.
Imports Api.Base
Imports Api.Common
Imports Ixtelix.Data

Public Class CashDeskControl
End Class
