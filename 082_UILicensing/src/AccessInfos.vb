' Observable list of AccessInfo entries with no behaviour of its own.
Imports System.Collections.ObjectModel

Public Class AccessInfos
	Inherits ObservableCollection(Of AccessInfo)

#Region "Constructors"
	Public Sub New()

	End Sub
#End Region

End Class
