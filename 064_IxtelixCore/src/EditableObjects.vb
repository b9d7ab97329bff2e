''' <summary>
''' Basisklasse für Sammlungen bearbeitbarer Objekte.
''' </summary>
<Serializable()> Public MustInherit Class EditableObjects(Of T)
    Inherits CustomBindingList(Of T)

    Protected Sub New()
        MyBase.New()
    End Sub

    Protected Sub New(collection As IEnumerable(Of T))
        MyBase.New(collection)
    End Sub

End Class
